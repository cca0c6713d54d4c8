Public Class frmDetectPPT

    Private WithEvents oPPTDetectTimer As New System.Windows.Forms.Timer

#Region "Form Constructor"
    Public Sub New()
        InitializeComponent()
        Me.SetFormText()

        'If the user exits the form but selects yes when prompted, 
        'set the return value to DialogResult.Cancel
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.oPPTDetectTimer.Start()

        'Make sure this dialog stays in front of the other forms
        Me.BringToFront()
        Me.Select()
    End Sub
#End Region

#Region "btnCancel_Click"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
#End Region

#Region "frmDetectPowerPoint_FormClosing"
    Private Sub frmDetectPPT_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim confirmMessageBox As frmConfirm

        ' Only a user-initiated close still carries Cancel here. The timer sets OK before closing,
        ' so that path skips the confirmation.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then

            'Show the confirmation message
            confirmMessageBox = New frmConfirm()
            Me.oPPTDetectTimer.Stop()
            confirmMessageBox.ShowDialog()

            If confirmMessageBox.DialogResult = Windows.Forms.DialogResult.Yes Then

                'If the user wishes to quit, return DialogResult.Cancel as the result
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Else

                'If the user wishes to continue, cancel the close and return to waiting
                e.Cancel = True
                Me.oPPTDetectTimer.Start()

            End If

            confirmMessageBox.Dispose()

        End If

    End Sub
#End Region

#Region "Setup"
    Private Sub SetFormText()

    End Sub
#End Region

#Region "oPPTDetectTimer_Tick"

    Private Sub oPPTDetectTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oPPTDetectTimer.Tick

        'Stop the timer
        Me.oPPTDetectTimer.Stop()

        If Not PPTRunning() Then
            ' Set before Close so FormClosing skips the confirmation and the caller sees OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' Restarted only while PowerPoint is still running, so the timer stays stopped after
            ' the form closes.
            Me.oPPTDetectTimer.Start()
        End If
        
    End Sub
#End Region
End Class
