Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCountdownCircle
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCountdownCircle))
        Me.lblTime = New TurningPoint.TPLabel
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
        Me.lblTime.Location = New System.Drawing.Point(24, 37)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(120, 62)
        Me.lblTime.TabIndex = 4
        Me.lblTime.Text = "99"
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.btnSubtract.Image = My.Resources.Resources.CountdownSubtractWhite
        Me.btnSubtract.Location = New System.Drawing.Point(112, 85)
        Me.btnSubtract.Margin = New System.Windows.Forms.Padding(10, 9, 10, 9)
        Me.btnSubtract.Name = "btnSubtract"
        Me.btnSubtract.Selected = False
        Me.btnSubtract.ShowFocus = True
        Me.btnSubtract.Size = New System.Drawing.Size(20, 20)
        Me.btnSubtract.TabIndex = 7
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
        Me.btnStartStop.Image = My.Resources.Resources.CountdownPauseWhite
        Me.btnStartStop.Location = New System.Drawing.Point(43, 85)
        Me.btnStartStop.Name = "btnStartStop"
        Me.btnStartStop.Selected = False
        Me.btnStartStop.ShowFocus = True
        Me.btnStartStop.Size = New System.Drawing.Size(20, 20)
        Me.btnStartStop.TabIndex = 5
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
        Me.btnAdd.Image = My.Resources.Resources.CountdownAddWhite
        Me.btnAdd.Location = New System.Drawing.Point(74, 85)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Selected = False
        Me.btnAdd.ShowFocus = True
        Me.btnAdd.Size = New System.Drawing.Size(20, 20)
        Me.btnAdd.TabIndex = 6
        Me.btnAdd.Toggleable = False
        '
        'frmCountdownCircle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Magenta
        Me.ClientSize = New System.Drawing.Size(171, 125)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.btnSubtract)
        Me.Controls.Add(Me.btnStartStop)
        Me.Controls.Add(Me.btnAdd)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCountdownCircle"
        Me.ShowInTaskbar = False
        Me.Text = "frmCountdownCircle"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Magenta
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTime As TurningPoint.TPLabel
    Friend WithEvents btnSubtract As TurningPoint.TPButton
    Friend WithEvents btnStartStop As TurningPoint.TPButton
    Friend WithEvents btnAdd As TurningPoint.TPButton
End Class
End Namespace
