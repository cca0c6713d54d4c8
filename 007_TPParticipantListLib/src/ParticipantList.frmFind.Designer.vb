<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFind))
        Me.tabReplace = New System.Windows.Forms.TabPage
        Me.btnFind2 = New System.Windows.Forms.Button
        Me.lblFind2 = New System.Windows.Forms.Label
        Me.lblReplace = New System.Windows.Forms.Label
        Me.cboFind2 = New System.Windows.Forms.ComboBox
        Me.cboReplace = New System.Windows.Forms.ComboBox
        Me.btnReplace = New System.Windows.Forms.Button
        Me.btnReplaceAll = New System.Windows.Forms.Button
        Me.tabFind = New System.Windows.Forms.TabPage
        Me.lblFind1 = New System.Windows.Forms.Label
        Me.btnFind = New System.Windows.Forms.Button
        Me.cboFind = New System.Windows.Forms.ComboBox
        Me.tabctrlFind = New System.Windows.Forms.TabControl
        Me.tabReplace.SuspendLayout()
        Me.tabFind.SuspendLayout()
        Me.tabctrlFind.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabReplace
        '
        Me.tabReplace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabReplace.Controls.Add(Me.btnFind2)
        Me.tabReplace.Controls.Add(Me.lblFind2)
        Me.tabReplace.Controls.Add(Me.lblReplace)
        Me.tabReplace.Controls.Add(Me.cboFind2)
        Me.tabReplace.Controls.Add(Me.cboReplace)
        Me.tabReplace.Controls.Add(Me.btnReplace)
        Me.tabReplace.Controls.Add(Me.btnReplaceAll)
        Me.tabReplace.Location = New System.Drawing.Point(4, 25)
        Me.tabReplace.Name = "tabReplace"
        Me.tabReplace.Padding = New System.Windows.Forms.Padding(3)
        Me.tabReplace.Size = New System.Drawing.Size(311, 99)
        Me.tabReplace.TabIndex = 1
        Me.tabReplace.Text = "R"
        Me.tabReplace.UseVisualStyleBackColor = True
        '
        'btnFind2
        '
        Me.btnFind2.Location = New System.Drawing.Point(3, 109)
        Me.btnFind2.Name = "btnFind2"
        Me.btnFind2.Size = New System.Drawing.Size(125, 23)
        Me.btnFind2.TabIndex = 9
        Me.btnFind2.Text = "Fnd Nxt"
        Me.btnFind2.UseVisualStyleBackColor = True
        '
        'lblFind2
        '
        Me.lblFind2.AutoSize = True
        Me.lblFind2.Location = New System.Drawing.Point(8, 9)
        Me.lblFind2.Name = "lblFind2"
        Me.lblFind2.Size = New System.Drawing.Size(33, 13)
        Me.lblFind2.TabIndex = 8
        Me.lblFind2.Text = "Find2"
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.Location = New System.Drawing.Point(8, 55)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(47, 13)
        Me.lblReplace.TabIndex = 3
        Me.lblReplace.Text = "Replace"
        '
        'cboFind2
        '
        Me.cboFind2.FormattingEnabled = True
        Me.cboFind2.Location = New System.Drawing.Point(7, 26)
        Me.cboFind2.Name = "cboFind2"
        Me.cboFind2.Size = New System.Drawing.Size(295, 21)
        Me.cboFind2.TabIndex = 5
        '
        'cboReplace
        '
        Me.cboReplace.FormattingEnabled = True
        Me.cboReplace.Location = New System.Drawing.Point(8, 72)
        Me.cboReplace.Name = "cboReplace"
        Me.cboReplace.Size = New System.Drawing.Size(294, 21)
        Me.cboReplace.TabIndex = 6
        '
        'btnReplace
        '
        Me.btnReplace.Location = New System.Drawing.Point(129, 109)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(74, 23)
        Me.btnReplace.TabIndex = 7
        Me.btnReplace.Text = "Rep"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'btnReplaceAll
        '
        Me.btnReplaceAll.Location = New System.Drawing.Point(204, 109)
        Me.btnReplaceAll.Name = "btnReplaceAll"
        Me.btnReplaceAll.Size = New System.Drawing.Size(101, 23)
        Me.btnReplaceAll.TabIndex = 8
        Me.btnReplaceAll.Text = "Rep All"
        Me.btnReplaceAll.UseVisualStyleBackColor = True
        '
        'tabFind
        '
        Me.tabFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabFind.Controls.Add(Me.lblFind1)
        Me.tabFind.Controls.Add(Me.btnFind)
        Me.tabFind.Controls.Add(Me.cboFind)
        Me.tabFind.Location = New System.Drawing.Point(4, 25)
        Me.tabFind.Name = "tabFind"
        Me.tabFind.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFind.Size = New System.Drawing.Size(311, 99)
        Me.tabFind.TabIndex = 0
        Me.tabFind.Text = "F"
        Me.tabFind.UseVisualStyleBackColor = True
        '
        'lblFind1
        '
        Me.lblFind1.AutoSize = True
        Me.lblFind1.Location = New System.Drawing.Point(8, 9)
        Me.lblFind1.Name = "lblFind1"
        Me.lblFind1.Size = New System.Drawing.Size(33, 13)
        Me.lblFind1.TabIndex = 8
        Me.lblFind1.Text = "Find1"
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(177, 63)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(125, 23)
        Me.btnFind.TabIndex = 1
        Me.btnFind.Text = "Fnd Nxt"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'cboFind
        '
        Me.cboFind.FormattingEnabled = True
        Me.cboFind.Location = New System.Drawing.Point(7, 26)
        Me.cboFind.Name = "cboFind"
        Me.cboFind.Size = New System.Drawing.Size(295, 21)
        Me.cboFind.TabIndex = 0
        '
        'tabctrlFind
        '
        Me.tabctrlFind.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tabctrlFind.Controls.Add(Me.tabFind)
        Me.tabctrlFind.Controls.Add(Me.tabReplace)
        Me.tabctrlFind.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabctrlFind.Location = New System.Drawing.Point(0, 0)
        Me.tabctrlFind.Name = "tabctrlFind"
        Me.tabctrlFind.SelectedIndex = 0
        Me.tabctrlFind.Size = New System.Drawing.Size(319, 128)
        Me.tabctrlFind.TabIndex = 0
        '
        'frmFind
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(319, 128)
        Me.Controls.Add(Me.tabctrlFind)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(325, 196)
        Me.MinimumSize = New System.Drawing.Size(325, 150)
        Me.Name = "frmFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "F"
        Me.tabReplace.ResumeLayout(False)
        Me.tabReplace.PerformLayout()
        Me.tabFind.ResumeLayout(False)
        Me.tabFind.PerformLayout()
        Me.tabctrlFind.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabReplace As System.Windows.Forms.TabPage
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnReplaceAll As System.Windows.Forms.Button
    Friend WithEvents tabFind As System.Windows.Forms.TabPage
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents cboFind As System.Windows.Forms.ComboBox
    Friend WithEvents tabctrlFind As System.Windows.Forms.TabControl
    Friend WithEvents cboFind2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboReplace As System.Windows.Forms.ComboBox
    Friend WithEvents lblFind2 As System.Windows.Forms.Label
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents lblFind1 As System.Windows.Forms.Label
    Friend WithEvents btnFind2 As System.Windows.Forms.Button
End Class
