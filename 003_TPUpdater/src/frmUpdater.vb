Option Explicit On

Imports System.IO
Imports Microsoft.Win32

Public Class frmUpdater

#Region "Variables, Properties"
    Private sArgs As String()
    Private TPInstallerPath As String
    Private TPLaunchPath As String
    Private TPParameters As String
    Private WithEvents oPPTDetectTimer As New Timer
    Private WithEvents oInstallProc As New Process
#End Region

#Region "Constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
        ' Starts as Cancel, so any close before a finished install counts as a cancel and asks for
        ' confirmation in FormClosing.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub
#End Region

#Region "Private Methods"
    Private Sub ShowProgress()

        ' Both panels share one location and size, so visibility and z-order decide which one
        ' shows; layout is suspended while they swap.
        Me.SuspendLayout()

        'Hide the detect PPT form
        Me.pnlDetectPPT.Visible = False
        'Bring the installer progress bar to the front
        Me.pnlInstallProgress.BringToFront()
        'Show the installer progress bar
        Me.pnlInstallProgress.Visible = True
        'Bring the form to the top
        Me.BringToFront()
        ' TopMost is set only for the install view, keeping progress visible while the installer
        ' runs.
        Me.TopMost = True
        Me.ResumeLayout()
        Me.Select()

    End Sub

    Private Sub ShowDetectPPT()

        Me.SuspendLayout()

        'Hide the installer progress bar
        Me.pnlInstallProgress.Visible = False
        'Bring the detect PPT form to the front
        Me.pnlDetectPPT.BringToFront()
        'Show the detect ppt form
        Me.pnlDetectPPT.Visible = True
        'Bring the form to the top
        Me.BringToFront()
        Me.ResumeLayout()
        Me.Select()

    End Sub

    Private Sub frmUpdater_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim frm As frmConfirm
        'If the Cancel button is visible and the form is being closed with 
        'the cancel result then we're trying to cancel the updater and
        'we want the user to confirm that.

        If pnlDetectPPT.Visible AndAlso Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            'Give them a chance to change their minds and close PPT if they want.
            frm = New frmConfirm
            ' A No answer keeps the form open and the detect timer running; any other result lets
            ' the close go ahead.
            oPPTDetectTimer.Stop()
            frm.ShowDialog()
            If frm.DialogResult = Windows.Forms.DialogResult.No Then
                e.Cancel = True
                oPPTDetectTimer.Start()
            End If
            frm.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Reads the paths, then either installs at once or waits for PowerPoint to close.
    ''' </summary>
    Private Sub frmUpdater_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'proceeds with installing the product quietly if PPT is not running

        'parse the args
        Me.sArgs = System.Environment.GetCommandLineArgs()

        ' Index 0 holds the executable, so four items mean installer, launcher and parameters, and
        ' three mean no parameters.
        If sArgs.Length = 4 Then
            TPInstallerPath = sArgs(1)
            TPLaunchPath = sArgs(2)
            TPParameters = sArgs(3)

            ' An empty third argument falls back to the same default as the three-argument form.
            If Me.TPParameters = "" Then
                Me.TPParameters = "/quiet REINSTALLMODE=vomus REINSTALL=ALL"
            End If
        ElseIf sArgs.Length = 3 Then
            TPInstallerPath = sArgs(1)
            TPLaunchPath = sArgs(2)
            TPParameters = "/quiet REINSTALLMODE=vomus REINSTALL=ALL"
        Else
            'if the command line args are wrong it just aborts
            Application.Exit()
            ' Application.Exit returns to this method, so leave before the unset paths are used.
            Exit Sub
        End If

        'check if PPT is open
        If PPTRunning Then
            'if Powerpoint is open then give the ultimatum: Close PPT and update or cancel.
            ShowDetectPPT()

            'Run a timer to check if PPT has closed. If it has the install will proceed
            oPPTDetectTimer.Start()

        Else 'PPT is not open. You're good to go.
            ShowProgress()

            'begin the install once the form is shown
            oPPTDetectTimer.Start()
        End If

    End Sub

    Private Sub InstallUpdate()

        oInstallProc.StartInfo.FileName = TPInstallerPath
        oInstallProc.StartInfo.Arguments = TPParameters
        oInstallProc.Start()
        ' This blocks the UI thread until the installer ends, so the registry key and launcher
        ' always follow the install.
        oInstallProc.WaitForExit()

        ''Create the addins registry key
        Try
            Dim oKey As [Microsoft].Win32.RegistryKey
            ' CreateSubKey opens the key if it already exists, so a rerun overwrites the same
            ' values.
            oKey = [Microsoft].Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\_DraleZa.Connect")
            oKey.SetValue("Description", "DraleZa 2008")
            oKey.SetValue("FriendlyName", "DraleZa")
            ' LoadBehavior 3 makes Office load the add-in at startup.
            oKey.SetValue("LoadBehavior", 3)
            oKey.Close()
        Catch ex As Exception

        End Try

        ''Run the launcher here.. make sure it's full path
        Dim oLaunchProc As New Process
        oLaunchProc.StartInfo.FileName = TPLaunchPath
        oLaunchProc.Start()

        ''Close the app and indicate to the application that everything went well
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' DialogResult is OK and the detect panel is hidden, so FormClosing skips the
        ' confirmation.
        Application.Exit()

    End Sub


    Private Sub oPPTDetectTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oPPTDetectTimer.Tick

        ' Stopped before the check and restarted only while PowerPoint still runs, so once the
        ' install starts no further tick fires.
        oPPTDetectTimer.Stop()

        If PPTRunning Then
            oPPTDetectTimer.Start()
        Else
            ShowProgress()
            Me.Refresh()

            'begin the install
            InstallUpdate()
        End If
    End Sub


    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing with Cancel goes through the confirmation in FormClosing.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SetFormText()

    End Sub
#End Region

End Class
