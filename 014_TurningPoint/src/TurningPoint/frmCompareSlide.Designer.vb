Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareSlide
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompareSlide))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblSlides = New System.Windows.Forms.Label
        Me.cboSlides = New System.Windows.Forms.ComboBox
        Me.cboLinkSlides = New System.Windows.Forms.ComboBox
        Me.lblLinkToSlide = New System.Windows.Forms.Label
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
        'lblSlides
        '
        Me.lblSlides.AutoSize = True
        Me.lblSlides.ForeColor = System.Drawing.Color.Black
        Me.lblSlides.Location = New System.Drawing.Point(24, 75)
        Me.lblSlides.Name = "lblSlides"
        Me.lblSlides.Size = New System.Drawing.Size(102, 13)
        Me.lblSlides.TabIndex = 7
        Me.lblSlides.Text = "Second Slide Polled:"
        '
        'cboSlides
        '
        Me.cboSlides.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSlides.FormattingEnabled = True
        Me.cboSlides.Location = New System.Drawing.Point(24, 92)
        Me.cboSlides.Name = "cboSlides"
        Me.cboSlides.Size = New System.Drawing.Size(477, 21)
        Me.cboSlides.TabIndex = 8
        '
        'cboLinkSlides
        '
        Me.cboLinkSlides.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLinkSlides.FormattingEnabled = True
        Me.cboLinkSlides.Location = New System.Drawing.Point(24, 37)
        Me.cboLinkSlides.Name = "cboLinkSlides"
        Me.cboLinkSlides.Size = New System.Drawing.Size(477, 21)
        Me.cboLinkSlides.TabIndex = 10
        '
        'lblLinkToSlide
        '
        Me.lblLinkToSlide.AutoSize = True
        Me.lblLinkToSlide.ForeColor = System.Drawing.Color.Black
        Me.lblLinkToSlide.Location = New System.Drawing.Point(24, 20)
        Me.lblLinkToSlide.Name = "lblLinkToSlide"
        Me.lblLinkToSlide.Size = New System.Drawing.Size(88, 13)
        Me.lblLinkToSlide.TabIndex = 9
        Me.lblLinkToSlide.Text = "First Slide Polled:"
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(523, 162)
        Me.TpOrangePanel1.TabIndex = 11
        '
        'frmCompareSlide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(523, 162)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cboSlides)
        Me.Controls.Add(Me.cboLinkSlides)
        Me.Controls.Add(Me.lblLinkToSlide)
        Me.Controls.Add(Me.lblSlides)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompareSlide"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Comparative Links"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSlides As System.Windows.Forms.Label
    Friend WithEvents cboSlides As System.Windows.Forms.ComboBox
    Friend WithEvents cboLinkSlides As System.Windows.Forms.ComboBox
    Friend WithEvents lblLinkToSlide As System.Windows.Forms.Label
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
End Class
End Namespace
