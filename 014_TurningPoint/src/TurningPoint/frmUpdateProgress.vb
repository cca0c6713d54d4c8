Namespace TurningPoint
Public Class frmUpdateProgress

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
    End Sub

    Private Sub SetFormText()
        Me.Text = "TurningPoint"
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel only closes the form; nothing else in this class records the cancel.
        Me.Close()
    End Sub

    Public Sub ThreadSafeClose()
        Me.Close()
    End Sub
End Class
End Namespace
