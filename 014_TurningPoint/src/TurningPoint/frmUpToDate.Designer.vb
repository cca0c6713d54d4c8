Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpToDate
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpToDate))
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.lblMessage = New System.Windows.Forms.Label
        Me.chkAutoUpdate = New System.Windows.Forms.CheckBox
        Me.lblHeader = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.TpOrangePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TpOrangePanel1.Controls.Add(Me.lblMessage)
        Me.TpOrangePanel1.Controls.Add(Me.chkAutoUpdate)
        Me.TpOrangePanel1.Controls.Add(Me.lblHeader)
        Me.TpOrangePanel1.Controls.Add(Me.btnClose)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(-1, 2)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(529, 226)
        Me.TpOrangePanel1.TabIndex = 73
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.White
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(44, 81)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(448, 75)
        Me.lblMessage.TabIndex = 44
        Me.lblMessage.Text = "You are using the latest version of TurningPoint.  Please check back later for fu" & _
            "ture updates."
        '
        'chkAutoUpdate
        '
        Me.chkAutoUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutoUpdate.AutoSize = True
        Me.chkAutoUpdate.BackColor = System.Drawing.Color.White
        Me.chkAutoUpdate.Location = New System.Drawing.Point(48, 190)
        Me.chkAutoUpdate.Name = "chkAutoUpdate"
        Me.chkAutoUpdate.Size = New System.Drawing.Size(236, 17)
        Me.chkAutoUpdate.TabIndex = 41
        Me.chkAutoUpdate.Text = "Automatically check for updates in the future"
        Me.chkAutoUpdate.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.White
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblHeader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHeader.Location = New System.Drawing.Point(40, 28)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(463, 32)
        Me.lblHeader.TabIndex = 38
        Me.lblHeader.Text = "TurningPoint is up to date!"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(429, 187)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 24)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmUpToDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(528, 228)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUpToDate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TurningPoint"
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.TpOrangePanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TpOrangePanel1 As TurningPoint.TPOrangePanel
    Friend WithEvents chkAutoUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
End Class
End Namespace
