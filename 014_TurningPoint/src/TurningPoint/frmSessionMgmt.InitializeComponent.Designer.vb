Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSessionMgmt))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Questions and Answers")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Participant Information")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Responses")
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Scores")
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Include Headers")
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlSendSessionFiles = New System.Windows.Forms.Panel
        Me.BtnSendFiles = New System.Windows.Forms.Button
        Me.TxtEmail = New System.Windows.Forms.TextBox
        Me.ChkAdd = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.EmailSessionView = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.lblEmailFile = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.optBackup = New System.Windows.Forms.RadioButton
        Me.optSessions = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlSessions = New System.Windows.Forms.Panel
        Me.BtnExtractPPP = New System.Windows.Forms.Button
        Me.lblRefresh = New System.Windows.Forms.Label
        Me.BtnExtractPartList = New System.Windows.Forms.Button
        Me.BtnClearBkUpSession = New System.Windows.Forms.Button
        Me.BtnExportSessionData = New System.Windows.Forms.Button
        Me.BtnExtractSessionXML = New System.Windows.Forms.Button
        Me.BtnMerge = New System.Windows.Forms.Button
        Me.ChkIncludePPT = New System.Windows.Forms.CheckBox
        Me.SessionView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BackupView = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ToolBar5 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.pnlExportStep1 = New System.Windows.Forms.Panel
        Me.lblCurScheme = New System.Windows.Forms.Label
        Me.QnAView = New System.Windows.Forms.ListView
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ChkUseSchemes = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.SchemeView = New System.Windows.Forms.ListView
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ToolBar3 = New System.Windows.Forms.ToolBar
        Me.tbbOpenExportScheme = New System.Windows.Forms.ToolBarButton
        Me.tbbDeleteExportScheme = New System.Windows.Forms.ToolBarButton
        Me.pnlExportStep2 = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.TabData = New System.Windows.Forms.TabControl
        Me.tabQuestions = New System.Windows.Forms.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.optAnsNone = New System.Windows.Forms.RadioButton
        Me.optAnsCor = New System.Windows.Forms.RadioButton
        Me.optAnsAll = New System.Windows.Forms.RadioButton
        Me.AnswerView = New System.Windows.Forms.ListView
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.QuestionView = New System.Windows.Forms.ListView
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.tabPartInfo = New System.Windows.Forms.TabPage
        Me.Partview = New System.Windows.Forms.ListView
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.PartViewPopupMenu = New System.Windows.Forms.ContextMenu
        Me.PartListRefresh = New System.Windows.Forms.MenuItem
        Me.IndView = New System.Windows.Forms.ListView
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader
        Me.tabResponses = New System.Windows.Forms.TabPage
        Me.ResultsView = New System.Windows.Forms.ListView
        Me.pnlResults = New System.Windows.Forms.Panel
        Me.optVertical = New System.Windows.Forms.RadioButton
        Me.optHorizontal = New System.Windows.Forms.RadioButton
        Me.tabScores = New System.Windows.Forms.TabPage
        Me.Bonusview = New System.Windows.Forms.ListView
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.pnlScore = New System.Windows.Forms.Panel
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtScale0 = New System.Windows.Forms.ComboBox
        Me.txtScale1 = New System.Windows.Forms.ComboBox
        Me.txtScale2 = New System.Windows.Forms.ComboBox
        Me.txtScale3 = New System.Windows.Forms.ComboBox
        Me.txtScale4 = New System.Windows.Forms.ComboBox
        Me.txtScale5 = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.chkScoreFormat2 = New System.Windows.Forms.CheckBox
        Me.chkScoreFormat1 = New System.Windows.Forms.CheckBox
        Me.chkScoreFormat0 = New System.Windows.Forms.CheckBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.txtTotpoints = New System.Windows.Forms.TextBox
        Me.lblTotPoints = New System.Windows.Forms.Label
        Me.optPVALS = New System.Windows.Forms.RadioButton
        Me.optCI = New System.Windows.Forms.RadioButton
        Me.tabHeaders = New System.Windows.Forms.TabPage
        Me.AddHeadersLink = New System.Windows.Forms.LinkLabel
        Me.HeadersGrid = New System.Windows.Forms.DataGridView
        Me.colHeaders = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlExportStep3 = New System.Windows.Forms.Panel
        Me.pnlText = New System.Windows.Forms.Panel
        Me.optText2 = New System.Windows.Forms.RadioButton
        Me.optText1 = New System.Windows.Forms.RadioButton
        Me.optText0 = New System.Windows.Forms.RadioButton
        Me.lblRespType = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optChars = New System.Windows.Forms.RadioButton
        Me.optNumeric = New System.Windows.Forms.RadioButton
        Me.txtExample = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.pnlJoin = New System.Windows.Forms.Panel
        Me.txtJoin = New System.Windows.Forms.TextBox
        Me.optJoin2 = New System.Windows.Forms.RadioButton
        Me.optJoin4 = New System.Windows.Forms.RadioButton
        Me.optJoin1 = New System.Windows.Forms.RadioButton
        Me.optJoin3 = New System.Windows.Forms.RadioButton
        Me.optJoin0 = New System.Windows.Forms.RadioButton
        Me.pnlFixed = New System.Windows.Forms.Panel
        Me.txtFixed = New System.Windows.Forms.TextBox
        Me.optFixed2 = New System.Windows.Forms.RadioButton
        Me.optFixed4 = New System.Windows.Forms.RadioButton
        Me.optFixed1 = New System.Windows.Forms.RadioButton
        Me.optFixed3 = New System.Windows.Forms.RadioButton
        Me.optFixed0 = New System.Windows.Forms.RadioButton
        Me.optFixWid = New System.Windows.Forms.RadioButton
        Me.pnlDelimiter = New System.Windows.Forms.Panel
        Me.txtDelimiter = New System.Windows.Forms.TextBox
        Me.optDelimiter2 = New System.Windows.Forms.RadioButton
        Me.optDelimiter4 = New System.Windows.Forms.RadioButton
        Me.optDelimiter1 = New System.Windows.Forms.RadioButton
        Me.optDelimiter3 = New System.Windows.Forms.RadioButton
        Me.optDelimiter0 = New System.Windows.Forms.RadioButton
        Me.optDelFor = New System.Windows.Forms.RadioButton
        Me.DataView = New System.Windows.Forms.ListView
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.ToolBar2 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.pnlExportStep4 = New System.Windows.Forms.Panel
        Me.txtExport = New System.Windows.Forms.TextBox
        Me.lblCurScheme2 = New System.Windows.Forms.Label
        Me.ToolBar4 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton
        Me.Label30 = New System.Windows.Forms.Label
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlEditSession = New System.Windows.Forms.Panel
        Me.lblIVal = New System.Windows.Forms.Label
        Me.lblCVal = New System.Windows.Forms.Label
        Me.btnSaveEditedSession = New System.Windows.Forms.Button
        Me.lblEditAnsInfo = New System.Windows.Forms.Label
        Me.lblEditQuesInfo = New System.Windows.Forms.Label
        Me.EditAnsView = New System.Windows.Forms.ListView
        Me.ColumnHeader19 = New System.Windows.Forms.ColumnHeader
        Me.EditAnsMenu = New System.Windows.Forms.ContextMenu
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuGotToKeepEmSeparated = New System.Windows.Forms.MenuItem
        Me.mnuChgKeys = New System.Windows.Forms.MenuItem
        Me.mnuChgRange = New System.Windows.Forms.MenuItem
        Me.EditQuesView = New System.Windows.Forms.ListView
        Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader
        Me.EditQuesMenu = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItemChgCVal = New System.Windows.Forms.MenuItem
        Me.MenuItemChgIVal = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.Label6 = New System.Windows.Forms.Label
        Me.tmrCmdLine = New System.Windows.Forms.Timer(Me.components)
        Me.btnFinish = New System.Windows.Forms.Button
        Me.linkReps = New System.Windows.Forms.LinkLabel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.pnlSendSessionFiles.SuspendLayout()
        Me.pnlSessions.SuspendLayout()
        Me.pnlExportStep1.SuspendLayout()
        Me.pnlExportStep2.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.tabQuestions.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tabPartInfo.SuspendLayout()
        Me.tabResponses.SuspendLayout()
        Me.pnlResults.SuspendLayout()
        Me.tabScores.SuspendLayout()
        Me.pnlScore.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tabHeaders.SuspendLayout()
        CType(Me.HeadersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportStep3.SuspendLayout()
        Me.pnlText.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlJoin.SuspendLayout()
        Me.pnlFixed.SuspendLayout()
        Me.pnlDelimiter.SuspendLayout()
        Me.pnlExportStep4.SuspendLayout()
        Me.pnlEditSession.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'PBar
        '
        Me.PBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar.Location = New System.Drawing.Point(219, 14)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(188, 12)
        Me.PBar.TabIndex = 9
        Me.PBar.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(15, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(638, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Send TurningPoint Session File(s)"
        '
        'pnlSendSessionFiles
        '
        Me.pnlSendSessionFiles.BackColor = System.Drawing.Color.White
        Me.pnlSendSessionFiles.Controls.Add(Me.BtnSendFiles)
        Me.pnlSendSessionFiles.Controls.Add(Me.Label2)
        Me.pnlSendSessionFiles.Controls.Add(Me.TxtEmail)
        Me.pnlSendSessionFiles.Controls.Add(Me.ChkAdd)
        Me.pnlSendSessionFiles.Controls.Add(Me.Label4)
        Me.pnlSendSessionFiles.Controls.Add(Me.EmailSessionView)
        Me.pnlSendSessionFiles.Controls.Add(Me.lblEmailFile)
        Me.pnlSendSessionFiles.Controls.Add(Me.Label5)
        Me.pnlSendSessionFiles.Controls.Add(Me.Label7)
        Me.pnlSendSessionFiles.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlSendSessionFiles.Location = New System.Drawing.Point(18, 12)
        Me.pnlSendSessionFiles.Name = "pnlSendSessionFiles"
        Me.pnlSendSessionFiles.Size = New System.Drawing.Size(650, 353)
        Me.pnlSendSessionFiles.TabIndex = 6
        Me.pnlSendSessionFiles.Visible = False
        '
        'BtnSendFiles
        '
        Me.BtnSendFiles.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnSendFiles.Location = New System.Drawing.Point(16, 314)
        Me.BtnSendFiles.Name = "BtnSendFiles"
        Me.BtnSendFiles.Size = New System.Drawing.Size(136, 24)
        Me.BtnSendFiles.TabIndex = 15
        Me.BtnSendFiles.Text = "Send File(s)"
        '
        'TxtEmail
        '
        Me.TxtEmail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtEmail.Location = New System.Drawing.Point(16, 72)
        Me.TxtEmail.Name = "TxtEmail"
        Me.TxtEmail.Size = New System.Drawing.Size(624, 21)
        Me.TxtEmail.TabIndex = 7
        '
        'ChkAdd
        '
        Me.ChkAdd.Checked = True
        Me.ChkAdd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkAdd.Location = New System.Drawing.Point(16, 280)
        Me.ChkAdd.Name = "ChkAdd"
        Me.ChkAdd.Size = New System.Drawing.Size(624, 16)
        Me.ChkAdd.TabIndex = 11
        Me.ChkAdd.Text = "Add a message to the e-mail"
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(16, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(624, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Step 1 - Enter recipient's e-mail address"
        '
        'EmailSessionView
        '
        Me.EmailSessionView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EmailSessionView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
        Me.EmailSessionView.FullRowSelect = True
        Me.EmailSessionView.Location = New System.Drawing.Point(16, 124)
        Me.EmailSessionView.Name = "EmailSessionView"
        Me.EmailSessionView.Size = New System.Drawing.Size(624, 128)
        Me.EmailSessionView.TabIndex = 13
        Me.EmailSessionView.UseCompatibleStateImageBehavior = False
        Me.EmailSessionView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Tag = "ColumnHeader5"
        Me.ColumnHeader5.Text = "Name"
        Me.ColumnHeader5.Width = 602
        '
        'lblEmailFile
        '
        Me.lblEmailFile.BackColor = System.Drawing.Color.Transparent
        Me.lblEmailFile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEmailFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmailFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblEmailFile.Location = New System.Drawing.Point(392, 304)
        Me.lblEmailFile.Name = "lblEmailFile"
        Me.lblEmailFile.Size = New System.Drawing.Size(257, 16)
        Me.lblEmailFile.TabIndex = 14
        Me.lblEmailFile.Text = "Send File(s)"
        Me.lblEmailFile.Visible = False
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(16, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(624, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Step 2 - Select session file(s) to send"
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(16, 264)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(624, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Step 3 - Choose option and send"
        '
        'optBackup
        '
        Me.optBackup.BackColor = System.Drawing.Color.White
        Me.optBackup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optBackup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBackup.Location = New System.Drawing.Point(378, 47)
        Me.optBackup.Name = "optBackup"
        Me.optBackup.Size = New System.Drawing.Size(271, 24)
        Me.optBackup.TabIndex = 5
        Me.optBackup.Text = "My Backup Session Files"
        Me.optBackup.UseVisualStyleBackColor = False
        '
        'optSessions
        '
        Me.optSessions.BackColor = System.Drawing.Color.White
        Me.optSessions.Checked = True
        Me.optSessions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optSessions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSessions.Location = New System.Drawing.Point(378, 28)
        Me.optSessions.Name = "optSessions"
        Me.optSessions.Size = New System.Drawing.Size(271, 24)
        Me.optSessions.TabIndex = 4
        Me.optSessions.TabStop = True
        Me.optSessions.Text = "My Session Files"
        Me.optSessions.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(15, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(245, 23)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Please select your session(s)"
        '
        'pnlSessions
        '
        Me.pnlSessions.BackColor = System.Drawing.Color.White
        Me.pnlSessions.Controls.Add(Me.BtnExtractPPP)
        Me.pnlSessions.Controls.Add(Me.lblRefresh)
        Me.pnlSessions.Controls.Add(Me.BtnExtractPartList)
        Me.pnlSessions.Controls.Add(Me.BtnClearBkUpSession)
        Me.pnlSessions.Controls.Add(Me.BtnExportSessionData)
        Me.pnlSessions.Controls.Add(Me.BtnExtractSessionXML)
        Me.pnlSessions.Controls.Add(Me.BtnMerge)
        Me.pnlSessions.Controls.Add(Me.ChkIncludePPT)
        Me.pnlSessions.Controls.Add(Me.Label3)
        Me.pnlSessions.Controls.Add(Me.SessionView)
        Me.pnlSessions.Controls.Add(Me.BackupView)
        Me.pnlSessions.Controls.Add(Me.optBackup)
        Me.pnlSessions.Controls.Add(Me.optSessions)
        Me.pnlSessions.Controls.Add(Me.ToolBar5)
        Me.pnlSessions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlSessions.Location = New System.Drawing.Point(18, 12)
        Me.pnlSessions.Name = "pnlSessions"
        Me.pnlSessions.Size = New System.Drawing.Size(650, 353)
        Me.pnlSessions.TabIndex = 7
        '
        'BtnExtractPPP
        '
        Me.BtnExtractPPP.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnExtractPPP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnExtractPPP.Location = New System.Drawing.Point(224, 320)
        Me.BtnExtractPPP.Name = "BtnExtractPPP"
        Me.BtnExtractPPP.Size = New System.Drawing.Size(224, 30)
        Me.BtnExtractPPP.TabIndex = 38
        Me.BtnExtractPPP.Text = "Extract PowerPoint Presentation"
        Me.BtnExtractPPP.Visible = False
        '
        'lblRefresh
        '
        Me.lblRefresh.Location = New System.Drawing.Point(74, 38)
        Me.lblRefresh.Name = "lblRefresh"
        Me.lblRefresh.Size = New System.Drawing.Size(283, 26)
        Me.lblRefresh.TabIndex = 42
        Me.lblRefresh.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'BtnExtractPartList
        '
        Me.BtnExtractPartList.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnExtractPartList.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnExtractPartList.Location = New System.Drawing.Point(428, 336)
        Me.BtnExtractPartList.Name = "BtnExtractPartList"
        Me.BtnExtractPartList.Size = New System.Drawing.Size(189, 30)
        Me.BtnExtractPartList.TabIndex = 41
        Me.BtnExtractPartList.Text = "Extract PList"
        Me.BtnExtractPartList.Visible = False
        '
        'BtnClearBkUpSession
        '
        Me.BtnClearBkUpSession.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnClearBkUpSession.Location = New System.Drawing.Point(421, 318)
        Me.BtnClearBkUpSession.Name = "BtnClearBkUpSession"
        Me.BtnClearBkUpSession.Size = New System.Drawing.Size(220, 30)
        Me.BtnClearBkUpSession.TabIndex = 40
        Me.BtnClearBkUpSession.Text = "Clear Backup Session(s)"
        Me.BtnClearBkUpSession.Visible = False
        '
        'BtnExportSessionData
        '
        Me.BtnExportSessionData.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnExportSessionData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnExportSessionData.Location = New System.Drawing.Point(152, 320)
        Me.BtnExportSessionData.Name = "BtnExportSessionData"
        Me.BtnExportSessionData.Size = New System.Drawing.Size(179, 30)
        Me.BtnExportSessionData.TabIndex = 39
        Me.BtnExportSessionData.Text = "Export Session Data"
        Me.BtnExportSessionData.Visible = False
        '
        'BtnExtractSessionXML
        '
        Me.BtnExtractSessionXML.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnExtractSessionXML.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnExtractSessionXML.Location = New System.Drawing.Point(8, 318)
        Me.BtnExtractSessionXML.Name = "BtnExtractSessionXML"
        Me.BtnExtractSessionXML.Size = New System.Drawing.Size(182, 30)
        Me.BtnExtractSessionXML.TabIndex = 37
        Me.BtnExtractSessionXML.Text = "Extract Session XML File"
        Me.BtnExtractSessionXML.Visible = False
        '
        'BtnMerge
        '
        Me.BtnMerge.AutoSize = True
        Me.BtnMerge.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnMerge.Location = New System.Drawing.Point(400, 320)
        Me.BtnMerge.Name = "BtnMerge"
        Me.BtnMerge.Size = New System.Drawing.Size(64, 24)
        Me.BtnMerge.TabIndex = 36
        Me.BtnMerge.Text = "Merge"
        Me.BtnMerge.Visible = False
        '
        'ChkIncludePPT
        '
        Me.ChkIncludePPT.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ChkIncludePPT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkIncludePPT.Location = New System.Drawing.Point(101, 318)
        Me.ChkIncludePPT.Name = "ChkIncludePPT"
        Me.ChkIncludePPT.Size = New System.Drawing.Size(539, 34)
        Me.ChkIncludePPT.TabIndex = 35
        Me.ChkIncludePPT.Text = "Include PowerPoint Presentations (This could increase the size of the merged sess" & _
            "ion dramatically)"
        Me.ChkIncludePPT.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ChkIncludePPT.Visible = False
        '
        'SessionView
        '
        Me.SessionView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SessionView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.SessionView.FullRowSelect = True
        Me.SessionView.HideSelection = False
        Me.SessionView.Location = New System.Drawing.Point(8, 72)
        Me.SessionView.Name = "SessionView"
        Me.SessionView.Size = New System.Drawing.Size(632, 240)
        Me.SessionView.SmallImageList = Me.ImageList1
        Me.SessionView.TabIndex = 6
        Me.SessionView.UseCompatibleStateImageBehavior = False
        Me.SessionView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Tag = "ColumnHeader1"
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 420
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = "ColumnHeader2"
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 135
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
        '
        'BackupView
        '
        Me.BackupView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BackupView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.BackupView.FullRowSelect = True
        Me.BackupView.HideSelection = False
        Me.BackupView.Location = New System.Drawing.Point(8, 72)
        Me.BackupView.Name = "BackupView"
        Me.BackupView.Size = New System.Drawing.Size(632, 240)
        Me.BackupView.SmallImageList = Me.ImageList1
        Me.BackupView.TabIndex = 11
        Me.BackupView.UseCompatibleStateImageBehavior = False
        Me.BackupView.View = System.Windows.Forms.View.Details
        Me.BackupView.Visible = False
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 420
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
        Me.ToolBar5.Location = New System.Drawing.Point(8, 47)
        Me.ToolBar5.Name = "ToolBar5"
        Me.ToolBar5.ShowToolTips = True
        Me.ToolBar5.Size = New System.Drawing.Size(56, 29)
        Me.ToolBar5.TabIndex = 34
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.ImageIndex = 7
        Me.ToolBarButton11.Name = "ToolBarButton11"
        Me.ToolBarButton11.Tag = "Open Scheme"
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.ImageIndex = 6
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Tag = "Delete Scheme"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Multiselect = True
        '
        'pnlExportStep1
        '
        Me.pnlExportStep1.BackColor = System.Drawing.Color.White
        Me.pnlExportStep1.Controls.Add(Me.lblCurScheme)
        Me.pnlExportStep1.Controls.Add(Me.QnAView)
        Me.pnlExportStep1.Controls.Add(Me.ChkUseSchemes)
        Me.pnlExportStep1.Controls.Add(Me.Label15)
        Me.pnlExportStep1.Controls.Add(Me.Label16)
        Me.pnlExportStep1.Controls.Add(Me.SchemeView)
        Me.pnlExportStep1.Controls.Add(Me.ToolBar3)
        Me.pnlExportStep1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.pnlExportStep1, "Load an export scheme")
        Me.pnlExportStep1.Location = New System.Drawing.Point(18, 12)
        Me.pnlExportStep1.Name = "pnlExportStep1"
        Me.HelpProvider1.SetShowHelp(Me.pnlExportStep1, True)
        Me.pnlExportStep1.Size = New System.Drawing.Size(650, 353)
        Me.pnlExportStep1.TabIndex = 9
        Me.pnlExportStep1.Visible = False
        '
        'lblCurScheme
        '
        Me.lblCurScheme.AutoEllipsis = True
        Me.lblCurScheme.Location = New System.Drawing.Point(301, 178)
        Me.lblCurScheme.Name = "lblCurScheme"
        Me.lblCurScheme.Size = New System.Drawing.Size(347, 16)
        Me.lblCurScheme.TabIndex = 34
        Me.lblCurScheme.Text = "Current Scheme: none"
        '
        'QnAView
        '
        Me.QnAView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.QnAView.CheckBoxes = True
        Me.QnAView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6})
        Me.QnAView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        ListViewItem1.Checked = True
        ListViewItem1.StateImageIndex = 1
        ListViewItem2.Checked = True
        ListViewItem2.StateImageIndex = 1
        ListViewItem3.Checked = True
        ListViewItem3.StateImageIndex = 1
        ListViewItem4.Checked = True
        ListViewItem4.StateImageIndex = 1
        ListViewItem5.StateImageIndex = 0
        Me.QnAView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5})
        Me.QnAView.Location = New System.Drawing.Point(8, 59)
        Me.QnAView.Name = "QnAView"
        Me.QnAView.Size = New System.Drawing.Size(640, 114)
        Me.QnAView.TabIndex = 18
        Me.QnAView.UseCompatibleStateImageBehavior = False
        Me.QnAView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Tag = "ColumnHeader6"
        Me.ColumnHeader6.Text = "Data Group"
        Me.ColumnHeader6.Width = 620
        '
        'ChkUseSchemes
        '
        Me.ChkUseSchemes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkUseSchemes.Location = New System.Drawing.Point(8, 173)
        Me.ChkUseSchemes.Name = "ChkUseSchemes"
        Me.ChkUseSchemes.Size = New System.Drawing.Size(215, 24)
        Me.ChkUseSchemes.TabIndex = 15
        Me.ChkUseSchemes.Text = "Use export schemes"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.White
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(1, 2)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(648, 52)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Select export scheme or data group(s) to include"
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(66, 59)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(0, 13)
        Me.Label16.TabIndex = 12
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchemeView
        '
        Me.SchemeView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SchemeView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9})
        Me.SchemeView.Enabled = False
        Me.SchemeView.FullRowSelect = True
        Me.HelpProvider1.SetHelpString(Me.SchemeView, "Double Click on a scheme that you wish to use")
        Me.SchemeView.HideSelection = False
        Me.SchemeView.Location = New System.Drawing.Point(8, 199)
        Me.SchemeView.MultiSelect = False
        Me.SchemeView.Name = "SchemeView"
        Me.HelpProvider1.SetShowHelp(Me.SchemeView, True)
        Me.SchemeView.Size = New System.Drawing.Size(640, 129)
        Me.SchemeView.TabIndex = 11
        Me.SchemeView.UseCompatibleStateImageBehavior = False
        Me.SchemeView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Tag = "ColumnHeader8"
        Me.ColumnHeader8.Text = "Name"
        Me.ColumnHeader8.Width = 420
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Tag = "ColumnHeader9"
        Me.ColumnHeader9.Text = "Date"
        Me.ColumnHeader9.Width = 199
        '
        'ToolBar3
        '
        Me.ToolBar3.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar3.AutoSize = False
        Me.ToolBar3.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbOpenExportScheme, Me.tbbDeleteExportScheme})
        Me.ToolBar3.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar3.DropDownArrows = True
        Me.ToolBar3.Enabled = False
        Me.ToolBar3.ImageList = Me.ImageList1
        Me.ToolBar3.Location = New System.Drawing.Point(229, 172)
        Me.ToolBar3.Name = "ToolBar3"
        Me.ToolBar3.ShowToolTips = True
        Me.ToolBar3.Size = New System.Drawing.Size(56, 26)
        Me.ToolBar3.TabIndex = 33
        '
        'tbbOpenExportScheme
        '
        Me.tbbOpenExportScheme.ImageIndex = 7
        Me.tbbOpenExportScheme.Name = "tbbOpenExportScheme"
        Me.tbbOpenExportScheme.Tag = "Open Scheme"
        '
        'tbbDeleteExportScheme
        '
        Me.tbbDeleteExportScheme.ImageIndex = 6
        Me.tbbDeleteExportScheme.Name = "tbbDeleteExportScheme"
        Me.tbbDeleteExportScheme.Tag = "Delete Scheme"
        '
        'pnlExportStep2
        '
        Me.pnlExportStep2.BackColor = System.Drawing.Color.White
        Me.pnlExportStep2.Controls.Add(Me.Label9)
        Me.pnlExportStep2.Controls.Add(Me.Label11)
        Me.pnlExportStep2.Controls.Add(Me.TabData)
        Me.pnlExportStep2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.pnlExportStep2, "Load an export scheme")
        Me.pnlExportStep2.Location = New System.Drawing.Point(18, 12)
        Me.pnlExportStep2.Name = "pnlExportStep2"
        Me.HelpProvider1.SetShowHelp(Me.pnlExportStep2, True)
        Me.pnlExportStep2.Size = New System.Drawing.Size(650, 353)
        Me.pnlExportStep2.TabIndex = 10
        Me.pnlExportStep2.Visible = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(15, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(638, 23)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Include or exclude specific data from export..."
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(450, 59)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(0, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TabData
        '
        Me.TabData.Controls.Add(Me.tabQuestions)
        Me.TabData.Controls.Add(Me.tabPartInfo)
        Me.TabData.Controls.Add(Me.tabResponses)
        Me.TabData.Controls.Add(Me.tabScores)
        Me.TabData.Controls.Add(Me.tabHeaders)
        Me.TabData.Location = New System.Drawing.Point(8, 35)
        Me.TabData.Name = "TabData"
        Me.TabData.SelectedIndex = 0
        Me.TabData.Size = New System.Drawing.Size(640, 317)
        Me.TabData.TabIndex = 13
        '
        'tabQuestions
        '
        Me.tabQuestions.Controls.Add(Me.Panel2)
        Me.tabQuestions.Controls.Add(Me.AnswerView)
        Me.tabQuestions.Controls.Add(Me.QuestionView)
        Me.tabQuestions.Location = New System.Drawing.Point(4, 22)
        Me.tabQuestions.Name = "tabQuestions"
        Me.tabQuestions.Size = New System.Drawing.Size(632, 291)
        Me.tabQuestions.TabIndex = 0
        Me.tabQuestions.Text = "Q & A"
        Me.tabQuestions.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.optAnsNone)
        Me.Panel2.Controls.Add(Me.optAnsCor)
        Me.Panel2.Controls.Add(Me.optAnsAll)
        Me.Panel2.Location = New System.Drawing.Point(0, 255)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(632, 36)
        Me.Panel2.TabIndex = 3
        '
        'optAnsNone
        '
        Me.optAnsNone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAnsNone.Location = New System.Drawing.Point(429, 2)
        Me.optAnsNone.Name = "optAnsNone"
        Me.optAnsNone.Size = New System.Drawing.Size(168, 30)
        Me.optAnsNone.TabIndex = 2
        Me.optAnsNone.Text = "Do not show any answers"
        '
        'optAnsCor
        '
        Me.optAnsCor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAnsCor.Location = New System.Drawing.Point(204, 2)
        Me.optAnsCor.Name = "optAnsCor"
        Me.optAnsCor.Size = New System.Drawing.Size(205, 30)
        Me.optAnsCor.TabIndex = 1
        Me.optAnsCor.Text = "Show correct answers only"
        '
        'optAnsAll
        '
        Me.optAnsAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAnsAll.Location = New System.Drawing.Point(16, 2)
        Me.optAnsAll.Name = "optAnsAll"
        Me.optAnsAll.Size = New System.Drawing.Size(181, 30)
        Me.optAnsAll.TabIndex = 0
        Me.optAnsAll.Text = "Show all answers"
        '
        'AnswerView
        '
        Me.AnswerView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AnswerView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader12, Me.ColumnHeader13})
        Me.AnswerView.Location = New System.Drawing.Point(0, 155)
        Me.AnswerView.Name = "AnswerView"
        Me.AnswerView.Size = New System.Drawing.Size(632, 98)
        Me.AnswerView.SmallImageList = Me.ImageList1
        Me.AnswerView.TabIndex = 2
        Me.AnswerView.UseCompatibleStateImageBehavior = False
        Me.AnswerView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Tag = "ColumnHeader12"
        Me.ColumnHeader12.Text = "Answers"
        Me.ColumnHeader12.Width = 456
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Tag = "ColumnHeader13"
        Me.ColumnHeader13.Text = "Values"
        Me.ColumnHeader13.Width = 154
        '
        'QuestionView
        '
        Me.QuestionView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.QuestionView.CheckBoxes = True
        Me.QuestionView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.QuestionView.Location = New System.Drawing.Point(0, 0)
        Me.QuestionView.Name = "QuestionView"
        Me.QuestionView.Size = New System.Drawing.Size(632, 149)
        Me.QuestionView.TabIndex = 0
        Me.QuestionView.UseCompatibleStateImageBehavior = False
        Me.QuestionView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Tag = "ColumnHeader7"
        Me.ColumnHeader7.Text = "Questions"
        Me.ColumnHeader7.Width = 543
        '
        'tabPartInfo
        '
        Me.tabPartInfo.Controls.Add(Me.Partview)
        Me.tabPartInfo.Controls.Add(Me.IndView)
        Me.tabPartInfo.Location = New System.Drawing.Point(4, 22)
        Me.tabPartInfo.Name = "tabPartInfo"
        Me.tabPartInfo.Size = New System.Drawing.Size(632, 291)
        Me.tabPartInfo.TabIndex = 2
        Me.tabPartInfo.Text = "Part Info"
        Me.tabPartInfo.UseVisualStyleBackColor = True
        '
        'Partview
        '
        Me.Partview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Partview.CheckBoxes = True
        Me.Partview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader14})
        Me.Partview.ContextMenu = Me.PartViewPopupMenu
        Me.Partview.Location = New System.Drawing.Point(0, 0)
        Me.Partview.Name = "Partview"
        Me.Partview.Size = New System.Drawing.Size(632, 128)
        Me.Partview.TabIndex = 2
        Me.Partview.UseCompatibleStateImageBehavior = False
        Me.Partview.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Tag = "ColumnHeader14"
        Me.ColumnHeader14.Text = "Participant List Fields (F5 or Right click to review or refresh participant info" & _
            "rmation)"
        Me.ColumnHeader14.Width = 609
        '
        'PartViewPopupMenu
        '
        Me.PartViewPopupMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.PartListRefresh})
        '
        'PartListRefresh
        '
        Me.PartListRefresh.Index = 0
        Me.PartListRefresh.Text = "Refresh PList Data"
        '
        'IndView
        '
        Me.IndView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IndView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15})
        Me.IndView.Location = New System.Drawing.Point(0, 130)
        Me.IndView.Name = "IndView"
        Me.IndView.Size = New System.Drawing.Size(632, 159)
        Me.IndView.TabIndex = 1
        Me.IndView.UseCompatibleStateImageBehavior = False
        Me.IndView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = ""
        Me.ColumnHeader15.Width = 609
        '
        'tabResponses
        '
        Me.tabResponses.Controls.Add(Me.ResultsView)
        Me.tabResponses.Controls.Add(Me.pnlResults)
        Me.tabResponses.Location = New System.Drawing.Point(4, 22)
        Me.tabResponses.Name = "tabResponses"
        Me.tabResponses.Size = New System.Drawing.Size(632, 291)
        Me.tabResponses.TabIndex = 3
        Me.tabResponses.Text = "Resp"
        Me.tabResponses.UseVisualStyleBackColor = True
        '
        'ResultsView
        '
        Me.ResultsView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ResultsView.Location = New System.Drawing.Point(0, 56)
        Me.ResultsView.Name = "ResultsView"
        Me.ResultsView.Size = New System.Drawing.Size(632, 235)
        Me.ResultsView.SmallImageList = Me.ImageList1
        Me.ResultsView.TabIndex = 3
        Me.ResultsView.UseCompatibleStateImageBehavior = False
        Me.ResultsView.View = System.Windows.Forms.View.Details
        '
        'pnlResults
        '
        Me.pnlResults.BackColor = System.Drawing.Color.White
        Me.pnlResults.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlResults.Controls.Add(Me.optVertical)
        Me.pnlResults.Controls.Add(Me.optHorizontal)
        Me.pnlResults.Location = New System.Drawing.Point(0, 0)
        Me.pnlResults.Name = "pnlResults"
        Me.pnlResults.Size = New System.Drawing.Size(632, 52)
        Me.pnlResults.TabIndex = 2
        '
        'optVertical
        '
        Me.optVertical.AutoSize = True
        Me.optVertical.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optVertical.Location = New System.Drawing.Point(16, 29)
        Me.optVertical.Name = "optVertical"
        Me.optVertical.Size = New System.Drawing.Size(138, 18)
        Me.optVertical.TabIndex = 1
        Me.optVertical.Text = "Show results vertically"
        '
        'optHorizontal
        '
        Me.optHorizontal.AutoSize = True
        Me.optHorizontal.Checked = True
        Me.optHorizontal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optHorizontal.Location = New System.Drawing.Point(16, 8)
        Me.optHorizontal.Name = "optHorizontal"
        Me.optHorizontal.Size = New System.Drawing.Size(151, 18)
        Me.optHorizontal.TabIndex = 0
        Me.optHorizontal.TabStop = True
        Me.optHorizontal.Text = "Show results Horizontally"
        '
        'tabScores
        '
        Me.tabScores.Controls.Add(Me.Bonusview)
        Me.tabScores.Controls.Add(Me.Label12)
        Me.tabScores.Controls.Add(Me.Label8)
        Me.tabScores.Controls.Add(Me.pnlScore)
        Me.tabScores.Controls.Add(Me.Panel4)
        Me.tabScores.Controls.Add(Me.Panel3)
        Me.tabScores.Location = New System.Drawing.Point(4, 22)
        Me.tabScores.Name = "tabScores"
        Me.tabScores.Size = New System.Drawing.Size(632, 291)
        Me.tabScores.TabIndex = 4
        Me.tabScores.Text = "Scoors"
        Me.tabScores.UseVisualStyleBackColor = True
        '
        'Bonusview
        '
        Me.Bonusview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Bonusview.CheckBoxes = True
        Me.Bonusview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader16})
        Me.Bonusview.Location = New System.Drawing.Point(229, 75)
        Me.Bonusview.Name = "Bonusview"
        Me.Bonusview.Size = New System.Drawing.Size(403, 216)
        Me.Bonusview.SmallImageList = Me.ImageList1
        Me.Bonusview.TabIndex = 6
        Me.Bonusview.UseCompatibleStateImageBehavior = False
        Me.Bonusview.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Tag = "ColumnHeader16"
        Me.ColumnHeader16.Text = "Question"
        Me.ColumnHeader16.Width = 366
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(229, 60)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(403, 16)
        Me.Label12.TabIndex = 5
        Me.Label12.Text = "(bonus information is not included in schemes)"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(229, 45)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(403, 16)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Select questions to be treated as bonus questions"
        '
        'pnlScore
        '
        Me.pnlScore.BackColor = System.Drawing.Color.White
        Me.pnlScore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlScore.Controls.Add(Me.Label21)
        Me.pnlScore.Controls.Add(Me.Label20)
        Me.pnlScore.Controls.Add(Me.Label19)
        Me.pnlScore.Controls.Add(Me.Label18)
        Me.pnlScore.Controls.Add(Me.Label17)
        Me.pnlScore.Controls.Add(Me.txtScale0)
        Me.pnlScore.Controls.Add(Me.txtScale1)
        Me.pnlScore.Controls.Add(Me.txtScale2)
        Me.pnlScore.Controls.Add(Me.txtScale3)
        Me.pnlScore.Controls.Add(Me.txtScale4)
        Me.pnlScore.Controls.Add(Me.txtScale5)
        Me.pnlScore.Controls.Add(Me.Label14)
        Me.pnlScore.Controls.Add(Me.Label13)
        Me.pnlScore.Location = New System.Drawing.Point(0, 126)
        Me.pnlScore.Name = "pnlScore"
        Me.pnlScore.Size = New System.Drawing.Size(222, 165)
        Me.pnlScore.TabIndex = 2
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Red
        Me.Label21.Location = New System.Drawing.Point(127, 143)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(16, 16)
        Me.Label21.TabIndex = 21
        Me.Label21.Text = "F"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Red
        Me.Label20.Location = New System.Drawing.Point(127, 119)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(16, 16)
        Me.Label20.TabIndex = 20
        Me.Label20.Text = "D"
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Red
        Me.Label19.Location = New System.Drawing.Point(127, 95)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(16, 16)
        Me.Label19.TabIndex = 19
        Me.Label19.Text = "C"
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Red
        Me.Label18.Location = New System.Drawing.Point(127, 71)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(16, 16)
        Me.Label18.TabIndex = 18
        Me.Label18.Text = "B"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Red
        Me.Label17.Location = New System.Drawing.Point(127, 47)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(16, 16)
        Me.Label17.TabIndex = 17
        Me.Label17.Text = "A"
        '
        'txtScale0
        '
        Me.txtScale0.Enabled = False
        Me.txtScale0.Location = New System.Drawing.Point(154, 141)
        Me.txtScale0.Name = "txtScale0"
        Me.txtScale0.Size = New System.Drawing.Size(56, 21)
        Me.txtScale0.TabIndex = 16
        Me.txtScale0.Text = "0"
        '
        'txtScale1
        '
        Me.txtScale1.Location = New System.Drawing.Point(154, 116)
        Me.txtScale1.Name = "txtScale1"
        Me.txtScale1.Size = New System.Drawing.Size(56, 21)
        Me.txtScale1.TabIndex = 15
        Me.txtScale1.Text = "60"
        '
        'txtScale2
        '
        Me.txtScale2.Location = New System.Drawing.Point(154, 92)
        Me.txtScale2.Name = "txtScale2"
        Me.txtScale2.Size = New System.Drawing.Size(56, 21)
        Me.txtScale2.TabIndex = 14
        Me.txtScale2.Text = "70"
        '
        'txtScale3
        '
        Me.txtScale3.Location = New System.Drawing.Point(154, 68)
        Me.txtScale3.Name = "txtScale3"
        Me.txtScale3.Size = New System.Drawing.Size(56, 21)
        Me.txtScale3.TabIndex = 13
        Me.txtScale3.Text = "80"
        '
        'txtScale4
        '
        Me.txtScale4.Location = New System.Drawing.Point(154, 44)
        Me.txtScale4.Name = "txtScale4"
        Me.txtScale4.Size = New System.Drawing.Size(56, 21)
        Me.txtScale4.TabIndex = 12
        Me.txtScale4.Text = "90"
        '
        'txtScale5
        '
        Me.txtScale5.Items.AddRange(New Object() {"99", "98", "97", "96", "95", "94", "93", "92", "91"})
        Me.txtScale5.Location = New System.Drawing.Point(154, 20)
        Me.txtScale5.Name = "txtScale5"
        Me.txtScale5.Size = New System.Drawing.Size(56, 21)
        Me.txtScale5.TabIndex = 11
        Me.txtScale5.Text = "100"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(46, 22)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(105, 16)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Scale is from 0 to"
        '
        'Label13
        '
        Me.Label13.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label13.Location = New System.Drawing.Point(2, 2)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(177, 16)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Adjust the grading scale"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.chkScoreFormat2)
        Me.Panel4.Controls.Add(Me.chkScoreFormat1)
        Me.Panel4.Controls.Add(Me.chkScoreFormat0)
        Me.Panel4.Location = New System.Drawing.Point(0, 42)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(222, 83)
        Me.Panel4.TabIndex = 1
        '
        'chkScoreFormat2
        '
        Me.chkScoreFormat2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkScoreFormat2.Location = New System.Drawing.Point(2, 57)
        Me.chkScoreFormat2.Name = "chkScoreFormat2"
        Me.chkScoreFormat2.Size = New System.Drawing.Size(219, 24)
        Me.chkScoreFormat2.TabIndex = 2
        Me.chkScoreFormat2.Text = "Show score as point value"
        '
        'chkScoreFormat1
        '
        Me.chkScoreFormat1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkScoreFormat1.Location = New System.Drawing.Point(2, 30)
        Me.chkScoreFormat1.Name = "chkScoreFormat1"
        Me.chkScoreFormat1.Size = New System.Drawing.Size(219, 24)
        Me.chkScoreFormat1.TabIndex = 1
        Me.chkScoreFormat1.Text = "Show score as letter"
        '
        'chkScoreFormat0
        '
        Me.chkScoreFormat0.Checked = True
        Me.chkScoreFormat0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkScoreFormat0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkScoreFormat0.Location = New System.Drawing.Point(2, 3)
        Me.chkScoreFormat0.Name = "chkScoreFormat0"
        Me.chkScoreFormat0.Size = New System.Drawing.Size(219, 24)
        Me.chkScoreFormat0.TabIndex = 0
        Me.chkScoreFormat0.Text = "Show score as percent"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.txtTotpoints)
        Me.Panel3.Controls.Add(Me.lblTotPoints)
        Me.Panel3.Controls.Add(Me.optPVALS)
        Me.Panel3.Controls.Add(Me.optCI)
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(632, 39)
        Me.Panel3.TabIndex = 0
        '
        'txtTotpoints
        '
        Me.txtTotpoints.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTotpoints.Enabled = False
        Me.txtTotpoints.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.txtTotpoints.Location = New System.Drawing.Point(590, 7)
        Me.txtTotpoints.MaxLength = 6
        Me.txtTotpoints.Name = "txtTotpoints"
        Me.txtTotpoints.Size = New System.Drawing.Size(39, 20)
        Me.txtTotpoints.TabIndex = 3
        Me.txtTotpoints.Text = "100"
        Me.txtTotpoints.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTotPoints
        '
        Me.lblTotPoints.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblTotPoints.Location = New System.Drawing.Point(446, 2)
        Me.lblTotPoints.Name = "lblTotPoints"
        Me.lblTotPoints.Size = New System.Drawing.Size(139, 30)
        Me.lblTotPoints.TabIndex = 2
        Me.lblTotPoints.Text = "Total points possible"
        Me.lblTotPoints.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optPVALS
        '
        Me.optPVALS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optPVALS.Location = New System.Drawing.Point(257, 2)
        Me.optPVALS.Name = "optPVALS"
        Me.optPVALS.Size = New System.Drawing.Size(186, 30)
        Me.optPVALS.TabIndex = 1
        Me.optPVALS.Text = "Calculate using point values"
        '
        'optCI
        '
        Me.optCI.Checked = True
        Me.optCI.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCI.Location = New System.Drawing.Point(8, 2)
        Me.optCI.Name = "optCI"
        Me.optCI.Size = New System.Drawing.Size(243, 30)
        Me.optCI.TabIndex = 0
        Me.optCI.TabStop = True
        Me.optCI.Text = "Calculate using correct/incorrect values"
        '
        'tabHeaders
        '
        Me.tabHeaders.Controls.Add(Me.AddHeadersLink)
        Me.tabHeaders.Controls.Add(Me.HeadersGrid)
        Me.tabHeaders.Location = New System.Drawing.Point(4, 22)
        Me.tabHeaders.Name = "tabHeaders"
        Me.tabHeaders.Size = New System.Drawing.Size(632, 291)
        Me.tabHeaders.TabIndex = 5
        Me.tabHeaders.Text = "Headers"
        Me.tabHeaders.UseVisualStyleBackColor = True
        '
        'AddHeadersLink
        '
        Me.AddHeadersLink.Location = New System.Drawing.Point(245, 6)
        Me.AddHeadersLink.Name = "AddHeadersLink"
        Me.AddHeadersLink.Size = New System.Drawing.Size(382, 13)
        Me.AddHeadersLink.TabIndex = 3
        Me.AddHeadersLink.TabStop = True
        Me.AddHeadersLink.Text = "Add session's participant list headers to grid"
        '
        'HeadersGrid
        '
        Me.HeadersGrid.AllowUserToResizeRows = False
        Me.HeadersGrid.BackgroundColor = System.Drawing.Color.White
        Me.HeadersGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.HeadersGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.HeadersGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colHeaders})
        Me.HeadersGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.HeadersGrid.Location = New System.Drawing.Point(0, 4)
        Me.HeadersGrid.Name = "HeadersGrid"
        Me.HeadersGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.HeadersGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HeadersGrid.Size = New System.Drawing.Size(241, 283)
        Me.HeadersGrid.TabIndex = 0
        '
        'colHeaders
        '
        Me.colHeaders.HeaderText = "headers"
        Me.colHeaders.Name = "colHeaders"
        Me.colHeaders.Width = 200
        '
        'pnlExportStep3
        '
        Me.pnlExportStep3.BackColor = System.Drawing.Color.White
        Me.pnlExportStep3.Controls.Add(Me.pnlText)
        Me.pnlExportStep3.Controls.Add(Me.lblRespType)
        Me.pnlExportStep3.Controls.Add(Me.Panel1)
        Me.pnlExportStep3.Controls.Add(Me.txtExample)
        Me.pnlExportStep3.Controls.Add(Me.Label28)
        Me.pnlExportStep3.Controls.Add(Me.Label27)
        Me.pnlExportStep3.Controls.Add(Me.Label26)
        Me.pnlExportStep3.Controls.Add(Me.Label25)
        Me.pnlExportStep3.Controls.Add(Me.Label22)
        Me.pnlExportStep3.Controls.Add(Me.pnlJoin)
        Me.pnlExportStep3.Controls.Add(Me.pnlFixed)
        Me.pnlExportStep3.Controls.Add(Me.optFixWid)
        Me.pnlExportStep3.Controls.Add(Me.pnlDelimiter)
        Me.pnlExportStep3.Controls.Add(Me.optDelFor)
        Me.pnlExportStep3.Controls.Add(Me.DataView)
        Me.pnlExportStep3.Controls.Add(Me.Label23)
        Me.pnlExportStep3.Controls.Add(Me.Label24)
        Me.pnlExportStep3.Controls.Add(Me.ToolBar2)
        Me.pnlExportStep3.Controls.Add(Me.ToolBar1)
        Me.pnlExportStep3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.pnlExportStep3, "Load an export scheme")
        Me.pnlExportStep3.Location = New System.Drawing.Point(18, 12)
        Me.pnlExportStep3.Name = "pnlExportStep3"
        Me.HelpProvider1.SetShowHelp(Me.pnlExportStep3, True)
        Me.pnlExportStep3.Size = New System.Drawing.Size(650, 358)
        Me.pnlExportStep3.TabIndex = 11
        Me.pnlExportStep3.Visible = False
        '
        'pnlText
        '
        Me.pnlText.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlText.Controls.Add(Me.optText2)
        Me.pnlText.Controls.Add(Me.optText1)
        Me.pnlText.Controls.Add(Me.optText0)
        Me.pnlText.Location = New System.Drawing.Point(362, 276)
        Me.pnlText.Name = "pnlText"
        Me.pnlText.Size = New System.Drawing.Size(178, 24)
        Me.pnlText.TabIndex = 19
        '
        'optText2
        '
        Me.optText2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optText2.ForeColor = System.Drawing.Color.White
        Me.optText2.Location = New System.Drawing.Point(96, 0)
        Me.optText2.Name = "optText2"
        Me.optText2.Size = New System.Drawing.Size(80, 24)
        Me.optText2.TabIndex = 19
        Me.optText2.Text = "None"
        '
        'optText1
        '
        Me.optText1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optText1.ForeColor = System.Drawing.Color.White
        Me.optText1.Location = New System.Drawing.Point(56, 0)
        Me.optText1.Name = "optText1"
        Me.optText1.Size = New System.Drawing.Size(24, 24)
        Me.optText1.TabIndex = 17
        Me.optText1.Text = "'"
        '
        'optText0
        '
        Me.optText0.Checked = True
        Me.optText0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optText0.ForeColor = System.Drawing.Color.White
        Me.optText0.Location = New System.Drawing.Point(15, 0)
        Me.optText0.Name = "optText0"
        Me.optText0.Size = New System.Drawing.Size(24, 24)
        Me.optText0.TabIndex = 15
        Me.optText0.TabStop = True
        Me.optText0.Text = """"
        '
        'lblRespType
        '
        Me.lblRespType.ForeColor = System.Drawing.Color.Blue
        Me.lblRespType.Location = New System.Drawing.Point(542, 246)
        Me.lblRespType.Name = "lblRespType"
        Me.lblRespType.Size = New System.Drawing.Size(104, 27)
        Me.lblRespType.TabIndex = 34
        Me.lblRespType.Text = "Response Type"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.optChars)
        Me.Panel1.Controls.Add(Me.optNumeric)
        Me.Panel1.Location = New System.Drawing.Point(238, 246)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(302, 24)
        Me.Panel1.TabIndex = 33
        '
        'optChars
        '
        Me.optChars.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optChars.ForeColor = System.Drawing.Color.White
        Me.optChars.Location = New System.Drawing.Point(139, 0)
        Me.optChars.Name = "optChars"
        Me.optChars.Size = New System.Drawing.Size(158, 24)
        Me.optChars.TabIndex = 17
        Me.optChars.Text = "Alphabetic"
        '
        'optNumeric
        '
        Me.optNumeric.Checked = True
        Me.optNumeric.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optNumeric.ForeColor = System.Drawing.Color.White
        Me.optNumeric.Location = New System.Drawing.Point(2, -1)
        Me.optNumeric.Name = "optNumeric"
        Me.optNumeric.Size = New System.Drawing.Size(132, 24)
        Me.optNumeric.TabIndex = 15
        Me.optNumeric.TabStop = True
        Me.optNumeric.Text = "Numeric"
        '
        'txtExample
        '
        Me.txtExample.AcceptsTab = True
        Me.txtExample.BackColor = System.Drawing.Color.White
        Me.txtExample.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExample.Location = New System.Drawing.Point(235, 321)
        Me.txtExample.Multiline = True
        Me.txtExample.Name = "txtExample"
        Me.txtExample.ReadOnly = True
        Me.txtExample.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtExample.Size = New System.Drawing.Size(396, 36)
        Me.txtExample.TabIndex = 25
        Me.txtExample.TabStop = False
        Me.txtExample.WordWrap = False
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(234, 304)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(412, 16)
        Me.Label28.TabIndex = 24
        Me.Label28.Text = "Example export:"
        '
        'Label27
        '
        Me.Label27.ForeColor = System.Drawing.Color.Blue
        Me.Label27.Location = New System.Drawing.Point(542, 277)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(102, 27)
        Me.Label27.TabIndex = 23
        Me.Label27.Text = "Text qualifier"
        '
        'Label26
        '
        Me.Label26.ForeColor = System.Drawing.Color.Blue
        Me.Label26.Location = New System.Drawing.Point(542, 187)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(105, 56)
        Me.Label26.TabIndex = 22
        Me.Label26.Text = "Determines what delimiter is used for Join fields"
        '
        'Label25
        '
        Me.Label25.ForeColor = System.Drawing.Color.Blue
        Me.Label25.Location = New System.Drawing.Point(544, 128)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(109, 56)
        Me.Label25.TabIndex = 21
        Me.Label25.Text = "Data is delimited by a fixed number of spaces "
        '
        'Label22
        '
        Me.Label22.ForeColor = System.Drawing.Color.Blue
        Me.Label22.Location = New System.Drawing.Point(544, 59)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(102, 56)
        Me.Label22.TabIndex = 20
        Me.Label22.Text = "Data is delimited by a  specific character"
        '
        'pnlJoin
        '
        Me.pnlJoin.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlJoin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlJoin.Controls.Add(Me.txtJoin)
        Me.pnlJoin.Controls.Add(Me.optJoin2)
        Me.pnlJoin.Controls.Add(Me.optJoin4)
        Me.pnlJoin.Controls.Add(Me.optJoin1)
        Me.pnlJoin.Controls.Add(Me.optJoin3)
        Me.pnlJoin.Controls.Add(Me.optJoin0)
        Me.pnlJoin.Location = New System.Drawing.Point(238, 187)
        Me.pnlJoin.Name = "pnlJoin"
        Me.pnlJoin.Size = New System.Drawing.Size(302, 53)
        Me.pnlJoin.TabIndex = 18
        '
        'txtJoin
        '
        Me.txtJoin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtJoin.Location = New System.Drawing.Point(213, 28)
        Me.txtJoin.Name = "txtJoin"
        Me.txtJoin.Size = New System.Drawing.Size(62, 21)
        Me.txtJoin.TabIndex = 20
        '
        'optJoin2
        '
        Me.optJoin2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optJoin2.ForeColor = System.Drawing.Color.White
        Me.optJoin2.Location = New System.Drawing.Point(211, 1)
        Me.optJoin2.Name = "optJoin2"
        Me.optJoin2.Size = New System.Drawing.Size(87, 24)
        Me.optJoin2.TabIndex = 19
        Me.optJoin2.Text = "Tab"
        '
        'optJoin4
        '
        Me.optJoin4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optJoin4.ForeColor = System.Drawing.Color.White
        Me.optJoin4.Location = New System.Drawing.Point(89, 24)
        Me.optJoin4.Name = "optJoin4"
        Me.optJoin4.Size = New System.Drawing.Size(123, 24)
        Me.optJoin4.TabIndex = 18
        Me.optJoin4.Text = "User defined"
        '
        'optJoin1
        '
        Me.optJoin1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optJoin1.ForeColor = System.Drawing.Color.White
        Me.optJoin1.Location = New System.Drawing.Point(89, 1)
        Me.optJoin1.Name = "optJoin1"
        Me.optJoin1.Size = New System.Drawing.Size(115, 24)
        Me.optJoin1.TabIndex = 17
        Me.optJoin1.Text = "Semicolon"
        '
        'optJoin3
        '
        Me.optJoin3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optJoin3.ForeColor = System.Drawing.Color.White
        Me.optJoin3.Location = New System.Drawing.Point(2, 22)
        Me.optJoin3.Name = "optJoin3"
        Me.optJoin3.Size = New System.Drawing.Size(83, 24)
        Me.optJoin3.TabIndex = 16
        Me.optJoin3.Text = "Comma"
        '
        'optJoin0
        '
        Me.optJoin0.Checked = True
        Me.optJoin0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optJoin0.ForeColor = System.Drawing.Color.White
        Me.optJoin0.Location = New System.Drawing.Point(2, 1)
        Me.optJoin0.Name = "optJoin0"
        Me.optJoin0.Size = New System.Drawing.Size(83, 24)
        Me.optJoin0.TabIndex = 15
        Me.optJoin0.TabStop = True
        Me.optJoin0.Text = "Space"
        '
        'pnlFixed
        '
        Me.pnlFixed.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlFixed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFixed.Controls.Add(Me.txtFixed)
        Me.pnlFixed.Controls.Add(Me.optFixed2)
        Me.pnlFixed.Controls.Add(Me.optFixed4)
        Me.pnlFixed.Controls.Add(Me.optFixed1)
        Me.pnlFixed.Controls.Add(Me.optFixed3)
        Me.pnlFixed.Controls.Add(Me.optFixed0)
        Me.pnlFixed.Enabled = False
        Me.pnlFixed.Location = New System.Drawing.Point(238, 128)
        Me.pnlFixed.Name = "pnlFixed"
        Me.pnlFixed.Size = New System.Drawing.Size(302, 53)
        Me.pnlFixed.TabIndex = 17
        '
        'txtFixed
        '
        Me.txtFixed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFixed.Location = New System.Drawing.Point(213, 28)
        Me.txtFixed.Name = "txtFixed"
        Me.txtFixed.Size = New System.Drawing.Size(62, 21)
        Me.txtFixed.TabIndex = 20
        '
        'optFixed2
        '
        Me.optFixed2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optFixed2.ForeColor = System.Drawing.Color.White
        Me.optFixed2.Location = New System.Drawing.Point(211, 0)
        Me.optFixed2.Name = "optFixed2"
        Me.optFixed2.Size = New System.Drawing.Size(87, 24)
        Me.optFixed2.TabIndex = 19
        Me.optFixed2.Text = "15"
        '
        'optFixed4
        '
        Me.optFixed4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optFixed4.ForeColor = System.Drawing.Color.White
        Me.optFixed4.Location = New System.Drawing.Point(89, 24)
        Me.optFixed4.Name = "optFixed4"
        Me.optFixed4.Size = New System.Drawing.Size(123, 24)
        Me.optFixed4.TabIndex = 18
        Me.optFixed4.Text = "User defined"
        '
        'optFixed1
        '
        Me.optFixed1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optFixed1.ForeColor = System.Drawing.Color.White
        Me.optFixed1.Location = New System.Drawing.Point(89, 1)
        Me.optFixed1.Name = "optFixed1"
        Me.optFixed1.Size = New System.Drawing.Size(115, 24)
        Me.optFixed1.TabIndex = 17
        Me.optFixed1.Text = "10"
        '
        'optFixed3
        '
        Me.optFixed3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optFixed3.ForeColor = System.Drawing.Color.White
        Me.optFixed3.Location = New System.Drawing.Point(2, 22)
        Me.optFixed3.Name = "optFixed3"
        Me.optFixed3.Size = New System.Drawing.Size(83, 24)
        Me.optFixed3.TabIndex = 16
        Me.optFixed3.Text = "20"
        '
        'optFixed0
        '
        Me.optFixed0.Checked = True
        Me.optFixed0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optFixed0.ForeColor = System.Drawing.Color.White
        Me.optFixed0.Location = New System.Drawing.Point(2, 1)
        Me.optFixed0.Name = "optFixed0"
        Me.optFixed0.Size = New System.Drawing.Size(83, 24)
        Me.optFixed0.TabIndex = 15
        Me.optFixed0.TabStop = True
        Me.optFixed0.Text = "5"
        '
        'optFixWid
        '
        Me.optFixWid.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optFixWid.Location = New System.Drawing.Point(240, 112)
        Me.optFixWid.Name = "optFixWid"
        Me.optFixWid.Size = New System.Drawing.Size(407, 17)
        Me.optFixWid.TabIndex = 16
        Me.optFixWid.Text = "Fixed width"
        '
        'pnlDelimiter
        '
        Me.pnlDelimiter.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlDelimiter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDelimiter.Controls.Add(Me.txtDelimiter)
        Me.pnlDelimiter.Controls.Add(Me.optDelimiter2)
        Me.pnlDelimiter.Controls.Add(Me.optDelimiter4)
        Me.pnlDelimiter.Controls.Add(Me.optDelimiter1)
        Me.pnlDelimiter.Controls.Add(Me.optDelimiter3)
        Me.pnlDelimiter.Controls.Add(Me.optDelimiter0)
        Me.pnlDelimiter.Location = New System.Drawing.Point(238, 59)
        Me.pnlDelimiter.Name = "pnlDelimiter"
        Me.pnlDelimiter.Size = New System.Drawing.Size(302, 53)
        Me.pnlDelimiter.TabIndex = 15
        '
        'txtDelimiter
        '
        Me.txtDelimiter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDelimiter.Location = New System.Drawing.Point(213, 28)
        Me.txtDelimiter.Name = "txtDelimiter"
        Me.txtDelimiter.Size = New System.Drawing.Size(62, 21)
        Me.txtDelimiter.TabIndex = 20
        '
        'optDelimiter2
        '
        Me.optDelimiter2.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.optDelimiter2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDelimiter2.ForeColor = System.Drawing.Color.White
        Me.optDelimiter2.Location = New System.Drawing.Point(211, 1)
        Me.optDelimiter2.Name = "optDelimiter2"
        Me.optDelimiter2.Size = New System.Drawing.Size(87, 24)
        Me.optDelimiter2.TabIndex = 19
        Me.optDelimiter2.Text = "Tab"
        Me.optDelimiter2.UseVisualStyleBackColor = False
        '
        'optDelimiter4
        '
        Me.optDelimiter4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDelimiter4.ForeColor = System.Drawing.Color.White
        Me.optDelimiter4.Location = New System.Drawing.Point(89, 22)
        Me.optDelimiter4.Name = "optDelimiter4"
        Me.optDelimiter4.Size = New System.Drawing.Size(123, 24)
        Me.optDelimiter4.TabIndex = 18
        Me.optDelimiter4.Text = "User defined"
        '
        'optDelimiter1
        '
        Me.optDelimiter1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDelimiter1.ForeColor = System.Drawing.Color.White
        Me.optDelimiter1.Location = New System.Drawing.Point(89, 1)
        Me.optDelimiter1.Name = "optDelimiter1"
        Me.optDelimiter1.Size = New System.Drawing.Size(115, 24)
        Me.optDelimiter1.TabIndex = 17
        Me.optDelimiter1.Text = "Semicolon"
        '
        'optDelimiter3
        '
        Me.optDelimiter3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDelimiter3.ForeColor = System.Drawing.Color.White
        Me.optDelimiter3.Location = New System.Drawing.Point(2, 22)
        Me.optDelimiter3.Name = "optDelimiter3"
        Me.optDelimiter3.Size = New System.Drawing.Size(87, 24)
        Me.optDelimiter3.TabIndex = 16
        Me.optDelimiter3.Text = "Space"
        '
        'optDelimiter0
        '
        Me.optDelimiter0.Checked = True
        Me.optDelimiter0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDelimiter0.ForeColor = System.Drawing.Color.White
        Me.optDelimiter0.Location = New System.Drawing.Point(2, 1)
        Me.optDelimiter0.Name = "optDelimiter0"
        Me.optDelimiter0.Size = New System.Drawing.Size(87, 24)
        Me.optDelimiter0.TabIndex = 15
        Me.optDelimiter0.TabStop = True
        Me.optDelimiter0.Text = "Comma"
        '
        'optDelFor
        '
        Me.optDelFor.Checked = True
        Me.optDelFor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDelFor.Location = New System.Drawing.Point(240, 42)
        Me.optDelFor.Name = "optDelFor"
        Me.optDelFor.Size = New System.Drawing.Size(407, 17)
        Me.optDelFor.TabIndex = 14
        Me.optDelFor.TabStop = True
        Me.optDelFor.Text = "Delimited format"
        '
        'DataView
        '
        Me.DataView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DataView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader17})
        Me.DataView.Location = New System.Drawing.Point(2, 48)
        Me.DataView.MultiSelect = False
        Me.DataView.Name = "DataView"
        Me.DataView.Size = New System.Drawing.Size(208, 248)
        Me.DataView.SmallImageList = Me.ImageList1
        Me.DataView.TabIndex = 13
        Me.DataView.UseCompatibleStateImageBehavior = False
        Me.DataView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = ""
        Me.ColumnHeader17.Width = 185
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.White
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(15, 8)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(637, 23)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Select order and delimiter format..."
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(61, 64)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(0, 13)
        Me.Label24.TabIndex = 12
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ToolBar2
        '
        Me.ToolBar2.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar2.AutoSize = False
        Me.ToolBar2.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton5, Me.ToolBarButton6, Me.ToolBarButton7, Me.ToolBarButton9})
        Me.ToolBar2.Divider = False
        Me.ToolBar2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar2.DropDownArrows = True
        Me.ToolBar2.ImageList = Me.ImageList1
        Me.ToolBar2.Location = New System.Drawing.Point(4, 295)
        Me.ToolBar2.Name = "ToolBar2"
        Me.ToolBar2.ShowToolTips = True
        Me.ToolBar2.Size = New System.Drawing.Size(80, 24)
        Me.ToolBar2.TabIndex = 32
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.ImageIndex = 4
        Me.ToolBarButton5.Name = "ToolBarButton5"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 5
        Me.ToolBarButton6.Name = "ToolBarButton6"
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.ImageIndex = 1
        Me.ToolBarButton7.Name = "ToolBarButton7"
        Me.ToolBarButton7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.ImageIndex = 6
        Me.ToolBarButton9.Name = "ToolBarButton9"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.AutoSize = False
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton2, Me.ToolBarButton3, Me.ToolBarButton4})
        Me.ToolBar1.Divider = False
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(212, 48)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(24, 96)
        Me.ToolBar1.TabIndex = 31
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 2
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Tag = "1"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 0
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Tag = "2"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.ImageIndex = 1
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Tag = "3"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.ImageIndex = 3
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Tag = "4"
        '
        'pnlExportStep4
        '
        Me.pnlExportStep4.BackColor = System.Drawing.Color.White
        Me.pnlExportStep4.Controls.Add(Me.txtExport)
        Me.pnlExportStep4.Controls.Add(Me.lblCurScheme2)
        Me.pnlExportStep4.Controls.Add(Me.ToolBar4)
        Me.pnlExportStep4.Controls.Add(Me.Label30)
        Me.pnlExportStep4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlExportStep4.Location = New System.Drawing.Point(18, 12)
        Me.pnlExportStep4.Name = "pnlExportStep4"
        Me.pnlExportStep4.Size = New System.Drawing.Size(650, 353)
        Me.pnlExportStep4.TabIndex = 12
        Me.pnlExportStep4.Visible = False
        '
        'txtExport
        '
        Me.txtExport.AcceptsReturn = True
        Me.txtExport.AcceptsTab = True
        Me.txtExport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExport.Location = New System.Drawing.Point(16, 40)
        Me.txtExport.Multiline = True
        Me.txtExport.Name = "txtExport"
        Me.txtExport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtExport.Size = New System.Drawing.Size(624, 264)
        Me.txtExport.TabIndex = 35
        Me.txtExport.Text = "TextBox1"
        Me.txtExport.WordWrap = False
        '
        'lblCurScheme2
        '
        Me.lblCurScheme2.Location = New System.Drawing.Point(15, 316)
        Me.lblCurScheme2.Name = "lblCurScheme2"
        Me.lblCurScheme2.Size = New System.Drawing.Size(88, 16)
        Me.lblCurScheme2.TabIndex = 34
        Me.lblCurScheme2.Text = "Current scheme:"
        Me.lblCurScheme2.Visible = False
        '
        'ToolBar4
        '
        Me.ToolBar4.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar4.AutoSize = False
        Me.ToolBar4.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton8, Me.ToolBarButton10})
        Me.ToolBar4.Divider = False
        Me.ToolBar4.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar4.DropDownArrows = True
        Me.ToolBar4.ImageList = Me.ImageList1
        Me.ToolBar4.Location = New System.Drawing.Point(584, 313)
        Me.ToolBar4.Name = "ToolBar4"
        Me.ToolBar4.ShowToolTips = True
        Me.ToolBar4.Size = New System.Drawing.Size(48, 24)
        Me.ToolBar4.TabIndex = 33
        '
        'ToolBarButton8
        '
        Me.ToolBarButton8.ImageIndex = 9
        Me.ToolBarButton8.Name = "ToolBarButton8"
        Me.ToolBarButton8.Tag = "Save Export"
        '
        'ToolBarButton10
        '
        Me.ToolBarButton10.ImageIndex = 8
        Me.ToolBarButton10.Name = "ToolBarButton10"
        Me.ToolBarButton10.Tag = "Save"
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.Color.White
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(15, 8)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(638, 23)
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "Final verification of export..."
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(417, 8)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(74, 24)
        Me.btnBack.TabIndex = 37
        Me.btnBack.Text = "Back"
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(497, 8)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 24)
        Me.btnNext.TabIndex = 38
        Me.btnNext.Text = "Next"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(14, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 39
        Me.btnCancel.Text = "Cancel"
        '
        'pnlEditSession
        '
        Me.pnlEditSession.BackColor = System.Drawing.Color.White
        Me.pnlEditSession.Controls.Add(Me.lblIVal)
        Me.pnlEditSession.Controls.Add(Me.lblCVal)
        Me.pnlEditSession.Controls.Add(Me.btnSaveEditedSession)
        Me.pnlEditSession.Controls.Add(Me.lblEditAnsInfo)
        Me.pnlEditSession.Controls.Add(Me.lblEditQuesInfo)
        Me.pnlEditSession.Controls.Add(Me.EditAnsView)
        Me.pnlEditSession.Controls.Add(Me.EditQuesView)
        Me.pnlEditSession.Controls.Add(Me.Label6)
        Me.pnlEditSession.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlEditSession.Location = New System.Drawing.Point(18, 12)
        Me.pnlEditSession.Name = "pnlEditSession"
        Me.pnlEditSession.Size = New System.Drawing.Size(650, 353)
        Me.pnlEditSession.TabIndex = 40
        Me.pnlEditSession.Visible = False
        '
        'lblIVal
        '
        Me.lblIVal.AutoEllipsis = True
        Me.lblIVal.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblIVal.Location = New System.Drawing.Point(276, 309)
        Me.lblIVal.Name = "lblIVal"
        Me.lblIVal.Size = New System.Drawing.Size(245, 17)
        Me.lblIVal.TabIndex = 15
        Me.lblIVal.Text = "Label29"
        '
        'lblCVal
        '
        Me.lblCVal.AutoEllipsis = True
        Me.lblCVal.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblCVal.Location = New System.Drawing.Point(276, 285)
        Me.lblCVal.Name = "lblCVal"
        Me.lblCVal.Size = New System.Drawing.Size(245, 17)
        Me.lblCVal.TabIndex = 14
        Me.lblCVal.Text = "Label29"
        '
        'btnSaveEditedSession
        '
        Me.btnSaveEditedSession.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnSaveEditedSession.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveEditedSession.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.btnSaveEditedSession.ImageList = Me.ImageList1
        Me.btnSaveEditedSession.Location = New System.Drawing.Point(527, 318)
        Me.btnSaveEditedSession.Name = "btnSaveEditedSession"
        Me.btnSaveEditedSession.Size = New System.Drawing.Size(112, 24)
        Me.btnSaveEditedSession.TabIndex = 13
        Me.btnSaveEditedSession.Text = "Save Session"
        Me.btnSaveEditedSession.UseVisualStyleBackColor = False
        '
        'lblEditAnsInfo
        '
        Me.lblEditAnsInfo.AutoEllipsis = True
        Me.lblEditAnsInfo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEditAnsInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblEditAnsInfo.Location = New System.Drawing.Point(16, 309)
        Me.lblEditAnsInfo.Name = "lblEditAnsInfo"
        Me.lblEditAnsInfo.Size = New System.Drawing.Size(254, 17)
        Me.lblEditAnsInfo.TabIndex = 6
        Me.lblEditAnsInfo.Text = "Label29"
        '
        'lblEditQuesInfo
        '
        Me.lblEditQuesInfo.AutoEllipsis = True
        Me.lblEditQuesInfo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEditQuesInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblEditQuesInfo.Location = New System.Drawing.Point(16, 285)
        Me.lblEditQuesInfo.Name = "lblEditQuesInfo"
        Me.lblEditQuesInfo.Size = New System.Drawing.Size(254, 17)
        Me.lblEditQuesInfo.TabIndex = 5
        Me.lblEditQuesInfo.Text = "Label29"
        '
        'EditAnsView
        '
        Me.EditAnsView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EditAnsView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader19})
        Me.EditAnsView.ContextMenu = Me.EditAnsMenu
        Me.EditAnsView.FullRowSelect = True
        Me.EditAnsView.Location = New System.Drawing.Point(16, 182)
        Me.EditAnsView.Name = "EditAnsView"
        Me.EditAnsView.Size = New System.Drawing.Size(632, 96)
        Me.EditAnsView.TabIndex = 4
        Me.EditAnsView.UseCompatibleStateImageBehavior = False
        Me.EditAnsView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Tag = "ColumnHeader19"
        Me.ColumnHeader19.Text = "Answers"
        Me.ColumnHeader19.Width = 613
        '
        'EditAnsMenu
        '
        Me.EditAnsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6, Me.MenuItem7, Me.MenuItem8, Me.mnuGotToKeepEmSeparated, Me.mnuChgKeys, Me.mnuChgRange})
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "Change ans  to ""Correct"""
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "Change ans to ""Incorrect"""
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "Change ans to a point value"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "Clear val"
        '
        'mnuGotToKeepEmSeparated
        '
        Me.mnuGotToKeepEmSeparated.Index = 4
        Me.mnuGotToKeepEmSeparated.Text = "-"
        '
        'mnuChgKeys
        '
        Me.mnuChgKeys.Index = 5
        Me.mnuChgKeys.Text = "change keywords"
        Me.mnuChgKeys.Visible = False
        '
        'mnuChgRange
        '
        Me.mnuChgRange.Index = 6
        Me.mnuChgRange.Text = "change acceptance value/range"
        '
        'EditQuesView
        '
        Me.EditQuesView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EditQuesView.CheckBoxes = True
        Me.EditQuesView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader18})
        Me.EditQuesView.ContextMenu = Me.EditQuesMenu
        Me.EditQuesView.FullRowSelect = True
        Me.EditQuesView.Location = New System.Drawing.Point(16, 40)
        Me.EditQuesView.Name = "EditQuesView"
        Me.EditQuesView.Size = New System.Drawing.Size(632, 136)
        Me.EditQuesView.TabIndex = 3
        Me.EditQuesView.UseCompatibleStateImageBehavior = False
        Me.EditQuesView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Tag = "ColumnHeader18"
        Me.ColumnHeader18.Text = "Questions"
        Me.ColumnHeader18.Width = 613
        '
        'EditQuesMenu
        '
        Me.EditQuesMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItemChgCVal, Me.MenuItemChgIVal, Me.MenuItem3, Me.MenuItem4})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = """Standard Question"""
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = """Demographic Question"""
        '
        'MenuItemChgCVal
        '
        Me.MenuItemChgCVal.Index = 2
        Me.MenuItemChgCVal.Text = "Change default ""Correct"""
        '
        'MenuItemChgIVal
        '
        Me.MenuItemChgIVal.Index = 3
        Me.MenuItemChgIVal.Text = "Change default ""Incorrect"" "
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.Text = "-"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 5
        Me.MenuItem4.Text = "Exclude ques"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(15, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(638, 23)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Edit Session"
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.Location = New System.Drawing.Point(577, 8)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(74, 24)
        Me.btnFinish.TabIndex = 41
        Me.btnFinish.Text = "Finish"
        Me.btnFinish.Visible = False
        '
        'linkReps
        '
        Me.linkReps.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.linkReps.Location = New System.Drawing.Point(91, 13)
        Me.linkReps.Name = "linkReps"
        Me.linkReps.Size = New System.Drawing.Size(122, 13)
        Me.linkReps.TabIndex = 42
        Me.linkReps.TabStop = True
        Me.linkReps.Text = "Opn Reps"
        Me.linkReps.Visible = False
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.SystemColors.Control
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.linkReps)
        Me.Panel5.Controls.Add(Me.btnNext)
        Me.Panel5.Controls.Add(Me.btnCancel)
        Me.Panel5.Controls.Add(Me.btnBack)
        Me.Panel5.Controls.Add(Me.PBar)
        Me.Panel5.Controls.Add(Me.btnFinish)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 383)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(685, 42)
        Me.Panel5.TabIndex = 43
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(685, 383)
        Me.TpOrangePanel1.TabIndex = 44
        '
        'frmSessionMgmt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(685, 425)
        Me.Controls.Add(Me.pnlExportStep2)
        Me.Controls.Add(Me.pnlExportStep3)
        Me.Controls.Add(Me.pnlExportStep4)
        Me.Controls.Add(Me.pnlExportStep1)
        Me.Controls.Add(Me.pnlSessions)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.pnlEditSession)
        Me.Controls.Add(Me.pnlSendSessionFiles)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpString(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmSessionMgmt"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlSendSessionFiles.ResumeLayout(False)
        Me.pnlSendSessionFiles.PerformLayout()
        Me.pnlSessions.ResumeLayout(False)
        Me.pnlSessions.PerformLayout()
        Me.pnlExportStep1.ResumeLayout(False)
        Me.pnlExportStep1.PerformLayout()
        Me.pnlExportStep2.ResumeLayout(False)
        Me.pnlExportStep2.PerformLayout()
        Me.TabData.ResumeLayout(False)
        Me.tabQuestions.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.tabPartInfo.ResumeLayout(False)
        Me.tabResponses.ResumeLayout(False)
        Me.pnlResults.ResumeLayout(False)
        Me.pnlResults.PerformLayout()
        Me.tabScores.ResumeLayout(False)
        Me.pnlScore.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.tabHeaders.ResumeLayout(False)
        CType(Me.HeadersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportStep3.ResumeLayout(False)
        Me.pnlExportStep3.PerformLayout()
        Me.pnlText.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlJoin.ResumeLayout(False)
        Me.pnlJoin.PerformLayout()
        Me.pnlFixed.ResumeLayout(False)
        Me.pnlFixed.PerformLayout()
        Me.pnlDelimiter.ResumeLayout(False)
        Me.pnlDelimiter.PerformLayout()
        Me.pnlExportStep4.ResumeLayout(False)
        Me.pnlExportStep4.PerformLayout()
        Me.pnlEditSession.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
