Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProxySettings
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
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblAddress = New System.Windows.Forms.Label
        Me.radManual = New System.Windows.Forms.RadioButton
        Me.radAuto = New System.Windows.Forms.RadioButton
        Me.lblPort = New System.Windows.Forms.Label
        Me.grpAuth = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtdomain = New System.Windows.Forms.TextBox
        Me.txtpass = New System.Windows.Forms.TextBox
        Me.txtuser = New System.Windows.Forms.TextBox
        Me.btnDone = New System.Windows.Forms.Button
        Me.chkAuth = New System.Windows.Forms.CheckBox
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.btnTest = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.grpSettings = New System.Windows.Forms.GroupBox
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.grpAuth.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpSettings.SuspendLayout()
        Me.TpOrangePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(293, 16)
        Me.txtPort.MaxLength = 6
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(48, 21)
        Me.txtPort.TabIndex = 3
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(9, 16)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(67, 16)
        Me.lblAddress.TabIndex = 0
        Me.lblAddress.Text = "Address:"
        Me.lblAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radManual
        '
        Me.radManual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radManual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radManual.ForeColor = System.Drawing.SystemColors.Highlight
        Me.radManual.Location = New System.Drawing.Point(3, 27)
        Me.radManual.Name = "radManual"
        Me.radManual.Size = New System.Drawing.Size(345, 24)
        Me.radManual.TabIndex = 1
        Me.radManual.Text = "Manually configure proxy settings"
        '
        'radAuto
        '
        Me.radAuto.Checked = True
        Me.radAuto.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radAuto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radAuto.ForeColor = System.Drawing.SystemColors.Highlight
        Me.radAuto.Location = New System.Drawing.Point(3, 5)
        Me.radAuto.Name = "radAuto"
        Me.radAuto.Size = New System.Drawing.Size(345, 24)
        Me.radAuto.TabIndex = 0
        Me.radAuto.TabStop = True
        Me.radAuto.Text = "Automatically detect proxy settings"
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(203, 16)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(78, 16)
        Me.lblPort.TabIndex = 2
        Me.lblPort.Text = "Port:"
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpAuth
        '
        Me.grpAuth.Controls.Add(Me.Label3)
        Me.grpAuth.Controls.Add(Me.Label2)
        Me.grpAuth.Controls.Add(Me.Label1)
        Me.grpAuth.Controls.Add(Me.txtdomain)
        Me.grpAuth.Controls.Add(Me.txtpass)
        Me.grpAuth.Controls.Add(Me.txtuser)
        Me.grpAuth.Enabled = False
        Me.grpAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAuth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAuth.Location = New System.Drawing.Point(3, 134)
        Me.grpAuth.Name = "grpAuth"
        Me.grpAuth.Size = New System.Drawing.Size(345, 90)
        Me.grpAuth.TabIndex = 3
        Me.grpAuth.TabStop = False
        Me.grpAuth.Text = "Authentication"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(142, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Domain"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(142, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Password"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Username"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtdomain
        '
        Me.txtdomain.Location = New System.Drawing.Point(169, 64)
        Me.txtdomain.Name = "txtdomain"
        Me.txtdomain.Size = New System.Drawing.Size(172, 21)
        Me.txtdomain.TabIndex = 5
        '
        'txtpass
        '
        Me.txtpass.Location = New System.Drawing.Point(169, 40)
        Me.txtpass.Name = "txtpass"
        Me.txtpass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpass.Size = New System.Drawing.Size(172, 21)
        Me.txtpass.TabIndex = 3
        '
        'txtuser
        '
        Me.txtuser.Location = New System.Drawing.Point(169, 16)
        Me.txtuser.Name = "txtuser"
        Me.txtuser.Size = New System.Drawing.Size(172, 21)
        Me.txtuser.TabIndex = 1
        '
        'btnDone
        '
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDone.Location = New System.Drawing.Point(263, 259)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(100, 24)
        Me.btnDone.TabIndex = 2
        Me.btnDone.Text = "Done"
        '
        'chkAuth
        '
        Me.chkAuth.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.chkAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAuth.Location = New System.Drawing.Point(3, 43)
        Me.chkAuth.Name = "chkAuth"
        Me.chkAuth.Size = New System.Drawing.Size(339, 31)
        Me.chkAuth.TabIndex = 4
        Me.chkAuth.Text = "My proxy requires authentication"
        Me.chkAuth.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(80, 16)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(117, 21)
        Me.txtAddress.TabIndex = 1
        '
        'btnTest
        '
        Me.btnTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTest.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTest.Location = New System.Drawing.Point(157, 259)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(100, 24)
        Me.btnTest.TabIndex = 1
        Me.btnTest.Text = "Test"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.grpAuth)
        Me.Panel1.Controls.Add(Me.radManual)
        Me.Panel1.Controls.Add(Me.radAuto)
        Me.Panel1.Controls.Add(Me.grpSettings)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(351, 226)
        Me.Panel1.TabIndex = 28
        '
        'grpSettings
        '
        Me.grpSettings.Controls.Add(Me.txtAddress)
        Me.grpSettings.Controls.Add(Me.chkAuth)
        Me.grpSettings.Controls.Add(Me.lblPort)
        Me.grpSettings.Controls.Add(Me.txtPort)
        Me.grpSettings.Controls.Add(Me.lblAddress)
        Me.grpSettings.Enabled = False
        Me.grpSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSettings.Location = New System.Drawing.Point(3, 51)
        Me.grpSettings.Name = "grpSettings"
        Me.grpSettings.Size = New System.Drawing.Size(345, 77)
        Me.grpSettings.TabIndex = 2
        Me.grpSettings.TabStop = False
        Me.grpSettings.Text = "Proxy Server Settings"
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Controls.Add(Me.Panel1)
        Me.TpOrangePanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(376, 253)
        Me.TpOrangePanel1.TabIndex = 0
        '
        'frmProxySettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 290)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Controls.Add(Me.btnTest)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProxySettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "frmProxySettings"
        Me.grpAuth.ResumeLayout(False)
        Me.grpAuth.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.grpSettings.ResumeLayout(False)
        Me.grpSettings.PerformLayout()
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents radManual As System.Windows.Forms.RadioButton
    Friend WithEvents radAuto As System.Windows.Forms.RadioButton
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents grpAuth As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtdomain As System.Windows.Forms.TextBox
    Friend WithEvents txtpass As System.Windows.Forms.TextBox
    Friend WithEvents txtuser As System.Windows.Forms.TextBox
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents chkAuth As System.Windows.Forms.CheckBox
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grpSettings As System.Windows.Forms.GroupBox
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
End Class
End Namespace
