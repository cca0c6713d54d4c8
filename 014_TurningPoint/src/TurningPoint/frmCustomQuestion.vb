Namespace TurningPoint
''' <summary>
''' Asks for a new question's title and body during the show: a custom question slide, or with
''' PriorityRanking a priority-ranking slide whose answer count is picked in cboResps. Title and
''' Body stay empty when the dialog is cancelled.
''' </summary>
Public Class frmCustomQuestion
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTitle As New Label
    Friend WithEvents txtTitle As New TextBox
    Friend WithEvents lblBody As New Label
    Friend WithEvents txtBody As New TextBox
    Friend WithEvents chkAnonymous As New CheckBox
    Friend WithEvents lblResps As New Label
    Friend WithEvents cboResps As New ComboBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Private m_sTitle As String = ""
    Private m_sBody As String = ""

    Public ReadOnly Property Title() As String
        Get
            Return m_sTitle
        End Get
    End Property

    Public ReadOnly Property Body() As String
        Get
            Return m_sBody
        End Get
    End Property

    Public Sub New(ByVal PriorityRanking As Boolean)
        If PriorityRanking Then
            Me.Text = "TurningPoint - " & DISPLAYTEXT("TBar-PriorityRank")
        Else
            Me.Text = "TurningPoint - " & DISPLAYTEXT("TBar-Custom")
        End If
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.TopMost = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(400, 250)
        lblTitle.SetBounds(12, 12, 376, 18)
        lblTitle.Text = DISPLAYTEXT("Title")
        txtTitle.SetBounds(12, 32, 376, 22)
        lblBody.SetBounds(12, 62, 376, 18)
        lblBody.Text = DISPLAYTEXT("Slicing-Question")
        txtBody.SetBounds(12, 82, 376, 90)
        txtBody.Multiline = True
        chkAnonymous.SetBounds(12, 180, 250, 22)
        chkAnonymous.Text = DISPLAYTEXT("Settings-Anonymous")
        lblResps.SetBounds(12, 182, 150, 20)
        lblResps.Text = DISPLAYTEXT("NumResponses")
        lblResps.Visible = False
        cboResps.SetBounds(170, 180, 60, 22)
        cboResps.DropDownStyle = ComboBoxStyle.DropDownList
        For i As Integer = 2 To 10
            cboResps.Items.Add(i.ToString)
        Next
        cboResps.SelectedIndex = 0
        cboResps.Visible = False
        btnOK.SetBounds(212, 214, 84, 26)
        btnCancel.SetBounds(304, 214, 84, 26)
        btnOK.Text = DISPLAYTEXT("OK")
        btnCancel.Text = DISPLAYTEXT("Cancel")
        btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblTitle, txtTitle, lblBody, txtBody, chkAnonymous, lblResps, cboResps, btnOK, btnCancel})
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        m_sTitle = txtTitle.Text.Trim
        m_sBody = txtBody.Text.Trim
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
End Namespace
