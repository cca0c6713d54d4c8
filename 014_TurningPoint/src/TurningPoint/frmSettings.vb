Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("ListViewGroup", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblSettingDesc = New System.Windows.Forms.Label
        Me.lblSettingDescTitle = New System.Windows.Forms.Label
        Me.lblCopy = New System.Windows.Forms.Label
        Me.btnApplyAll = New System.Windows.Forms.Button
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.optAdvanced = New System.Windows.Forms.RadioButton
        Me.optCommon = New System.Windows.Forms.RadioButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.SettingsView = New MyListView.MyListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.MenuSettingsView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.btnDefaults = New System.Windows.Forms.Button
        Me.txtSettings = New System.Windows.Forms.TextBox
        Me.SettingCombo1 = New System.Windows.Forms.ComboBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.TVSelection = New System.Windows.Forms.TreeView
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.btnRestoreDefaults = New System.Windows.Forms.Button
        Me.tmrApply = New System.Windows.Forms.Timer(Me.components)
        Me.CountdownSoundDlg = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabSettings = New System.Windows.Forms.TabPage
        Me.TabPolling = New System.Windows.Forms.TabPage
        Me.txtUserInformation = New System.Windows.Forms.TextBox
        Me.PollView = New System.Windows.Forms.ListView
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.lblUserInfo = New System.Windows.Forms.Label
        Me.chkMag = New System.Windows.Forms.CheckBox
        Me.btnTest = New System.Windows.Forms.Button
        Me.tmrRefreshDeviceList = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnDone = New System.Windows.Forms.Button
        Me.TpOrangePanel1 = New TurningPoint.TPOrangePanel(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabSettings.SuspendLayout()
        Me.TabPolling.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TpOrangePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblSettingDesc)
        Me.Panel1.Controls.Add(Me.lblSettingDescTitle)
        Me.Panel1.Controls.Add(Me.lblCopy)
        Me.Panel1.Location = New System.Drawing.Point(15, 517)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(920, 80)
        Me.Panel1.TabIndex = 1
        '
        'lblSettingDesc
        '
        Me.lblSettingDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSettingDesc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingDesc.ForeColor = System.Drawing.Color.Black
        Me.lblSettingDesc.Location = New System.Drawing.Point(3, 20)
        Me.lblSettingDesc.Name = "lblSettingDesc"
        Me.lblSettingDesc.Size = New System.Drawing.Size(912, 56)
        Me.lblSettingDesc.TabIndex = 6
        '
        'lblSettingDescTitle
        '
        Me.lblSettingDescTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingDescTitle.ForeColor = System.Drawing.Color.Black
        Me.lblSettingDescTitle.Location = New System.Drawing.Point(3, 1)
        Me.lblSettingDescTitle.Name = "lblSettingDescTitle"
        Me.lblSettingDescTitle.Size = New System.Drawing.Size(558, 22)
        Me.lblSettingDescTitle.TabIndex = 8
        '
        'lblCopy
        '
        Me.lblCopy.Location = New System.Drawing.Point(589, 3)
        Me.lblCopy.Name = "lblCopy"
        Me.lblCopy.Size = New System.Drawing.Size(214, 57)
        Me.lblCopy.TabIndex = 1
        Me.lblCopy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnApplyAll
        '
        Me.btnApplyAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnApplyAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApplyAll.Location = New System.Drawing.Point(147, 2)
        Me.btnApplyAll.Name = "btnApplyAll"
        Me.btnApplyAll.Size = New System.Drawing.Size(100, 31)
        Me.btnApplyAll.TabIndex = 9
        Me.btnApplyAll.Text = "Apply All"
        Me.ToolTip1.SetToolTip(Me.btnApplyAll, "Apply selected setting to all existing applicable slides")
        Me.btnApplyAll.UseCompatibleTextRendering = True
        Me.btnApplyAll.UseVisualStyleBackColor = True
        Me.btnApplyAll.Visible = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "redo_square16.bmp")
        '
        'optAdvanced
        '
        Me.optAdvanced.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAdvanced.Location = New System.Drawing.Point(544, 4)
        Me.optAdvanced.Name = "optAdvanced"
        Me.optAdvanced.Size = New System.Drawing.Size(109, 30)
        Me.optAdvanced.TabIndex = 3
        Me.optAdvanced.Text = "All Settings"
        Me.optAdvanced.UseVisualStyleBackColor = True
        '
        'optCommon
        '
        Me.optCommon.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optCommon.Checked = True
        Me.optCommon.Location = New System.Drawing.Point(416, 4)
        Me.optCommon.Name = "optCommon"
        Me.optCommon.Size = New System.Drawing.Size(122, 30)
        Me.optCommon.TabIndex = 2
        Me.optCommon.TabStop = True
        Me.optCommon.Text = "Common Settings"
        Me.optCommon.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.Splitter1)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(906, 465)
        Me.Panel3.TabIndex = 6
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.White
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 465)
        Me.Splitter1.TabIndex = 6
        Me.Splitter1.TabStop = False
        Me.Splitter1.Visible = False
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel5.Controls.Add(Me.SettingsView)
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Controls.Add(Me.txtSettings)
        Me.Panel5.Controls.Add(Me.SettingCombo1)
        Me.Panel5.Location = New System.Drawing.Point(250, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(656, 465)
        Me.Panel5.TabIndex = 5
        '
        'SettingsView
        '
        Me.SettingsView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SettingsView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SettingsView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.SettingsView.ContextMenuStrip = Me.MenuSettingsView
        Me.SettingsView.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SettingsView.FullRowSelect = True
        ListViewGroup1.Header = "ListViewGroup"
        ListViewGroup1.Name = "ListViewGroup1"
        Me.SettingsView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})
        Me.SettingsView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.SettingsView.HideSelection = False
        Me.SettingsView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem3, ListViewItem4})
        Me.SettingsView.Location = New System.Drawing.Point(3, 0)
        Me.SettingsView.MultiSelect = False
        Me.SettingsView.Name = "SettingsView"
        Me.SettingsView.ShowItemToolTips = True
        Me.SettingsView.Size = New System.Drawing.Size(653, 429)
        Me.SettingsView.TabIndex = 1
        Me.SettingsView.UseCompatibleStateImageBehavior = False
        Me.SettingsView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 300
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = ""
        Me.ColumnHeader2.Width = 177
        '
        'MenuSettingsView
        '
        Me.MenuSettingsView.Name = "MenuSettingsView"
        Me.MenuSettingsView.Size = New System.Drawing.Size(61, 4)
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.Controls.Add(Me.btnDefaults)
        Me.Panel6.Controls.Add(Me.btnApplyAll)
        Me.Panel6.Controls.Add(Me.optAdvanced)
        Me.Panel6.Controls.Add(Me.optCommon)
        Me.Panel6.Location = New System.Drawing.Point(0, 429)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(656, 36)
        Me.Panel6.TabIndex = 8
        '
        'btnDefaults
        '
        Me.btnDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDefaults.Location = New System.Drawing.Point(3, 2)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(138, 31)
        Me.btnDefaults.TabIndex = 60
        Me.btnDefaults.Text = "Defaults"
        Me.ToolTip1.SetToolTip(Me.btnDefaults, "Restore default chart colors")
        Me.btnDefaults.UseCompatibleTextRendering = True
        Me.btnDefaults.UseVisualStyleBackColor = True
        Me.btnDefaults.Visible = False
        '
        'txtSettings
        '
        Me.txtSettings.Location = New System.Drawing.Point(53, 131)
        Me.txtSettings.Name = "txtSettings"
        Me.txtSettings.Size = New System.Drawing.Size(182, 21)
        Me.txtSettings.TabIndex = 4
        Me.txtSettings.Visible = False
        '
        'SettingCombo1
        '
        Me.SettingCombo1.AllowDrop = True
        Me.SettingCombo1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.SettingCombo1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SettingCombo1.FormattingEnabled = True
        Me.SettingCombo1.Location = New System.Drawing.Point(25, 52)
        Me.SettingCombo1.Name = "SettingCombo1"
        Me.SettingCombo1.Size = New System.Drawing.Size(176, 21)
        Me.SettingCombo1.TabIndex = 3
        Me.SettingCombo1.Visible = False
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel4.Controls.Add(Me.TVSelection)
        Me.Panel4.Controls.Add(Me.Panel7)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.MaximumSize = New System.Drawing.Size(250, 0)
        Me.Panel4.MinimumSize = New System.Drawing.Size(250, 447)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(250, 465)
        Me.Panel4.TabIndex = 4
        '
        'TVSelection
        '
        Me.TVSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TVSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TVSelection.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TVSelection.HideSelection = False
        Me.TVSelection.Location = New System.Drawing.Point(0, 0)
        Me.TVSelection.Name = "TVSelection"
        Me.TVSelection.Size = New System.Drawing.Size(250, 429)
        Me.TVSelection.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel7.BackColor = System.Drawing.Color.White
        Me.Panel7.Controls.Add(Me.btnRestoreDefaults)
        Me.Panel7.Location = New System.Drawing.Point(0, 429)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(250, 36)
        Me.Panel7.TabIndex = 9
        '
        'btnRestoreDefaults
        '
        Me.btnRestoreDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRestoreDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRestoreDefaults.ImageIndex = 1
        Me.btnRestoreDefaults.Location = New System.Drawing.Point(2, 2)
        Me.btnRestoreDefaults.Name = "btnRestoreDefaults"
        Me.btnRestoreDefaults.Size = New System.Drawing.Size(245, 31)
        Me.btnRestoreDefaults.TabIndex = 61
        Me.btnRestoreDefaults.Text = "Restore default presentation settings"
        Me.ToolTip1.SetToolTip(Me.btnRestoreDefaults, "Restore default presentation settings")
        Me.btnRestoreDefaults.UseCompatibleTextRendering = True
        Me.btnRestoreDefaults.UseVisualStyleBackColor = True
        Me.btnRestoreDefaults.Visible = False
        '
        'CountdownSoundDlg
        '
        Me.CountdownSoundDlg.Filter = "Wav files|*.wav"
        Me.CountdownSoundDlg.Title = "TurningPoint"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabSettings)
        Me.TabControl1.Controls.Add(Me.TabPolling)
        Me.TabControl1.Location = New System.Drawing.Point(15, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(920, 497)
        Me.TabControl1.TabIndex = 7
        '
        'TabSettings
        '
        Me.TabSettings.Controls.Add(Me.Panel3)
        Me.TabSettings.Location = New System.Drawing.Point(4, 22)
        Me.TabSettings.Name = "TabSettings"
        Me.TabSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSettings.Size = New System.Drawing.Size(912, 471)
        Me.TabSettings.TabIndex = 0
        Me.TabSettings.Text = "Settings"
        Me.TabSettings.UseVisualStyleBackColor = True
        '
        'TabPolling
        '
        Me.TabPolling.Controls.Add(Me.txtUserInformation)
        Me.TabPolling.Controls.Add(Me.PollView)
        Me.TabPolling.Controls.Add(Me.lblUserInfo)
        Me.TabPolling.Controls.Add(Me.chkMag)
        Me.TabPolling.Controls.Add(Me.btnTest)
        Me.TabPolling.Location = New System.Drawing.Point(4, 22)
        Me.TabPolling.Name = "TabPolling"
        Me.TabPolling.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPolling.Size = New System.Drawing.Size(912, 453)
        Me.TabPolling.TabIndex = 1
        Me.TabPolling.Text = "Polling Test"
        Me.TabPolling.UseVisualStyleBackColor = True
        '
        'txtUserInformation
        '
        Me.txtUserInformation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserInformation.Location = New System.Drawing.Point(0, 370)
        Me.txtUserInformation.Multiline = True
        Me.txtUserInformation.Name = "txtUserInformation"
        Me.txtUserInformation.ReadOnly = True
        Me.txtUserInformation.Size = New System.Drawing.Size(381, 78)
        Me.txtUserInformation.TabIndex = 52
        '
        'PollView
        '
        Me.PollView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PollView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PollView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader13, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.PollView.FullRowSelect = True
        Me.PollView.HideSelection = False
        Me.PollView.Location = New System.Drawing.Point(0, 3)
        Me.PollView.MultiSelect = False
        Me.PollView.Name = "PollView"
        Me.PollView.Size = New System.Drawing.Size(899, 348)
        Me.PollView.TabIndex = 48
        Me.PollView.UseCompatibleStateImageBehavior = False
        Me.PollView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Device ID"
        Me.ColumnHeader13.Width = 157
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Channel"
        Me.ColumnHeader4.Width = 182
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Response"
        Me.ColumnHeader5.Width = 301
        '
        'lblUserInfo
        '
        Me.lblUserInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblUserInfo.Location = New System.Drawing.Point(0, 354)
        Me.lblUserInfo.Name = "lblUserInfo"
        Me.lblUserInfo.Size = New System.Drawing.Size(381, 13)
        Me.lblUserInfo.TabIndex = 53
        Me.lblUserInfo.Text = "User Information:"
        '
        'chkMag
        '
        Me.chkMag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMag.CheckAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMag.Location = New System.Drawing.Point(750, 357)
        Me.chkMag.Name = "chkMag"
        Me.chkMag.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkMag.Size = New System.Drawing.Size(149, 17)
        Me.chkMag.TabIndex = 49
        Me.chkMag.Text = "Magnify Responses"
        Me.chkMag.UseVisualStyleBackColor = True
        '
        'btnTest
        '
        Me.btnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTest.Location = New System.Drawing.Point(796, 423)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(100, 24)
        Me.btnTest.TabIndex = 50
        Me.btnTest.Text = "Start Test"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btnDone)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 612)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(958, 51)
        Me.Panel2.TabIndex = 59
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Location = New System.Drawing.Point(868, 9)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(74, 31)
        Me.btnDone.TabIndex = 6
        Me.btnDone.Text = "Done"
        '
        'TpOrangePanel1
        '
        Me.TpOrangePanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TpOrangePanel1.Controls.Add(Me.Panel1)
        Me.TpOrangePanel1.Location = New System.Drawing.Point(0, 0)
        Me.TpOrangePanel1.Name = "TpOrangePanel1"
        Me.TpOrangePanel1.Size = New System.Drawing.Size(958, 612)
        Me.TpOrangePanel1.TabIndex = 60
        '
        'frmSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(958, 663)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TpOrangePanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(966, 690)
        Me.Name = "frmSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TurningPoint - Settings"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabSettings.ResumeLayout(False)
        Me.TabPolling.ResumeLayout(False)
        Me.TabPolling.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TpOrangePanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
