#!/usr/bin/env bash
# Builds every part (All.sln) and runs every test project of the solution under Xvfb and Mono,
# one xunit process per test assembly. Ends with one line: "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
export PATH="$PWD/stubs/netsh:$PATH"
if ! dotnet build All.sln -nologo -v q -clp:ErrorsOnly; then
  echo "0 passed, 1 failed"
  exit 1
fi
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
rm -rf out/results && mkdir -p out/results
names=""
for proj in $(dotnet sln All.sln list | grep -E '\.Tests\.(vb|cs)proj$'); do
  name=$(basename "${proj%.*}")
  names="$names $name"
  echo "== $name"
  timeout 900 xvfb-run -a mono "$runner" "out/tests/$name/$name.dll" -noshadow -parallel none \
    -xml "out/results/$name.xml" || true
done
TEST_NAMES="$names" python3 - <<'PY'
import os, sys, xml.etree.ElementTree as ET
p = f = s = 0
for n in os.environ['TEST_NAMES'].split():
    x = f'out/results/{n}.xml'
    try:
        for a in ET.parse(x).getroot().iter('assembly'):
            p += int(a.get('passed', 0)); f += int(a.get('failed', 0)) + int(a.get('errors', 0)); s += int(a.get('skipped', 0))
    except Exception:
        f += 1
print(f"{p} passed, {f} failed" + (f", {s} skipped" if s else ""))
sys.exit(1 if f or not p else 0)
PY
