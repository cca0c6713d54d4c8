Namespace TurningPoint
Partial Class frmSakaiWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSakaiWizard))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.pnlLogin = New System.Windows.Forms.Panel()
        Me.chkUseSSL = New System.Windows.Forms.CheckBox()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.pass = New System.Windows.Forms.TextBox()
        Me.uname = New System.Windows.Forms.TextBox()
        Me.server = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlSection = New System.Windows.Forms.Panel()
        Me.lblWarning2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstCourses = New System.Windows.Forms.ListBox()
        Me.lblCourse = New System.Windows.Forms.Label()
        Me.pnlSessions = New System.Windows.Forms.Panel()
        Me.lblWarning3 = New System.Windows.Forms.Label()
        Me.optBackup = New System.Windows.Forms.RadioButton()
        Me.lblStepChoice = New System.Windows.Forms.Label()
        Me.optSessions = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SessionView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BackupView = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolBar5 = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.gbExpOpts = New System.Windows.Forms.GroupBox()
        Me.rdoNewEntry = New System.Windows.Forms.RadioButton()
        Me.rdoExistingEntry = New System.Windows.Forms.RadioButton()
        Me.txtNewEntry = New System.Windows.Forms.TextBox()
        Me.lblAddGrade = New System.Windows.Forms.Label()
        Me.cboGradebookEntries = New System.Windows.Forms.ComboBox()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblWarning4 = New System.Windows.Forms.Label()
        Me.lstPreview = New System.Windows.Forms.ListView()
        Me.DeviceID = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Name1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Score = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.pnlOpts = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdExp = New System.Windows.Forms.RadioButton()
        Me.rdImp = New System.Windows.Forms.RadioButton()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlSectionImp = New System.Windows.Forms.Panel()
        Me.btnSelAll = New System.Windows.Forms.Button()
        Me.btnDSelAll = New System.Windows.Forms.Button()
        Me.lblWarning5 = New System.Windows.Forms.Label()
        Me.lblCourseHead = New System.Windows.Forms.Label()
        Me.lstSections = New System.Windows.Forms.CheckedListBox()
        Me.lblImpSec = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.pnlLogin.SuspendLayout()
        Me.pnlSection.SuspendLayout()
        Me.pnlSessions.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.gbExpOpts.SuspendLayout()
        Me.pnlOpts.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlSectionImp.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(8, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(471, 8)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(74, 24)
        Me.btnBack.TabIndex = 16
        Me.btnBack.Text = "Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(551, 8)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 15
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'pnlLogin
        '
        Me.pnlLogin.BackColor = System.Drawing.Color.White
        Me.pnlLogin.Controls.Add(Me.chkUseSSL)
        Me.pnlLogin.Controls.Add(Me.lblWarning)
        Me.pnlLogin.Controls.Add(Me.pass)
        Me.pnlLogin.Controls.Add(Me.uname)
        Me.pnlLogin.Controls.Add(Me.server)
        Me.pnlLogin.Controls.Add(Me.Label4)
        Me.pnlLogin.Controls.Add(Me.Label9)
        Me.pnlLogin.Controls.Add(Me.Label8)
        Me.pnlLogin.Controls.Add(Me.Label5)
        Me.pnlLogin.Location = New System.Drawing.Point(17, 13)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.Size = New System.Drawing.Size(607, 308)
        Me.pnlLogin.TabIndex = 18
        '
        'chkUseSSL
        '
        Me.chkUseSSL.AutoSize = True
        Me.chkUseSSL.Location = New System.Drawing.Point(29, 188)
        Me.chkUseSSL.Name = "chkUseSSL"
        Me.chkUseSSL.Size = New System.Drawing.Size(374, 17)
        Me.chkUseSSL.TabIndex = 23
        Me.chkUseSSL.Text = "Using Server-Wide SSL Encryption (ie Server name starts with ""https://"")"
        Me.chkUseSSL.UseVisualStyleBackColor = True
        '
        'lblWarning
        '
        Me.lblWarning.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning.Location = New System.Drawing.Point(138, 79)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(407, 20)
        Me.lblWarning.TabIndex = 21
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pass
        '
        Me.pass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pass.Location = New System.Drawing.Point(140, 162)
        Me.pass.Name = "pass"
        Me.pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.pass.Size = New System.Drawing.Size(407, 21)
        Me.pass.TabIndex = 16
        '
        'uname
        '
        Me.uname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.uname.Location = New System.Drawing.Point(140, 130)
        Me.uname.Name = "uname"
        Me.uname.Size = New System.Drawing.Size(407, 21)
        Me.uname.TabIndex = 15
        '
        'server
        '
        Me.server.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.server.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.server.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.server.Location = New System.Drawing.Point(140, 99)
        Me.server.Name = "server"
        Me.server.Size = New System.Drawing.Size(407, 21)
        Me.server.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(392, 24)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Blackboard Log-In"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(26, 165)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(117, 17)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Password:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(26, 130)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(114, 24)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "User Name:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(26, 99)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(114, 24)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Server Name (IP):"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlSection
        '
        Me.pnlSection.BackColor = System.Drawing.Color.White
        Me.pnlSection.Controls.Add(Me.lblWarning2)
        Me.pnlSection.Controls.Add(Me.Label3)
        Me.pnlSection.Controls.Add(Me.lstCourses)
        Me.pnlSection.Controls.Add(Me.lblCourse)
        Me.pnlSection.Location = New System.Drawing.Point(17, 13)
        Me.pnlSection.Name = "pnlSection"
        Me.pnlSection.Size = New System.Drawing.Size(607, 308)
        Me.pnlSection.TabIndex = 20
        '
        'lblWarning2
        '
        Me.lblWarning2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning2.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning2.Location = New System.Drawing.Point(93, 244)
        Me.lblWarning2.Name = "lblWarning2"
        Me.lblWarning2.Size = New System.Drawing.Size(424, 47)
        Me.lblWarning2.TabIndex = 25
        Me.lblWarning2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(7, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(523, 24)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Sakai Course Selection"
        '
        'lstCourses
        '
        Me.lstCourses.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCourses.Location = New System.Drawing.Point(90, 73)
        Me.lstCourses.Name = "lstCourses"
        Me.lstCourses.Size = New System.Drawing.Size(427, 171)
        Me.lstCourses.TabIndex = 26
        '
        'lblCourse
        '
        Me.lblCourse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCourse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourse.ForeColor = System.Drawing.Color.Black
        Me.lblCourse.Location = New System.Drawing.Point(90, 55)
        Me.lblCourse.Name = "lblCourse"
        Me.lblCourse.Size = New System.Drawing.Size(427, 24)
        Me.lblCourse.TabIndex = 23
        Me.lblCourse.Text = "Please select the course you wish to export to:"
        Me.lblCourse.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlSessions
        '
        Me.pnlSessions.BackColor = System.Drawing.Color.White
        Me.pnlSessions.Controls.Add(Me.lblWarning3)
        Me.pnlSessions.Controls.Add(Me.optBackup)
        Me.pnlSessions.Controls.Add(Me.lblStepChoice)
        Me.pnlSessions.Controls.Add(Me.optSessions)
        Me.pnlSessions.Controls.Add(Me.Label6)
        Me.pnlSessions.Controls.Add(Me.SessionView)
        Me.pnlSessions.Controls.Add(Me.BackupView)
        Me.pnlSessions.Controls.Add(Me.ToolBar5)
        Me.pnlSessions.Location = New System.Drawing.Point(17, 13)
        Me.pnlSessions.Name = "pnlSessions"
        Me.pnlSessions.Size = New System.Drawing.Size(607, 308)
        Me.pnlSessions.TabIndex = 21
        '
        'lblWarning3
        '
        Me.lblWarning3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning3.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning3.Location = New System.Drawing.Point(88, 291)
        Me.lblWarning3.Name = "lblWarning3"
        Me.lblWarning3.Size = New System.Drawing.Size(389, 16)
        Me.lblWarning3.TabIndex = 50
        Me.lblWarning3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optBackup
        '
        Me.optBackup.BackColor = System.Drawing.Color.White
        Me.optBackup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optBackup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBackup.Location = New System.Drawing.Point(419, 34)
        Me.optBackup.Name = "optBackup"
        Me.optBackup.Size = New System.Drawing.Size(173, 24)
        Me.optBackup.TabIndex = 44
        Me.optBackup.Text = "My Backup Session Files"
        Me.optBackup.UseVisualStyleBackColor = False
        '
        'lblStepChoice
        '
        Me.lblStepChoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStepChoice.AutoSize = True
        Me.lblStepChoice.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepChoice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblStepChoice.Location = New System.Drawing.Point(129, 117)
        Me.lblStepChoice.Name = "lblStepChoice"
        Me.lblStepChoice.Size = New System.Drawing.Size(0, 13)
        Me.lblStepChoice.TabIndex = 47
        Me.lblStepChoice.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'optSessions
        '
        Me.optSessions.BackColor = System.Drawing.Color.White
        Me.optSessions.Checked = True
        Me.optSessions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optSessions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSessions.Location = New System.Drawing.Point(252, 34)
        Me.optSessions.Name = "optSessions"
        Me.optSessions.Size = New System.Drawing.Size(161, 24)
        Me.optSessions.TabIndex = 43
        Me.optSessions.TabStop = True
        Me.optSessions.Text = "My Session Files"
        Me.optSessions.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(7, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(392, 24)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Sakai Session Selection"
        '
        'SessionView
        '
        Me.SessionView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SessionView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.SessionView.FullRowSelect = True
        Me.SessionView.HideSelection = False
        Me.SessionView.Location = New System.Drawing.Point(7, 60)
        Me.SessionView.Name = "SessionView"
        Me.SessionView.Size = New System.Drawing.Size(591, 231)
        Me.SessionView.TabIndex = 45
        Me.SessionView.UseCompatibleStateImageBehavior = False
        Me.SessionView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 380
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 135
        '
        'BackupView
        '
        Me.BackupView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BackupView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.BackupView.FullRowSelect = True
        Me.BackupView.Location = New System.Drawing.Point(7, 60)
        Me.BackupView.Name = "BackupView"
        Me.BackupView.Size = New System.Drawing.Size(591, 231)
        Me.BackupView.TabIndex = 46
        Me.BackupView.UseCompatibleStateImageBehavior = False
        Me.BackupView.View = System.Windows.Forms.View.Details
        Me.BackupView.Visible = False
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 376
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Date"
        Me.ColumnHeader4.Width = 135
        '
        'ToolBar5
        '
        Me.ToolBar5.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar5.AutoSize = False
        Me.ToolBar5.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton11, Me.ToolBarButton12})
        Me.ToolBar5.Divider = False
        Me.ToolBar5.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar5.DropDownArrows = True
        Me.ToolBar5.ImageList = Me.ImageList1
        Me.ToolBar5.Location = New System.Drawing.Point(8, 34)
        Me.ToolBar5.Name = "ToolBar5"
        Me.ToolBar5.ShowToolTips = True
        Me.ToolBar5.Size = New System.Drawing.Size(56, 29)
        Me.ToolBar5.TabIndex = 48
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.ImageIndex = 7
        Me.ToolBarButton11.Name = "ToolBarButton11"
        Me.ToolBarButton11.Tag = "Open Scheme"
        Me.ToolBarButton11.ToolTipText = "Import Session(s)"
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.ImageIndex = 6
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Tag = "Delete Scheme"
        Me.ToolBarButton12.ToolTipText = "Delete Session"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Multiselect = True
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = System.Drawing.Color.White
        Me.pnlPreview.Controls.Add(Me.gbExpOpts)
        Me.pnlPreview.Controls.Add(Me.lblWarning4)
        Me.pnlPreview.Controls.Add(Me.lstPreview)
        Me.pnlPreview.Controls.Add(Me.Label10)
        Me.pnlPreview.Location = New System.Drawing.Point(17, 13)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(607, 350)
        Me.pnlPreview.TabIndex = 22
        '
        'gbExpOpts
        '
        Me.gbExpOpts.Controls.Add(Me.rdoNewEntry)
        Me.gbExpOpts.Controls.Add(Me.rdoExistingEntry)
        Me.gbExpOpts.Controls.Add(Me.txtNewEntry)
        Me.gbExpOpts.Controls.Add(Me.lblAddGrade)
        Me.gbExpOpts.Controls.Add(Me.cboGradebookEntries)
        Me.gbExpOpts.Controls.Add(Me.txtMax)
        Me.gbExpOpts.Controls.Add(Me.lblMax)
        Me.gbExpOpts.Location = New System.Drawing.Point(21, 173)
        Me.gbExpOpts.Name = "gbExpOpts"
        Me.gbExpOpts.Size = New System.Drawing.Size(583, 146)
        Me.gbExpOpts.TabIndex = 57
        Me.gbExpOpts.TabStop = False
        Me.gbExpOpts.Text = "exp opts"
        '
        'rdoNewEntry
        '
        Me.rdoNewEntry.AutoSize = True
        Me.rdoNewEntry.Checked = True
        Me.rdoNewEntry.Location = New System.Drawing.Point(24, 38)
        Me.rdoNewEntry.Name = "rdoNewEntry"
        Me.rdoNewEntry.Size = New System.Drawing.Size(107, 17)
        Me.rdoNewEntry.TabIndex = 28
        Me.rdoNewEntry.TabStop = True
        Me.rdoNewEntry.Text = "Create New Item"
        Me.rdoNewEntry.UseVisualStyleBackColor = True
        '
        'rdoExistingEntry
        '
        Me.rdoExistingEntry.AutoSize = True
        Me.rdoExistingEntry.Location = New System.Drawing.Point(24, 66)
        Me.rdoExistingEntry.Name = "rdoExistingEntry"
        Me.rdoExistingEntry.Size = New System.Drawing.Size(138, 17)
        Me.rdoExistingEntry.TabIndex = 27
        Me.rdoExistingEntry.Text = "Overwrite Existing Item"
        Me.rdoExistingEntry.UseVisualStyleBackColor = True
        '
        'txtNewEntry
        '
        Me.txtNewEntry.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNewEntry.Location = New System.Drawing.Point(190, 38)
        Me.txtNewEntry.Name = "txtNewEntry"
        Me.txtNewEntry.Size = New System.Drawing.Size(215, 21)
        Me.txtNewEntry.TabIndex = 26
        '
        'lblAddGrade
        '
        Me.lblAddGrade.Location = New System.Drawing.Point(8, 17)
        Me.lblAddGrade.Name = "lblAddGrade"
        Me.lblAddGrade.Size = New System.Drawing.Size(555, 15)
        Me.lblAddGrade.TabIndex = 24
        Me.lblAddGrade.Text = "Add/Update grades shown above to Sakai gradebook"
        '
        'cboGradebookEntries
        '
        Me.cboGradebookEntries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGradebookEntries.Enabled = False
        Me.cboGradebookEntries.FormattingEnabled = True
        Me.cboGradebookEntries.Location = New System.Drawing.Point(190, 65)
        Me.cboGradebookEntries.Name = "cboGradebookEntries"
        Me.cboGradebookEntries.Size = New System.Drawing.Size(215, 21)
        Me.cboGradebookEntries.TabIndex = 23
        '
        'txtMax
        '
        Me.txtMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMax.Location = New System.Drawing.Point(190, 94)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(100, 21)
        Me.txtMax.TabIndex = 21
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(22, 97)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(152, 18)
        Me.lblMax.TabIndex = 19
        Me.lblMax.Text = "Maximum Value:"
        '
        'lblWarning4
        '
        Me.lblWarning4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning4.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning4.Location = New System.Drawing.Point(21, 321)
        Me.lblWarning4.Name = "lblWarning4"
        Me.lblWarning4.Size = New System.Drawing.Size(580, 16)
        Me.lblWarning4.TabIndex = 51
        Me.lblWarning4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstPreview
        '
        Me.lstPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstPreview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DeviceID, Me.Name1, Me.Score})
        Me.lstPreview.FullRowSelect = True
        Me.lstPreview.HideSelection = False
        Me.lstPreview.Location = New System.Drawing.Point(21, 35)
        Me.lstPreview.Name = "lstPreview"
        Me.lstPreview.Size = New System.Drawing.Size(563, 132)
        Me.lstPreview.TabIndex = 15
        Me.lstPreview.UseCompatibleStateImageBehavior = False
        Me.lstPreview.View = System.Windows.Forms.View.Details
        '
        'DeviceID
        '
        Me.DeviceID.Text = "Device ID"
        Me.DeviceID.Width = 123
        '
        'Name1
        '
        Me.Name1.Text = "Name"
        Me.Name1.Width = 268
        '
        'Score
        '
        Me.Score.Text = "Score"
        Me.Score.Width = 172
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(7, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(523, 24)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Sakai Export Preview/Options"
        '
        'PBar
        '
        Me.PBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar.Location = New System.Drawing.Point(214, 14)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(211, 13)
        Me.PBar.TabIndex = 23
        Me.PBar.Visible = False
        '
        'pnlOpts
        '
        Me.pnlOpts.BackColor = System.Drawing.Color.White
        Me.pnlOpts.Controls.Add(Me.GroupBox1)
        Me.pnlOpts.Controls.Add(Me.lblHeader)
        Me.pnlOpts.Location = New System.Drawing.Point(17, 13)
        Me.pnlOpts.Name = "pnlOpts"
        Me.pnlOpts.Size = New System.Drawing.Size(607, 307)
        Me.pnlOpts.TabIndex = 24
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdExp)
        Me.GroupBox1.Controls.Add(Me.rdImp)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(41, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(530, 149)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "What would you like to do?"
        '
        'rdExp
        '
        Me.rdExp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdExp.Location = New System.Drawing.Point(20, 84)
        Me.rdExp.Name = "rdExp"
        Me.rdExp.Size = New System.Drawing.Size(495, 24)
        Me.rdExp.TabIndex = 1
        Me.rdExp.Text = "Export Student Data to the Sakai Gradebook/Email Student Reports"
        '
        'rdImp
        '
        Me.rdImp.Checked = True
        Me.rdImp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdImp.Location = New System.Drawing.Point(20, 44)
        Me.rdImp.Name = "rdImp"
        Me.rdImp.Size = New System.Drawing.Size(495, 24)
        Me.rdImp.TabIndex = 0
        Me.rdImp.TabStop = True
        Me.rdImp.Text = "Import Participant Lists"
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblHeader.Location = New System.Drawing.Point(7, 7)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(392, 24)
        Me.lblHeader.TabIndex = 15
        Me.lblHeader.Text = "Sakai Wizard"
        '
        'pnlSectionImp
        '
        Me.pnlSectionImp.BackColor = System.Drawing.Color.White
        Me.pnlSectionImp.Controls.Add(Me.btnSelAll)
        Me.pnlSectionImp.Controls.Add(Me.btnDSelAll)
        Me.pnlSectionImp.Controls.Add(Me.lblWarning5)
        Me.pnlSectionImp.Controls.Add(Me.lblCourseHead)
        Me.pnlSectionImp.Controls.Add(Me.lstSections)
        Me.pnlSectionImp.Controls.Add(Me.lblImpSec)
        Me.pnlSectionImp.Location = New System.Drawing.Point(17, 13)
        Me.pnlSectionImp.Name = "pnlSectionImp"
        Me.pnlSectionImp.Size = New System.Drawing.Size(607, 307)
        Me.pnlSectionImp.TabIndex = 25
        '
        'btnSelAll
        '
        Me.btnSelAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelAll.Location = New System.Drawing.Point(333, 270)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(107, 31)
        Me.btnSelAll.TabIndex = 32
        Me.btnSelAll.Text = "Select All"
        Me.btnSelAll.UseVisualStyleBackColor = False
        '
        'btnDSelAll
        '
        Me.btnDSelAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnDSelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDSelAll.Location = New System.Drawing.Point(447, 270)
        Me.btnDSelAll.Name = "btnDSelAll"
        Me.btnDSelAll.Size = New System.Drawing.Size(107, 31)
        Me.btnDSelAll.TabIndex = 31
        Me.btnDSelAll.Text = "De-Select All"
        Me.btnDSelAll.UseVisualStyleBackColor = False
        '
        'lblWarning5
        '
        Me.lblWarning5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWarning5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning5.ForeColor = System.Drawing.Color.IndianRed
        Me.lblWarning5.Location = New System.Drawing.Point(90, 244)
        Me.lblWarning5.Name = "lblWarning5"
        Me.lblWarning5.Size = New System.Drawing.Size(455, 19)
        Me.lblWarning5.TabIndex = 29
        Me.lblWarning5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCourseHead
        '
        Me.lblCourseHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourseHead.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblCourseHead.Location = New System.Drawing.Point(7, 7)
        Me.lblCourseHead.Name = "lblCourseHead"
        Me.lblCourseHead.Size = New System.Drawing.Size(501, 24)
        Me.lblCourseHead.TabIndex = 27
        Me.lblCourseHead.Text = "Sakai Course Selection"
        '
        'lstSections
        '
        Me.lstSections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstSections.Location = New System.Drawing.Point(90, 73)
        Me.lstSections.Name = "lstSections"
        Me.lstSections.Size = New System.Drawing.Size(455, 162)
        Me.lstSections.TabIndex = 30
        '
        'lblImpSec
        '
        Me.lblImpSec.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblImpSec.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImpSec.ForeColor = System.Drawing.Color.Black
        Me.lblImpSec.Location = New System.Drawing.Point(90, 55)
        Me.lblImpSec.Name = "lblImpSec"
        Me.lblImpSec.Size = New System.Drawing.Size(406, 24)
        Me.lblImpSec.TabIndex = 28
        Me.lblImpSec.Text = "Please select the course(s) you wish to import from:"
        Me.lblImpSec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Control
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.btnBack)
        Me.Panel4.Controls.Add(Me.btnNext)
        Me.Panel4.Controls.Add(Me.btnCancel)
        Me.Panel4.Controls.Add(Me.PBar)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 375)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(641, 42)
        Me.Panel4.TabIndex = 47
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(0, 361)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(18, 14)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox4.TabIndex = 78
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(623, 361)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(18, 14)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 77
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(623, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(18, 14)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 76
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(18, 14)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 75
        Me.PictureBox1.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox7.BackgroundImage = CType(resources.GetObject("PictureBox7.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox7.Location = New System.Drawing.Point(0, 11)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(18, 352)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox7.TabIndex = 82
        Me.PictureBox7.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox5.BackgroundImage = CType(resources.GetObject("PictureBox5.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox5.Location = New System.Drawing.Point(14, 0)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(612, 14)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox5.TabIndex = 79
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox6.BackgroundImage = CType(resources.GetObject("PictureBox6.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox6.Location = New System.Drawing.Point(14, 361)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(613, 14)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox6.TabIndex = 80
        Me.PictureBox6.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox8.BackgroundImage = CType(resources.GetObject("PictureBox8.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox8.Location = New System.Drawing.Point(623, 12)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(18, 352)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox8.TabIndex = 81
        Me.PictureBox8.TabStop = False
        '
        'frmSakaiWizard
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(641, 417)
        Me.Controls.Add(Me.pnlPreview)
        Me.Controls.Add(Me.pnlLogin)
        Me.Controls.Add(Me.pnlSessions)
        Me.Controls.Add(Me.pnlSectionImp)
        Me.Controls.Add(Me.pnlSection)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox7)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox8)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.pnlOpts)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSakaiWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TurningPoint - Blackboard Wizard"
        Me.pnlLogin.ResumeLayout(False)
        Me.pnlLogin.PerformLayout()
        Me.pnlSection.ResumeLayout(False)
        Me.pnlSessions.ResumeLayout(False)
        Me.pnlSessions.PerformLayout()
        Me.pnlPreview.ResumeLayout(False)
        Me.gbExpOpts.ResumeLayout(False)
        Me.gbExpOpts.PerformLayout()
        Me.pnlOpts.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlSectionImp.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents chkUseSSL As System.Windows.Forms.CheckBox
    Friend WithEvents pass As System.Windows.Forms.TextBox
    Friend WithEvents uname As System.Windows.Forms.TextBox
    Friend WithEvents server As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents pnlSection As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblWarning2 As System.Windows.Forms.Label
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents lstCourses As System.Windows.Forms.ListBox
    Friend WithEvents pnlSessions As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SessionView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents BackupView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents optBackup As System.Windows.Forms.RadioButton
    Friend WithEvents lblStepChoice As System.Windows.Forms.Label
    Friend WithEvents optSessions As System.Windows.Forms.RadioButton
    Friend WithEvents ToolBar5 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DeviceID As System.Windows.Forms.ColumnHeader
    Friend WithEvents Name1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Score As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lstPreview As System.Windows.Forms.ListView
    Friend WithEvents lblWarning3 As System.Windows.Forms.Label
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblWarning4 As System.Windows.Forms.Label
    Friend WithEvents pnlOpts As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdImp As System.Windows.Forms.RadioButton
    Friend WithEvents rdExp As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSectionImp As System.Windows.Forms.Panel
    Friend WithEvents lblWarning5 As System.Windows.Forms.Label
    Friend WithEvents lblImpSec As System.Windows.Forms.Label
    Friend WithEvents lblCourseHead As System.Windows.Forms.Label
    Friend WithEvents lstSections As System.Windows.Forms.CheckedListBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents gbExpOpts As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelAll As System.Windows.Forms.Button
    Friend WithEvents btnDSelAll As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents cboGradebookEntries As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddGrade As System.Windows.Forms.Label
    Friend WithEvents rdoNewEntry As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExistingEntry As System.Windows.Forms.RadioButton
    Friend WithEvents txtNewEntry As System.Windows.Forms.TextBox
End Class
End Namespace
