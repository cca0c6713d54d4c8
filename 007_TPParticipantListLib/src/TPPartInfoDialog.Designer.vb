Partial Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TPPartInfoDialog))
        Me.lblWait = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PLGridView = New System.Windows.Forms.DataGridView
        Me.CellMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CellMnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.CellMnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.CellMnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.CellMnuClear = New System.Windows.Forms.ToolStripMenuItem
        Me.CellMnuAll = New System.Windows.Forms.ToolStripMenuItem
        Me.btnDone = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.chkMode = New System.Windows.Forms.CheckBox
        Me.lblPartCnt = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFind = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuReturn = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuClear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAddRow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDelRow = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAddFieldOrGrp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddField = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddGrp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveField = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRenameField = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFreeze = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGetBBoard = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGetWebCT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGetDelText = New System.Windows.Forms.ToolStripMenuItem
        Me.lblTips = New System.Windows.Forms.Label
        Me.tmrOpen = New System.Windows.Forms.Timer(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ColumnMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ColMnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuClear = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.ColMnuAddCol = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuAddField = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuAddGroup = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuRemoveCol = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuRenameCol = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.ColMnuSort = New System.Windows.Forms.ToolStripMenuItem
        Me.ColMnuFreeze = New System.Windows.Forms.ToolStripMenuItem
        Me.RowMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RowMnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.RowMnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.RowMnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.RowMnuClear = New System.Windows.Forms.ToolStripMenuItem
        Me.RowMnuAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.RowMnuAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.RowMnuDelRow = New System.Windows.Forms.ToolStripMenuItem
        Me.ttipInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.TpOrangePanel1 = New TPParticipantListLib.TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.PLGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CellMenu.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ColumnMenu.SuspendLayout()
        Me.RowMenu.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblWait
        '
        Me.lblWait.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblWait.BackColor = System.Drawing.Color.White
        Me.lblWait.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWait.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.lblWait.Location = New System.Drawing.Point(0, 0)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(716, 368)
        Me.lblWait.TabIndex = 32
        Me.lblWait.Text = "Please wait while loading..."
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.PLGridView)
        Me.Panel1.Controls.Add(Me.lblWait)
        Me.Panel1.Location = New System.Drawing.Point(3, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(715, 357)
        Me.Panel1.TabIndex = 33
        '
        'PLGridView
        '
        Me.PLGridView.AllowUserToAddRows = False
        Me.PLGridView.AllowUserToDeleteRows = False
        Me.PLGridView.AllowUserToOrderColumns = True
        Me.PLGridView.AllowUserToResizeRows = False
        Me.PLGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PLGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.PLGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PLGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.PLGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PLGridView.ContextMenuStrip = Me.CellMenu
        Me.PLGridView.Location = New System.Drawing.Point(-1, -1)
        Me.PLGridView.Name = "PLGridView"
        Me.PLGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.PLGridView.RowHeadersWidth = 43
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PLGridView.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.PLGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.PLGridView.ShowCellErrors = False
        Me.PLGridView.ShowCellToolTips = False
        Me.PLGridView.ShowEditingIcon = False
        Me.PLGridView.ShowRowErrors = False
        Me.PLGridView.Size = New System.Drawing.Size(717, 350)
        Me.PLGridView.TabIndex = 34
        '
        'CellMenu
        '
        Me.CellMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CellMnuCut, Me.CellMnuCopy, Me.CellMnuPaste, Me.CellMnuClear, Me.CellMnuAll})
        Me.CellMenu.Name = "ColumnMenu"
        Me.CellMenu.Size = New System.Drawing.Size(107, 114)
        '
        'CellMnuCut
        '
        Me.CellMnuCut.Name = "CellMnuCut"
        Me.CellMnuCut.Size = New System.Drawing.Size(106, 22)
        Me.CellMnuCut.Text = "Kut"
        '
        'CellMnuCopy
        '
        Me.CellMnuCopy.Name = "CellMnuCopy"
        Me.CellMnuCopy.Size = New System.Drawing.Size(106, 22)
        Me.CellMnuCopy.Text = "Cpy"
        '
        'CellMnuPaste
        '
        Me.CellMnuPaste.Name = "CellMnuPaste"
        Me.CellMnuPaste.Size = New System.Drawing.Size(106, 22)
        Me.CellMnuPaste.Text = "Pste"
        '
        'CellMnuClear
        '
        Me.CellMnuClear.Name = "CellMnuClear"
        Me.CellMnuClear.Size = New System.Drawing.Size(106, 22)
        Me.CellMnuClear.Text = "Clr"
        '
        'CellMnuAll
        '
        Me.CellMnuAll.Name = "CellMnuAll"
        Me.CellMnuAll.Size = New System.Drawing.Size(106, 22)
        Me.CellMnuAll.Text = "Sel All"
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.BackColor = System.Drawing.Color.White
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.ForeColor = System.Drawing.SystemColors.Highlight
        Me.btnDone.Location = New System.Drawing.Point(673, 8)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 24)
        Me.btnDone.TabIndex = 34
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.chkMode)
        Me.Panel2.Controls.Add(Me.lblPartCnt)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.MenuStrip1)
        Me.Panel2.Location = New System.Drawing.Point(18, 14)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(724, 418)
        Me.Panel2.TabIndex = 35
        '
        'chkMode
        '
        Me.chkMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMode.AutoEllipsis = True
        Me.chkMode.BackColor = System.Drawing.Color.White
        Me.chkMode.Location = New System.Drawing.Point(3, 390)
        Me.chkMode.MaximumSize = New System.Drawing.Size(700, 17)
        Me.chkMode.MinimumSize = New System.Drawing.Size(200, 17)
        Me.chkMode.Name = "chkMode"
        Me.chkMode.Size = New System.Drawing.Size(700, 17)
        Me.chkMode.TabIndex = 37
        Me.chkMode.Text = "Check it out! (Get it?)"
        Me.chkMode.UseVisualStyleBackColor = False
        '
        'lblPartCnt
        '
        Me.lblPartCnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPartCnt.BackColor = System.Drawing.SystemColors.Control
        Me.lblPartCnt.Location = New System.Drawing.Point(383, 6)
        Me.lblPartCnt.Name = "lblPartCnt"
        Me.lblPartCnt.Size = New System.Drawing.Size(328, 13)
        Me.lblPartCnt.TabIndex = 38
        Me.lblPartCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuEdit, Me.MnuImport})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(722, 24)
        Me.MenuStrip1.TabIndex = 37
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.mnuPrint, Me.ToolStripSeparator1, Me.mnuFind, Me.ToolStripSeparator2, Me.mnuReturn})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Size = New System.Drawing.Size(37, 20)
        Me.MnuFile.Text = "File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Size = New System.Drawing.Size(152, 22)
        Me.mnuOpen.Text = "O"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(152, 22)
        Me.mnuSave.Text = "Sv"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(152, 22)
        Me.mnuSaveAs.Text = "Sv As"
        '
        'mnuPrint
        '
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuPrint.Size = New System.Drawing.Size(152, 22)
        Me.mnuPrint.Text = "Print"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'mnuFind
        '
        Me.mnuFind.Name = "mnuFind"
        Me.mnuFind.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuFind.Size = New System.Drawing.Size(152, 22)
        Me.mnuFind.Text = "Fnd"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(149, 6)
        '
        'mnuReturn
        '
        Me.mnuReturn.Name = "mnuReturn"
        Me.mnuReturn.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.mnuReturn.Size = New System.Drawing.Size(152, 22)
        Me.mnuReturn.Text = "Ret"
        '
        'MnuEdit
        '
        Me.MnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuSelectAll, Me.mnuClear, Me.ToolStripSeparator3, Me.mnuAddRow, Me.mnuDelRow, Me.ToolStripSeparator7, Me.mnuAddFieldOrGrp, Me.mnuRemoveField, Me.mnuRenameField, Me.ToolStripSeparator8, Me.mnuFreeze})
        Me.MnuEdit.Name = "MnuEdit"
        Me.MnuEdit.Size = New System.Drawing.Size(39, 20)
        Me.MnuEdit.Text = "Edit"
        '
        'mnuCut
        '
        Me.mnuCut.Name = "mnuCut"
        Me.mnuCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuCut.Size = New System.Drawing.Size(148, 22)
        Me.mnuCut.Text = "Kut"
        '
        'mnuCopy
        '
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuCopy.Size = New System.Drawing.Size(148, 22)
        Me.mnuCopy.Text = "Cpy"
        '
        'mnuPaste
        '
        Me.mnuPaste.Name = "mnuPaste"
        Me.mnuPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuPaste.Size = New System.Drawing.Size(148, 22)
        Me.mnuPaste.Text = "Pste"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuSelectAll.Size = New System.Drawing.Size(148, 22)
        Me.mnuSelectAll.Text = "Sel All"
        '
        'mnuClear
        '
        Me.mnuClear.Name = "mnuClear"
        Me.mnuClear.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.mnuClear.Size = New System.Drawing.Size(148, 22)
        Me.mnuClear.Text = "Clr"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(145, 6)
        '
        'mnuAddRow
        '
        Me.mnuAddRow.Name = "mnuAddRow"
        Me.mnuAddRow.Size = New System.Drawing.Size(148, 22)
        Me.mnuAddRow.Text = "Add Part"
        '
        'mnuDelRow
        '
        Me.mnuDelRow.Name = "mnuDelRow"
        Me.mnuDelRow.Size = New System.Drawing.Size(148, 22)
        Me.mnuDelRow.Text = "Rem Part"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(145, 6)
        '
        'mnuAddFieldOrGrp
        '
        Me.mnuAddFieldOrGrp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddField, Me.mnuAddGrp})
        Me.mnuAddFieldOrGrp.Name = "mnuAddFieldOrGrp"
        Me.mnuAddFieldOrGrp.Size = New System.Drawing.Size(148, 22)
        Me.mnuAddFieldOrGrp.Text = "+ F/G"
        '
        'mnuAddField
        '
        Me.mnuAddField.Name = "mnuAddField"
        Me.mnuAddField.Size = New System.Drawing.Size(97, 22)
        Me.mnuAddField.Text = "field"
        '
        'mnuAddGrp
        '
        Me.mnuAddGrp.Name = "mnuAddGrp"
        Me.mnuAddGrp.Size = New System.Drawing.Size(97, 22)
        Me.mnuAddGrp.Text = "grp"
        '
        'mnuRemoveField
        '
        Me.mnuRemoveField.Name = "mnuRemoveField"
        Me.mnuRemoveField.Size = New System.Drawing.Size(148, 22)
        Me.mnuRemoveField.Text = "- F/G"
        '
        'mnuRenameField
        '
        Me.mnuRenameField.Name = "mnuRenameField"
        Me.mnuRenameField.Size = New System.Drawing.Size(148, 22)
        Me.mnuRenameField.Text = "Rename F/G"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(145, 6)
        '
        'mnuFreeze
        '
        Me.mnuFreeze.Name = "mnuFreeze"
        Me.mnuFreeze.Size = New System.Drawing.Size(148, 22)
        Me.mnuFreeze.Text = "Mr Freeze"
        '
        'MnuImport
        '
        Me.MnuImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGetBBoard, Me.mnuGetWebCT, Me.mnuGetDelText})
        Me.MnuImport.Name = "MnuImport"
        Me.MnuImport.Size = New System.Drawing.Size(55, 20)
        Me.MnuImport.Text = "Import"
        '
        'mnuGetBBoard
        '
        Me.mnuGetBBoard.Enabled = False
        Me.mnuGetBBoard.Name = "mnuGetBBoard"
        Me.mnuGetBBoard.Size = New System.Drawing.Size(142, 22)
        Me.mnuGetBBoard.Text = "Blackboard 6"
        Me.mnuGetBBoard.Visible = False
        '
        'mnuGetWebCT
        '
        Me.mnuGetWebCT.Enabled = False
        Me.mnuGetWebCT.Name = "mnuGetWebCT"
        Me.mnuGetWebCT.Size = New System.Drawing.Size(142, 22)
        Me.mnuGetWebCT.Text = "WebCT 4"
        Me.mnuGetWebCT.Visible = False
        '
        'mnuGetDelText
        '
        Me.mnuGetDelText.Name = "mnuGetDelText"
        Me.mnuGetDelText.Size = New System.Drawing.Size(142, 22)
        Me.mnuGetDelText.Text = "Excel Del"
        '
        'lblTips
        '
        Me.lblTips.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTips.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTips.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTips.ForeColor = System.Drawing.Color.Black
        Me.lblTips.Location = New System.Drawing.Point(18, 435)
        Me.lblTips.Name = "lblTips"
        Me.lblTips.Size = New System.Drawing.Size(724, 48)
        Me.lblTips.TabIndex = 36
        Me.lblTips.Text = "Please Select a Participant List you would like to edit by clicking the File menu" & _
            " and click Open."
        '
        'tmrOpen
        '
        Me.tmrOpen.Interval = 1
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(593, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 24)
        Me.btnCancel.TabIndex = 36
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(32, 19)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(32, 19)
        '
        'ColumnMenu
        '
        Me.ColumnMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColMnuCut, Me.ColMnuCopy, Me.ColMnuPaste, Me.ColMnuClear, Me.ColMnuAll, Me.ToolStripSeparator9, Me.ColMnuAddCol, Me.ColMnuRemoveCol, Me.ColMnuRenameCol, Me.ToolStripSeparator10, Me.ColMnuSort, Me.ColMnuFreeze})
        Me.ColumnMenu.Name = "ColumnMenu"
        Me.ColumnMenu.Size = New System.Drawing.Size(152, 236)
        '
        'ColMnuCut
        '
        Me.ColMnuCut.Name = "ColMnuCut"
        Me.ColMnuCut.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuCut.Text = "Kut"
        '
        'ColMnuCopy
        '
        Me.ColMnuCopy.Name = "ColMnuCopy"
        Me.ColMnuCopy.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuCopy.Text = "Cpy"
        '
        'ColMnuPaste
        '
        Me.ColMnuPaste.Name = "ColMnuPaste"
        Me.ColMnuPaste.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuPaste.Text = "Pste"
        '
        'ColMnuClear
        '
        Me.ColMnuClear.Name = "ColMnuClear"
        Me.ColMnuClear.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuClear.Text = "Clr"
        '
        'ColMnuAll
        '
        Me.ColMnuAll.Name = "ColMnuAll"
        Me.ColMnuAll.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuAll.Text = "Sel All"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(148, 6)
        '
        'ColMnuAddCol
        '
        Me.ColMnuAddCol.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColMnuAddField, Me.ColMnuAddGroup})
        Me.ColMnuAddCol.Name = "ColMnuAddCol"
        Me.ColMnuAddCol.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuAddCol.Text = "Add F or G"
        '
        'ColMnuAddField
        '
        Me.ColMnuAddField.Name = "ColMnuAddField"
        Me.ColMnuAddField.Size = New System.Drawing.Size(82, 22)
        Me.ColMnuAddField.Text = "F"
        '
        'ColMnuAddGroup
        '
        Me.ColMnuAddGroup.Name = "ColMnuAddGroup"
        Me.ColMnuAddGroup.Size = New System.Drawing.Size(82, 22)
        Me.ColMnuAddGroup.Text = "G"
        '
        'ColMnuRemoveCol
        '
        Me.ColMnuRemoveCol.Name = "ColMnuRemoveCol"
        Me.ColMnuRemoveCol.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuRemoveCol.Text = "Remove F or G"
        '
        'ColMnuRenameCol
        '
        Me.ColMnuRenameCol.Name = "ColMnuRenameCol"
        Me.ColMnuRenameCol.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuRenameCol.Text = "Rename F or G"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(148, 6)
        '
        'ColMnuSort
        '
        Me.ColMnuSort.Name = "ColMnuSort"
        Me.ColMnuSort.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuSort.Text = "Srt Column"
        '
        'ColMnuFreeze
        '
        Me.ColMnuFreeze.Name = "ColMnuFreeze"
        Me.ColMnuFreeze.Size = New System.Drawing.Size(151, 22)
        Me.ColMnuFreeze.Text = "Freeze Col"
        '
        'RowMenu
        '
        Me.RowMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RowMnuCut, Me.RowMnuCopy, Me.RowMnuPaste, Me.RowMnuClear, Me.RowMnuAll, Me.ToolStripSeparator4, Me.RowMnuAdd, Me.RowMnuDelRow})
        Me.RowMenu.Name = "ColumnMenu"
        Me.RowMenu.Size = New System.Drawing.Size(115, 164)
        '
        'RowMnuCut
        '
        Me.RowMnuCut.Name = "RowMnuCut"
        Me.RowMnuCut.Size = New System.Drawing.Size(114, 22)
        Me.RowMnuCut.Text = "Kut"
        '
        'RowMnuCopy
        '
        Me.RowMnuCopy.Name = "RowMnuCopy"
        Me.RowMnuCopy.Size = New System.Drawing.Size(114, 22)
        Me.RowMnuCopy.Text = "Cpy"
        '
        'RowMnuPaste
        '
        Me.RowMnuPaste.Name = "RowMnuPaste"
        Me.RowMnuPaste.Size = New System.Drawing.Size(114, 22)
        Me.RowMnuPaste.Text = "Pste"
        '
        'RowMnuClear
        '
        Me.RowMnuClear.Name = "RowMnuClear"
        Me.RowMnuClear.Size = New System.Drawing.Size(114, 22)
        Me.RowMnuClear.Text = "Clr"
        '
        'RowMnuAll
        '
        Me.RowMnuAll.Name = "RowMnuAll"
        Me.RowMnuAll.Size = New System.Drawing.Size(114, 22)
        Me.RowMnuAll.Text = "SelAll"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(111, 6)
        '
        'RowMnuAdd
        '
        Me.RowMnuAdd.Name = "RowMnuAdd"
        Me.RowMnuAdd.Size = New System.Drawing.Size(114, 22)
        Me.RowMnuAdd.Text = "+Row"
        '
        'RowMnuDelRow
        '
        Me.RowMnuDelRow.Name = "RowMnuDelRow"
        Me.RowMnuDelRow.Size = New System.Drawing.Size(114, 22)
        Me.RowMnuDelRow.Text = "DelRow"
        '
        'ttipInfo
        '
        Me.ttipInfo.AutoPopDelay = 3000
        Me.ttipInfo.InitialDelay = 0
        Me.ttipInfo.ReshowDelay = 100
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.btnDone)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 509)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(760, 42)
        Me.Panel3.TabIndex = 60
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(760, 509)
        Me.TpOrangePanel1.TabIndex = 61
        '
        'TPPartInfoDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(760, 551)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.lblTips)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(768, 578)
        Me.Name = "TPPartInfoDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Participant Information"
        Me.Panel1.ResumeLayout(False)
        CType(Me.PLGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CellMenu.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ColumnMenu.ResumeLayout(False)
        Me.RowMenu.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
