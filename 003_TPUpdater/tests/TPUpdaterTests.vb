Imports Microsoft.Win32

' Runs TPUpdater.exe as 014 does, with shell scripts as installer and launcher that record their
' calls. A copy of /bin/sleep named POWERPNT plays a running PowerPoint; xdotool presses buttons.
' The updater shows its windows on an X server of the test's own (Xvfb), so no other window is hit.
Public Class TPUpdaterTests
    Implements IDisposable
    Private Const AddinKey As String = "Software\Microsoft\Office\PowerPoint\Addins\_DraleZa.Connect"
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "tpupd-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly LogFile As String = Path.Combine(Dir, "calls.log")
    Private Shared Display As String
    Private Xvfb As Process

    Public Sub New()
        Dim psi As New ProcessStartInfo("Xvfb", "-displayfd 1 -screen 0 1024x768x24")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Xvfb = Process.Start(psi)
        Display = ":" & Xvfb.StandardOutput.ReadLine().Trim()
        Directory.CreateDirectory(Dir)
        For Each name As String In {"installer", "launcher"}
            File.WriteAllText(Path.Combine(Dir, name & ".sh"), "#!/bin/sh" & vbLf & "echo " & name & " $* >> """ & LogFile & """" & vbLf)
            Run("chmod", "+x """ & Path.Combine(Dir, name & ".sh") & """").WaitForExit()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Xvfb.Kill()
        Directory.Delete(Dir, True)
    End Sub

    Private Shared Function Run(exe As String, args As String) As Process
        Dim psi As New ProcessStartInfo(exe, args)
        psi.UseShellExecute = False
        psi.EnvironmentVariables("DISPLAY") = Display
        Return Process.Start(psi)
    End Function

    Private Function StartUpdater(ParamArray extra As String()) As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TPUpdater.exe")
        Dim args As String = """" & exe & """ """ & Path.Combine(Dir, "installer.sh") & """ """ & Path.Combine(Dir, "launcher.sh") & """"
        For Each a As String In extra
            args &= " """ & a & """"
        Next
        Return Run("mono", args)
    End Function

    Private Function StartPowerPoint() As Process
        File.Copy("/bin/sleep", Path.Combine(Dir, "POWERPNT"))
        Return Run(Path.Combine(Dir, "POWERPNT"), "120")
    End Function

    Private Function Calls() As String()
        Return If(File.Exists(LogFile), File.ReadAllLines(LogFile), New String() {})
    End Function

    Private Shared Sub Click(windowName As String)
        Dim p As Process = Run("sh", "-c ""for i in $(seq 40); do w=$(xdotool search --name '^" & windowName & "$' | head -1); [ -n \""$w\"" ] && break; sleep 0.5; done; xdotool mousemove --window $w 10 10 click 1""")
        p.WaitForExit(30000)
        Thread.Sleep(1500)
    End Sub

    Private Shared Sub WaitForWindow(windowName As String)
        Run("sh", "-c ""for i in $(seq 40); do xdotool search --name '^" & windowName & "$' >/dev/null && break; sleep 0.5; done""").WaitForExit(30000)
    End Sub

    <Fact>
    Public Sub InstallsWritesAddinKeyAndStartsLauncher()
        Registry.CurrentUser.DeleteSubKeyTree(AddinKey, False)
        Dim p As Process = StartUpdater("/i product.msi /qn")
        Assert.True(p.WaitForExit(60000))
        Thread.Sleep(500)
        Assert.Equal({"installer /i product.msi /qn", "launcher"}, Calls())
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(AddinKey)
            Assert.Equal("DraleZa", key.GetValue("FriendlyName"))
            Assert.Equal(3, key.GetValue("LoadBehavior"))
        End Using
    End Sub

    <Fact>
    Public Sub WaitsWhilePowerPointRunsThenInstallsWithDefaultParameters()
        Dim ppt As Process = StartPowerPoint()
        Dim p As Process = StartUpdater()
        Try
            Thread.Sleep(4000)
            Assert.False(p.HasExited)
            Assert.Empty(Calls())
            ppt.Kill()
            Assert.True(p.WaitForExit(30000))
            Thread.Sleep(500)
            Assert.Equal({"installer /quiet REINSTALLMODE=vomus REINSTALL=ALL", "launcher"}, Calls())
        Finally
            If Not ppt.HasExited Then ppt.Kill()
            If Not p.HasExited Then p.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub CancelAsksForConfirmationAndYesStopsTheUpdate()
        Dim ppt As Process = StartPowerPoint()
        Dim p As Process = StartUpdater()
        Try
            Click("Cancel")
            Click("No")
            Assert.False(p.HasExited)
            Click("Cancel")
            Click("Yes")
            Assert.True(p.WaitForExit(10000))
            Assert.Empty(Calls())
        Finally
            If Not ppt.HasExited Then ppt.Kill()
            If Not p.HasExited Then p.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub PowerPointClosingWhileCancelIsConfirmedWaitsForTheAnswer()
        Dim ppt As Process = StartPowerPoint()
        Dim p As Process = StartUpdater()
        Try
            Click("Cancel")
            WaitForWindow("No")
            ppt.Kill()
            ppt.WaitForExit()
            ' The detect timer ticks every 100 ms; the confirmation stays open past many ticks.
            Thread.Sleep(3000)
            Assert.False(p.HasExited)
            Assert.Empty(Calls())
            Click("No")
            Assert.True(p.WaitForExit(30000))
            Thread.Sleep(500)
            Assert.Equal({"installer /quiet REINSTALLMODE=vomus REINSTALL=ALL", "launcher"}, Calls())
        Finally
            If Not ppt.HasExited Then ppt.Kill()
            If Not p.HasExited Then p.Kill()
        End Try
    End Sub
End Class
