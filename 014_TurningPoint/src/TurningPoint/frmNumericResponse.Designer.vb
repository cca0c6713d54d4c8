Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNumericResponse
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
        Me.lblCorrectAnswer = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblMax = New System.Windows.Forms.Label
        Me.lblMin = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.txtMin = New System.Windows.Forms.TextBox
        Me.chkSetRange = New System.Windows.Forms.CheckBox
        Me.txtCorrectAnswer = New System.Windows.Forms.TextBox
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        Me.TpOrangePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCorrectAnswer
        '
        Me.lblCorrectAnswer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCorrectAnswer.Location = New System.Drawing.Point(27, 17)
        Me.lblCorrectAnswer.Name = "lblCorrectAnswer"
        Me.lblCorrectAnswer.Size = New System.Drawing.Size(293, 13)
        Me.lblCorrectAnswer.TabIndex = 3
        Me.lblCorrectAnswer.Text = "Correct Answer"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(233, 184)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 26)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseCompatibleTextRendering = True
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(143, 184)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 26)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseCompatibleTextRendering = True
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.lblMax)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.txtMax)
        Me.Panel1.Controls.Add(Me.txtMin)
        Me.Panel1.Controls.Add(Me.chkSetRange)
        Me.Panel1.Controls.Add(Me.txtCorrectAnswer)
        Me.Panel1.Controls.Add(Me.lblCorrectAnswer)
        Me.Panel1.Controls.Add(Me.TpOrangePanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(345, 229)
        Me.Panel1.TabIndex = 7
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(27, 137)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(293, 13)
        Me.lblMax.TabIndex = 14
        Me.lblMax.Text = "Maximum"
        '
        'lblMin
        '
        Me.lblMin.Location = New System.Drawing.Point(24, 93)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(296, 13)
        Me.lblMin.TabIndex = 13
        Me.lblMin.Text = "Minimum"
        '
        'txtMax
        '
        Me.txtMax.Enabled = False
        Me.txtMax.Location = New System.Drawing.Point(27, 156)
        Me.txtMax.MaxLength = 14
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(293, 21)
        Me.txtMax.TabIndex = 12
        '
        'txtMin
        '
        Me.txtMin.Enabled = False
        Me.txtMin.Location = New System.Drawing.Point(27, 109)
        Me.txtMin.MaxLength = 14
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(293, 21)
        Me.txtMin.TabIndex = 11
        '
        'chkSetRange
        '
        Me.chkSetRange.Location = New System.Drawing.Point(27, 67)
        Me.chkSetRange.Name = "chkSetRange"
        Me.chkSetRange.Size = New System.Drawing.Size(293, 17)
        Me.chkSetRange.TabIndex = 10
        Me.chkSetRange.Text = "Set Range"
        Me.chkSetRange.UseVisualStyleBackColor = True
        '
        'txtCorrectAnswer
        '
        Me.txtCorrectAnswer.Location = New System.Drawing.Point(27, 38)
        Me.txtCorrectAnswer.MaxLength = 14
        Me.txtCorrectAnswer.Name = "txtCorrectAnswer"
        Me.txtCorrectAnswer.Size = New System.Drawing.Size(293, 21)
        Me.txtCorrectAnswer.TabIndex = 4
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Controls.Add(Me.lblMin)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(345, 229)
        Me.TpOrangePanel1.TabIndex = 15
        '
        'frmNumericResponse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(345, 229)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNumericResponse"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TurningPoint"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblCorrectAnswer As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtCorrectAnswer As System.Windows.Forms.TextBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents chkSetRange As System.Windows.Forms.CheckBox
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
End Class
End Namespace
