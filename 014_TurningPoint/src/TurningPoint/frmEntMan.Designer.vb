Namespace TurningPoint
  Partial Class frmEntMan
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
        If Not (components Is Nothing) Then
          components.Dispose()
        End If
      End If
      MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents pnlPage2 As System.Windows.Forms.Panel
    Friend WithEvents lblBad As System.Windows.Forms.Label
    Friend WithEvents pass As System.Windows.Forms.TextBox
    Friend WithEvents uname As System.Windows.Forms.TextBox
    Friend WithEvents server As System.Windows.Forms.TextBox
    Friend WithEvents lblLogIn As System.Windows.Forms.Label
    Friend WithEvents lblPass As System.Windows.Forms.Label
    Friend WithEvents lblUName As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents pnlPage3 As System.Windows.Forms.Panel
    Friend WithEvents cboList As System.Windows.Forms.ComboBox
    Friend WithEvents cbxImport As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEntMan))
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.pnlPage2 = New System.Windows.Forms.Panel()
        Me.pass = New System.Windows.Forms.TextBox()
        Me.uname = New System.Windows.Forms.TextBox()
        Me.server = New System.Windows.Forms.TextBox()
        Me.lblLogIn = New System.Windows.Forms.Label()
        Me.lblPass = New System.Windows.Forms.Label()
        Me.lblUName = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.lblBad = New System.Windows.Forms.Label()
        Me.pnlPage3 = New System.Windows.Forms.Panel()
        Me.cbxImport = New System.Windows.Forms.CheckBox()
        Me.cboList = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.pnlPage2.SuspendLayout()
        Me.pnlPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(297, 212)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(74, 24)
        Me.btnBack.TabIndex = 4
        Me.btnBack.Text = "Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(397, 212)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'pnlPage2
        '
        Me.pnlPage2.BackColor = System.Drawing.Color.White
        Me.pnlPage2.Controls.Add(Me.pass)
        Me.pnlPage2.Controls.Add(Me.uname)
        Me.pnlPage2.Controls.Add(Me.server)
        Me.pnlPage2.Controls.Add(Me.lblLogIn)
        Me.pnlPage2.Controls.Add(Me.lblPass)
        Me.pnlPage2.Controls.Add(Me.lblUName)
        Me.pnlPage2.Controls.Add(Me.lblServer)
        Me.pnlPage2.Controls.Add(Me.lblBad)
        Me.pnlPage2.Location = New System.Drawing.Point(14, 12)
        Me.pnlPage2.Name = "pnlPage2"
        Me.pnlPage2.Size = New System.Drawing.Size(554, 179)
        Me.pnlPage2.TabIndex = 22
        '
        'pass
        '
        Me.pass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pass.Location = New System.Drawing.Point(178, 126)
        Me.pass.Name = "pass"
        Me.pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.pass.Size = New System.Drawing.Size(366, 21)
        Me.pass.TabIndex = 2
        '
        'uname
        '
        Me.uname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.uname.Location = New System.Drawing.Point(178, 96)
        Me.uname.Name = "uname"
        Me.uname.Size = New System.Drawing.Size(366, 21)
        Me.uname.TabIndex = 1
        '
        'server
        '
        Me.server.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.server.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.server.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.server.Location = New System.Drawing.Point(178, 66)
        Me.server.Name = "server"
        Me.server.Size = New System.Drawing.Size(366, 21)
        Me.server.TabIndex = 0
        '
        'lblLogIn
        '
        Me.lblLogIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogIn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblLogIn.Location = New System.Drawing.Point(24, 10)
        Me.lblLogIn.Name = "lblLogIn"
        Me.lblLogIn.Size = New System.Drawing.Size(487, 40)
        Me.lblLogIn.TabIndex = 20
        Me.lblLogIn.Text = "Enterprise Manager Log-In"
        '
        'lblPass
        '
        Me.lblPass.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPass.ForeColor = System.Drawing.Color.Black
        Me.lblPass.Location = New System.Drawing.Point(22, 125)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.Size = New System.Drawing.Size(150, 28)
        Me.lblPass.TabIndex = 26
        Me.lblPass.Text = "Password:"
        Me.lblPass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUName
        '
        Me.lblUName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblUName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUName.ForeColor = System.Drawing.Color.Black
        Me.lblUName.Location = New System.Drawing.Point(22, 96)
        Me.lblUName.Name = "lblUName"
        Me.lblUName.Size = New System.Drawing.Size(155, 24)
        Me.lblUName.TabIndex = 25
        Me.lblUName.Text = "User Name:"
        Me.lblUName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblServer
        '
        Me.lblServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServer.ForeColor = System.Drawing.Color.Black
        Me.lblServer.Location = New System.Drawing.Point(22, 65)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(155, 24)
        Me.lblServer.TabIndex = 24
        Me.lblServer.Text = "Server URL:"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBad
        '
        Me.lblBad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBad.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBad.ForeColor = System.Drawing.Color.IndianRed
        Me.lblBad.Location = New System.Drawing.Point(178, 50)
        Me.lblBad.Name = "lblBad"
        Me.lblBad.Size = New System.Drawing.Size(366, 16)
        Me.lblBad.TabIndex = 27
        Me.lblBad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlPage3
        '
        Me.pnlPage3.BackColor = System.Drawing.Color.White
        Me.pnlPage3.Controls.Add(Me.cbxImport)
        Me.pnlPage3.Controls.Add(Me.cboList)
        Me.pnlPage3.Controls.Add(Me.Label1)
        Me.pnlPage3.Controls.Add(Me.Label2)
        Me.pnlPage3.Controls.Add(Me.Label14)
        Me.pnlPage3.Location = New System.Drawing.Point(14, 12)
        Me.pnlPage3.Name = "pnlPage3"
        Me.pnlPage3.Size = New System.Drawing.Size(448, 180)
        Me.pnlPage3.TabIndex = 29
        Me.pnlPage3.Visible = False
        '
        'cbxImport
        '
        Me.cbxImport.Checked = True
        Me.cbxImport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbxImport.Location = New System.Drawing.Point(298, 112)
        Me.cbxImport.Name = "cbxImport"
        Me.cbxImport.Size = New System.Drawing.Size(129, 23)
        Me.cbxImport.TabIndex = 15
        Me.cbxImport.Text = "Import participant list"
        Me.cbxImport.Visible = False
        '
        'cboList
        '
        Me.cboList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboList.Location = New System.Drawing.Point(21, 88)
        Me.cboList.Name = "cboList"
        Me.cboList.Size = New System.Drawing.Size(406, 21)
        Me.cboList.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.IndianRed
        Me.Label1.Location = New System.Drawing.Point(227, 148)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 32)
        Me.Label1.TabIndex = 13
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(21, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(383, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Please select your current class:"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(24, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(397, 52)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "Enterprise Manager Class Select"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(494, 212)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 59
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(580, 248)
        Me.TpOrangePanel1.TabIndex = 60
        '
        'frmEntMan
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(580, 248)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.pnlPage2)
        Me.Controls.Add(Me.pnlPage3)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEntMan"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TurningPoint - Enterprise Manager"
        Me.pnlPage2.ResumeLayout(False)
        Me.pnlPage2.PerformLayout()
        Me.pnlPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

  End Class
End Namespace
