<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdater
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdater))
        Me.TpOrangePanel1 = New TPUpdater.TPOrangePanel(Me.components)
        Me.pnlInstallProgress = New System.Windows.Forms.Panel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlDetectPPT = New System.Windows.Forms.Panel
        Me.lblMessage = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TpOrangePanel1.SuspendLayout()
        Me.pnlInstallProgress.SuspendLayout()
        Me.pnlDetectPPT.SuspendLayout()
        Me.SuspendLayout()
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TpOrangePanel1.Controls.Add(Me.pnlInstallProgress)
        Me.TpOrangePanel1.Controls.Add(Me.pnlDetectPPT)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(-1, 2)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(529, 226)
        Me.TpOrangePanel1.TabIndex = 75
        '
        'pnlInstallProgress
        '
        Me.pnlInstallProgress.BackColor = System.Drawing.Color.White
        Me.pnlInstallProgress.Controls.Add(Me.ProgressBar1)
        Me.pnlInstallProgress.Controls.Add(Me.Label1)
        Me.pnlInstallProgress.Location = New System.Drawing.Point(24, 10)
        Me.pnlInstallProgress.Name = "pnlInstallProgress"
        Me.pnlInstallProgress.Size = New System.Drawing.Size(483, 204)
        Me.pnlInstallProgress.TabIndex = 47
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(26, 107)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(431, 32)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 47
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(148, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(193, 27)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Installing update..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlDetectPPT
        '
        Me.pnlDetectPPT.BackColor = System.Drawing.Color.White
        Me.pnlDetectPPT.Controls.Add(Me.lblMessage)
        Me.pnlDetectPPT.Controls.Add(Me.btnCancel)
        Me.pnlDetectPPT.Location = New System.Drawing.Point(24, 10)
        Me.pnlDetectPPT.Name = "pnlDetectPPT"
        Me.pnlDetectPPT.Size = New System.Drawing.Size(483, 204)
        Me.pnlDetectPPT.TabIndex = 0
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.White
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(56, 61)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(373, 71)
        Me.lblMessage.TabIndex = 46
        Me.lblMessage.Text = "Please close PowerPoint to continue installation."
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(406, 177)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 45
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(528, 228)
        Me.ControlBox = False
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdater"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DraleZa"
        Me.TransparencyKey = System.Drawing.Color.Magenta
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.pnlInstallProgress.ResumeLayout(False)
        Me.pnlDetectPPT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TpOrangePanel1 As TPUpdater.TPOrangePanel
    Friend WithEvents pnlDetectPPT As System.Windows.Forms.Panel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlInstallProgress As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
