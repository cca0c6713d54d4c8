Namespace TurningPoint
Public Class frmWhatIsThis

    Public Sub ShowMessage(ByVal sText As String)
        Me.lblMessage.Text = sText
        ' The label autosizes to its new text, so the extra 20 pixels leave room for the 20-pixel
        ' close button.
        Me.Width = lblMessage.Width + 20
        Me.Height = lblMessage.Height
        If Me.Height < 20 Then
            Me.Height = 20
        End If

        Me.btnExit.Left = Me.Width - 20
        Me.btnExit.Top = 0
        Me.ShowDialog()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)
    End Sub
End Class
End Namespace
