Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCountdown
    Inherits TurningPoint.TPForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCountdown))
        Me.lblTime = New TurningPoint.TPLabel
        Me.pnlSeparate = New System.Windows.Forms.Panel
        Me.btnSubtract = New TurningPoint.TPButton
        Me.btnStartStop = New TurningPoint.TPButton
        Me.btnAdd = New TurningPoint.TPButton
        Me.SuspendLayout()
        '
        'lblTime
        '
        Me.lblTime.BackColor = System.Drawing.Color.Transparent
        Me.lblTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 44.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTime.ForeColor = System.Drawing.Color.White
        Me.lblTime.Location = New System.Drawing.Point(1, 2)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(120, 95)
        Me.lblTime.TabIndex = 0
        Me.lblTime.Text = "99"
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlSeparate
        '
        Me.pnlSeparate.BackColor = System.Drawing.Color.White
        Me.pnlSeparate.Location = New System.Drawing.Point(121, 10)
        Me.pnlSeparate.Name = "pnlSeparate"
        Me.pnlSeparate.Size = New System.Drawing.Size(3, 80)
        Me.pnlSeparate.TabIndex = 4
        '
        'btnSubtract
        '
        Me.btnSubtract.AutoAdjustImageColor = True
        Me.btnSubtract.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSubtract.ButtonText = ""
        Me.btnSubtract.DefaultImageColor = TurningPoint.DefaultImageColor.Black
        Me.btnSubtract.DropDownContextMenuStrip = Nothing
        Me.btnSubtract.Font = New System.Drawing.Font("Microsoft Sans Serif", 25.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSubtract.ForeColor = System.Drawing.Color.White
        Me.btnSubtract.Image = My.Resources.CountdownSubtractWhite
        Me.btnSubtract.Location = New System.Drawing.Point(130, 68)
        Me.btnSubtract.Margin = New System.Windows.Forms.Padding(10, 9, 10, 9)
        Me.btnSubtract.Name = "btnSubtract"
        Me.btnSubtract.Selected = False
        Me.btnSubtract.ShowFocus = True
        Me.btnSubtract.Size = New System.Drawing.Size(20, 20)
        Me.btnSubtract.TabIndex = 3
        Me.btnSubtract.Toggleable = False
        '
        'btnStartStop
        '
        Me.btnStartStop.AutoAdjustImageColor = True
        Me.btnStartStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnStartStop.ButtonText = ""
        Me.btnStartStop.DefaultImageColor = TurningPoint.DefaultImageColor.Black
        Me.btnStartStop.DropDownContextMenuStrip = Nothing
        Me.btnStartStop.ForeColor = System.Drawing.Color.White
        Me.btnStartStop.Image = My.Resources.CountdownPauseWhite
        Me.btnStartStop.Location = New System.Drawing.Point(130, 10)
        Me.btnStartStop.Name = "btnStartStop"
        Me.btnStartStop.Selected = False
        Me.btnStartStop.ShowFocus = True
        Me.btnStartStop.Size = New System.Drawing.Size(20, 20)
        Me.btnStartStop.TabIndex = 1
        Me.btnStartStop.Toggleable = False
        '
        'btnAdd
        '
        Me.btnAdd.AutoAdjustImageColor = True
        Me.btnAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAdd.ButtonText = ""
        Me.btnAdd.DefaultImageColor = TurningPoint.DefaultImageColor.Black
        Me.btnAdd.DropDownContextMenuStrip = Nothing
        Me.btnAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 25.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.ForeColor = System.Drawing.Color.White
        Me.btnAdd.Image = My.Resources.CountdownAddWhite
        Me.btnAdd.Location = New System.Drawing.Point(130, 40)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Selected = False
        Me.btnAdd.ShowFocus = True
        Me.btnAdd.Size = New System.Drawing.Size(20, 20)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Toggleable = False
        '
        'frmCountdown
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(18, Byte), Integer), CType(CType(18, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(159, 96)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.btnSubtract)
        Me.Controls.Add(Me.btnStartStop)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.pnlSeparate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCountdown"
        Me.ShowInTaskbar = False
        Me.Text = "Countdown Timer"
        Me.TopMost = True
        Me.UseTPStyle = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTime As TurningPoint.TPLabel
    Friend WithEvents btnStartStop As TurningPoint.TPButton
    Friend WithEvents btnAdd As TurningPoint.TPButton
    Friend WithEvents btnSubtract As TurningPoint.TPButton
    Friend WithEvents pnlSeparate As System.Windows.Forms.Panel
End Class
End Namespace
