Imports System.Threading
Imports TurningPoint
Namespace TurningPoint
Partial Public Class frmUpdateNotify2

    Private WithEvents tmrTimeOut As Threading.Timer
    Private ConnectionTimeoutDelegate As New System.Threading.TimerCallback(AddressOf DownloadTimeout)
    Private Delegate Sub ThreadSafeClose()


    Private sLocalDir As String = m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\Update"
    Private ofrmProgress As frmUpdateProgress
    Private bCancelled As Boolean = False


    Private _TPDownloadPath As String
    Private _ReleaseNotesPath As String
    Private _Filename As String
    Private _Parameters As String
    Public WithEvents oWebClient As System.Net.WebClient


#Region "Properties and Methods"

    Public Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            _Filename = value
        End Set
    End Property

    Public Property TPDownloadPath() As String
        Get
            Return _TPDownloadPath
        End Get
        Set(ByVal value As String)
            _TPDownloadPath = value
        End Set
    End Property

    Public Property Parameters() As String
        Get
            Return _Parameters
        End Get
        Set(ByVal value As String)
            _Parameters = value
        End Set
    End Property

    Public Property ReleaseNotesPath() As String
        Get
            Return _ReleaseNotesPath
        End Get
        Set(ByVal value As String)
            _ReleaseNotesPath = value
        End Set
    End Property

    ''' <summary>
    ''' Cancels the download and closes the form
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Shutdown()
        ' Each cleanup step sits in its own Try, so a failure while releasing the web client still
        ' lets the timer, the progress window and this form be closed.
        Try
            If Not (oWebClient Is Nothing) Then

                If (oWebClient.IsBusy) Then
                    oWebClient.CancelAsync()
                End If

                oWebClient.Dispose()
                oWebClient = Nothing
            End If

        Catch ex As Exception

        End Try
        Try
            If Not (tmrTimeOut Is Nothing) Then
                ' The timer is stopped before it is disposed, so no new DownloadTimeout callback
                ' is scheduled while the form shuts down.
                tmrTimeOut.Change(Timeout.Infinite, Timeout.Infinite)
                tmrTimeOut.Dispose()
                tmrTimeOut = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If Not (ofrmProgress Is Nothing) Then
                If (ofrmProgress.IsDisposed = False) Then
                    ofrmProgress.Close()
                End If
            End If
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns whether the form is visible
    ''' </summary>
    ''' <remarks></remarks>
    Public Function NotifyIsVisible() As Boolean
        Return Me.Visible
    End Function


    ''' <summary>
    ''' Activates the form
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NotifyActivate()
        Me.Activate()
    End Sub


    ''' <summary>
    ''' The Notify setters feed the fields that btnUpdate_Click and the completion handler read, so
    ''' the caller must set them before Update is clicked.
    ''' </summary>
    Public Sub NotifyDownloadPath(ByVal sDownloadPath As String)
        Me.TPDownloadPath = sDownloadPath
    End Sub

    Public Sub NotifyFilename(ByVal sFilename As String)
        Me.Filename = sFilename
    End Sub

    Public Sub NotifyParameteres(ByVal sParameters As String)
        Me.Parameters = sParameters
    End Sub

    Public Sub NotifyReleaseNotesPath(ByVal sReleasePath As String)
        Me.ReleaseNotesPath = sReleasePath

    End Sub

    Public Sub NotifylblVersion2(ByVal sVersion As String)
        lblversion2.Text = sVersion
    End Sub

    Public Sub NotifyCheckForUpdates(ByVal bCheck As Boolean)
        chkAutoUpdate.Checked = bCheck
    End Sub

    Public Sub NotifylblDate(ByVal sDate As String)
        lblDate.Text = sDate
    End Sub

    Public Sub NotifylblSize2(ByVal sSize As String)
        ' The size label is shown only once a size has been supplied.
        lblSize2.Visible = True
        lblSize2.Text = sSize
    End Sub

    'sets text to appropriate language.
    Private Sub SetFormText()
        Me.Text = "TurningPoint"
        btnCancel.Text = DISPLAYTEXT("btnCancel")
        btnUpdate.Text = DISPLAYTEXT("Update")
        lblUpdate.Text = DISPLAYTEXT("Update")
        lblHeader.Text = DISPLAYTEXT("UpdatesAvailable")
        lblProduct1.Text = "TurningPoint:"
        lblProduct2.Text = "TurningPoint:"
        lblFileSize1.Text = DISPLAYTEXT("FileSize") & ":"
        lblFileSize2.Text = DISPLAYTEXT("FileSize") & ":"
        chkAutoUpdate.Text = DISPLAYTEXT("AutoUpdateFuture")
        ' This label shows the version of the running assembly, while lblversion2 is filled from
        ' outside through NotifylblVersion2.
        lblversion1.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
        lblRelease2.Text = DISPLAYTEXT("Release") & ":"
    End Sub


#End Region

#Region "Constructor and Open Method"


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        SetFormText()

        ' Add any initialization after the InitializeComponent() call.
        Me.MinimumSize = Me.Size
        ' Setting the minimum and maximum to the designer size fixes the window size.
        Me.MaximumSize = Me.Size

    End Sub

    Private Sub frmUpdateNotify2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This copies the stored setting into the checkbox, so a value passed to
        ' NotifyCheckForUpdates before the form loads is replaced here. FormClosed writes the
        ' checkbox back.
        If (m_oSettings.PresentationSettings.CheckForUpdates = True) Then
            chkAutoUpdate.Checked = True
        Else
            chkAutoUpdate.Checked = False
        End If
    End Sub


#End Region

#Region "update buttons events"

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    'This evetnt handles the update button
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim bConnectionError As Boolean = False
        ' bCancelled is shared by this handler, the completion handler and the timer callback on a
        ' pool thread. While it is False, a finished download may launch the updater.
        bCancelled = False

        Try
            If (System.IO.Directory.Exists(sLocalDir) = True) Then

                ' The Update folder is reused for every download, so an existing folder is passed
                ' to DeleteFiles before the new file is written.
                DeleteFiles(sLocalDir, False, True)
            Else
                System.IO.Directory.CreateDirectory(sLocalDir)

            End If
        Catch ex As Exception

        End Try

        Try
            If (m_oUpdaterProc IsNot Nothing) Then
                Try
                    ' The same Process object is started again by the completion handler. Kill
                    ' throws when no process is running, and the inner Catch absorbs that.
                    m_oUpdaterProc.Kill()
                Catch ex As Exception

                End Try


            End If
        Catch ex As Exception

        End Try


        If (_Filename Is Nothing OrElse _Filename = "") Then
            _Filename = "TurningPoint 2008.msi"
        End If

        Try
            ' A missing or malformed TPDownloadPath makes the Uri constructor throw. That sets
            ' bConnectionError, so no progress window opens and the error message is shown
            ' instead.
            Dim uri As New System.Uri(_TPDownloadPath)
            ' Because oWebClient is declared WithEvents, assigning it here connects the
            ' DownloadFileCompleted and DownloadProgressChanged handlers.
            oWebClient = New System.Net.WebClient
            oWebClient.DownloadFileAsync(uri, sLocalDir & "\" & _Filename)
        Catch ex As Exception
            'form is closing or something weird happened
            bConnectionError = True
        End Try

        ' The timer first fires 10 seconds after the download starts. Each progress event pushes
        ' it back another 10 seconds, so DownloadTimeout runs only after 10 seconds with no
        ' progress.
        tmrTimeOut = New System.Threading.Timer(ConnectionTimeoutDelegate, Nothing, 10000, 10000)

        If (Not tmrTimeOut Is Nothing) Then
            tmrTimeOut.Change(10000, 10000)
        End If

        If (bConnectionError = False) Then

            Me.Hide()
            If ofrmProgress Is Nothing Then
                ofrmProgress = New frmUpdateProgress
            ElseIf ofrmProgress.IsDisposed = True Then
                ofrmProgress = New frmUpdateProgress
            End If
            ofrmProgress.lblBytesDownloaded.Text = "0.00/0.00 MB received"

            ' ShowDialog blocks until the progress window closes. That happens when the download
            ' completes, when the timeout callback closes it, or when the user closes it.
            ofrmProgress.ShowDialog()
            ' The flag is set only after the dialog returns. A successful completion has therefore
            ' already run with bCancelled False, and any completion that arrives after a user
            ' cancel is ignored.
            bCancelled = True

            If (Not tmrTimeOut Is Nothing) Then
                tmrTimeOut.Change(Timeout.Infinite, Timeout.Infinite)
            End If
            Try
                If Not (oWebClient Is Nothing) Then
                    If (oWebClient.IsBusy) Then
                        oWebClient.CancelAsync()
                        oWebClient.Dispose()
                        oWebClient = Nothing
                    End If
                End If
            Catch ex As Exception

            End Try

        Else


            ' On a connection error the timer and the web client are stopped before the message is
            ' shown, so no timeout callback can show the error a second time.
            If (Not tmrTimeOut Is Nothing) Then
                tmrTimeOut.Change(Timeout.Infinite, Timeout.Infinite)
            End If

            Try
                If Not (oWebClient Is Nothing) Then
                    If (oWebClient.IsBusy) Then
                        oWebClient.CancelAsync()
                        oWebClient.Dispose()
                        oWebClient = Nothing
                    End If
                End If
            Catch ex As Exception

            End Try
            DisplayUpdateError()
        End If
        ' Every path ends by closing this form, which makes FormClosed store the checkbox setting.
        Me.Close()
    End Sub

    Private Sub frmUpdateNotify2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        m_oSettings.PresentationSettings.CheckForUpdates = chkAutoUpdate.Checked

    End Sub

    Private Sub oWebClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles oWebClient.DownloadFileCompleted
        ' WebClient raises this event on the UI thread that started the download. Closing the
        ' progress window here lets ShowDialog in btnUpdate_Click return once this handler
        ' finishes.
        If (Not ofrmProgress Is Nothing) Then
            If (ofrmProgress.IsDisposed() = False) Then
                ofrmProgress.Close()
            End If
        End If


        If (Not tmrTimeOut Is Nothing) Then
            tmrTimeOut.Change(Timeout.Infinite, Timeout.Infinite)
        End If

        Try
            ' Completions that follow a user cancel or a timeout find bCancelled True and do
            ' nothing. A real download error shows the message.
            If (bCancelled = False) Then
                If (Not e.Error Is Nothing) Then
                    DisplayUpdateError()
                Else
                    ' The updater runs only if TPUpdater.exe is in the application folder.
                    ' Otherwise the downloaded file is left in the Update folder and nothing more
                    ' happens.
                    If (System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPUpdater.exe") = True) Then
                        m_oUpdaterProc.StartInfo.FileName = IO.Path.Combine(m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath), "TPUpdater.exe")
                        ' This builds three quoted arguments: the downloaded installer path, the
                        ' path of TurningPoint.exe, and _Parameters. An unset _Parameters becomes
                        ' an empty quoted argument "".
                        m_oUpdaterProc.StartInfo.Arguments = """" & sLocalDir & "\" & _Filename & """ """ & m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TurningPoint.exe"" " & """" & _Parameters & """"
                        m_oUpdaterProc.Start()

                    End If

                End If
            End If


        Catch ex As Exception
            DisplayUpdateError()
        End Try
    End Sub

    Private Sub oWebClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles oWebClient.DownloadProgressChanged
        If (Not tmrTimeOut Is Nothing) Then

            ' Any progress resets the countdown to a full 10 seconds.
            tmrTimeOut.Change(10000, 10000)
        End If
        If (Not ofrmProgress Is Nothing) Then
            If (ofrmProgress.IsDisposed() = False) Then
                ' Bytes are divided by 1024 twice to give MB. For example, 5,242,880 of 10,485,760
                ' bytes shows "5.00/10.00 MB received".
                ofrmProgress.lblBytesDownloaded.Text = Format((e.BytesReceived / 1024 / 1024), "#0.00") & "/" & Format(e.TotalBytesToReceive / 1024 / 1024, "#0.00") & " MB received"
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' tmrTimeOut callback (a pool thread): no download progress for 10 seconds. The download is
    ''' cancelled as the user's cancel would be, the progress window closed on its own thread, and the
    ''' error shown.
    ''' </summary>
    Private Sub DownloadTimeout(ByVal state As Object)
        ' Whichever of this callback and the dialog's return sets bCancelled first decides the
        ' outcome, and the completion handler also checks it before launching anything.
        If bCancelled Then Exit Sub
        bCancelled = True
        Try
            If Not tmrTimeOut Is Nothing Then tmrTimeOut.Change(Timeout.Infinite, Timeout.Infinite)
            If Not oWebClient Is Nothing AndAlso oWebClient.IsBusy Then oWebClient.CancelAsync()
        Catch ex As Exception
        End Try
        Try
            If Not ofrmProgress Is Nothing AndAlso Not ofrmProgress.IsDisposed Then
                ' Invoke runs the close on the thread that owns the progress window and waits for
                ' it. This ends ShowDialog in btnUpdate_Click, which then releases the web client
                ' and closes this form.
                ofrmProgress.Invoke(New ThreadSafeClose(AddressOf ofrmProgress.ThreadSafeClose))
            End If
        Catch ex As Exception
        End Try
        Try
            ' BeginInvoke queues the message box on this form's thread without waiting, so the
            ' pool thread is not held while the modal box is open.
            Me.BeginInvoke(New ThreadSafeClose(AddressOf DisplayUpdateError))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The update could not be downloaded.</summary>
    Private Sub DisplayUpdateError()
        TPMessageBox(DISPLAYTEXT("UpdateServerError"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Sub

#Region "Release Notes"
    Private Sub lnkReleaseNotes_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkReleaseNotes.LinkClicked

        ' The path is handed to Process.Start, which opens it with whatever program the system
        ' associates with it.
        System.Diagnostics.Process.Start(ReleaseNotesPath)

    End Sub
#End Region
End Class
End Namespace
