Namespace TurningPoint
Partial Class frmGrid
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblNoResponses As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tmrRotate As System.Windows.Forms.Timer
    Friend WithEvents pnlControls As TurningPoint.GridPanel
    Friend WithEvents btnBack As TurningPoint.GridButton
    Friend WithEvents btnLarger As TurningPoint.GridButton
    Friend WithEvents btnSmaller As TurningPoint.GridButton
    Friend WithEvents btnForward As TurningPoint.GridButton
    Friend WithEvents lblRotate As System.Windows.Forms.Label
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents tmrPanel As System.Windows.Forms.Timer
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tmrRotate = New System.Windows.Forms.Timer(Me.components)
        Me.lblNoResponses = New System.Windows.Forms.Label
        Me.tmrPanel = New System.Windows.Forms.Timer(Me.components)
        Me.pnlControls = New TurningPoint.GridPanel
        Me.lblRotate = New System.Windows.Forms.Label
        Me.btnBack = New TurningPoint.GridButton
        Me.btnForward = New TurningPoint.GridButton
        Me.lblFontSize = New System.Windows.Forms.Label
        Me.btnSmaller = New TurningPoint.GridButton
        Me.btnLarger = New TurningPoint.GridButton
        Me.pnlControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrRotate
        '
        Me.tmrRotate.Interval = 2000
        '
        'lblNoResponses
        '
        Me.lblNoResponses.BackColor = System.Drawing.Color.Transparent
        Me.lblNoResponses.Enabled = False
        Me.lblNoResponses.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoResponses.Location = New System.Drawing.Point(0, 0)
        Me.lblNoResponses.Name = "lblNoResponses"
        Me.lblNoResponses.Size = New System.Drawing.Size(162, 53)
        Me.lblNoResponses.TabIndex = 0
        Me.lblNoResponses.Text = "GridMsg-NoDevices"
        Me.lblNoResponses.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoResponses.Visible = False
        '
        'tmrPanel
        '
        Me.tmrPanel.Enabled = True
        '
        'pnlControls
        '
        Me.pnlControls.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlControls.BackColor = System.Drawing.Color.Black
        Me.pnlControls.Controls.Add(Me.lblRotate)
        Me.pnlControls.Controls.Add(Me.btnBack)
        Me.pnlControls.Controls.Add(Me.btnForward)
        Me.pnlControls.Controls.Add(Me.lblFontSize)
        Me.pnlControls.Controls.Add(Me.btnSmaller)
        Me.pnlControls.Controls.Add(Me.btnLarger)
        Me.pnlControls.Location = New System.Drawing.Point(0, 11)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(162, 52)
        Me.pnlControls.TabIndex = 0
        Me.pnlControls.TransparentColor = System.Drawing.Color.Black
        '
        'lblRotate
        '
        Me.lblRotate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRotate.ForeColor = System.Drawing.Color.White
        Me.lblRotate.Location = New System.Drawing.Point(3, 5)
        Me.lblRotate.Name = "lblRotate"
        Me.lblRotate.Size = New System.Drawing.Size(81, 12)
        Me.lblRotate.TabIndex = 5
        Me.lblRotate.Text = "Rotate"
        Me.lblRotate.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.Color.LightGray
        Me.btnBack.ButtonImage = TurningPoint.GridButton.ImageType.LeftArrow
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.ForeColor = System.Drawing.Color.Black
        Me.btnBack.Location = New System.Drawing.Point(10, 20)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(30, 30)
        Me.btnBack.TabIndex = 2
        Me.btnBack.TabStop = False
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'btnForward
        '
        Me.btnForward.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnForward.BackColor = System.Drawing.Color.LightGray
        Me.btnForward.ButtonImage = TurningPoint.GridButton.ImageType.RightArrow
        Me.btnForward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnForward.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnForward.ForeColor = System.Drawing.Color.Black
        Me.btnForward.Location = New System.Drawing.Point(41, 20)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Size = New System.Drawing.Size(30, 30)
        Me.btnForward.TabIndex = 3
        Me.btnForward.TabStop = False
        Me.btnForward.UseVisualStyleBackColor = False
        '
        'lblFontSize
        '
        Me.lblFontSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontSize.ForeColor = System.Drawing.Color.White
        Me.lblFontSize.Location = New System.Drawing.Point(81, 5)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(81, 12)
        Me.lblFontSize.TabIndex = 4
        Me.lblFontSize.Text = "Font Size:  8"
        Me.lblFontSize.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnSmaller
        '
        Me.btnSmaller.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSmaller.BackColor = System.Drawing.Color.LightGray
        Me.btnSmaller.ButtonImage = TurningPoint.GridButton.ImageType.None
        Me.btnSmaller.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSmaller.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSmaller.Location = New System.Drawing.Point(90, 19)
        Me.btnSmaller.Name = "btnSmaller"
        Me.btnSmaller.Size = New System.Drawing.Size(30, 30)
        Me.btnSmaller.TabIndex = 0
        Me.btnSmaller.TabStop = False
        Me.btnSmaller.Text = "A"
        Me.btnSmaller.UseVisualStyleBackColor = False
        '
        'btnLarger
        '
        Me.btnLarger.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLarger.BackColor = System.Drawing.Color.LightGray
        Me.btnLarger.ButtonImage = TurningPoint.GridButton.ImageType.None
        Me.btnLarger.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLarger.Font = New System.Drawing.Font("Times New Roman", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLarger.Location = New System.Drawing.Point(121, 19)
        Me.btnLarger.Name = "btnLarger"
        Me.btnLarger.Size = New System.Drawing.Size(30, 30)
        Me.btnLarger.TabIndex = 1
        Me.btnLarger.TabStop = False
        Me.btnLarger.Text = "A"
        Me.btnLarger.UseVisualStyleBackColor = False
        '
        'frmGrid
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(163, 62)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlControls)
        Me.Controls.Add(Me.lblNoResponses)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(165, 64)
        Me.Name = "frmGrid"
        Me.Opacity = 0.85
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.pnlControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
