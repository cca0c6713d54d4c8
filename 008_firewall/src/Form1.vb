Public Class Form1

    ''' <summary>
    ''' All the work happens in Load, and the form closes at the end, so the program runs once per
    ''' launch with no user interaction.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Hiding the form keeps a window from flashing while the commands are launched.
        Me.Visible = False

        Dim filesLocation, netshCommand, progname, netshOptions As String
        Dim Args As String() = Environment.GetCommandLineArgs()
        Dim FirstCommandLineParam As String
        ' Args(0) is the program path, so the option is Args(1); with none, nothing is added.
        If Args.Length > 1 Then FirstCommandLineParam = Args(1) Else FirstCommandLineParam = ""
        ' Each case appends its own relative path to the Program Files folder for the current
        ' platform.
        filesLocation = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        ' Matching is case-insensitive, so "tpaw" selects the "TPAW" case. An empty or unknown
        ' option matches no case, so no command runs.
        Select Case FirstCommandLineParam.ToUpper
            Case "TP"
                'Adds to firewall exception list, need to add an element for each version
                netshCommand = "netsh firewall add allowedprogram "
                filesLocation = filesLocation & "\Microsoft Office\OFFICE11\POWERPNT.EXE"
                progname = "Microsoft Office PowerPoint"
                netshOptions = " ENABLE ALL"
                Try
                    ' This builds the command netsh firewall add allowedprogram "<path>" "<name>"
                    ' ENABLE ALL. The quotes keep paths and names with spaces as single arguments.
                    ' Shell starts netsh hidden and does not wait for it, and any exception from
                    ' Shell is swallowed.
                    Shell(netshCommand & """" & filesLocation & """" & " """ & progname & """" & netshOptions, AppWinStyle.Hide)
                Catch ex As Exception
                    'Do nothing if this fails.
                End Try
                ' filesLocation was changed in place above, so it must be reset here. Otherwise
                ' the second path would be appended to the first.
                filesLocation = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                filesLocation = filesLocation & "\Microsoft Office\Office12\POWERPNT.EXE"
                Try
                    Shell(netshCommand & """" & filesLocation & """" & " """ & progname & """" & netshOptions, AppWinStyle.Hide)
                Catch ex As Exception
                    'Do nothing if this fails.
                End Try
            Case "TPAW"
                'Adds to firewall exception list
                netshCommand = "netsh firewall add allowedprogram "
                filesLocation = filesLocation & "\Contoso Systems\ContosoPoint AnyWhere 2008\ContosoPoint AnyWhere.exe"
                progname = "ContosoPoint AnyWhere 2008"
                netshOptions = " ENABLE ALL"
                ' This case has no Try, so an exception from Shell here propagates out of Load.
                Shell(netshCommand & """" & filesLocation & """" & " """ & progname & """" & netshOptions, AppWinStyle.Hide)
            Case "RWAPP"
                'Adds to firewall exception list
                netshCommand = "netsh firewall add allowedprogram "
                filesLocation = filesLocation & "\Contoso Systems\ResponseWare App\ResponseWare App.exe"
                progname = "Contoso vPad 2008 for PC"
                netshOptions = " ENABLE ALL"
                Shell(netshCommand & """" & filesLocation & """" & " """ & progname & """" & netshOptions, AppWinStyle.Hide)
            Case "REMOTEPOLL"
                'Adds to firewall exception list
                netshCommand = "netsh firewall add allowedprogram "
                filesLocation = filesLocation & "\Contoso Systems\RemotePoll\RemotePoll.exe"
                progname = "RemotePoll"
                netshOptions = " ENABLE ALL"
                Shell(netshCommand & """" & filesLocation & """" & " """ & progname & """" & netshOptions, AppWinStyle.Hide)
            Case "REMOTEPOLLMONITOR"
                'Adds to firewall exception list
                netshCommand = "netsh firewall add allowedprogram "
                filesLocation = filesLocation & "\Contoso Systems\RemotePoll\RemotePoll Monitor.exe"
                progname = "RemotePoll Monitor"
                netshOptions = " ENABLE ALL"
                Shell(netshCommand & """" & filesLocation & """" & " """ & progname & """" & netshOptions, AppWinStyle.Hide)
        End Select
        ' netsh may still be running when the form closes, because Shell returned without waiting.
        Me.Close()
    End Sub
End Class
