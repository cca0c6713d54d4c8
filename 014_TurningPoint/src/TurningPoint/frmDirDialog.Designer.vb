Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDirDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtRealTimeBackup = New System.Windows.Forms.TextBox
        Me.lblRealTimeBackup = New System.Windows.Forms.Label
        Me.btnDirDialog = New System.Windows.Forms.Button
        Me.btnTurnOffRTB = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.TpOrangePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtRealTimeBackup
        '
        Me.txtRealTimeBackup.Location = New System.Drawing.Point(24, 38)
        Me.txtRealTimeBackup.Name = "txtRealTimeBackup"
        Me.txtRealTimeBackup.Size = New System.Drawing.Size(454, 21)
        Me.txtRealTimeBackup.TabIndex = 0
        '
        'lblRealTimeBackup
        '
        Me.lblRealTimeBackup.AutoSize = True
        Me.lblRealTimeBackup.Location = New System.Drawing.Point(24, 19)
        Me.lblRealTimeBackup.Name = "lblRealTimeBackup"
        Me.lblRealTimeBackup.Size = New System.Drawing.Size(116, 13)
        Me.lblRealTimeBackup.TabIndex = 1
        Me.lblRealTimeBackup.Text = "Real-Time Backup Path"
        '
        'btnDirDialog
        '
        Me.btnDirDialog.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDirDialog.Location = New System.Drawing.Point(483, 36)
        Me.btnDirDialog.Name = "btnDirDialog"
        Me.btnDirDialog.Size = New System.Drawing.Size(27, 24)
        Me.btnDirDialog.TabIndex = 2
        Me.btnDirDialog.Text = "..."
        Me.btnDirDialog.UseVisualStyleBackColor = True
        '
        'btnTurnOffRTB
        '
        Me.btnTurnOffRTB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTurnOffRTB.Location = New System.Drawing.Point(24, 85)
        Me.btnTurnOffRTB.Name = "btnTurnOffRTB"
        Me.btnTurnOffRTB.Size = New System.Drawing.Size(195, 24)
        Me.btnTurnOffRTB.TabIndex = 3
        Me.btnTurnOffRTB.Text = "Turn Real-Time Backup Off"
        Me.btnTurnOffRTB.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApply.Location = New System.Drawing.Point(356, 85)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(74, 24)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(436, 85)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Controls.Add(Me.btnCancel)
        Me.TpOrangePanel1.Controls.Add(Me.txtRealTimeBackup)
        Me.TpOrangePanel1.Controls.Add(Me.btnApply)
        Me.TpOrangePanel1.Controls.Add(Me.lblRealTimeBackup)
        Me.TpOrangePanel1.Controls.Add(Me.btnTurnOffRTB)
        Me.TpOrangePanel1.Controls.Add(Me.btnDirDialog)
        Me.TpOrangePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(532, 128)
        Me.TpOrangePanel1.TabIndex = 6
        '
        'frmDirDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(532, 128)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(538, 152)
        Me.MinimizeBox = False
        Me.Name = "frmDirDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TurningPoint"
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.TpOrangePanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtRealTimeBackup As System.Windows.Forms.TextBox
    Friend WithEvents lblRealTimeBackup As System.Windows.Forms.Label
    Friend WithEvents btnDirDialog As System.Windows.Forms.Button
    Friend WithEvents btnTurnOffRTB As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
End Class
End Namespace
