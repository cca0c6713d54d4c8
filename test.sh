#!/usr/bin/env bash
# Builds every part (All.sln) and runs every test project under Xvfb and Mono.
# Ends with one line: "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
export PATH="$PWD/stubs/netsh:$PATH"
if ! dotnet build All.sln -nologo -v q -clp:ErrorsOnly; then
  echo "0 passed, 1 failed"
  exit 1
fi
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
mkdir -p out
rm -f out/results.xml
dlls=$(ls out/tests/*/*.Tests.dll)
xvfb-run -a mono "$runner" $dlls -noshadow -parallel none -xml out/results.xml
python3 - <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    root = ET.parse('out/results.xml').getroot()
except Exception:
    print("0 passed, 1 failed"); sys.exit(1)
p = f = s = 0
for a in root.iter('assembly'):
    p += int(a.get('passed', 0)); f += int(a.get('failed', 0)) + int(a.get('errors', 0)); s += int(a.get('skipped', 0))
print(f"{p} passed, {f} failed" + (f", {s} skipped" if s else ""))
sys.exit(1 if f or not p else 0)
PY
