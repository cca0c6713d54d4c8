Option Explicit On

Public Class frmUpdateProgress

#Region "Constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
        ' Raises and focuses the window so the progress display shows above other windows.
        Me.BringToFront()
        Me.Select()

    End Sub
#End Region

#Region "Private Methods"
    Private Sub SetFormText()
        Me.Text = "DraleZa"
    End Sub
#End Region

End Class
