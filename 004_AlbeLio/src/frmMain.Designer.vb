Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Sessions Tab Controls"
    Friend WithEvents ReportTreeMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuItemChkAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemClrChks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemExpandAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemCollapseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemGenReps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tabReports As System.Windows.Forms.TabPage
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents BtnGenReport As System.Windows.Forms.Button
    Friend WithEvents btnExit3 As System.Windows.Forms.Button
    Friend WithEvents lblViewDesc As System.Windows.Forms.Label
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pnlOpt As System.Windows.Forms.Panel
    Friend WithEvents lblPercentiles As System.Windows.Forms.Label
    Friend WithEvents txtPercentiles As System.Windows.Forms.TextBox
    Friend WithEvents lblCategoryTitle As System.Windows.Forms.Label
    Friend WithEvents chkExcludeTeamDetail As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcludeQues As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutosize As System.Windows.Forms.CheckBox
    Friend WithEvents chkAnsLetters As System.Windows.Forms.CheckBox
    Friend WithEvents ReportTree As System.Windows.Forms.TreeView
    Friend WithEvents lblCats As System.Windows.Forms.Label
    Friend WithEvents pbReportSample As System.Windows.Forms.PictureBox
    Friend WithEvents ChkPrintPageBreaks As System.Windows.Forms.CheckBox


    Friend WithEvents tabSessions As System.Windows.Forms.TabPage
    Friend WithEvents lblSelectSess As System.Windows.Forms.Label
    Friend WithEvents BtnClearBkUpSession As System.Windows.Forms.Button
    Friend WithEvents SessionView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents BackupView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolBar5 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents optSessions As System.Windows.Forms.RadioButton
    Friend WithEvents optBackup As System.Windows.Forms.RadioButton
#End Region

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TpOrangePanel1 As AlbeLio.TPOrangePanel
    Friend WithEvents lblRefresh As System.Windows.Forms.Label
    Friend WithEvents chkShowTimes As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTimesPResults As System.Windows.Forms.CheckBox
    Friend WithEvents mnuItemSelNewSess As System.Windows.Forms.ToolStripMenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tmrCmdLine As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ReportTreeMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuItemChkAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemClrChks = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemExpandAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemCollapseAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuItemGenReps = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemSelNewSess = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.tmrCmdLine = New System.Windows.Forms.Timer(Me.components)
        Me.tabReports = New System.Windows.Forms.TabPage
        Me.lblViewDesc = New System.Windows.Forms.Label
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.pnlOpt = New System.Windows.Forms.Panel
        Me.chkShowTimesPResults = New System.Windows.Forms.CheckBox
        Me.chkExcludeQues = New System.Windows.Forms.CheckBox
        Me.chkShowTimes = New System.Windows.Forms.CheckBox
        Me.lblCategoryTitle = New System.Windows.Forms.Label
        Me.chkAutosize = New System.Windows.Forms.CheckBox
        Me.txtPercentiles = New System.Windows.Forms.TextBox
        Me.lblPercentiles = New System.Windows.Forms.Label
        Me.chkExcludeTeamDetail = New System.Windows.Forms.CheckBox
        Me.chkAnsLetters = New System.Windows.Forms.CheckBox
        Me.ReportTree = New System.Windows.Forms.TreeView
        Me.lblCats = New System.Windows.Forms.Label
        Me.ChkPrintPageBreaks = New System.Windows.Forms.CheckBox
        Me.pbReportSample = New System.Windows.Forms.PictureBox
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.BtnGenReport = New System.Windows.Forms.Button
        Me.btnExit3 = New System.Windows.Forms.Button
        Me.tabSessions = New System.Windows.Forms.TabPage
        Me.lblRefresh = New System.Windows.Forms.Label
        Me.lblSelectSess = New System.Windows.Forms.Label
        Me.BtnClearBkUpSession = New System.Windows.Forms.Button
        Me.SessionView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.BackupView = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ToolBar5 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton
        Me.optSessions = New System.Windows.Forms.RadioButton
        Me.optBackup = New System.Windows.Forms.RadioButton
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.TpOrangePanel1 = New AlbeLio.TPOrangePanel(Me.components)
        Me.ReportTreeMenu.SuspendLayout()
        Me.tabReports.SuspendLayout()
        Me.pnlOpt.SuspendLayout()
        CType(Me.pbReportSample, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSessions.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "tp05.ico")
        Me.ImageList1.Images.SetKeyName(5, "check.bmp")
        '
        'ReportTreeMenu
        '
        Me.ReportTreeMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItemChkAll, Me.mnuItemClrChks, Me.mnuItemExpandAll, Me.mnuItemCollapseAll, Me.ToolStripSeparator1, Me.mnuItemGenReps, Me.mnuItemSelNewSess})
        Me.ReportTreeMenu.Name = "ReportTreeMenu"
        Me.HelpProvider1.SetShowHelp(Me.ReportTreeMenu, False)
        Me.ReportTreeMenu.Size = New System.Drawing.Size(166, 142)
        '
        'mnuItemChkAll
        '
        Me.mnuItemChkAll.Name = "mnuItemChkAll"
        Me.mnuItemChkAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuItemChkAll.Size = New System.Drawing.Size(165, 22)
        Me.mnuItemChkAll.Text = "Chk all"
        '
        'mnuItemClrChks
        '
        Me.mnuItemClrChks.Name = "mnuItemClrChks"
        Me.mnuItemClrChks.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuItemClrChks.Size = New System.Drawing.Size(165, 22)
        Me.mnuItemClrChks.Text = "Clr All"
        '
        'mnuItemExpandAll
        '
        Me.mnuItemExpandAll.Name = "mnuItemExpandAll"
        Me.mnuItemExpandAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuItemExpandAll.Size = New System.Drawing.Size(165, 22)
        Me.mnuItemExpandAll.Text = "Expnd All"
        '
        'mnuItemCollapseAll
        '
        Me.mnuItemCollapseAll.Name = "mnuItemCollapseAll"
        Me.mnuItemCollapseAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuItemCollapseAll.Size = New System.Drawing.Size(165, 22)
        Me.mnuItemCollapseAll.Text = "Cllpse All"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(162, 6)
        '
        'mnuItemGenReps
        '
        Me.mnuItemGenReps.Name = "mnuItemGenReps"
        Me.mnuItemGenReps.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuItemGenReps.Size = New System.Drawing.Size(165, 22)
        Me.mnuItemGenReps.Text = "Gen Reps"
        '
        'mnuItemSelNewSess
        '
        Me.mnuItemSelNewSess.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuItemSelNewSess.Name = "mnuItemSelNewSess"
        Me.mnuItemSelNewSess.Size = New System.Drawing.Size(165, 22)
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Multiselect = True
        '
        'tabReports
        '
        Me.tabReports.Controls.Add(Me.lblViewDesc)
        Me.tabReports.Controls.Add(Me.lblDesc)
        Me.tabReports.Controls.Add(Me.lblDescription)
        Me.tabReports.Controls.Add(Me.Label10)
        Me.tabReports.Controls.Add(Me.pnlOpt)
        Me.tabReports.Controls.Add(Me.chkAnsLetters)
        Me.tabReports.Controls.Add(Me.ReportTree)
        Me.tabReports.Controls.Add(Me.lblCats)
        Me.tabReports.Controls.Add(Me.ChkPrintPageBreaks)
        Me.tabReports.Controls.Add(Me.pbReportSample)
        Me.tabReports.Location = New System.Drawing.Point(4, 22)
        Me.tabReports.Name = "tabReports"
        Me.tabReports.Padding = New System.Windows.Forms.Padding(3)
        Me.tabReports.Size = New System.Drawing.Size(727, 449)
        Me.tabReports.TabIndex = 1
        Me.tabReports.Text = "Reps"
        Me.tabReports.UseVisualStyleBackColor = True
        '
        'lblViewDesc
        '
        Me.lblViewDesc.Location = New System.Drawing.Point(337, 269)
        Me.lblViewDesc.Name = "lblViewDesc"
        Me.lblViewDesc.Size = New System.Drawing.Size(316, 13)
        Me.lblViewDesc.TabIndex = 58
        Me.lblViewDesc.Text = "view desc"
        '
        'lblDesc
        '
        Me.lblDesc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblDesc.Location = New System.Drawing.Point(337, 282)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(316, 19)
        Me.lblDesc.TabIndex = 55
        Me.lblDesc.Text = "Rep Desc"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblDescription.Location = New System.Drawing.Point(337, 301)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(391, 82)
        Me.lblDescription.TabIndex = 54
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(6, 17)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(645, 23)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Please select the report(s) to generate"
        '
        'pnlOpt
        '
        Me.pnlOpt.BackColor = System.Drawing.Color.White
        Me.pnlOpt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlOpt.Controls.Add(Me.chkShowTimesPResults)
        Me.pnlOpt.Controls.Add(Me.chkExcludeQues)
        Me.pnlOpt.Controls.Add(Me.chkShowTimes)
        Me.pnlOpt.Controls.Add(Me.lblCategoryTitle)
        Me.pnlOpt.Controls.Add(Me.chkAutosize)
        Me.pnlOpt.Controls.Add(Me.txtPercentiles)
        Me.pnlOpt.Controls.Add(Me.lblPercentiles)
        Me.pnlOpt.Controls.Add(Me.chkExcludeTeamDetail)
        Me.pnlOpt.Location = New System.Drawing.Point(10, 318)
        Me.pnlOpt.Name = "pnlOpt"
        Me.pnlOpt.Size = New System.Drawing.Size(318, 80)
        Me.pnlOpt.TabIndex = 52
        '
        'chkShowTimesPResults
        '
        Me.chkShowTimesPResults.Location = New System.Drawing.Point(3, 20)
        Me.chkShowTimesPResults.Name = "chkShowTimesPResults"
        Me.chkShowTimesPResults.Size = New System.Drawing.Size(310, 17)
        Me.chkShowTimesPResults.TabIndex = 60
        Me.chkShowTimesPResults.Text = "display resp times"
        Me.chkShowTimesPResults.UseVisualStyleBackColor = True
        Me.chkShowTimesPResults.Visible = False
        '
        'chkExcludeQues
        '
        Me.chkExcludeQues.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkExcludeQues.Location = New System.Drawing.Point(3, 54)
        Me.chkExcludeQues.Name = "chkExcludeQues"
        Me.chkExcludeQues.Size = New System.Drawing.Size(310, 17)
        Me.chkExcludeQues.TabIndex = 47
        Me.chkExcludeQues.Text = "Exclude ?s"
        Me.chkExcludeQues.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkExcludeQues.UseVisualStyleBackColor = True
        Me.chkExcludeQues.Visible = False
        '
        'chkShowTimes
        '
        Me.chkShowTimes.Location = New System.Drawing.Point(3, 20)
        Me.chkShowTimes.Name = "chkShowTimes"
        Me.chkShowTimes.Size = New System.Drawing.Size(310, 17)
        Me.chkShowTimes.TabIndex = 59
        Me.chkShowTimes.Text = "Display resp times"
        Me.chkShowTimes.UseVisualStyleBackColor = True
        Me.chkShowTimes.Visible = False
        '
        'lblCategoryTitle
        '
        Me.lblCategoryTitle.AutoEllipsis = True
        Me.lblCategoryTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCategoryTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblCategoryTitle.Location = New System.Drawing.Point(3, 0)
        Me.lblCategoryTitle.Name = "lblCategoryTitle"
        Me.lblCategoryTitle.Size = New System.Drawing.Size(311, 19)
        Me.lblCategoryTitle.TabIndex = 0
        Me.lblCategoryTitle.Text = "Category Options"
        Me.lblCategoryTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkAutosize
        '
        Me.chkAutosize.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkAutosize.Location = New System.Drawing.Point(3, 37)
        Me.chkAutosize.Name = "chkAutosize"
        Me.chkAutosize.Size = New System.Drawing.Size(310, 17)
        Me.chkAutosize.TabIndex = 48
        Me.chkAutosize.Text = "AutoSize"
        Me.chkAutosize.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkAutosize.UseVisualStyleBackColor = True
        Me.chkAutosize.Visible = False
        '
        'txtPercentiles
        '
        Me.txtPercentiles.Location = New System.Drawing.Point(3, 54)
        Me.txtPercentiles.Name = "txtPercentiles"
        Me.txtPercentiles.Size = New System.Drawing.Size(310, 21)
        Me.txtPercentiles.TabIndex = 52
        Me.txtPercentiles.Text = "25;50;75;99"
        Me.txtPercentiles.Visible = False
        '
        'lblPercentiles
        '
        Me.lblPercentiles.AutoEllipsis = True
        Me.lblPercentiles.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPercentiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblPercentiles.Location = New System.Drawing.Point(3, 22)
        Me.lblPercentiles.Name = "lblPercentiles"
        Me.lblPercentiles.Size = New System.Drawing.Size(311, 30)
        Me.lblPercentiles.TabIndex = 53
        Me.lblPercentiles.Text = "Semi delimited"
        Me.lblPercentiles.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblPercentiles.Visible = False
        '
        'chkExcludeTeamDetail
        '
        Me.chkExcludeTeamDetail.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkExcludeTeamDetail.Location = New System.Drawing.Point(3, 30)
        Me.chkExcludeTeamDetail.Name = "chkExcludeTeamDetail"
        Me.chkExcludeTeamDetail.Size = New System.Drawing.Size(310, 17)
        Me.chkExcludeTeamDetail.TabIndex = 51
        Me.chkExcludeTeamDetail.Text = "Exclude Team Det"
        Me.chkExcludeTeamDetail.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkExcludeTeamDetail.UseVisualStyleBackColor = True
        Me.chkExcludeTeamDetail.Visible = False
        '
        'chkAnsLetters
        '
        Me.chkAnsLetters.AutoEllipsis = True
        Me.chkAnsLetters.Location = New System.Drawing.Point(14, 404)
        Me.chkAnsLetters.Name = "chkAnsLetters"
        Me.chkAnsLetters.Size = New System.Drawing.Size(515, 18)
        Me.chkAnsLetters.TabIndex = 46
        Me.chkAnsLetters.Text = "Letters are fun!"
        '
        'ReportTree
        '
        Me.ReportTree.BackColor = System.Drawing.Color.White
        Me.ReportTree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReportTree.CheckBoxes = True
        Me.ReportTree.ContextMenuStrip = Me.ReportTreeMenu
        Me.ReportTree.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ReportTree.ImageIndex = 0
        Me.ReportTree.ImageList = Me.ImageList1
        Me.ReportTree.Location = New System.Drawing.Point(10, 83)
        Me.ReportTree.Name = "ReportTree"
        Me.ReportTree.SelectedImageIndex = 4
        Me.ReportTree.Size = New System.Drawing.Size(318, 231)
        Me.ReportTree.TabIndex = 1
        '
        'lblCats
        '
        Me.lblCats.BackColor = System.Drawing.Color.Transparent
        Me.lblCats.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCats.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblCats.Location = New System.Drawing.Point(6, 52)
        Me.lblCats.Name = "lblCats"
        Me.lblCats.Size = New System.Drawing.Size(280, 23)
        Me.lblCats.TabIndex = 2
        Me.lblCats.Text = "Reports by Category"
        Me.lblCats.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChkPrintPageBreaks
        '
        Me.ChkPrintPageBreaks.AutoEllipsis = True
        Me.ChkPrintPageBreaks.Location = New System.Drawing.Point(14, 424)
        Me.ChkPrintPageBreaks.Name = "ChkPrintPageBreaks"
        Me.ChkPrintPageBreaks.Size = New System.Drawing.Size(296, 18)
        Me.ChkPrintPageBreaks.TabIndex = 13
        Me.ChkPrintPageBreaks.Text = "Include Page Breaks"
        Me.ChkPrintPageBreaks.Visible = False
        '
        'pbReportSample
        '
        Me.pbReportSample.ImageLocation = ""
        Me.pbReportSample.InitialImage = Global.AlbeLio.My.Resources.ReportSamples.S1_sample
        Me.pbReportSample.Location = New System.Drawing.Point(340, 83)
        Me.pbReportSample.Name = "pbReportSample"
        Me.pbReportSample.Size = New System.Drawing.Size(379, 183)
        Me.pbReportSample.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbReportSample.TabIndex = 4
        Me.pbReportSample.TabStop = False
        '
        'PBar
        '
        Me.PBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar.Location = New System.Drawing.Point(255, 14)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(261, 13)
        Me.PBar.TabIndex = 9
        Me.PBar.Visible = False
        '
        'BtnGenReport
        '
        Me.BtnGenReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnGenReport.BackColor = System.Drawing.Color.Transparent
        Me.BtnGenReport.Enabled = False
        Me.BtnGenReport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnGenReport.ForeColor = System.Drawing.Color.Black
        Me.BtnGenReport.ImageList = Me.ImageList1
        Me.BtnGenReport.Location = New System.Drawing.Point(602, 7)
        Me.BtnGenReport.Name = "BtnGenReport"
        Me.BtnGenReport.Size = New System.Drawing.Size(154, 24)
        Me.BtnGenReport.TabIndex = 56
        Me.BtnGenReport.Text = "Gen Rep"
        Me.BtnGenReport.UseVisualStyleBackColor = False
        '
        'btnExit3
        '
        Me.btnExit3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit3.BackColor = System.Drawing.Color.Transparent
        Me.btnExit3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExit3.ForeColor = System.Drawing.Color.Black
        Me.btnExit3.ImageList = Me.ImageList1
        Me.btnExit3.Location = New System.Drawing.Point(522, 7)
        Me.btnExit3.Name = "btnExit3"
        Me.btnExit3.Size = New System.Drawing.Size(74, 24)
        Me.btnExit3.TabIndex = 57
        Me.btnExit3.UseVisualStyleBackColor = False
        '
        'tabSessions
        '
        Me.tabSessions.Controls.Add(Me.lblRefresh)
        Me.tabSessions.Controls.Add(Me.lblSelectSess)
        Me.tabSessions.Controls.Add(Me.BtnClearBkUpSession)
        Me.tabSessions.Controls.Add(Me.SessionView)
        Me.tabSessions.Controls.Add(Me.BackupView)
        Me.tabSessions.Controls.Add(Me.ToolBar5)
        Me.tabSessions.Controls.Add(Me.optSessions)
        Me.tabSessions.Controls.Add(Me.optBackup)
        Me.tabSessions.Location = New System.Drawing.Point(4, 22)
        Me.tabSessions.Name = "tabSessions"
        Me.tabSessions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSessions.Size = New System.Drawing.Size(727, 449)
        Me.tabSessions.TabIndex = 0
        Me.tabSessions.Text = "Sess"
        Me.tabSessions.UseVisualStyleBackColor = True
        '
        'lblRefresh
        '
        Me.lblRefresh.Location = New System.Drawing.Point(210, 57)
        Me.lblRefresh.Name = "lblRefresh"
        Me.lblRefresh.Size = New System.Drawing.Size(511, 13)
        Me.lblRefresh.TabIndex = 52
        Me.lblRefresh.Text = "Refresh hint goes here"
        Me.lblRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSelectSess
        '
        Me.lblSelectSess.AutoEllipsis = True
        Me.lblSelectSess.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectSess.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectSess.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.lblSelectSess.Location = New System.Drawing.Point(6, 14)
        Me.lblSelectSess.Name = "lblSelectSess"
        Me.lblSelectSess.Size = New System.Drawing.Size(625, 23)
        Me.lblSelectSess.TabIndex = 51
        Me.lblSelectSess.Text = "Select Session"
        '
        'BtnClearBkUpSession
        '
        Me.BtnClearBkUpSession.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnClearBkUpSession.Location = New System.Drawing.Point(521, 393)
        Me.BtnClearBkUpSession.Name = "BtnClearBkUpSession"
        Me.BtnClearBkUpSession.Size = New System.Drawing.Size(200, 30)
        Me.BtnClearBkUpSession.TabIndex = 48
        Me.BtnClearBkUpSession.Text = "Clear Backup Session(s)"
        Me.BtnClearBkUpSession.Visible = False
        '
        'SessionView
        '
        Me.SessionView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SessionView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.SessionView.FullRowSelect = True
        Me.SessionView.HideSelection = False
        Me.SessionView.Location = New System.Drawing.Point(6, 73)
        Me.SessionView.MultiSelect = False
        Me.SessionView.Name = "SessionView"
        Me.SessionView.Size = New System.Drawing.Size(715, 314)
        Me.SessionView.SmallImageList = Me.ImageList1
        Me.SessionView.TabIndex = 6
        Me.SessionView.UseCompatibleStateImageBehavior = False
        Me.SessionView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Tag = "ColumnHeader1"
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 580
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = "ColumnHeader2"
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 135
        '
        'BackupView
        '
        Me.BackupView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BackupView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.BackupView.FullRowSelect = True
        Me.BackupView.Location = New System.Drawing.Point(6, 73)
        Me.BackupView.MultiSelect = False
        Me.BackupView.Name = "BackupView"
        Me.BackupView.Size = New System.Drawing.Size(715, 314)
        Me.BackupView.SmallImageList = Me.ImageList1
        Me.BackupView.TabIndex = 11
        Me.BackupView.UseCompatibleStateImageBehavior = False
        Me.BackupView.View = System.Windows.Forms.View.Details
        Me.BackupView.Visible = False
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 580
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
        Me.ToolBar5.Location = New System.Drawing.Point(6, 46)
        Me.ToolBar5.Name = "ToolBar5"
        Me.ToolBar5.ShowToolTips = True
        Me.ToolBar5.Size = New System.Drawing.Size(56, 24)
        Me.ToolBar5.TabIndex = 34
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.ImageIndex = 1
        Me.ToolBarButton11.Name = "ToolBarButton11"
        Me.ToolBarButton11.Tag = "Open Scheme"
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.ImageIndex = 0
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Tag = "Delete Scheme"
        '
        'optSessions
        '
        Me.optSessions.AutoEllipsis = True
        Me.optSessions.BackColor = System.Drawing.Color.Transparent
        Me.optSessions.Checked = True
        Me.optSessions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSessions.Location = New System.Drawing.Point(6, 393)
        Me.optSessions.Name = "optSessions"
        Me.optSessions.Size = New System.Drawing.Size(320, 24)
        Me.optSessions.TabIndex = 4
        Me.optSessions.TabStop = True
        Me.optSessions.Text = "My Sess"
        Me.optSessions.UseVisualStyleBackColor = False
        '
        'optBackup
        '
        Me.optBackup.AutoEllipsis = True
        Me.optBackup.BackColor = System.Drawing.Color.Transparent
        Me.optBackup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBackup.Location = New System.Drawing.Point(6, 415)
        Me.optBackup.Name = "optBackup"
        Me.optBackup.Size = New System.Drawing.Size(320, 24)
        Me.optBackup.TabIndex = 5
        Me.optBackup.Text = "My Bkup Sess"
        Me.optBackup.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabSessions)
        Me.TabControl1.Controls.Add(Me.tabReports)
        Me.TabControl1.Location = New System.Drawing.Point(19, 15)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(735, 475)
        Me.TabControl1.TabIndex = 55
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.PBar)
        Me.Panel3.Controls.Add(Me.btnExit3)
        Me.Panel3.Controls.Add(Me.BtnGenReport)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 506)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(772, 42)
        Me.Panel3.TabIndex = 77
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(772, 506)
        Me.TpOrangePanel1.TabIndex = 78
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(772, 548)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Controls.Add(Me.Panel3)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpString(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Turning Reports"
        Me.ReportTreeMenu.ResumeLayout(False)
        Me.tabReports.ResumeLayout(False)
        Me.pnlOpt.ResumeLayout(False)
        Me.pnlOpt.PerformLayout()
        CType(Me.pbReportSample, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSessions.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
