Namespace TurningPoint
Public Class frmFeedback
    Dim messCount As Integer = 0

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Translate to Right to left if necessary
        RTLAlignForm(Me)
        'Set Language Strings
        SetFormText()

    End Sub

#Region "Language ,Version String, and other form support Functions"

    Private Sub SetFormText()
        btnClearAll.Text = DISPLAYTEXT("Feedback-ClearAll")
        btnDone.Text = DISPLAYTEXT("Done")
        rdSpec.Text = DISPLAYTEXT("Feedback-DevNum")
        rdAll.Text = DISPLAYTEXT("Feedback-All")
        btnSend.Text = DISPLAYTEXT("Feedback-Send")
        lblSelect.Text = DISPLAYTEXT("Feedback-SendMsgTo")

        MenuItem1.Text = DISPLAYTEXT("Feedback-View")
        MenuItem2.Text = DISPLAYTEXT("Feedback-AlwaysOnTop")

        Me.Text = "TurningPoint - " & DISPLAYTEXT("Feedback-Feedback")
    End Sub

    Public Sub ClearFeedback()
        Try
            'clear list items
            Me.txtMain.Clear()
            ' Must go back to zero together with the shared list, or later updates would skip or
            ' repeat entries. If ClearFeedbackList throws, the count is already zero and old
            ' entries are shown again.
            Me.messCount = 0
            m_oResponseDevices.ClearFeedbackList()
            m_oShowbar.UserFeedback = 0

        Catch ex As Exception
            'do nothing if error
        End Try
    End Sub


#End Region

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        'Clear feedback textbox
        ClearFeedback()

    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' Close This Dialog
        Me.Hide()
    End Sub

    ' This Delegate is used for InvokeRequired Invocation
    Public Delegate Sub Del()

    'This Function will update the Feedback window when its called from ShowBar
    Public Sub updateFeedback()
        ' Appends only entries added to FeedbackList since the last call; messCount is the number
        ' already shown.
        Try
            Dim i As Integer = 0
            Dim sFields As String()
            Dim message As String, messagewithtime As String
            For i = messCount To m_oResponseDevices.FeedbackList.Count - 1

                ' Off the UI thread, re-post the whole call to the UI thread and stop here. This
                ' is only reached when at least one new entry exists.
                If InvokeRequired = True Then
                    BeginInvoke(New Del(AddressOf updateFeedback))
                    Exit Sub
                End If

                ' A blank line separates entries, but none goes before the first entry of an empty
                ' box.
                If i <> 0 Or txtMain.Text <> "" Then
                    txtMain.Text = txtMain.Text & vbCrLf & vbCrLf
                End If
                messagewithtime = m_oResponseDevices.FeedbackList.Item(i)
                ' Counted as shown once read, so a later update neither repeats nor retries it.
                messCount = i + 1
                ' Header fields lie between index 1 and "_]", split on spaces. For "[A B C D_] hi"
                ' IndexOf gives 8, the header is "A B C D" and the message is "hi". A missing "_]"
                ' or fewer than two fields throws, and the catch drops the rest of this update.
                sFields = messagewithtime.Substring(1, messagewithtime.IndexOf("_]") - 1).Split(" ")

                ' Skips "_]" and the one character after it.
                message = messagewithtime.Substring(messagewithtime.IndexOf("_]") + 3)

                If Not m_bRightToLeft Then
                    ' Four or more fields: field 1 is the device and fields 2 and 3 the time.
                    ' Otherwise field 0 is the device and field 1 the time.
                    If UBound(sFields) > 2 Then
                        txtMain.Text = txtMain.Text & DISPLAYTEXT("FieldDevID") & " " & sFields(1) & " " & DISPLAYTEXT("Feedback-Says") & " (" & sFields(2) & " " & sFields(3) & "): " & message
                    Else
                        txtMain.Text = txtMain.Text & DISPLAYTEXT("FieldDevID") & " " & sFields(0) & " " & " (" & sFields(1) & ") " & DISPLAYTEXT("Feedback-Says") & ": " & message
                    End If
                Else
                    If UBound(sFields) > 2 Then
                        txtMain.Text = txtMain.Text & DISPLAYTEXT("FieldDevID") & " " & sFields(1) & " " & DISPLAYTEXT("Feedback-Says") & " " & sFields(2) & " " & sFields(3) & ": " & message
                    Else 'just to be safe, if nothing just add something
                        txtMain.Text = txtMain.Text & DISPLAYTEXT("FieldDevID") & " " & sFields(0) & " " & " " & sFields(1) & " " & DISPLAYTEXT("Feedback-Says") & ": " & message
                    End If

                End If
            Next

        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub rdSpec_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdSpec.CheckedChanged
        'Enable or disable the device criteria
        If rdSpec.Checked Then
            txtPadID.Enabled = True
        Else
            txtPadID.Enabled = False
        End If
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        'if text is entered at least
        If rdSpec.Checked Then
            'if a specifc device is needed, check that we have a padid entered
            If Me.txtPadID.Text.Length = 0 Then
                TPMessageBox(DISPLAYTEXT("Feedback-MsgValidDevNum"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

        'Send message if the text is not empty
        If txtSend.Text <> "" Then

            'Send the message, based on criteria
            If rdAll.Checked Then
                ' Moving send message call to Response Device Class
                m_oResponseDevices.SendTextMessage(txtSend.Text, "")
            Else
                ' Moving send message call to Response Device Class
                m_oResponseDevices.SendTextMessage(txtSend.Text, LTrimZeros(txtPadID.Text))
            End If

            ' Sent messages are only displayed, never added to FeedbackList, so messCount is
            ' unaffected.
            If txtMain.Text <> "" Then
                txtMain.Text = txtMain.Text & vbCrLf & vbCrLf
            End If

            'Add to the display
            If Not m_bRightToLeft Then
                If rdSpec.Checked Then
                    txtMain.Text = txtMain.Text & DISPLAYTEXT("Feedback-YouSaidDevNum") & " " & txtPadID.Text & " (" & System.DateTime.Now.ToShortTimeString() & "): " & txtSend.Text
                Else
                    txtMain.Text = txtMain.Text & DISPLAYTEXT("Feedback-YouSaidAll") & " (" & System.DateTime.Now.ToShortTimeString() & "): " & txtSend.Text
                End If
            Else
                If rdSpec.Checked Then
                    txtMain.Text = txtMain.Text & DISPLAYTEXT("Feedback-YouSaidDevNum") & " " & txtPadID.Text & " " & System.DateTime.Now.ToShortTimeString() & ": " & txtSend.Text
                Else
                    txtMain.Text = txtMain.Text & DISPLAYTEXT("Feedback-YouSaidAll") & " " & System.DateTime.Now.ToShortTimeString() & ": " & txtSend.Text
                End If
            End If
            'after sending, clear the text
            txtSend.Clear()
        Else 'if text is nothing, then show a message
            TPMessageBox(DISPLAYTEXT("Feedback-MustEntMsg"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        'Set this dialog on top
        If Me.TopMost = True Then
            Me.TopMost = False
            ' The menu check mark mirrors TopMost.
            Me.MenuItem2.Checked = False
        Else
            Me.TopMost = True
            Me.MenuItem2.Checked = True
        End If
    End Sub

    Private Sub frmFeedback_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Just hide the form, don't really close it.
        e.Cancel = True
        Me.Hide()
    End Sub
    Private Sub FormTextBoxes_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles txtMain.LinkClicked, txtSend.LinkClicked
        Try
            Dim target As Uri = Nothing
            Dim linkText As String = e.LinkText
            If Not Uri.TryCreate(linkText, UriKind.Absolute, target) AndAlso linkText.StartsWith("www.", StringComparison.OrdinalIgnoreCase) Then
                Uri.TryCreate(Uri.UriSchemeHttp & Uri.SchemeDelimiter & linkText, UriKind.Absolute, target)
            End If
            ' Only web and mail links are opened; any other scheme gets the error message.
            If target IsNot Nothing AndAlso (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps OrElse target.Scheme = Uri.UriSchemeMailto) Then
                System.Diagnostics.Process.Start(target.AbsoluteUri)
            Else
                TPMessageBox(DISPLAYTEXT("Feedback-OpenLinkErr"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("Feedback-OpenLinkErr"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub txtSend_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSend.TextChanged

    End Sub

End Class
End Namespace
