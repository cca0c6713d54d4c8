Namespace TurningPoint
Partial Class frmShowBar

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
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents btnToggle As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSlicing As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRepoll As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOrgChart As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRespGrid As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnNonRespGrid As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnGoTo As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPartMon As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnInfo As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnHide As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOnTheFly As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuOnTheFly As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents lblPolling As System.Windows.Forms.Label
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents lblUserFeedback As System.Windows.Forms.Label
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents btnMoveable As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnResponseWareWeb As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuResponseWare As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuResponseWareWeb As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowLoginInfo As System.Windows.Forms.MenuItem
    Friend WithEvents btnFusionCharts As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuFusionCharts As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents btnAnonymous As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnCountdown As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuPRank As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblResponses As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowBar))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.btnInfo = New System.Windows.Forms.ToolBarButton()
        Me.btnHide = New System.Windows.Forms.ToolBarButton()
        Me.btnToggle = New System.Windows.Forms.ToolBarButton()
        Me.btnSlicing = New System.Windows.Forms.ToolBarButton()
        Me.btnOrgChart = New System.Windows.Forms.ToolBarButton()
        Me.btnRepoll = New System.Windows.Forms.ToolBarButton()
        Me.btnRespGrid = New System.Windows.Forms.ToolBarButton()
        Me.btnNonRespGrid = New System.Windows.Forms.ToolBarButton()
        Me.btnGoTo = New System.Windows.Forms.ToolBarButton()
        Me.btnPartMon = New System.Windows.Forms.ToolBarButton()
        Me.btnOnTheFly = New System.Windows.Forms.ToolBarButton()
        Me.mnuOnTheFly = New System.Windows.Forms.ContextMenu()
        Me.MenuItem35 = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.MenuItem24 = New System.Windows.Forms.MenuItem()
        Me.MenuItem23 = New System.Windows.Forms.MenuItem()
        Me.MenuItem25 = New System.Windows.Forms.MenuItem()
        Me.mnuPRank = New System.Windows.Forms.MenuItem()
        Me.btnResponseWareWeb = New System.Windows.Forms.ToolBarButton()
        Me.mnuResponseWare = New System.Windows.Forms.ContextMenu()
        Me.mnuResponseWareWeb = New System.Windows.Forms.MenuItem()
        Me.MenuItem26 = New System.Windows.Forms.MenuItem()
        Me.mnuShowLoginInfo = New System.Windows.Forms.MenuItem()
        Me.btnMoveable = New System.Windows.Forms.ToolBarButton()
        Me.btnFusionCharts = New System.Windows.Forms.ToolBarButton()
        Me.mnuFusionCharts = New System.Windows.Forms.ContextMenu()
        Me.MenuItem28 = New System.Windows.Forms.MenuItem()
        Me.MenuItem27 = New System.Windows.Forms.MenuItem()
        Me.MenuItem29 = New System.Windows.Forms.MenuItem()
        Me.MenuItem30 = New System.Windows.Forms.MenuItem()
        Me.MenuItem31 = New System.Windows.Forms.MenuItem()
        Me.MenuItem32 = New System.Windows.Forms.MenuItem()
        Me.MenuItem33 = New System.Windows.Forms.MenuItem()
        Me.MenuItem34 = New System.Windows.Forms.MenuItem()
        Me.btnAnonymous = New System.Windows.Forms.ToolBarButton()
        Me.btnCountdown = New System.Windows.Forms.ToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblPolling = New System.Windows.Forms.Label()
        Me.lblUserFeedback = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblResponses = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.AutoSize = False
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnInfo, Me.btnHide, Me.btnToggle, Me.btnSlicing, Me.btnOrgChart, Me.btnRepoll, Me.btnRespGrid, Me.btnNonRespGrid, Me.btnGoTo, Me.btnPartMon, Me.btnOnTheFly, Me.btnResponseWareWeb, Me.btnMoveable, Me.btnFusionCharts, Me.btnAnonymous, Me.btnCountdown})
        Me.ToolBar1.Divider = False
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(2, 3)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(405, 24)
        Me.ToolBar1.TabIndex = 2
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.ToolBar1.Wrappable = False
        '
        'btnInfo
        '
        Me.btnInfo.ImageIndex = 21
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.ToolTipText = "Displays interactive information"
        '
        'btnHide
        '
        Me.btnHide.ImageIndex = 18
        Me.btnHide.Name = "btnHide"
        Me.btnHide.ToolTipText = "F9 - Hide/Show TurningPoint Showbar"
        '
        'btnToggle
        '
        Me.btnToggle.ImageIndex = 9
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.ToolTipText = "F2 - Toggle between percents and counts"
        '
        'btnSlicing
        '
        Me.btnSlicing.ImageIndex = 5
        Me.btnSlicing.Name = "btnSlicing"
        Me.btnSlicing.ToolTipText = "F3 - Data-slicing"
        '
        'btnOrgChart
        '
        Me.btnOrgChart.ImageIndex = 0
        Me.btnOrgChart.Name = "btnOrgChart"
        Me.btnOrgChart.ToolTipText = "F6 - Show the original chart"
        '
        'btnRepoll
        '
        Me.btnRepoll.ImageIndex = 4
        Me.btnRepoll.Name = "btnRepoll"
        Me.btnRepoll.ToolTipText = "F4 - Repoll the current question"
        '
        'btnRespGrid
        '
        Me.btnRespGrid.ImageIndex = 7
        Me.btnRespGrid.Name = "btnRespGrid"
        Me.btnRespGrid.ToolTipText = "F7 - Show Response Grid"
        '
        'btnNonRespGrid
        '
        Me.btnNonRespGrid.ImageIndex = 8
        Me.btnNonRespGrid.Name = "btnNonRespGrid"
        Me.btnNonRespGrid.ToolTipText = "F8 - Show Non-response Grid"
        '
        'btnGoTo
        '
        Me.btnGoTo.ImageIndex = 1
        Me.btnGoTo.Name = "btnGoTo"
        Me.btnGoTo.ToolTipText = "F10 - Go to the next slide"
        Me.btnGoTo.Visible = False
        '
        'btnPartMon
        '
        Me.btnPartMon.ImageIndex = 3
        Me.btnPartMon.Name = "btnPartMon"
        Me.btnPartMon.ToolTipText = "F12 - Display the Participant Monitor"
        '
        'btnOnTheFly
        '
        Me.btnOnTheFly.DropDownMenu = Me.mnuOnTheFly
        Me.btnOnTheFly.ImageIndex = 2
        Me.btnOnTheFly.Name = "btnOnTheFly"
        Me.btnOnTheFly.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.btnOnTheFly.ToolTipText = "F5 - Insert an on-the-fly slide"
        '
        'mnuOnTheFly
        '
        Me.mnuOnTheFly.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem35, Me.MenuItem1, Me.MenuItem2, Me.MenuItem3, Me.MenuItem4, Me.MenuItem8, Me.MenuItem21, Me.MenuItem18, Me.MenuItem19, Me.MenuItem20, Me.MenuItem22, Me.MenuItem24, Me.MenuItem23, Me.MenuItem25, Me.mnuPRank})
        '
        'MenuItem35
        '
        Me.MenuItem35.Index = 0
        Me.MenuItem35.Text = "Anonymous Slide"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "Yes/No"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "True/False"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 3
        Me.MenuItem3.Text = "Yes/No/Abstain"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6, Me.MenuItem7})
        Me.MenuItem4.Text = "Likert"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "4 scale"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "5 scale"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "7 scale"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 5
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9, Me.MenuItem10, Me.MenuItem11, Me.MenuItem12, Me.MenuItem13, Me.MenuItem14, Me.MenuItem15, Me.MenuItem16, Me.MenuItem17})
        Me.MenuItem8.Text = "Generic"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 0
        Me.MenuItem9.Text = "2 Answer"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 1
        Me.MenuItem10.Text = "3 Answer"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 2
        Me.MenuItem11.Text = "4 Answer"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 3
        Me.MenuItem12.Text = "5 Answer"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 4
        Me.MenuItem13.Text = "6 Answer"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 5
        Me.MenuItem14.Text = "7 Answer"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 6
        Me.MenuItem15.Text = "8 Answer"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 7
        Me.MenuItem16.Text = "9 Answer"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 8
        Me.MenuItem17.Text = "10 Answer"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 6
        Me.MenuItem21.Text = "ResponseCard RF Channel Slide"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 7
        Me.MenuItem18.Text = "vPad Log In"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 8
        Me.MenuItem19.Text = "Fill in the Blank"
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 9
        Me.MenuItem20.Text = "Essay"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 10
        Me.MenuItem22.Text = "Team Leader Board"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 11
        Me.MenuItem24.Text = "Team Leader Board (Accumulate Points)"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 12
        Me.MenuItem23.Text = "Participant Leader Board"
        '
        'MenuItem25
        '
        Me.MenuItem25.Index = 13
        Me.MenuItem25.Text = "Participant Leader Board (Accumulate Points)"
        '
        'mnuPRank
        '
        Me.mnuPRank.Index = 14
        Me.mnuPRank.Text = "Priority Ranking"
        '
        'btnResponseWareWeb
        '
        Me.btnResponseWareWeb.DropDownMenu = Me.mnuResponseWare
        Me.btnResponseWareWeb.ImageIndex = 12
        Me.btnResponseWareWeb.Name = "btnResponseWareWeb"
        Me.btnResponseWareWeb.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'mnuResponseWare
        '
        Me.mnuResponseWare.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuResponseWareWeb, Me.MenuItem26, Me.mnuShowLoginInfo})
        '
        'mnuResponseWareWeb
        '
        Me.mnuResponseWareWeb.Index = 0
        Me.mnuResponseWareWeb.Text = "Enabled"
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 1
        Me.MenuItem26.Text = "-"
        '
        'mnuShowLoginInfo
        '
        Me.mnuShowLoginInfo.Index = 2
        Me.mnuShowLoginInfo.Text = "Show Login Info"
        '
        'btnMoveable
        '
        Me.btnMoveable.ImageIndex = 11
        Me.btnMoveable.Name = "btnMoveable"
        Me.btnMoveable.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'btnFusionCharts
        '
        Me.btnFusionCharts.DropDownMenu = Me.mnuFusionCharts
        Me.btnFusionCharts.ImageIndex = 14
        Me.btnFusionCharts.Name = "btnFusionCharts"
        Me.btnFusionCharts.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'mnuFusionCharts
        '
        Me.mnuFusionCharts.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem28, Me.MenuItem27, Me.MenuItem29, Me.MenuItem30, Me.MenuItem31, Me.MenuItem32, Me.MenuItem33, Me.MenuItem34})
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 0
        Me.MenuItem28.Text = "-"
        '
        'MenuItem27
        '
        Me.MenuItem27.Index = 1
        Me.MenuItem27.Text = "3D Column Chart"
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 2
        Me.MenuItem29.Text = "2D Column Chart"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 3
        Me.MenuItem30.Text = "3D Pie Chart"
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 4
        Me.MenuItem31.Text = "2D Pie Chart"
        '
        'MenuItem32
        '
        Me.MenuItem32.Index = 5
        Me.MenuItem32.Text = "3D Doughnut Chart"
        '
        'MenuItem33
        '
        Me.MenuItem33.Index = 6
        Me.MenuItem33.Text = "2D Doughnut Chart"
        '
        'MenuItem34
        '
        Me.MenuItem34.Index = 7
        Me.MenuItem34.Text = "2D Bar Chart"
        '
        'btnAnonymous
        '
        Me.btnAnonymous.ImageIndex = 15
        Me.btnAnonymous.Name = "btnAnonymous"
        '
        'btnCountdown
        '
        Me.btnCountdown.ImageIndex = 16
        Me.btnCountdown.Name = "btnCountdown"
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
        Me.ImageList1.Images.SetKeyName(6, "tp_2008.ico")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "move_showbar.bmp")
        Me.ImageList1.Images.SetKeyName(12, "RWWDisabled.ico")
        Me.ImageList1.Images.SetKeyName(13, "RWWEnabled.ico")
        Me.ImageList1.Images.SetKeyName(14, "pie-chart.ico")
        Me.ImageList1.Images.SetKeyName(15, "anonymous.ico")
        Me.ImageList1.Images.SetKeyName(16, "countdown_timer.ico")
        Me.ImageList1.Images.SetKeyName(17, "collapse_expand_1-2011.ico")
        Me.ImageList1.Images.SetKeyName(18, "show_hide_icon_1-2011.ico")
        Me.ImageList1.Images.SetKeyName(19, "col_exp_1-2011.png")
        Me.ImageList1.Images.SetKeyName(20, "col_exp_2_1-2011.png")
        Me.ImageList1.Images.SetKeyName(21, "btnInfo2-1-2011.png")
        Me.ImageList1.Images.SetKeyName(22, "btnInfo2-1-2011_b.png")
        '
        'lblResponses
        '
        Me.lblResponses.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblResponses.Location = New System.Drawing.Point(413, -1)
        Me.lblResponses.Name = "lblResponses"
        Me.lblResponses.Size = New System.Drawing.Size(84, 30)
        Me.lblResponses.TabIndex = 3
        Me.lblResponses.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUserFeedback
        '
        Me.lblUserFeedback.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblUserFeedback.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUserFeedback.Location = New System.Drawing.Point(495, -1)
        Me.lblUserFeedback.Name = "lblUserFeedback"
        Me.lblUserFeedback.Size = New System.Drawing.Size(109, 30)
        Me.lblUserFeedback.TabIndex = 5
        Me.lblUserFeedback.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPolling
        '
        Me.lblPolling.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblPolling.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPolling.ForeColor = System.Drawing.Color.White
        Me.lblPolling.Location = New System.Drawing.Point(603, -1)
        Me.lblPolling.Name = "lblPolling"
        Me.lblPolling.Size = New System.Drawing.Size(125, 30)
        Me.lblPolling.TabIndex = 4
        Me.lblPolling.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblUserFeedback)
        Me.Panel1.Controls.Add(Me.lblResponses)
        Me.Panel1.Controls.Add(Me.lblPolling)
        Me.Panel1.Controls.Add(Me.ToolBar1)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(730, 30)
        Me.Panel1.TabIndex = 6
        '
        'frmShowBar
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(730, 30)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(2, 0)
        Me.Name = "frmShowBar"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
