Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDemoCompare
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDemoCompare))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblDemoSlide = New System.Windows.Forms.Label()
        Me.cboDemoSlides = New System.Windows.Forms.ComboBox()
        Me.cboQuesSlides = New System.Windows.Forms.ComboBox()
        Me.lblQuesSlide = New System.Windows.Forms.Label()
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(347, 119)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 24)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(427, 119)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblDemoSlide
        '
        Me.lblDemoSlide.AutoSize = True
        Me.lblDemoSlide.ForeColor = System.Drawing.Color.Black
        Me.lblDemoSlide.Location = New System.Drawing.Point(24, 20)
        Me.lblDemoSlide.Name = "lblDemoSlide"
        Me.lblDemoSlide.Size = New System.Drawing.Size(140, 13)
        Me.lblDemoSlide.TabIndex = 7
        Me.lblDemoSlide.Text = "Choose a demographic slide"
        '
        'cboDemoSlides
        '
        Me.cboDemoSlides.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDemoSlides.FormattingEnabled = True
        Me.cboDemoSlides.Location = New System.Drawing.Point(24, 37)
        Me.cboDemoSlides.Name = "cboDemoSlides"
        Me.cboDemoSlides.Size = New System.Drawing.Size(477, 21)
        Me.cboDemoSlides.TabIndex = 8
        '
        'cboQuesSlides
        '
        Me.cboQuesSlides.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuesSlides.FormattingEnabled = True
        Me.cboQuesSlides.Location = New System.Drawing.Point(24, 92)
        Me.cboQuesSlides.Name = "cboQuesSlides"
        Me.cboQuesSlides.Size = New System.Drawing.Size(477, 21)
        Me.cboQuesSlides.TabIndex = 10
        '
        'lblQuesSlide
        '
        Me.lblQuesSlide.AutoSize = True
        Me.lblQuesSlide.ForeColor = System.Drawing.Color.Black
        Me.lblQuesSlide.Location = New System.Drawing.Point(24, 75)
        Me.lblQuesSlide.Name = "lblQuesSlide"
        Me.lblQuesSlide.Size = New System.Drawing.Size(262, 13)
        Me.lblQuesSlide.TabIndex = 9
        Me.lblQuesSlide.Text = "Choose a question slide to link with demographic slide"
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(523, 162)
        Me.TpOrangePanel1.TabIndex = 11
        '
        'frmDemoCompare
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(523, 162)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cboDemoSlides)
        Me.Controls.Add(Me.cboQuesSlides)
        Me.Controls.Add(Me.lblQuesSlide)
        Me.Controls.Add(Me.lblDemoSlide)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDemoCompare"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Demographic Comparison"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDemoSlide As System.Windows.Forms.Label
    Friend WithEvents cboDemoSlides As System.Windows.Forms.ComboBox
    Friend WithEvents cboQuesSlides As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuesSlide As System.Windows.Forms.Label
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
End Class
End Namespace
