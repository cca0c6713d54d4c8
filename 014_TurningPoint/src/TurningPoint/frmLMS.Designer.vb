Namespace TurningPoint
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLMS
    Inherits TPOrangeForm

    'TPOrangeForm overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLMS))
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlLogin = New System.Windows.Forms.Panel
        Me.chkSaveInfo = New System.Windows.Forms.CheckBox
        Me.gbLogin = New System.Windows.Forms.GroupBox
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblInstitution = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.cboInstitution = New System.Windows.Forms.ComboBox
        Me.lblLogin = New System.Windows.Forms.Label
        Me.pnlSelectAction = New System.Windows.Forms.Panel
        Me.gbSelectAction = New System.Windows.Forms.GroupBox
        Me.rdoExport = New System.Windows.Forms.RadioButton
        Me.rdoImport = New System.Windows.Forms.RadioButton
        Me.lblLMSHeader = New System.Windows.Forms.Label
        Me.pnlCourseSelect = New System.Windows.Forms.Panel
        Me.chkLoad = New System.Windows.Forms.CheckBox
        Me.lblSelectCourse = New System.Windows.Forms.Label
        Me.lstCourses = New System.Windows.Forms.ListBox
        Me.lblCourse = New System.Windows.Forms.Label
        Me.pnlExport = New System.Windows.Forms.Panel
        Me.gbSession = New System.Windows.Forms.GroupBox
        Me.lblSession = New System.Windows.Forms.Label
        Me.rdoOther = New System.Windows.Forms.RadioButton
        Me.rdoCurrentSession = New System.Windows.Forms.RadioButton
        Me.gbExpOpts = New System.Windows.Forms.GroupBox
        Me.cbIgnoreNonResp = New System.Windows.Forms.CheckBox
        Me.pnlEmail = New System.Windows.Forms.Panel
        Me.txtYourEmail = New System.Windows.Forms.TextBox
        Me.chkReports = New System.Windows.Forms.CheckBox
        Me.lblYourEmail = New System.Windows.Forms.Label
        Me.rdoTop = New System.Windows.Forms.RadioButton
        Me.txtCommonMsg = New System.Windows.Forms.TextBox
        Me.rdoBottom = New System.Windows.Forms.RadioButton
        Me.chkCommonMsg = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnFindTest = New System.Windows.Forms.Button
        Me.rdoNewCol = New System.Windows.Forms.RadioButton
        Me.rdoExistingCol = New System.Windows.Forms.RadioButton
        Me.cboExistingCols = New System.Windows.Forms.ComboBox
        Me.txtCol = New System.Windows.Forms.TextBox
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.lblMax = New System.Windows.Forms.Label
        Me.chkAddGrade = New System.Windows.Forms.CheckBox
        Me.lvPreview = New System.Windows.Forms.ListView
        Me.colLMSID = New System.Windows.Forms.ColumnHeader
        Me.colLastName = New System.Windows.Forms.ColumnHeader
        Me.colFirstName = New System.Windows.Forms.ColumnHeader
        Me.colScore = New System.Windows.Forms.ColumnHeader
        Me.lblExportHeader = New System.Windows.Forms.Label
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.loadImage = New System.Windows.Forms.PictureBox
        Me.pnlAltLogin = New System.Windows.Forms.Panel
        Me.browserAltLogin = New System.Windows.Forms.WebBrowser
        Me.lblAltLogin = New System.Windows.Forms.Label
        Me.lblAltLoginHeader = New System.Windows.Forms.Label
        Me.pnlLMS = New System.Windows.Forms.Panel
        Me.lblSelectLMS = New System.Windows.Forms.Label
        Me.gbLMSSettings = New System.Windows.Forms.GroupBox
        Me.cboLMS = New System.Windows.Forms.ComboBox
        Me.lblServerName = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.lblLMS = New System.Windows.Forms.Label
        Me.pnlLogin.SuspendLayout()
        Me.gbLogin.SuspendLayout()
        Me.pnlSelectAction.SuspendLayout()
        Me.gbSelectAction.SuspendLayout()
        Me.pnlCourseSelect.SuspendLayout()
        Me.pnlExport.SuspendLayout()
        Me.gbSession.SuspendLayout()
        Me.gbExpOpts.SuspendLayout()
        Me.pnlEmail.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.loadImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAltLogin.SuspendLayout()
        Me.pnlLMS.SuspendLayout()
        Me.gbLMSSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(474, 548)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 4
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(393, 548)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 5
        Me.btnBack.Text = "Back"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(10, 548)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlLogin
        '
        Me.pnlLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLogin.BackColor = System.Drawing.Color.White
        Me.pnlLogin.Controls.Add(Me.chkSaveInfo)
        Me.pnlLogin.Controls.Add(Me.gbLogin)
        Me.pnlLogin.Controls.Add(Me.lblLogin)
        Me.pnlLogin.Location = New System.Drawing.Point(3, 3)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.Size = New System.Drawing.Size(553, 275)
        Me.pnlLogin.TabIndex = 3
        '
        'chkSaveInfo
        '
        Me.chkSaveInfo.Enabled = False
        Me.chkSaveInfo.Location = New System.Drawing.Point(34, 253)
        Me.chkSaveInfo.Name = "chkSaveInfo"
        Me.chkSaveInfo.Size = New System.Drawing.Size(326, 17)
        Me.chkSaveInfo.TabIndex = 2
        Me.chkSaveInfo.Text = "Save this information for future use"
        Me.chkSaveInfo.UseVisualStyleBackColor = True
        '
        'gbLogin
        '
        Me.gbLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbLogin.Controls.Add(Me.txtUserName)
        Me.gbLogin.Controls.Add(Me.txtPassword)
        Me.gbLogin.Controls.Add(Me.lblInstitution)
        Me.gbLogin.Controls.Add(Me.lblUserName)
        Me.gbLogin.Controls.Add(Me.lblPassword)
        Me.gbLogin.Controls.Add(Me.cboInstitution)
        Me.gbLogin.Enabled = False
        Me.gbLogin.Location = New System.Drawing.Point(18, 73)
        Me.gbLogin.Name = "gbLogin"
        Me.gbLogin.Size = New System.Drawing.Size(515, 164)
        Me.gbLogin.TabIndex = 1
        Me.gbLogin.TabStop = False
        Me.gbLogin.Text = "Log-In Information"
        '
        'txtUserName
        '
        Me.txtUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.ForeColor = System.Drawing.Color.Black
        Me.txtUserName.Location = New System.Drawing.Point(153, 41)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(349, 21)
        Me.txtUserName.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.ForeColor = System.Drawing.Color.Black
        Me.txtPassword.Location = New System.Drawing.Point(153, 73)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(349, 21)
        Me.txtPassword.TabIndex = 1
        '
        'lblInstitution
        '
        Me.lblInstitution.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblInstitution.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstitution.ForeColor = System.Drawing.Color.Black
        Me.lblInstitution.Location = New System.Drawing.Point(8, 104)
        Me.lblInstitution.Name = "lblInstitution"
        Me.lblInstitution.Size = New System.Drawing.Size(143, 24)
        Me.lblInstitution.TabIndex = 34
        Me.lblInstitution.Text = "Institution:"
        Me.lblInstitution.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUserName
        '
        Me.lblUserName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.ForeColor = System.Drawing.Color.Black
        Me.lblUserName.Location = New System.Drawing.Point(8, 39)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(143, 24)
        Me.lblUserName.TabIndex = 28
        Me.lblUserName.Text = "User Name:"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPassword
        '
        Me.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.Color.Black
        Me.lblPassword.Location = New System.Drawing.Point(8, 75)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(143, 17)
        Me.lblPassword.TabIndex = 29
        Me.lblPassword.Text = "Password:"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboInstitution
        '
        Me.cboInstitution.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboInstitution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInstitution.Enabled = False
        Me.cboInstitution.FormattingEnabled = True
        Me.cboInstitution.Location = New System.Drawing.Point(153, 106)
        Me.cboInstitution.Name = "cboInstitution"
        Me.cboInstitution.Size = New System.Drawing.Size(349, 21)
        Me.cboInstitution.TabIndex = 3
        '
        'lblLogin
        '
        Me.lblLogin.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblLogin.Location = New System.Drawing.Point(10, 15)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(425, 24)
        Me.lblLogin.TabIndex = 37
        Me.lblLogin.Text = "Learning Management System Logout"
        '
        'pnlSelectAction
        '
        Me.pnlSelectAction.BackColor = System.Drawing.Color.White
        Me.pnlSelectAction.Controls.Add(Me.gbSelectAction)
        Me.pnlSelectAction.Controls.Add(Me.lblLMSHeader)
        Me.pnlSelectAction.Location = New System.Drawing.Point(3, 3)
        Me.pnlSelectAction.Name = "pnlSelectAction"
        Me.pnlSelectAction.Size = New System.Drawing.Size(551, 273)
        Me.pnlSelectAction.TabIndex = 3
        '
        'gbSelectAction
        '
        Me.gbSelectAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSelectAction.Controls.Add(Me.rdoExport)
        Me.gbSelectAction.Controls.Add(Me.rdoImport)
        Me.gbSelectAction.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gbSelectAction.Location = New System.Drawing.Point(18, 73)
        Me.gbSelectAction.Name = "gbSelectAction"
        Me.gbSelectAction.Size = New System.Drawing.Size(515, 187)
        Me.gbSelectAction.TabIndex = 18
        Me.gbSelectAction.TabStop = False
        Me.gbSelectAction.Text = "What would you like to do?"
        '
        'rdoExport
        '
        Me.rdoExport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoExport.Location = New System.Drawing.Point(8, 100)
        Me.rdoExport.Name = "rdoExport"
        Me.rdoExport.Size = New System.Drawing.Size(495, 24)
        Me.rdoExport.TabIndex = 1
        Me.rdoExport.Text = "Export Student Data to Gradebook/Email Student Reports"
        '
        'rdoImport
        '
        Me.rdoImport.Checked = True
        Me.rdoImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoImport.Location = New System.Drawing.Point(8, 60)
        Me.rdoImport.Name = "rdoImport"
        Me.rdoImport.Size = New System.Drawing.Size(495, 24)
        Me.rdoImport.TabIndex = 0
        Me.rdoImport.TabStop = True
        Me.rdoImport.Text = "Import Participant Lists"
        '
        'lblLMSHeader
        '
        Me.lblLMSHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLMSHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblLMSHeader.Location = New System.Drawing.Point(10, 15)
        Me.lblLMSHeader.Name = "lblLMSHeader"
        Me.lblLMSHeader.Size = New System.Drawing.Size(425, 24)
        Me.lblLMSHeader.TabIndex = 17
        Me.lblLMSHeader.Text = "LMS Wizard"
        '
        'pnlCourseSelect
        '
        Me.pnlCourseSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCourseSelect.BackColor = System.Drawing.Color.White
        Me.pnlCourseSelect.Controls.Add(Me.chkLoad)
        Me.pnlCourseSelect.Controls.Add(Me.lblSelectCourse)
        Me.pnlCourseSelect.Controls.Add(Me.lstCourses)
        Me.pnlCourseSelect.Controls.Add(Me.lblCourse)
        Me.pnlCourseSelect.Location = New System.Drawing.Point(3, 3)
        Me.pnlCourseSelect.Name = "pnlCourseSelect"
        Me.pnlCourseSelect.Size = New System.Drawing.Size(553, 290)
        Me.pnlCourseSelect.TabIndex = 3
        '
        'chkLoad
        '
        Me.chkLoad.AutoEllipsis = True
        Me.chkLoad.Location = New System.Drawing.Point(18, 266)
        Me.chkLoad.Name = "chkLoad"
        Me.chkLoad.Size = New System.Drawing.Size(515, 17)
        Me.chkLoad.TabIndex = 30
        Me.chkLoad.UseVisualStyleBackColor = True
        '
        'lblSelectCourse
        '
        Me.lblSelectCourse.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectCourse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblSelectCourse.Location = New System.Drawing.Point(10, 15)
        Me.lblSelectCourse.Name = "lblSelectCourse"
        Me.lblSelectCourse.Size = New System.Drawing.Size(523, 24)
        Me.lblSelectCourse.TabIndex = 27
        Me.lblSelectCourse.Text = "LMS Select Course"
        '
        'lstCourses
        '
        Me.lstCourses.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCourses.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCourses.Location = New System.Drawing.Point(18, 102)
        Me.lstCourses.Name = "lstCourses"
        Me.lstCourses.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCourses.Size = New System.Drawing.Size(515, 158)
        Me.lstCourses.TabIndex = 0
        '
        'lblCourse
        '
        Me.lblCourse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblCourse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourse.ForeColor = System.Drawing.Color.Black
        Me.lblCourse.Location = New System.Drawing.Point(31, 73)
        Me.lblCourse.Name = "lblCourse"
        Me.lblCourse.Size = New System.Drawing.Size(427, 25)
        Me.lblCourse.TabIndex = 28
        Me.lblCourse.Text = "Please select the course you wish to export to:"
        Me.lblCourse.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pnlExport
        '
        Me.pnlExport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlExport.BackColor = System.Drawing.Color.White
        Me.pnlExport.Controls.Add(Me.gbSession)
        Me.pnlExport.Controls.Add(Me.gbExpOpts)
        Me.pnlExport.Controls.Add(Me.lvPreview)
        Me.pnlExport.Controls.Add(Me.lblExportHeader)
        Me.pnlExport.Location = New System.Drawing.Point(4, 4)
        Me.pnlExport.Name = "pnlExport"
        Me.pnlExport.Size = New System.Drawing.Size(552, 534)
        Me.pnlExport.TabIndex = 3
        '
        'gbSession
        '
        Me.gbSession.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSession.Controls.Add(Me.lblSession)
        Me.gbSession.Controls.Add(Me.rdoOther)
        Me.gbSession.Controls.Add(Me.rdoCurrentSession)
        Me.gbSession.Location = New System.Drawing.Point(17, 35)
        Me.gbSession.Name = "gbSession"
        Me.gbSession.Size = New System.Drawing.Size(510, 60)
        Me.gbSession.TabIndex = 61
        Me.gbSession.TabStop = False
        Me.gbSession.Text = "Select a Session"
        '
        'lblSession
        '
        Me.lblSession.AutoEllipsis = True
        Me.lblSession.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSession.Location = New System.Drawing.Point(243, 26)
        Me.lblSession.Name = "lblSession"
        Me.lblSession.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.lblSession.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSession.Size = New System.Drawing.Size(252, 20)
        Me.lblSession.TabIndex = 19
        Me.lblSession.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdoOther
        '
        Me.rdoOther.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoOther.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoOther.Location = New System.Drawing.Point(129, 21)
        Me.rdoOther.Name = "rdoOther"
        Me.rdoOther.Size = New System.Drawing.Size(98, 30)
        Me.rdoOther.TabIndex = 2
        Me.rdoOther.TabStop = True
        Me.rdoOther.Text = "Select Session"
        Me.rdoOther.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdoOther.UseVisualStyleBackColor = True
        '
        'rdoCurrentSession
        '
        Me.rdoCurrentSession.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdoCurrentSession.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoCurrentSession.Location = New System.Drawing.Point(16, 21)
        Me.rdoCurrentSession.Name = "rdoCurrentSession"
        Me.rdoCurrentSession.Size = New System.Drawing.Size(93, 30)
        Me.rdoCurrentSession.TabIndex = 1
        Me.rdoCurrentSession.TabStop = True
        Me.rdoCurrentSession.Text = "Current Session"
        Me.rdoCurrentSession.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdoCurrentSession.UseVisualStyleBackColor = True
        '
        'gbExpOpts
        '
        Me.gbExpOpts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbExpOpts.Controls.Add(Me.cbIgnoreNonResp)
        Me.gbExpOpts.Controls.Add(Me.pnlEmail)
        Me.gbExpOpts.Controls.Add(Me.Panel1)
        Me.gbExpOpts.Controls.Add(Me.chkAddGrade)
        Me.gbExpOpts.Location = New System.Drawing.Point(17, 278)
        Me.gbExpOpts.Name = "gbExpOpts"
        Me.gbExpOpts.Size = New System.Drawing.Size(515, 256)
        Me.gbExpOpts.TabIndex = 60
        Me.gbExpOpts.TabStop = False
        Me.gbExpOpts.Text = "Export Options"
        '
        'cbIgnoreNonResp
        '
        Me.cbIgnoreNonResp.Location = New System.Drawing.Point(16, 23)
        Me.cbIgnoreNonResp.Name = "cbIgnoreNonResp"
        Me.cbIgnoreNonResp.Size = New System.Drawing.Size(481, 17)
        Me.cbIgnoreNonResp.TabIndex = 66
        Me.cbIgnoreNonResp.Text = "Ignore non-responders"
        Me.cbIgnoreNonResp.UseVisualStyleBackColor = True
        '
        'pnlEmail
        '
        Me.pnlEmail.Controls.Add(Me.txtYourEmail)
        Me.pnlEmail.Controls.Add(Me.chkReports)
        Me.pnlEmail.Controls.Add(Me.lblYourEmail)
        Me.pnlEmail.Controls.Add(Me.rdoTop)
        Me.pnlEmail.Controls.Add(Me.txtCommonMsg)
        Me.pnlEmail.Controls.Add(Me.rdoBottom)
        Me.pnlEmail.Controls.Add(Me.chkCommonMsg)
        Me.pnlEmail.Location = New System.Drawing.Point(13, 129)
        Me.pnlEmail.Name = "pnlEmail"
        Me.pnlEmail.Size = New System.Drawing.Size(490, 116)
        Me.pnlEmail.TabIndex = 62
        '
        'txtYourEmail
        '
        Me.txtYourEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtYourEmail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtYourEmail.Enabled = False
        Me.txtYourEmail.Location = New System.Drawing.Point(171, 31)
        Me.txtYourEmail.Name = "txtYourEmail"
        Me.txtYourEmail.Size = New System.Drawing.Size(313, 20)
        Me.txtYourEmail.TabIndex = 4
        '
        'chkReports
        '
        Me.chkReports.Enabled = False
        Me.chkReports.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkReports.Location = New System.Drawing.Point(3, -3)
        Me.chkReports.Name = "chkReports"
        Me.chkReports.Size = New System.Drawing.Size(487, 20)
        Me.chkReports.TabIndex = 3
        Me.chkReports.Text = "Email individualized reports to students through WebCT"
        '
        'lblYourEmail
        '
        Me.lblYourEmail.Enabled = False
        Me.lblYourEmail.Location = New System.Drawing.Point(16, 33)
        Me.lblYourEmail.Name = "lblYourEmail"
        Me.lblYourEmail.Size = New System.Drawing.Size(149, 13)
        Me.lblYourEmail.TabIndex = 57
        Me.lblYourEmail.Text = "Your Email Address:"
        '
        'rdoTop
        '
        Me.rdoTop.Checked = True
        Me.rdoTop.Enabled = False
        Me.rdoTop.Location = New System.Drawing.Point(47, 76)
        Me.rdoTop.Name = "rdoTop"
        Me.rdoTop.Size = New System.Drawing.Size(161, 17)
        Me.rdoTop.TabIndex = 6
        Me.rdoTop.TabStop = True
        Me.rdoTop.Text = "Top of Report"
        Me.rdoTop.UseVisualStyleBackColor = True
        '
        'txtCommonMsg
        '
        Me.txtCommonMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCommonMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCommonMsg.Enabled = False
        Me.txtCommonMsg.Location = New System.Drawing.Point(214, 75)
        Me.txtCommonMsg.Multiline = True
        Me.txtCommonMsg.Name = "txtCommonMsg"
        Me.txtCommonMsg.Size = New System.Drawing.Size(270, 37)
        Me.txtCommonMsg.TabIndex = 8
        '
        'rdoBottom
        '
        Me.rdoBottom.Enabled = False
        Me.rdoBottom.Location = New System.Drawing.Point(47, 96)
        Me.rdoBottom.Name = "rdoBottom"
        Me.rdoBottom.Size = New System.Drawing.Size(161, 17)
        Me.rdoBottom.TabIndex = 7
        Me.rdoBottom.Text = "Bottom of Report"
        Me.rdoBottom.UseVisualStyleBackColor = True
        '
        'chkCommonMsg
        '
        Me.chkCommonMsg.Enabled = False
        Me.chkCommonMsg.Location = New System.Drawing.Point(19, 54)
        Me.chkCommonMsg.Name = "chkCommonMsg"
        Me.chkCommonMsg.Size = New System.Drawing.Size(465, 17)
        Me.chkCommonMsg.TabIndex = 5
        Me.chkCommonMsg.Text = "Include Common Message:"
        Me.chkCommonMsg.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnFindTest)
        Me.Panel1.Controls.Add(Me.rdoNewCol)
        Me.Panel1.Controls.Add(Me.rdoExistingCol)
        Me.Panel1.Controls.Add(Me.cboExistingCols)
        Me.Panel1.Controls.Add(Me.txtCol)
        Me.Panel1.Controls.Add(Me.txtMax)
        Me.Panel1.Controls.Add(Me.lblMax)
        Me.Panel1.Location = New System.Drawing.Point(12, 69)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(490, 54)
        Me.Panel1.TabIndex = 61
        '
        'btnFindTest
        '
        Me.btnFindTest.Location = New System.Drawing.Point(384, 28)
        Me.btnFindTest.Name = "btnFindTest"
        Me.btnFindTest.Size = New System.Drawing.Size(101, 23)
        Me.btnFindTest.TabIndex = 61
        Me.btnFindTest.Text = "Find"
        Me.btnFindTest.UseVisualStyleBackColor = True
        '
        'rdoNewCol
        '
        Me.rdoNewCol.AutoSize = True
        Me.rdoNewCol.Checked = True
        Me.rdoNewCol.Enabled = False
        Me.rdoNewCol.Location = New System.Drawing.Point(6, 6)
        Me.rdoNewCol.Name = "rdoNewCol"
        Me.rdoNewCol.Size = New System.Drawing.Size(70, 17)
        Me.rdoNewCol.TabIndex = 60
        Me.rdoNewCol.TabStop = True
        Me.rdoNewCol.Text = "New Item"
        Me.rdoNewCol.UseVisualStyleBackColor = True
        '
        'rdoExistingCol
        '
        Me.rdoExistingCol.AutoSize = True
        Me.rdoExistingCol.Enabled = False
        Me.rdoExistingCol.Location = New System.Drawing.Point(6, 31)
        Me.rdoExistingCol.Name = "rdoExistingCol"
        Me.rdoExistingCol.Size = New System.Drawing.Size(84, 17)
        Me.rdoExistingCol.TabIndex = 59
        Me.rdoExistingCol.Text = "Existing Item"
        Me.rdoExistingCol.UseVisualStyleBackColor = True
        '
        'cboExistingCols
        '
        Me.cboExistingCols.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExistingCols.Enabled = False
        Me.cboExistingCols.FormattingEnabled = True
        Me.cboExistingCols.Location = New System.Drawing.Point(141, 29)
        Me.cboExistingCols.MaximumSize = New System.Drawing.Size(218, 0)
        Me.cboExistingCols.Name = "cboExistingCols"
        Me.cboExistingCols.Size = New System.Drawing.Size(218, 21)
        Me.cboExistingCols.TabIndex = 58
        '
        'txtCol
        '
        Me.txtCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCol.Enabled = False
        Me.txtCol.Location = New System.Drawing.Point(141, 5)
        Me.txtCol.Name = "txtCol"
        Me.txtCol.Size = New System.Drawing.Size(129, 20)
        Me.txtCol.TabIndex = 1
        '
        'txtMax
        '
        Me.txtMax.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.txtMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMax.Enabled = False
        Me.txtMax.Location = New System.Drawing.Point(384, 5)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(100, 20)
        Me.txtMax.TabIndex = 2
        '
        'lblMax
        '
        Me.lblMax.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMax.Enabled = False
        Me.lblMax.Location = New System.Drawing.Point(277, 8)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(103, 16)
        Me.lblMax.TabIndex = 19
        Me.lblMax.Text = "Maximum Value:"
        '
        'chkAddGrade
        '
        Me.chkAddGrade.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAddGrade.Location = New System.Drawing.Point(16, 47)
        Me.chkAddGrade.Name = "chkAddGrade"
        Me.chkAddGrade.Size = New System.Drawing.Size(481, 24)
        Me.chkAddGrade.TabIndex = 0
        Me.chkAddGrade.Text = "Add grades shown above to WebCT gradebook"
        '
        'lvPreview
        '
        Me.lvPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvPreview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colLMSID, Me.colLastName, Me.colFirstName, Me.colScore})
        Me.lvPreview.FullRowSelect = True
        Me.lvPreview.HideSelection = False
        Me.lvPreview.Location = New System.Drawing.Point(17, 106)
        Me.lvPreview.Name = "lvPreview"
        Me.lvPreview.Size = New System.Drawing.Size(511, 161)
        Me.lvPreview.TabIndex = 59
        Me.lvPreview.UseCompatibleStateImageBehavior = False
        Me.lvPreview.View = System.Windows.Forms.View.Details
        '
        'colLMSID
        '
        Me.colLMSID.Text = "LMS ID"
        Me.colLMSID.Width = 123
        '
        'colLastName
        '
        Me.colLastName.Text = "Last Name"
        Me.colLastName.Width = 175
        '
        'colFirstName
        '
        Me.colFirstName.Text = "First Name"
        Me.colFirstName.Width = 175
        '
        'colScore
        '
        Me.colScore.Text = "Score"
        Me.colScore.Width = 91
        '
        'lblExportHeader
        '
        Me.lblExportHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblExportHeader.Location = New System.Drawing.Point(5, 8)
        Me.lblExportHeader.Name = "lblExportHeader"
        Me.lblExportHeader.Size = New System.Drawing.Size(523, 24)
        Me.lblExportHeader.TabIndex = 58
        Me.lblExportHeader.Text = "LMS Export Preview/Options"
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.pnlExport)
        Me.pnlMain.Controls.Add(Me.pnlSelectAction)
        Me.pnlMain.Controls.Add(Me.pnlLogin)
        Me.pnlMain.Controls.Add(Me.loadImage)
        Me.pnlMain.Controls.Add(Me.pnlAltLogin)
        Me.pnlMain.Controls.Add(Me.pnlLMS)
        Me.pnlMain.Controls.Add(Me.btnBack)
        Me.pnlMain.Controls.Add(Me.btnNext)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.pnlCourseSelect)
        Me.pnlMain.Location = New System.Drawing.Point(12, 12)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(562, 583)
        Me.pnlMain.TabIndex = 4
        '
        'loadImage
        '
        Me.loadImage.Image = My.Resources.Resources.loader
        Me.loadImage.Location = New System.Drawing.Point(521, 23)
        Me.loadImage.Name = "loadImage"
        Me.loadImage.Size = New System.Drawing.Size(25, 18)
        Me.loadImage.TabIndex = 67
        Me.loadImage.TabStop = False
        Me.loadImage.Visible = False
        '
        'pnlAltLogin
        '
        Me.pnlAltLogin.Controls.Add(Me.browserAltLogin)
        Me.pnlAltLogin.Controls.Add(Me.lblAltLogin)
        Me.pnlAltLogin.Controls.Add(Me.lblAltLoginHeader)
        Me.pnlAltLogin.Location = New System.Drawing.Point(3, 3)
        Me.pnlAltLogin.Name = "pnlAltLogin"
        Me.pnlAltLogin.Size = New System.Drawing.Size(551, 273)
        Me.pnlAltLogin.TabIndex = 38
        '
        'browserAltLogin
        '
        Me.browserAltLogin.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.browserAltLogin.IsWebBrowserContextMenuEnabled = False
        Me.browserAltLogin.Location = New System.Drawing.Point(1, 85)
        Me.browserAltLogin.MinimumSize = New System.Drawing.Size(20, 20)
        Me.browserAltLogin.Name = "browserAltLogin"
        Me.browserAltLogin.Size = New System.Drawing.Size(547, 188)
        Me.browserAltLogin.TabIndex = 40
        '
        'lblAltLogin
        '
        Me.lblAltLogin.Location = New System.Drawing.Point(24, 54)
        Me.lblAltLogin.Name = "lblAltLogin"
        Me.lblAltLogin.Size = New System.Drawing.Size(500, 26)
        Me.lblAltLogin.TabIndex = 39
        Me.lblAltLogin.Text = "Please login using the form below. When you are finished, click Next."
        '
        'lblAltLoginHeader
        '
        Me.lblAltLoginHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltLoginHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblAltLoginHeader.Location = New System.Drawing.Point(10, 15)
        Me.lblAltLoginHeader.Name = "lblAltLoginHeader"
        Me.lblAltLoginHeader.Size = New System.Drawing.Size(392, 24)
        Me.lblAltLoginHeader.TabIndex = 38
        Me.lblAltLoginHeader.Text = "Learning Management System Login"
        '
        'pnlLMS
        '
        Me.pnlLMS.Controls.Add(Me.lblSelectLMS)
        Me.pnlLMS.Controls.Add(Me.gbLMSSettings)
        Me.pnlLMS.Location = New System.Drawing.Point(3, 3)
        Me.pnlLMS.Name = "pnlLMS"
        Me.pnlLMS.Size = New System.Drawing.Size(553, 275)
        Me.pnlLMS.TabIndex = 39
        '
        'lblSelectLMS
        '
        Me.lblSelectLMS.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectLMS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblSelectLMS.Location = New System.Drawing.Point(10, 15)
        Me.lblSelectLMS.Name = "lblSelectLMS"
        Me.lblSelectLMS.Size = New System.Drawing.Size(392, 24)
        Me.lblSelectLMS.TabIndex = 39
        Me.lblSelectLMS.Text = "Learning Management System Logout"
        '
        'gbLMSSettings
        '
        Me.gbLMSSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbLMSSettings.Controls.Add(Me.cboLMS)
        Me.gbLMSSettings.Controls.Add(Me.lblServerName)
        Me.gbLMSSettings.Controls.Add(Me.txtServer)
        Me.gbLMSSettings.Controls.Add(Me.lblLMS)
        Me.gbLMSSettings.Location = New System.Drawing.Point(18, 73)
        Me.gbLMSSettings.Name = "gbLMSSettings"
        Me.gbLMSSettings.Size = New System.Drawing.Size(515, 187)
        Me.gbLMSSettings.TabIndex = 1
        Me.gbLMSSettings.TabStop = False
        Me.gbLMSSettings.Text = "Learning Management System Information"
        '
        'cboLMS
        '
        Me.cboLMS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLMS.FormattingEnabled = True
        Me.cboLMS.Location = New System.Drawing.Point(153, 63)
        Me.cboLMS.Name = "cboLMS"
        Me.cboLMS.Size = New System.Drawing.Size(346, 21)
        Me.cboLMS.TabIndex = 0
        '
        'lblServerName
        '
        Me.lblServerName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblServerName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServerName.ForeColor = System.Drawing.Color.Black
        Me.lblServerName.Location = New System.Drawing.Point(5, 92)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(143, 24)
        Me.lblServerName.TabIndex = 27
        Me.lblServerName.Text = "Server Name (IP):"
        Me.lblServerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtServer
        '
        Me.txtServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtServer.Enabled = False
        Me.txtServer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServer.ForeColor = System.Drawing.Color.Black
        Me.txtServer.Location = New System.Drawing.Point(153, 96)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(346, 21)
        Me.txtServer.TabIndex = 1
        '
        'lblLMS
        '
        Me.lblLMS.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblLMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLMS.ForeColor = System.Drawing.Color.Black
        Me.lblLMS.Location = New System.Drawing.Point(5, 60)
        Me.lblLMS.Name = "lblLMS"
        Me.lblLMS.Size = New System.Drawing.Size(143, 24)
        Me.lblLMS.TabIndex = 31
        Me.lblLMS.Text = "Management System:"
        Me.lblLMS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmLMS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(26, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(586, 617)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(592, 400)
        Me.Name = "frmLMS"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Learning Management System"
        Me.pnlLogin.ResumeLayout(False)
        Me.gbLogin.ResumeLayout(False)
        Me.gbLogin.PerformLayout()
        Me.pnlSelectAction.ResumeLayout(False)
        Me.gbSelectAction.ResumeLayout(False)
        Me.pnlCourseSelect.ResumeLayout(False)
        Me.pnlExport.ResumeLayout(False)
        Me.gbSession.ResumeLayout(False)
        Me.gbExpOpts.ResumeLayout(False)
        Me.pnlEmail.ResumeLayout(False)
        Me.pnlEmail.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.loadImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAltLogin.ResumeLayout(False)
        Me.pnlLMS.ResumeLayout(False)
        Me.gbLMSSettings.ResumeLayout(False)
        Me.gbLMSSettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents pnlSelectAction As System.Windows.Forms.Panel
    Friend WithEvents pnlCourseSelect As System.Windows.Forms.Panel
    Friend WithEvents pnlExport As System.Windows.Forms.Panel
    Friend WithEvents gbLogin As System.Windows.Forms.GroupBox
    Friend WithEvents chkSaveInfo As System.Windows.Forms.CheckBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblInstitution As System.Windows.Forms.Label
    Friend WithEvents cboInstitution As System.Windows.Forms.ComboBox
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents gbSelectAction As System.Windows.Forms.GroupBox
    Friend WithEvents rdoExport As System.Windows.Forms.RadioButton
    Friend WithEvents rdoImport As System.Windows.Forms.RadioButton
    Friend WithEvents lblLMSHeader As System.Windows.Forms.Label
    Friend WithEvents lblSelectCourse As System.Windows.Forms.Label
    Friend WithEvents lstCourses As System.Windows.Forms.ListBox
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents gbExpOpts As System.Windows.Forms.GroupBox
    Friend WithEvents txtYourEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblYourEmail As System.Windows.Forms.Label
    Friend WithEvents txtCommonMsg As System.Windows.Forms.TextBox
    Friend WithEvents chkCommonMsg As System.Windows.Forms.CheckBox
    Friend WithEvents txtCol As System.Windows.Forms.TextBox
    Friend WithEvents rdoBottom As System.Windows.Forms.RadioButton
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents rdoTop As System.Windows.Forms.RadioButton
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents chkReports As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddGrade As System.Windows.Forms.CheckBox
    Friend WithEvents lvPreview As System.Windows.Forms.ListView
    Friend WithEvents colLMSID As System.Windows.Forms.ColumnHeader
    Friend WithEvents colLastName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colScore As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblExportHeader As System.Windows.Forms.Label
    Friend WithEvents colFirstName As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbSession As System.Windows.Forms.GroupBox
    Friend WithEvents rdoOther As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCurrentSession As System.Windows.Forms.RadioButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblSession As System.Windows.Forms.Label
    Friend WithEvents cboExistingCols As System.Windows.Forms.ComboBox
    Friend WithEvents rdoNewCol As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExistingCol As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnFindTest As System.Windows.Forms.Button
    Friend WithEvents pnlEmail As System.Windows.Forms.Panel
    Friend WithEvents pnlAltLogin As System.Windows.Forms.Panel
    Friend WithEvents lblAltLogin As System.Windows.Forms.Label
    Friend WithEvents lblAltLoginHeader As System.Windows.Forms.Label
    Friend WithEvents browserAltLogin As System.Windows.Forms.WebBrowser
    Friend WithEvents cbIgnoreNonResp As System.Windows.Forms.CheckBox
    Friend WithEvents pnlLMS As System.Windows.Forms.Panel
    Friend WithEvents gbLMSSettings As System.Windows.Forms.GroupBox
    Friend WithEvents cboLMS As System.Windows.Forms.ComboBox
    Friend WithEvents lblServerName As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents lblLMS As System.Windows.Forms.Label
    Friend WithEvents lblSelectLMS As System.Windows.Forms.Label
    Friend WithEvents loadImage As System.Windows.Forms.PictureBox
    Friend WithEvents chkLoad As System.Windows.Forms.CheckBox
End Class
End Namespace
