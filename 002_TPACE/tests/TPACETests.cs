using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace TPACE.Tests
{
    public class TPACETests
    {
        // The program's job (read/write for everyone on %ProgramData%\AlvaTra of an NTFS system drive)
        // needs kernel32 GetVolumeInformationA and Windows ACLs, which this machine lacks: the run
        // starts, reaches the system-drive check and stops at that Windows call.
        [Fact]
        public void StartsAndReachesTheSystemDriveCheck()
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TPACE.exe");
            var psi = new ProcessStartInfo("mono", "\"" + exe + "\"") { UseShellExecute = false, RedirectStandardError = true };
            using (Process p = Process.Start(psi))
            {
                string err = p.StandardError.ReadToEnd();
                p.WaitForExit(60000);
                Assert.Contains("at TPACE.frmMain.GetDriveInfo", err);
                Assert.Contains("GetVolumeInformationA", err);
            }
        }
    }
}
