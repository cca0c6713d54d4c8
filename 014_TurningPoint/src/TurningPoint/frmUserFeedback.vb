' Composes and sends mail over SMTP in one of two modes, picked by the constructor argument. In
' feedback mode the recipient is fixed and nothing is attached. In session mode the user types the
' recipient and attaches session files. The constructor reads the SMTP server from the shared
' response-device settings, then SetFormText and the Load handler set captions and choose which
' controls show for the mode. Attachments build up on one MailMessage kept across sends, and
' ReleaseAttachments frees them after a session send, on Clear and on closing. A server changed
' from the Tools menu is saved to settings only when the form closes.
Namespace TurningPoint
Public Class frmUserFeedback

    ''' <summary>
    ''' Set once in New and never changed; almost every handler branches on it to tell session mode
    ''' from feedback mode.
    ''' </summary>
    Private m_bSendSession As Boolean
    ''' <summary>
    ''' Set when the user accepts a new server name, so FormClosing knows the settings must be
    ''' persisted.
    ''' </summary>
    Private m_bChangedSMTP As Boolean
    ''' <summary>
    ''' In feedback mode this one message lives as long as the form; in session mode it is replaced
    ''' after each successful send. Files added by mnuAttachSessions stay on it until released.
    ''' </summary>
    Private m_oMail As New System.Net.Mail.MailMessage
    Private oForm As frmMain


    ''' <summary>
    ''' Called from New after InitializeComponent, so the controls already exist; captions shared by
    ''' both modes are set after the mode branch.
    ''' </summary>
    Private Sub SetFormText()
        If m_bSendSession Then
            Me.Text = DISPLAYTEXT("TP-Reps") & " - " & DISPLAYTEXT("USERFEEDBACK - SendSessionTitle")
            Label1.Text = DISPLAYTEXT("USERFEEDBACK - Validity")
            lblFiles.Text = DISPLAYTEXT("USERFEEDBACK - Sessions")
            mnuAttachSessions.Text = DISPLAYTEXT("USERFEEDBACK - mnuAttach")
            mnuClear.Text = DISPLAYTEXT("USERFEEDBACK - mnuClear")
        Else
            Me.Text = DISPLAYTEXT("USERFEEDBACK - FormTitle")
            Label1.Text = DISPLAYTEXT("USERFEEDBACK - Feedback Info")
        End If

        Label5.Text = DISPLAYTEXT("USERFEEDBACK - To")
        btnClose.Text = DISPLAYTEXT("Delete-Close")
        btnSend.Text = DISPLAYTEXT("Feedback-Send")
        CloseToolStripMenuItem.Text = DISPLAYTEXT("Delete-Close")
        ChangeSMTPSeverToolStripMenuItem.Text = DISPLAYTEXT("USERFEEDBACK - Change SMTP")
        Label2.Text = DISPLAYTEXT("USERFEEDBACK - From")
        Label3.Text = DISPLAYTEXT("USERFEEDBACK - Subject")
        Label4.Text = DISPLAYTEXT("USERFEEDBACK - Body")
        FileToolStripMenuItem.Text = DISPLAYTEXT("USERFEEDBACK - File")
        ToolsToolStripMenuItem.Text = DISPLAYTEXT("TBar-Tools")

    End Sub

    ''' <summary>
    ''' Checks run in order: server name, required fields, attachments in session mode, then
    ''' addresses. Any failure shows a message and returns with the typed text left in place.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click


        Dim i As Integer = 0


        ' With no server configured nothing can be sent, so the user has to set one from the Tools
        ' menu first.
        If m_sUserFeedbackSMTP = "" Then

            TPMessageBox(DISPLAYTEXT("USERFEEDBACK - SMTP error1") & vbCrLf & DISPLAYTEXT("USERFEEDBACK - SMTP error2"), "TurningPoint", _
                MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Exit Sub

        End If

        If Trim(txtTo.Text) = "" Then
            i = 0
        End If

        If Trim(txtFrom.Text) = "" Then
            i = 1
        End If

        If Trim(txtSubject.Text) = "" Then
            i = 2
        End If

        If Trim(txtBody.Text) = "" Then
            i = 3
        End If

        If i > 0 Then
            TPMessageBox(DISPLAYTEXT("USERFEEDBACK - Fill All Info"), "TurningPoint", _
                MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Select Case (i)
                Case 0
                    txtTo.Focus()
                Case 1
                    txtFrom.Focus()
                Case 2
                    txtSubject.Focus()
                Case 3
                    txtBody.Focus()
            End Select


            Exit Sub
        End If


        ' A session send with nothing attached is refused before any address is parsed.
        If (m_bSendSession And m_oMail.Attachments.Count = 0) Then
            TPMessageBox(DISPLAYTEXT("USERFEEDBACK - NoAttachments"), DISPLAYTEXT("TP-Reps"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If


        Dim oSMTP As System.Net.Mail.SmtpClient


        ' Only session mode uses the typed recipient. To is cleared first because the same message
        ' object may still hold the address from an earlier attempt that failed.
        If m_bSendSession Then
            Try
                m_oMail.To.Clear()
                m_oMail.To.Add(txtTo.Text)
            Catch ex As Exception
                TPMessageBox(DISPLAYTEXT("USERFEEDBACK - Valid Email To"), "TurningPoint", _
                MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try
        Else
            m_oMail.To.Clear()
            m_oMail.To.Add("feedback@vendor.example")
        End If

        ' MailAddress throws on a malformed string, and that is caught here so a bad sender
        ' address stops the send.
        Try
            m_oMail.From = New System.Net.Mail.MailAddress(txtFrom.Text)
        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("USERFEEDBACK - Valid Email"), "TurningPoint", _
                       MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try


        m_oMail.Subject = txtSubject.Text
        m_oMail.Body = txtBody.Text

        ' A new client is built for each send from the current server name, so a change made from
        ' the Tools menu takes effect on the next click.
        oSMTP = New System.Net.Mail.SmtpClient(m_sUserFeedbackSMTP)

        ' The server is reached with the current Windows user's credentials (the credentials
        ' UseDefaultCredentials = True sends, which Mono refuses with NotImplementedException).
        oSMTP.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials

        Try

            ' If sending throws, the message and its attachments are kept, so the user can retry
            ' without attaching the files again.
            oSMTP.Send(m_oMail)

            If m_bSendSession Then
                TPMessageBox(DISPLAYTEXT("USERFEEDBACK - Sent"), "TurningPoint", _
               MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Else
                TPMessageBox(DISPLAYTEXT("USERFEEDBACK - Feedback Sent"), "TurningPoint", _
                MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("USERFEEDBACK - FailedSend"), "TurningPoint", _
               MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            oSMTP.Dispose()
            oSMTP = Nothing
            Exit Sub
        End Try


        ' Feedback mode closes after one successful send, while session mode resets the form for
        ' another recipient.
        If m_bSendSession Then
            ' A new message drops the sent attachments, and txtFiles is cleared with it so the
            ' list and the message stay in step. Its attachments are disposed one by one, since
            ' Mono's MailMessage.Dispose leaves their file streams open.
            ReleaseAttachments()
            m_oMail.Dispose()
            m_oMail = New System.Net.Mail.MailMessage()
            txtTo.Clear()
            txtFrom.Clear()
            txtBody.Clear()
            txtSubject.Clear()
            txtFiles.Clear()
            txtTo.Focus()
        Else
            Me.Close()
        End If

        oSMTP.Dispose()
        oSMTP = Nothing

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The current server is shown in the menu caption each time the menu opens, since it may have
    ''' come from stored settings rather than from this form.
    ''' </summary>
    Private Sub ToolsToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.DropDownOpening
        If m_sUserFeedbackSMTP <> "" Then
            ChangeSMTPSeverToolStripMenuItem.Text = DISPLAYTEXT("USERFEEDBACK - Change SMTP") & " (" & m_sUserFeedbackSMTP & ")"
        Else
            ChangeSMTPSeverToolStripMenuItem.Text = DISPLAYTEXT("USERFEEDBACK - Change SMTP")
        End If

    End Sub

    Private Sub ChangeSMTPSeverToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSMTPSeverToolStripMenuItem.Click

        Dim sChange As String = ""

        ' The input box starts with the current server. Trimming makes an all-space entry count as
        ' empty, which keeps the old server.
        sChange = Trim(TPInputBox.ShowForm(DISPLAYTEXT("USERFEEDBACK - SMTPServer"), DISPLAYTEXT("USERFEEDBACK - Enter SMTP"), m_sUserFeedbackSMTP, False))

        If sChange <> "" Then
            m_bChangedSMTP = True
            m_sUserFeedbackSMTP = sChange
            ' The in-memory settings change at once, but they are written out only in FormClosing,
            ' through m_bChangedSMTP.
            m_oResponseDevices.m_oRDSettings.SMTPClient = sChange
            ChangeSMTPSeverToolStripMenuItem.Text = DISPLAYTEXT("USERFEEDBACK - Change SMTP") & " (" & m_sUserFeedbackSMTP & ")"
        End If

    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The server name is copied from the shared settings here, so the Tools menu and btnSend start
    ''' from the stored value.
    ''' </summary>
    Public Sub New(Optional ByVal SendSession As Boolean = False)
        m_bSendSession = SendSession
        m_sUserFeedbackSMTP = m_oResponseDevices.m_oRDSettings.SMTPClient
        ' This call is required by the designer.
        InitializeComponent()
        Language.RTLAlignForm(Me)

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
    End Sub


    Private Sub btnSelectSession_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim TheDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog


        TheDialog.Multiselect = True

        TheDialog.ShowDialog()

        System.Diagnostics.Debugger.Break()
    End Sub

    ''' <summary>
    ''' Settings are saved at most once per form, and only if the server changed. The attachments
    ''' are then released so their files are not held after the form goes.
    ''' </summary>
    Private Sub frmUserFeedback_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        If m_bChangedSMTP Then
            m_oResponseDevices.UpdateRDSettings()
        End If

        ReleaseAttachments()
        txtFiles.Clear()

    End Sub

    ''' <summary>
    ''' Session mode shows the file list and the attach and clear items and lets the user edit To.
    ''' Feedback mode locks To to the fixed recipient and gives the body the spare height: 165
    ''' instead of 94.
    ''' </summary>
    Private Sub frmUserFeedback_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'check if file sharing
        If m_bSendSession Then

            lblFiles.Visible = True
            txtFiles.Visible = True
            mnuAttachSessions.Visible = True
            mnuClear.Visible = True
            txtTo.Enabled = True
            txtTo.Focus()
            ToolStripSeparator1.Visible = True
            txtBody.Height = 94

        Else

            lblFiles.Visible = False
            txtFiles.Visible = False
            mnuAttachSessions.Visible = False
            mnuClear.Visible = False
            ToolStripSeparator1.Visible = False
            txtTo.Text = "feedback@vendor.example"
            txtTo.Enabled = False
            txtBody.Height = 165
            txtFiles.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' The attachments and the list text are dropped together so the two keep matching.
    ''' </summary>
    Private Sub mnuClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClear.Click
        ReleaseAttachments()
        txtFiles.Clear()
    End Sub

    ''' <summary>
    ''' ReleaseAttachments is shared by Clear, a successful session send and FormClosing, so every
    ''' path that empties the list also lets go of the attached files.
    ''' </summary>
    Private Sub ReleaseAttachments()
        For Each oAttach As System.Net.Mail.Attachment In m_oMail.Attachments
            oAttach.Dispose()
        Next
        m_oMail.Attachments.Clear()
    End Sub

    ''' <summary>
    ''' New picks are added to the existing attachments and list, so repeated picks add up, and
    ''' choosing the same file twice attaches it twice. Cancelling leaves FileNames empty, and
    ''' nothing changes.
    ''' </summary>
    Private Sub mnuAttachSessions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAttachSessions.Click

        Dim TheDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        TheDialog.Multiselect = True
        TheDialog.InitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Sessions)
        TheDialog.Filter = DISPLAYTEXT("USERFEEDBACK - TPSessions") & "(*.tpz)|*.tpz"
        TheDialog.FilterIndex = 0
        TheDialog.ShowDialog()
        Dim i As Integer
        Dim sTmp As String

        If TheDialog.FileNames.Length > 0 Then

            For i = 0 To TheDialog.FileNames.Length - 1
                sTmp = TheDialog.FileNames(i)
                Dim oAttach As New System.Net.Mail.Attachment(TheDialog.FileNames(i))
                m_oMail.Attachments.Add(oAttach)
                sTmp = IO.Path.GetFileName(sTmp)
                ' The list shows only the file name without its extension, followed by a
                ' separator: "C:\Sessions\Quiz1.tpz" becomes "Quiz1; ".
                sTmp = sTmp.Remove(sTmp.LastIndexOf(".")) & "; "
                txtFiles.Text &= sTmp

            Next

        End If

    End Sub
End Class
End Namespace
