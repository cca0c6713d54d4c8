' Lets the user set a real-time backup path in txtRealTimeBackup, either from a folder browser or
' from a fixed choice. Apply and btnTurnOffRTB close the form with DialogResult OK, leaving the
' chosen path in the text box.
Namespace TurningPoint
Public Class frmDirDialog

    Private Sub btnDirDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirDialog.Click
        Dim objFolderDialog As New FolderBrowserDialog()
        ' The browser opens at the desktop folder, and picking a folder there fills the text box.
        objFolderDialog.RootFolder = Environment.SpecialFolder.DesktopDirectory
        If objFolderDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtRealTimeBackup.Text = objFolderDialog.SelectedPath
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        RTLAlignForm(Me)
        'Added any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnTurnOffRTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTurnOffRTB.Click
        ' The button's action depends on its caption. With the default-path caption it fills the
        ' My Documents path; with any other caption it fills the DISPLAYTEXT "None" value.
        If btnTurnOffRTB.Text = DISPLAYTEXT("frmDirDialog-DefaultPath") Then
            txtRealTimeBackup.Text = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Else
            txtRealTimeBackup.Text = DISPLAYTEXT("None")
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    End Sub
End Class
End Namespace
