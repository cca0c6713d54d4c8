''' <summary>
''' Yes/No confirmation dialog in which each button stores its answer in DialogResult and then
''' closes the form, so the caller reads the choice from DialogResult once ShowDialog returns; the
''' constructor presets it to Yes.
''' </summary>
Public Class frmConfirm

#Region "Form Constructor"
    Public Sub New()
        InitializeComponent()
        Me.DialogResult = DialogResult.Yes

    End Sub

#End Region

#Region "btnYes_Click"
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
#End Region

#Region "btnNo_Click"
    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub
#End Region

End Class
