''' <summary>
''' Explains the hardware dongle (opened from the wizard's What is a dongle? link).
''' </summary>
Friend Class frmDongle
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents btnDone As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        RTLAlignForm(Me)
        SetFormText()
    End Sub

    Private Sub InitializeComponent()
        Me.lblText = New System.Windows.Forms.Label
        Me.btnDone = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblText.Location = New System.Drawing.Point(12, 12)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(396, 200)
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDone.Location = New System.Drawing.Point(333, 222)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.AcceptButton = Me.btnDone
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(420, 257)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.btnDone)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDongle"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

    Private Sub SetFormText()
        Me.Text = CStr(DISPLAYTEXT.Item("Activate-HardwareDongle"))
        lblText.Text = DISPLAYTEXT.Item("Dongle-Whatis") & ControlChars.NewLine & ControlChars.NewLine & DISPLAYTEXT.Item("Dongle-Define")
        btnDone.Text = CStr(DISPLAYTEXT.Item("Done"))
    End Sub
End Class
