' Dialog that edits the presentation grid size. OK converts the two text boxes and rejects values
' outside 1 to 1680 wide or 1 to 1020 high. Only on success does it store the size in
' m_oSettings.PresentationSettings.GridSize and close.
Namespace TurningPoint
''' <summary>
''' Form that handles setting / displaying the grid size
''' </summary>
Public Class frmGridSize

    ''' <summary>
    ''' Checks to see if the grid size is valid
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim MySize As Drawing.Size
        Try
            ' Assigning Text to an Integer field converts it implicitly. Text that is not a number
            ' throws and reaches the Catch, which restores both boxes to the stored size, while an
            ' out-of-range number only shows the message and leaves the typed text.
            MySize.Width = Me.txtWidth.Text
            MySize.Height = Me.txtHeight.Text
            If MySize.Width <= 0 OrElse MySize.Height <= 0 OrElse MySize.Width > 1680 OrElse MySize.Height > 1020 Then
                TPMessageBox(DISPLAYTEXT("Settings-GridSizeInvalid"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            m_oSettings.PresentationSettings.GridSize = MySize
        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("Settings-GridSizeInvalid"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            txtWidth.Text = m_oSettings.PresentationSettings.GridSize.Width.ToString
            txtHeight.Text = m_oSettings.PresentationSettings.GridSize.Height.ToString
            Exit Sub
        End Try
        Me.Close()
    End Sub

    Public Sub New()
        InitializeComponent()

        RTLAlignForm(Me)

        SetFormText()
    End Sub

    Private Sub SetFormText()
        Me.Text = "TurningPoint - " & DISPLAYTEXT("GridSize")
        Me.btnOK.Text = DISPLAYTEXT("OK")
        Me.btnCancel.Text = DISPLAYTEXT("Cancel")
        Me.Label1.Text = DISPLAYTEXT("Width")
        Me.Label2.Text = DISPLAYTEXT("Height")

    End Sub

End Class
End Namespace
