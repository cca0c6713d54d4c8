<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfirm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfirm))
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnYes = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.TpOrangePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TpOrangePanel1.Controls.Add(Me.btnNo)
        Me.TpOrangePanel1.Controls.Add(Me.btnYes)
        Me.TpOrangePanel1.Controls.Add(Me.lblMessage)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(-1, 2)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(326, 226)
        Me.TpOrangePanel1.TabIndex = 75
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(174, 149)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(74, 24)
        Me.btnNo.TabIndex = 47
        Me.btnNo.Text = "No"
        Me.btnNo.UseVisualStyleBackColor = True
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(80, 149)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(74, 24)
        Me.btnYes.TabIndex = 46
        Me.btnYes.Text = "Yes"
        Me.btnYes.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.White
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(67, 63)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(193, 61)
        Me.lblMessage.TabIndex = 44
        Me.lblMessage.Text = "This will stop the update.  Are you sure?"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmConfirm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 227)
        Me.ControlBox = False
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfirm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TurningPoint"
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
End Class
