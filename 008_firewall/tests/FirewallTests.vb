Public Class FirewallTests

    ' Runs firewall.exe with the netsh stand-in (stubs/netsh) first on PATH and returns the lines
    ' netsh recorded once the expected count arrived (Shell does not wait for netsh).
    Private Shared Function RunProgram(opt As String, expectedLines As Integer) As String()
        Dim log As String = Path.Combine(Path.GetTempPath(), "netsh-" & Guid.NewGuid().ToString("N") & ".log")
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "firewall.exe")
        Dim stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "stubs", "netsh"))
        Dim psi As New Diagnostics.ProcessStartInfo("mono", """" & exe & """ " & opt)
        psi.UseShellExecute = False
        psi.EnvironmentVariables("NETSH_LOG") = log
        psi.EnvironmentVariables("PATH") = stubs & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH")
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            p.WaitForExit(60000)
        End Using
        Dim lines As String() = {}
        For i As Integer = 1 To 50
            Threading.Thread.Sleep(100)
            If File.Exists(log) Then lines = File.ReadAllLines(log)
            If lines.Length >= expectedLines AndAlso expectedLines > 0 Then Exit For
        Next
        If File.Exists(log) Then File.Delete(log)
        Return lines
    End Function

    <Fact>
    Public Sub TPAddsPowerPointOfBothOfficeVersions()
        Dim lines As String() = RunProgram("TP", 2)
        Array.Sort(lines)
        Assert.Equal(2, lines.Length)
        Assert.EndsWith("\Microsoft Office\OFFICE11\POWERPNT.EXE"" ""Microsoft Office PowerPoint"" ENABLE ALL", lines(0))
        Assert.EndsWith("\Microsoft Office\Office12\POWERPNT.EXE"" ""Microsoft Office PowerPoint"" ENABLE ALL", lines(1))
        Assert.StartsWith("firewall add allowedprogram """, lines(0))
    End Sub

    <Theory>
    <InlineData("TPAW", "\Contoso Systems\ContosoPoint AnyWhere 2008\ContosoPoint AnyWhere.exe"" ""ContosoPoint AnyWhere 2008"" ENABLE ALL")>
    <InlineData("rwapp", "\Contoso Systems\ResponseWare App\ResponseWare App.exe"" ""Contoso vPad 2008 for PC"" ENABLE ALL")>
    <InlineData("REMOTEPOLL", "\Contoso Systems\RemotePoll\RemotePoll.exe"" RemotePoll ENABLE ALL")>
    <InlineData("REMOTEPOLLMONITOR", "\Contoso Systems\RemotePoll\RemotePoll Monitor.exe"" ""RemotePoll Monitor"" ENABLE ALL")>
    Public Sub EachProgramOptionAddsItsException(opt As String, expected As String)
        Dim lines As String() = RunProgram(opt, 1)
        Assert.Single(lines)
        Assert.StartsWith("firewall add allowedprogram """, lines(0))
        Assert.EndsWith(expected, lines(0))
    End Sub

    <Fact>
    Public Sub UnknownOptionAddsNothing()
        Assert.Empty(RunProgram("NOSUCH", 0))
    End Sub
End Class
