Namespace TurningPoint
Partial Class frmStandards
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tabStandardType As System.Windows.Forms.TabControl
    Friend WithEvents tabBuiltIn As System.Windows.Forms.TabPage
    Friend WithEvents btnSetAsDefault As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboState As System.Windows.Forms.ComboBox
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cboGrade As System.Windows.Forms.ComboBox
    Friend WithEvents tabCustom As System.Windows.Forms.TabPage
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboTopic As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents ttStandard As System.Windows.Forms.ToolTip
    Friend WithEvents TpOrangePanel1 As TPOrangePanel
    Friend WithEvents lnkAddRemove As System.Windows.Forms.LinkLabel
    Friend WithEvents cbxSldLst As System.Windows.Forms.ComboBox
    Friend WithEvents cbxFilLst As System.Windows.Forms.ComboBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAddCategory As System.Windows.Forms.Button
    Friend WithEvents tvwStans As TreeViewNoTips
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents lblSlides As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents StanView As System.Windows.Forms.ListView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents tbrAddRemove As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents btnAddStandard As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents menuTree As System.Windows.Forms.ContextMenu
    Friend WithEvents menuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents menuRemove As System.Windows.Forms.MenuItem
    Friend WithEvents menuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuCate As System.Windows.Forms.MenuItem
    Friend WithEvents menuStan As System.Windows.Forms.MenuItem
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStandards))
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAddCategory = New System.Windows.Forms.Button
        Me.menuTree = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.menuCate = New System.Windows.Forms.MenuItem
        Me.menuStan = New System.Windows.Forms.MenuItem
        Me.menuAdd = New System.Windows.Forms.MenuItem
        Me.menuRemove = New System.Windows.Forms.MenuItem
        Me.menuEdit = New System.Windows.Forms.MenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cbxFilLst = New System.Windows.Forms.ComboBox
        Me.cbxSldLst = New System.Windows.Forms.ComboBox
        Me.btnDone = New System.Windows.Forms.Button
        Me.lblSlides = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.StanView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnAddStandard = New System.Windows.Forms.Button
        Me.tbrAddRemove = New System.Windows.Forms.ToolBar
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnLoad = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.lblDisplay = New System.Windows.Forms.Label
        Me.tabStandardType = New System.Windows.Forms.TabControl
        Me.tabBuiltIn = New System.Windows.Forms.TabPage
        Me.lnkAddRemove = New System.Windows.Forms.LinkLabel
        Me.PictureBox9 = New System.Windows.Forms.PictureBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboTopic = New System.Windows.Forms.ComboBox
        Me.btnSetAsDefault = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboState = New System.Windows.Forms.ComboBox
        Me.cboSubject = New System.Windows.Forms.ComboBox
        Me.cboGrade = New System.Windows.Forms.ComboBox
        Me.tabCustom = New System.Windows.Forms.TabPage
        Me.ttStandard = New System.Windows.Forms.ToolTip(Me.components)
        Me.tvwStans = New TreeViewNoTips
        Me.TpOrangePanel1 = New TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tabStandardType.SuspendLayout()
        Me.tabBuiltIn.SuspendLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCustom.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Location = New System.Drawing.Point(284, 309)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(130, 24)
        Me.btnRemove.TabIndex = 7
        Me.btnRemove.Text = "Remove"
        '
        'btnAddCategory
        '
        Me.btnAddCategory.Enabled = False
        Me.btnAddCategory.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddCategory.Location = New System.Drawing.Point(12, 309)
        Me.btnAddCategory.Name = "btnAddCategory"
        Me.btnAddCategory.Size = New System.Drawing.Size(130, 24)
        Me.btnAddCategory.TabIndex = 5
        Me.btnAddCategory.Text = "Add Category"
        '
        'menuTree
        '
        Me.menuTree.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.menuAdd, Me.menuRemove, Me.menuEdit})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuCate, Me.menuStan})
        Me.MenuItem1.Text = "New"
        '
        'menuCate
        '
        Me.menuCate.Index = 0
        Me.menuCate.Text = "Category"
        '
        'menuStan
        '
        Me.menuStan.Index = 1
        Me.menuStan.Text = "Standard"
        '
        'menuAdd
        '
        Me.menuAdd.Index = 1
        Me.menuAdd.Text = "Add"
        Me.menuAdd.Visible = False
        '
        'menuRemove
        '
        Me.menuRemove.Index = 2
        Me.menuRemove.Text = "Remove"
        '
        'menuEdit
        '
        Me.menuEdit.Index = 3
        Me.menuEdit.Text = "Edit Field"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'cbxFilLst
        '
        Me.cbxFilLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFilLst.Location = New System.Drawing.Point(11, 46)
        Me.cbxFilLst.Name = "cbxFilLst"
        Me.cbxFilLst.Size = New System.Drawing.Size(498, 21)
        Me.cbxFilLst.TabIndex = 1
        '
        'cbxSldLst
        '
        Me.cbxSldLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSldLst.Location = New System.Drawing.Point(185, 9)
        Me.cbxSldLst.Name = "cbxSldLst"
        Me.cbxSldLst.Size = New System.Drawing.Size(655, 21)
        Me.cbxSldLst.TabIndex = 1
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Location = New System.Drawing.Point(796, 8)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 24)
        Me.btnDone.TabIndex = 0
        Me.btnDone.Text = "Done"
        '
        'lblSlides
        '
        Me.lblSlides.Location = New System.Drawing.Point(11, 27)
        Me.lblSlides.Name = "lblSlides"
        Me.lblSlides.Size = New System.Drawing.Size(386, 16)
        Me.lblSlides.TabIndex = 4
        Me.lblSlides.Text = "Select a Custom Standards List..."
        Me.lblSlides.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnDone)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 563)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(888, 42)
        Me.Panel1.TabIndex = 1
        '
        'StanView
        '
        Me.StanView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StanView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.StanView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.StanView.Location = New System.Drawing.Point(477, 39)
        Me.StanView.Name = "StanView"
        Me.StanView.Size = New System.Drawing.Size(363, 262)
        Me.StanView.SmallImageList = Me.ImageList1
        Me.StanView.TabIndex = 4
        Me.StanView.UseCompatibleStateImageBehavior = False
        Me.StanView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Standards for Current Selection"
        Me.ColumnHeader1.Width = 295
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.btnClear)
        Me.Panel3.Controls.Add(Me.btnEdit)
        Me.Panel3.Controls.Add(Me.btnAddStandard)
        Me.Panel3.Controls.Add(Me.cbxSldLst)
        Me.Panel3.Controls.Add(Me.tbrAddRemove)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.StanView)
        Me.Panel3.Controls.Add(Me.tvwStans)
        Me.Panel3.Controls.Add(Me.btnAddCategory)
        Me.Panel3.Controls.Add(Me.btnRemove)
        Me.Panel3.Location = New System.Drawing.Point(17, 137)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(854, 344)
        Me.Panel3.TabIndex = 0
        '
        'btnClear
        '
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClear.Location = New System.Drawing.Point(710, 309)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(130, 24)
        Me.btnClear.TabIndex = 9
        Me.btnClear.Text = "Clear All"
        '
        'btnEdit
        '
        Me.btnEdit.Enabled = False
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEdit.Location = New System.Drawing.Point(420, 309)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(130, 24)
        Me.btnEdit.TabIndex = 8
        Me.btnEdit.Text = "Edit Field"
        '
        'btnAddStandard
        '
        Me.btnAddStandard.Enabled = False
        Me.btnAddStandard.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddStandard.Location = New System.Drawing.Point(148, 309)
        Me.btnAddStandard.Name = "btnAddStandard"
        Me.btnAddStandard.Size = New System.Drawing.Size(130, 24)
        Me.btnAddStandard.TabIndex = 6
        Me.btnAddStandard.Text = "Add Standard"
        '
        'tbrAddRemove
        '
        Me.tbrAddRemove.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrAddRemove.AutoSize = False
        Me.tbrAddRemove.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton5, Me.ToolBarButton6})
        Me.tbrAddRemove.Divider = False
        Me.tbrAddRemove.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrAddRemove.DropDownArrows = True
        Me.tbrAddRemove.ImageList = Me.ImageList2
        Me.tbrAddRemove.Location = New System.Drawing.Point(446, 151)
        Me.tbrAddRemove.Name = "tbrAddRemove"
        Me.tbrAddRemove.ShowToolTips = True
        Me.tbrAddRemove.Size = New System.Drawing.Size(28, 44)
        Me.tbrAddRemove.TabIndex = 3
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.ImageIndex = 1
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.ToolTipText = "Add the selected standard"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 0
        Me.ToolBarButton6.Name = "ToolBarButton6"
        Me.ToolBarButton6.ToolTipText = "Remove the selected standard"
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(11, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Current Selection:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnLoad
        '
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLoad.Location = New System.Drawing.Point(609, 46)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(74, 24)
        Me.btnLoad.TabIndex = 40
        Me.btnLoad.Text = "Load"
        '
        'btnDelete
        '
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDelete.Location = New System.Drawing.Point(689, 46)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(74, 24)
        Me.btnDelete.TabIndex = 39
        Me.btnDelete.Text = "Delete"
        '
        'btnNew
        '
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNew.Location = New System.Drawing.Point(529, 46)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(74, 24)
        Me.btnNew.TabIndex = 13
        Me.btnNew.Text = "New"
        '
        'lblDisplay
        '
        Me.lblDisplay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplay.ForeColor = System.Drawing.Color.Black
        Me.lblDisplay.Location = New System.Drawing.Point(17, 485)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(854, 65)
        Me.lblDisplay.TabIndex = 13
        '
        'tabStandardType
        '
        Me.tabStandardType.Controls.Add(Me.tabBuiltIn)
        Me.tabStandardType.Controls.Add(Me.tabCustom)
        Me.tabStandardType.Location = New System.Drawing.Point(17, 14)
        Me.tabStandardType.Name = "tabStandardType"
        Me.tabStandardType.SelectedIndex = 0
        Me.tabStandardType.Size = New System.Drawing.Size(855, 121)
        Me.tabStandardType.TabIndex = 0
        '
        'tabBuiltIn
        '
        Me.tabBuiltIn.Controls.Add(Me.lnkAddRemove)
        Me.tabBuiltIn.Controls.Add(Me.PictureBox9)
        Me.tabBuiltIn.Controls.Add(Me.Label5)
        Me.tabBuiltIn.Controls.Add(Me.cboTopic)
        Me.tabBuiltIn.Controls.Add(Me.btnSetAsDefault)
        Me.tabBuiltIn.Controls.Add(Me.Label4)
        Me.tabBuiltIn.Controls.Add(Me.Label3)
        Me.tabBuiltIn.Controls.Add(Me.Label2)
        Me.tabBuiltIn.Controls.Add(Me.cboState)
        Me.tabBuiltIn.Controls.Add(Me.cboSubject)
        Me.tabBuiltIn.Controls.Add(Me.cboGrade)
        Me.tabBuiltIn.Location = New System.Drawing.Point(4, 22)
        Me.tabBuiltIn.Name = "tabBuiltIn"
        Me.tabBuiltIn.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBuiltIn.Size = New System.Drawing.Size(847, 95)
        Me.tabBuiltIn.TabIndex = 0
        Me.tabBuiltIn.Text = "Built-in Standards Lists"
        Me.tabBuiltIn.UseVisualStyleBackColor = True
        '
        'lnkAddRemove
        '
        Me.lnkAddRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkAddRemove.Location = New System.Drawing.Point(610, 78)
        Me.lnkAddRemove.Name = "lnkAddRemove"
        Me.lnkAddRemove.Size = New System.Drawing.Size(221, 13)
        Me.lnkAddRemove.TabIndex = 20
        Me.lnkAddRemove.TabStop = True
        Me.lnkAddRemove.Text = "Add/Rem"
        Me.lnkAddRemove.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = CType(resources.GetObject("PictureBox9.Image"), System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(16, 57)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(124, 34)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox9.TabIndex = 19
        Me.PictureBox9.TabStop = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(219, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(197, 25)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Select a type..."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cboTopic
        '
        Me.cboTopic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTopic.FormattingEnabled = True
        Me.cboTopic.Location = New System.Drawing.Point(222, 31)
        Me.cboTopic.Name = "cboTopic"
        Me.cboTopic.Size = New System.Drawing.Size(197, 21)
        Me.cboTopic.TabIndex = 1
        '
        'btnSetAsDefault
        '
        Me.btnSetAsDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSetAsDefault.Location = New System.Drawing.Point(308, 58)
        Me.btnSetAsDefault.Name = "btnSetAsDefault"
        Me.btnSetAsDefault.Size = New System.Drawing.Size(88, 26)
        Me.btnSetAsDefault.TabIndex = 16
        Me.btnSetAsDefault.Text = "Set as Default"
        Me.btnSetAsDefault.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(634, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(197, 25)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Select a grade level..."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(425, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(197, 25)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Select a subject..."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(13, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(197, 25)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Select a state..."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cboState
        '
        Me.cboState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboState.FormattingEnabled = True
        Me.cboState.Location = New System.Drawing.Point(16, 31)
        Me.cboState.Name = "cboState"
        Me.cboState.Size = New System.Drawing.Size(197, 21)
        Me.cboState.TabIndex = 0
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(428, 31)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(197, 21)
        Me.cboSubject.TabIndex = 2
        '
        'cboGrade
        '
        Me.cboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGrade.FormattingEnabled = True
        Me.cboGrade.Location = New System.Drawing.Point(634, 31)
        Me.cboGrade.Name = "cboGrade"
        Me.cboGrade.Size = New System.Drawing.Size(197, 21)
        Me.cboGrade.TabIndex = 3
        '
        'tabCustom
        '
        Me.tabCustom.Controls.Add(Me.btnLoad)
        Me.tabCustom.Controls.Add(Me.lblSlides)
        Me.tabCustom.Controls.Add(Me.btnDelete)
        Me.tabCustom.Controls.Add(Me.btnNew)
        Me.tabCustom.Controls.Add(Me.cbxFilLst)
        Me.tabCustom.Location = New System.Drawing.Point(4, 22)
        Me.tabCustom.Name = "tabCustom"
        Me.tabCustom.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCustom.Size = New System.Drawing.Size(847, 95)
        Me.tabCustom.TabIndex = 1
        Me.tabCustom.Text = "Custom Standards Lists"
        Me.tabCustom.UseVisualStyleBackColor = True
        '
        'tvwStans
        '
        Me.tvwStans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwStans.ContextMenu = Me.menuTree
        Me.tvwStans.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwStans.HideSelection = False
        Me.tvwStans.ImageIndex = 0
        Me.tvwStans.ImageList = Me.ImageList1
        Me.tvwStans.Location = New System.Drawing.Point(13, 41)
        Me.tvwStans.Name = "tvwStans"
        Me.tvwStans.SelectedImageIndex = 0
        Me.tvwStans.ShowLines = False
        Me.tvwStans.ShowRootLines = False
        Me.tvwStans.Size = New System.Drawing.Size(428, 262)
        Me.tvwStans.TabIndex = 2
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(888, 563)
        Me.TpOrangePanel1.TabIndex = 14
        '
        'frmStandards
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(888, 605)
        Me.Controls.Add(Me.tabStandardType)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStandards"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TurningPoint - Standards"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.tabStandardType.ResumeLayout(False)
        Me.tabBuiltIn.ResumeLayout(False)
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCustom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
