' Builds the add-in's toolbar in the host Office application. It creates a command bar named
' "TurningPoint", docks it at the top, and fills it with buttons, nested popup menus and two combo
' boxes, keeping each control in a field of ToolBarMenus so other members of the partial class can
' reach it. Captions come from DISPLAYTEXT lookups, and images come from a frmIcons instance that
' exists only while the bar is being built. The bar stays hidden while it is populated, is shown
' only after the last control is added, and the icon form is disposed after that. Some parts
' depend on runtime state: a right-to-left layout drops some items, the host version gates two
' indicator buttons, and the participant list source depends on the host version and on an open
' participant task pane.
Imports Microsoft.Office.Core
Namespace TurningPoint
Partial Public Class ToolBarMenus

    ''' <summary>
    ''' Builds the whole bar in one pass. The order of the Add calls below is the order the controls
    ''' appear in, both on the bar and inside each popup, so moving a block moves its menu entry.
    ''' Most btn and cbo fields are reassigned on every call, so a second call replaces the
    ''' references from the first. The right-to-left and version-dependent ones are reassigned only
    ''' when their condition holds.
    ''' </summary>
    Public Sub BuildCommandbar()
        ' Runs before the bar is created, so whatever it removes is gone before CommandBars.Add
        ' asks for the name "TurningPoint". The later Item("TurningPoint") lookups expect that
        ' name to resolve to the bar built here.
        DeleteCommandbar()

        Dim bNonTouchSimulator As Boolean

        Dim TPBar As CommandBar
        ' One icon helper serves every setIcon call in this method. Each call passes an image
        ' index together with a group string such as "MainImages", "RESET", "INSERTSLIDE",
        ' "INSERTOBJECT", "ANSWERNOWIMAGES", "RESPONSECOUNTERIMAGES", "TOOLS" or "PARTICIPANTS".
        ' Index 0 alone appears under seven of these groups, so an index only has meaning together
        ' with its group.
        Dim oIcons As frmIcons
        oIcons = New frmIcons

        ' pop1 and pop2 are reusable cursors, not fixed menus. pop1 is reassigned for each
        ' top-level popup and pop2 for each submenu under the current pop1. Earlier menus stay on
        ' the bar because they belong to its Controls collection, not to these variables.
        Dim pop1 As CommandBarPopup
        Dim pop2 As CommandBarPopup

        '-- Create a new CommandBar
        TPBar = PPApp.CommandBars.Add("TurningPoint")
        ' The bar stays hidden while controls are added and is shown at the end of the method, so
        ' it is never displayed half built. msoBarTop docks it along the top of the window.
        With TPBar
            .Visible = False
            .Position = Microsoft.Office.Core.MsoBarPosition.msoBarTop
        End With

        ' Controls.Add(1) passes the numeric value of msoControlButton, the same control type
        ' named explicitly in the participants menu. The result is cast to CommandBarButton and
        ' kept in a class field.
        btnUpgrade = CType(TPBar.Controls.Add(1), CommandBarButton)
        With btnUpgrade
            .Caption = DISPLAYTEXT.Item("TBar-Information")
            ' msoButtonIcon shows only the image on the bar, without the caption text beside it,
            ' so the icon assigned next is what identifies this button visually.
            .Style = MsoButtonStyle.msoButtonIcon
        End With
        oIcons.setIcon(0, btnUpgrade, "MainImages")
        ' First top-level popup. BeginGroup puts a separator before it, dividing it from the
        ' button added above. Its children are added to pop1.Controls rather than TPBar.Controls,
        ' which is what nests them inside the menu.
        pop1 = CType(TPBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop1
            .Caption = DISPLAYTEXT.Item("TBar-Reset")
            .BeginGroup = True
        End With
        btnResetSession = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnResetSession
            ' Inside the With block the button is still passed to setIcon explicitly; the With
            ' only shortens the property assignments that follow.
            oIcons.setIcon(0, btnResetSession, "RESET")
            .Caption = DISPLAYTEXT.Item("TBar-RstSession")
        End With
        btnResetSlide = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnResetSlide
            oIcons.setIcon(1, btnResetSlide, "RESET")
            .Caption = DISPLAYTEXT.Item("TBar-RstCurSlide")
            ' BeginGroup on a popup item draws a separator inside the menu, so the reset-session
            ' entry sits apart from the two slide-reset entries.
            .BeginGroup = True
        End With
        btnResetAllSlides = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnResetAllSlides
            oIcons.setIcon(2, btnResetAllSlides, "RESET")
            .Caption = DISPLAYTEXT.Item("TBar-RstAllSlides")
        End With
        ' Adding to TPBar again, after the popup's children, puts this button on the bar itself,
        ' to the right of the reset popup.
        btnContSession = CType(TPBar.Controls.Add(1), CommandBarButton)
        With btnContSession
            .Caption = DISPLAYTEXT.Item("TBar-ContSess")
        End With
        oIcons.setIcon(5, btnContSession, "MainImages")

        btnSave = CType(TPBar.Controls.Add(1), CommandBarButton)
        With btnSave
            .Caption = DISPLAYTEXT.Item("TBar-SaveSess")
        End With
        oIcons.setIcon(6, btnSave, "MainImages")

        ' Reassigning pop1 starts a new top-level popup. From here down to the picture-slide
        ' button, every pop1.Controls.Add lands in this slide-insertion menu.
        pop1 = CType(TPBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop1
            .Caption = DISPLAYTEXT.Item("TBar-InsSlide")
            .BeginGroup = True
        End With
        ' The first six buttons pass INSERTSLIDE indexes 0 through 5 in menu order. The chart
        ' submenu of the object menu further down repeats these same six indexes.
        btnVertical = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnVertical
            oIcons.setIcon(0, btnVertical, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-VertSlide")
        End With
        btnHorizontal = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnHorizontal
            oIcons.setIcon(1, btnHorizontal, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-HorizSlide")
            .Enabled = True
        End With
        btn3D = CType(pop1.Controls.Add(1), CommandBarButton)
        With btn3D
            oIcons.setIcon(2, btn3D, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-3DPieSlide")
        End With
        btnD3D = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnD3D
            oIcons.setIcon(3, btnD3D, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-DisPieSlide")
        End With
        btnOffset = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnOffset
            oIcons.setIcon(4, btnOffset, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-OffSlide")
            .Enabled = True
        End With
        btnDoughnut = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnDoughnut
            oIcons.setIcon(5, btnDoughnut, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-DoughSlide")
        End With
        ' Uses image 22 of INSERTSLIDE and the caption key TBar-RespOnly, both shared with
        ' btnResponsesOnlyChart in the chart submenu. The two differ only by their fields and by
        ' the DescriptionText set on the chart one.
        btnResponsesOnly = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnResponsesOnly
            oIcons.setIcon(22, btnResponsesOnly, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-RespOnly")
        End With
        ' BeginGroup opens the team and leaderboard section of the menu with a separator.
        btnTeamAssign = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnTeamAssign
            .BeginGroup = True
            oIcons.setIcon(6, btnTeamAssign, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-TmAssignSlide")
        End With
        btnPartBoard = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnPartBoard
            oIcons.setIcon(7, btnPartBoard, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-PartLeadBrd")
        End With
        btnTeamBoard = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnTeamBoard
            oIcons.setIcon(8, btnTeamBoard, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-TmLeadBrd")
        End With
        btnTeamMVP = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnTeamMVP
            oIcons.setIcon(20, btnTeamMVP, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-btnTeamMVP")
        End With
        btnFastest = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnFastest
            oIcons.setIcon(9, btnFastest, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-FastResp")
        End With
        ' pop2 is added to pop1's controls, which makes it a submenu of the slide-insertion menu;
        ' the two race buttons below go into it.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        pop2.Caption = DISPLAYTEXT.Item("TBar-RacingGameSlides")
        btnBalloonRaceSlide = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnBalloonRaceSlide
            oIcons.setIcon(18, btnBalloonRaceSlide, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-BalloonRaceSlide")
        End With
        btnHorseRaceSlide = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnHorseRaceSlide
            oIcons.setIcon(19, btnHorseRaceSlide, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-HorseRaceSlide")
        End With


        ' Adds to pop1 again, so this button follows the racing submenu inside the slide-insertion
        ' menu rather than going into it.
        btnWagerSlide = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnWagerSlide
            oIcons.setIcon(21, btnWagerSlide, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-Wager")
        End With

        ' The yes/no, true/false and yes/no/abstain buttons, and the Likert and generic submenus
        ' below, all pass index 10 of INSERTSLIDE. They share one image and differ only by
        ' caption.
        btnYN = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnYN
            .BeginGroup = True
            oIcons.setIcon(10, btnYN, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-YesNo")
        End With
        btnTF = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnTF
            oIcons.setIcon(10, btnTF, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-TrueFalse")
        End With
        btnYNA = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnYNA
            oIcons.setIcon(10, btnYNA, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-YesNoAbst")
        End With

        ' A fresh pop2 replaces the racing submenu reference; the earlier submenu stays in pop1.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        pop2.Caption = DISPLAYTEXT.Item("TBar-LikertSlide")
        btnL4 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnL4
            oIcons.setIcon(10, btnL4, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-4Scale")
            ' The DescriptionText is a fixed digit string, not a DISPLAYTEXT lookup, so it stays
            ' the same in every language. It carries the scale size named by the caption key, "4"
            ' for TBar-4Scale.
            .DescriptionText = "4"
        End With
        btnL5 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnL5
            oIcons.setIcon(10, btnL5, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-5Scale")
            .DescriptionText = "5"
        End With
        btnL7 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnL7
            oIcons.setIcon(10, btnL7, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-7Scale")
            .DescriptionText = "7"
        End With

        ' Generic answer-count submenu, with nine buttons covering 2 through 10 answers.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        pop2.Caption = DISPLAYTEXT.Item("TBar-GenericSlide")

        btnG2 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG2
            oIcons.setIcon(10, btnG2, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-2Ans")
            ' As with the Likert buttons, the DescriptionText digits match the count in the
            ' caption key, from "2" for TBar-2Ans up to "10" for TBar-10Ans on btnG10.
            .DescriptionText = "2"
        End With
        btnG3 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG3
            oIcons.setIcon(10, btnG3, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-3Ans")
            .DescriptionText = "3"
        End With
        btnG4 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG4
            oIcons.setIcon(10, btnG4, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-4Ans")
            .DescriptionText = "4"
        End With
        btnG5 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG5
            oIcons.setIcon(10, btnG5, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-5Ans")
            .DescriptionText = "5"
        End With
        btnG6 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG6
            oIcons.setIcon(10, btnG6, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-6Ans")
            .DescriptionText = "6"
        End With
        btnG7 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG7
            oIcons.setIcon(10, btnG7, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-7Ans")
            .DescriptionText = "7"
        End With
        btnG8 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG8
            oIcons.setIcon(10, btnG8, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-8Ans")
            .DescriptionText = "8"
        End With
        btnG9 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG9
            oIcons.setIcon(10, btnG9, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-9Ans")
            .DescriptionText = "9"
        End With
        btnG10 = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnG10
            oIcons.setIcon(10, btnG10, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-10Ans")
            .DescriptionText = "10"
        End With
        ' The ice-breaker submenu is built only when the layout is not right-to-left. In a
        ' right-to-left build, btnAnalogy and btnWordScramble are not assigned by this call, so
        ' code that uses them cannot assume they refer to controls on the current bar.
        If Not m_bRightToLeft Then
            pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
            pop2.Caption = DISPLAYTEXT.Item("TBar-IceBreaker")
            btnAnalogy = CType(pop2.Controls.Add(1), CommandBarButton)
            With btnAnalogy
                oIcons.setIcon(10, btnAnalogy, "INSERTSLIDE")
                .Caption = DISPLAYTEXT.Item("TBar-Analogy")
                ' Fixed English DescriptionText, independent of the localized caption above it.
                .DescriptionText = "Analogy"
            End With
            btnWordScramble = CType(pop2.Controls.Add(1), CommandBarButton)
            With btnWordScramble
                oIcons.setIcon(10, btnWordScramble, "INSERTSLIDE")
                .Caption = DISPLAYTEXT.Item("TBar-WScramble")
                .DescriptionText = "Word Scramble"
            End With
        End If
        ' Separator before the channel, login and question-type buttons that close the
        ' slide-insertion menu.
        btnKPChannel = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnKPChannel
            .BeginGroup = True
            oIcons.setIcon(11, btnKPChannel, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-RFChannel")
        End With

        btnLogIn = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnLogIn
            oIcons.setIcon(12, btnLogIn, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-VPLogin")
        End With
        btnFillInBlank = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnFillInBlank
            oIcons.setIcon(13, btnFillInBlank, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-FillBlank")
        End With

        btnNumericResponse = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnNumericResponse
            oIcons.setIcon(23, btnNumericResponse, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-NumericResponse")
        End With
        btnEssay = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnEssay
            oIcons.setIcon(14, btnEssay, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-Essay")
        End With
        btnPriorityRanking = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnPriorityRanking
            oIcons.setIcon(10, btnPriorityRanking, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-PriorityRank")
        End With
        btnDemoCompare = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnDemoCompare
            oIcons.setIcon(15, btnDemoCompare, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-DemoCompare")
        End With
        btnCompare = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnCompare
            ' The only button in this menu whose image comes from the TOOLS group rather than
            ' INSERTSLIDE.
            oIcons.setIcon(10, btnCompare, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-CompLinks")
        End With
        btnM2M = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnM2M
            oIcons.setIcon(16, btnM2M, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-M2M")
        End With

        ' Top-level button again, placed on the bar right after the slide-insertion popup.
        btnPicSlide = CType(TPBar.Controls.Add(1), CommandBarButton)
        With btnPicSlide
            .Caption = DISPLAYTEXT.Item("TBar-ConvPicSlide")
            oIcons.setIcon(7, btnPicSlide, "MainImages")
        End With

        ' Second large popup. Everything added to pop1 from here down to the custom message button
        ' belongs to this object-insertion menu, with pop2 reused for each of its submenus.
        pop1 = CType(TPBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop1
            .Caption = DISPLAYTEXT.Item("TBar-InsObj")
        End With
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop2
            .Caption = DISPLAYTEXT.Item("TBar-Charts")
        End With

        btnCVertical = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCVertical
            oIcons.setIcon(0, btnCVertical, "INSERTSLIDE")
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("TBar-Vert")
            ' The chart buttons reuse INSERTSLIDE indexes 0 to 5 and 22 from the slide buttons
            ' above. Unlike those, they carry a fixed DescriptionText, for example "Vertical" here
            ' while btnVertical has none.
            .DescriptionText = "Vertical"
        End With
        btnCHorizontal = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCHorizontal
            oIcons.setIcon(1, btnCHorizontal, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-Horiz")
            .DescriptionText = "Horizontal"
            .Enabled = True
        End With
        btnC3D = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnC3D
            oIcons.setIcon(2, btnC3D, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-3DPie")
            .DescriptionText = "3D Pie"
        End With
        btnCD3D = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCD3D
            oIcons.setIcon(3, btnCD3D, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-DisPie")
            .DescriptionText = "Distributed Pie"
        End With
        btnCOffset = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCOffset
            oIcons.setIcon(4, btnCOffset, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-Offset")
            .DescriptionText = "Offset"
            .Enabled = True
        End With
        btnCDoughnut = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCDoughnut
            oIcons.setIcon(5, btnCDoughnut, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-Doughnut")
            .DescriptionText = "Doughnut"
        End With
        ' Shares caption key TBar-RespOnly and image 22 with btnResponsesOnly. Only this one gets
        ' the DescriptionText "Responses Only".
        btnResponsesOnlyChart = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnResponsesOnlyChart
            oIcons.setIcon(22, btnResponsesOnlyChart, "INSERTSLIDE")
            .Caption = DISPLAYTEXT.Item("TBar-RespOnly")
            .DescriptionText = "Responses Only"
        End With

        ' Animated chart submenu. Its seven chart types take INSERTOBJECT indexes 11 through 17 in
        ' menu order.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop2
            .Caption = DISPLAYTEXT.Item("TBar-AnimatedCharts")
        End With
        btn3DColumnChart = CType(pop2.Controls.Add(1), CommandBarButton)
        With btn3DColumnChart
            oIcons.setIcon(11, btn3DColumnChart, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-3DColumnChart")
            .DescriptionText = "3D Column Chart"
        End With

        btn2DColumnChart = CType(pop2.Controls.Add(1), CommandBarButton)
        With btn2DColumnChart
            oIcons.setIcon(12, btn2DColumnChart, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-2DColumnChart")
            .DescriptionText = "2D Column Chart"
        End With
        btn3DPieChart = CType(pop2.Controls.Add(1), CommandBarButton)
        With btn3DPieChart
            oIcons.setIcon(13, btn3DPieChart, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-3DPieChart")
            .DescriptionText = "3D Pie Chart"
        End With
        btn2DPieChart = CType(pop2.Controls.Add(1), CommandBarButton)
        With btn2DPieChart
            oIcons.setIcon(14, btn2DPieChart, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-2DPieChart")
            .DescriptionText = "2D Pie Chart"
        End With
        btn3DDoughnutChart = CType(pop2.Controls.Add(1), CommandBarButton)
        With btn3DDoughnutChart
            oIcons.setIcon(15, btn3DDoughnutChart, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-3DDoughnutChart")
            .DescriptionText = "3D Doughnut Chart"
        End With
        btn2DDoughnutChart = CType(pop2.Controls.Add(1), CommandBarButton)
        With btn2DDoughnutChart
            oIcons.setIcon(16, btn2DDoughnutChart, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-2DDoughnutChart")
            .DescriptionText = "2D Doughnut Chart"
        End With
        btn2DBarChart = CType(pop2.Controls.Add(1), CommandBarButton)
        With btn2DBarChart
            oIcons.setIcon(17, btn2DBarChart, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-2DBarChart")
            .DescriptionText = "2D Bar Chart"
        End With
        ' No setIcon call, so this entry gets no image here. BeginGroup separates it from the
        ' chart types above.
        btnSampleCharts = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnSampleCharts
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("TBar-ViewSampleCharts")
            .DescriptionText = "View Sample Charts"
        End With

        ' Added to pop1, not pop2, so the countdown sits directly in the object menu, between the
        ' animated charts submenu and the grid submenu.
        btnCountdown = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnCountdown
            .BeginGroup = True
            oIcons.setIcon(20, btnCountdown, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-CDown")
            .DescriptionText = "Countdown"
        End With

        ' Caption keys do not all use the TBar- prefix; this submenu's title is looked up as
        ' GridStyle.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop2
            .Caption = DISPLAYTEXT.Item("GridStyle")
        End With
        btnResponseGrid = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnResponseGrid
            oIcons.setIcon(18, btnResponseGrid, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-ResponseGrid")
            .DescriptionText = "Response Grid"
        End With
        btnNonResponseGrid = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnNonResponseGrid
            oIcons.setIcon(19, btnNonResponseGrid, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-NonResponseGrid")
            .DescriptionText = "NonResponse Grid"
        End With

        ' Answer-now submenu. Its twelve buttons take ANSWERNOWIMAGES indexes 0 through 11 in the
        ' order they are added, Bevel first and Twilight last.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop2
            .Caption = DISPLAYTEXT.Item("TBar-AnsNow")
        End With
        btnBevel = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnBevel
            oIcons.setIcon(0, btnBevel, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Bevel")
            .DescriptionText = "Bevel"
        End With
        btnLExplosion = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnLExplosion
            oIcons.setIcon(1, btnLExplosion, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-LExpl")
            .DescriptionText = "Left Explosion"
        End With
        btnRExplosion = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnRExplosion
            oIcons.setIcon(2, btnRExplosion, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-RExpl")
            .DescriptionText = "Right Explosion"
        End With
        btnScroll = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnScroll
            oIcons.setIcon(3, btnScroll, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Scroll")
            .DescriptionText = "Scroll"
        End With
        btnBolt = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnBolt
            oIcons.setIcon(4, btnBolt, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Bolt")
            .DescriptionText = "Bolt"
        End With
        btnPrompt = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnPrompt
            oIcons.setIcon(5, btnPrompt, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Prompt")
            .DescriptionText = "Prompt"
        End With
        btnMoon = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnMoon
            oIcons.setIcon(6, btnMoon, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Moon")
            .DescriptionText = "Moon"
        End With
        btnSun = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnSun
            oIcons.setIcon(7, btnSun, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Sun")
            .DescriptionText = "Sun"
        End With
        btnBanner = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnBanner
            oIcons.setIcon(8, btnBanner, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Banner")
            .DescriptionText = "Banner"
        End With
        btnMarquis = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnMarquis
            oIcons.setIcon(9, btnMarquis, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Marquis")
            .DescriptionText = "Marquis"
        End With
        btnSmiley = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnSmiley
            oIcons.setIcon(10, btnSmiley, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Smiley")
            .DescriptionText = "Smiley"
        End With
        btnTwilight = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnTwilight
            oIcons.setIcon(11, btnTwilight, "ANSWERNOWIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Twilight")
            .DescriptionText = "Twilight"
        End With

        ' Response-counter submenu. Its six buttons use RESPONSECOUNTERIMAGES indexes 0 through 5
        ' in order.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop2
            .Caption = DISPLAYTEXT.Item("TBar-RespCount")
        End With

        btnFlagPole = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnFlagPole
            oIcons.setIcon(0, btnFlagPole, "RESPONSECOUNTERIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-FlagPole")
            .DescriptionText = "Flag Pole"
        End With
        btnMeter = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnMeter
            oIcons.setIcon(1, btnMeter, "RESPONSECOUNTERIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Meter")
            .DescriptionText = "Meter"
        End With
        btnBubble = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnBubble
            oIcons.setIcon(2, btnBubble, "RESPONSECOUNTERIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Bubble")
            .DescriptionText = "Bubble"
        End With
        btnGuage = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnGuage
            oIcons.setIcon(3, btnGuage, "RESPONSECOUNTERIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Gauge")
            .DescriptionText = "Gauge"
        End With
        btnLiquid = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnLiquid
            oIcons.setIcon(4, btnLiquid, "RESPONSECOUNTERIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Liquid")
            .DescriptionText = "Liquid"
        End With
        btnTube = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnTube
            oIcons.setIcon(5, btnTube, "RESPONSECOUNTERIMAGES")
            .Caption = DISPLAYTEXT.Item("TBar-Tube")
            .DescriptionText = "Tube"
        End With

        ' This submenu, titled by TBar-CAInd and preceded by a separator, uses INSERTOBJECT
        ' indexes 2 to 6 for its shapes. Indexes 7 and 8 are used only when the version check
        ' below passes.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop2
            .Caption = DISPLAYTEXT.Item("TBar-CAInd")
            .BeginGroup = True
        End With
        btnCIRectangle = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCIRectangle
            oIcons.setIcon(2, btnCIRectangle, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-Rectangle")
            .DescriptionText = "Rectangle"
        End With
        btnCICheckmark = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCICheckmark
            oIcons.setIcon(3, btnCICheckmark, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-Checkmark")
            .DescriptionText = "Checkmark"
        End With
        btnCISmiley = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCISmiley
            oIcons.setIcon(4, btnCISmiley, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-SmileyFace")
            .DescriptionText = "Smiley Face"
        End With
        btnCIStar = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCIStar
            oIcons.setIcon(5, btnCIStar, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-Star")
            .DescriptionText = "Star"
        End With
        btnCIArrow = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnCIArrow
            oIcons.setIcon(6, btnCIArrow, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-Arrow")
            .DescriptionText = "Arrow"
        End With
        ' Val reads the leading number of the version string. "11.0" gives 11, so both extra
        ' buttons are added; "9.0" gives 9, which is not greater than 9, so they are skipped. In
        ' that case btnCIRectBlink and btnCICustom are not assigned by this call.
        If Val(PPApp.Version) > 9 Then
            btnCIRectBlink = CType(pop2.Controls.Add(1), CommandBarButton)
            With btnCIRectBlink
                oIcons.setIcon(7, btnCIRectBlink, "INSERTOBJECT")
                .Caption = DISPLAYTEXT.Item("TBar-BlinkRec")
                .DescriptionText = "Blinking Rectangle"
            End With
            btnCICustom = CType(pop2.Controls.Add(1), CommandBarButton)
            With btnCICustom
                oIcons.setIcon(8, btnCICustom, "INSERTOBJECT")
                .Caption = DISPLAYTEXT.Item("TBar-Custom")
                .DescriptionText = "Custom"
            End With
        End If
        ' Statistics submenu. All four entries pass INSERTOBJECT index 9, so they share an image
        ' and differ by caption and DescriptionText.
        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop2
            .Caption = DISPLAYTEXT.Item("TBar-Stats")
        End With

        btnMean = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnMean
            oIcons.setIcon(9, btnMean, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-Mean")
            .DescriptionText = "Mean"
        End With
        btnMedian = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnMedian
            oIcons.setIcon(9, btnMedian, "INSERTOBJECT")
            ' Median and Variance take their captions from Stats- keys, while Mean and StdDev use
            ' TBar- keys.
            .Caption = DISPLAYTEXT.Item("Stats-Median")
            .DescriptionText = "Median"
        End With
        btnVariance = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnVariance
            oIcons.setIcon(9, btnVariance, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("Stats-Variance")
            .DescriptionText = "Variance"
        End With
        btnStdDeviation = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnStdDeviation
            oIcons.setIcon(9, btnStdDeviation, "INSERTOBJECT")
            .Caption = DISPLAYTEXT.Item("TBar-StdDev")
            .DescriptionText = "StdDev"
        End With

        ' Added to pop1 after the statistics submenu, closing the object menu behind a separator.
        btnCustomMsg = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnCustomMsg
            oIcons.setIcon(10, btnCustomMsg, "INSERTOBJECT")
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("TBar-TxtMsg")
        End With


        'end of pop menu for Charts
        pop1 = CType(TPBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        ' Tools popup. pop1 now refers to it, and the object menu above stays on the bar.
        With pop1
            .Caption = DISPLAYTEXT.Item("TBar-Tools")
        End With

        ' The reports entry comes first, followed by the session management submenu built in pop2.
        btnReports = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnReports
            .BeginGroup = True
            oIcons.setIcon(0, btnReports, "TOOLS")
            .Caption = DISPLAYTEXT.Item("tabReports")
        End With

        pop2 = CType(pop1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup), CommandBarPopup)
        With pop2
            .Caption = DISPLAYTEXT.Item("TBar-SessMgmt")
        End With
        btnExportSess = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnExportSess
            oIcons.setIcon(1, btnExportSess, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-ExportSess")
            .DescriptionText = "Export Session"
        End With
        btnExportCSV = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnExportCSV
            oIcons.setIcon(29, btnExportCSV, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-ExportCSV")
            .DescriptionText = "Export CSV"
        End With

        btnPartMerge = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnPartMerge
            oIcons.setIcon(2, btnPartMerge, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-PartMerge")
            .DescriptionText = "Participant Merge"
        End With
        btnMergeSess = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnMergeSess
            oIcons.setIcon(3, btnMergeSess, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-MergeSess")
            .DescriptionText = "Merge Sessions"
        End With
        btnExtractPList = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnExtractPList
            oIcons.setIcon(4, btnExtractPList, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-ExtractPList")
            .DescriptionText = "Extract PList"
        End With
        btnExtractPPT = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnExtractPPT
            oIcons.setIcon(5, btnExtractPPT, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-ExtractPPT")
            .DescriptionText = "Extract PPT"
        End With
        btnExtractXML = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnExtractXML
            oIcons.setIcon(6, btnExtractXML, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-ExtractXML")
            .DescriptionText = "Extract XML"
        End With
        btnSendSess = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnSendSess
            oIcons.setIcon(7, btnSendSess, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-SendSess")
            .DescriptionText = "Send Session"
        End With
        btnEditSess = CType(pop2.Controls.Add(1), CommandBarButton)
        With btnEditSess
            oIcons.setIcon(8, btnEditSess, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-EditSess")
            .DescriptionText = "Edit Session"
        End With

        ' Back on pop1 after the session submenu, so Standards follows that submenu in the Tools
        ' menu.
        btnStandards = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnStandards
            oIcons.setIcon(9, btnStandards, "TOOLS")
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("TBar-Standards")
            .DescriptionText = "Standards"
        End With


        ' As with the ice-breaker submenu, the branching entry exists only in a left-to-right
        ' build; otherwise btnBranching is not assigned here.
        If Not m_bRightToLeft Then
            btnBranching = CType(pop1.Controls.Add(1), CommandBarButton)
            With btnBranching
                .BeginGroup = True
                oIcons.setIcon(11, btnBranching, "TOOLS")
                .Caption = DISPLAYTEXT.Item("TBar-CondBranch")
            End With
        End If

        btnRanking = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnRanking
            oIcons.setIcon(15, btnRanking, "TOOLS")
            .Caption = DISPLAYTEXT.Item("TBar-RankWiz")
            .BeginGroup = True
        End With

        ' btnLMS, btnCheckForUpdate and btnResponseWareWeb get no setIcon call in this method.
        btnLMS = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnLMS
            .Caption = DISPLAYTEXT.Item("Integrations")
            .BeginGroup = True
        End With

        btnCheckForUpdate = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnCheckForUpdate
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("CheckForUpdates")
        End With


        btnActivateReceiver = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnActivateReceiver
            .Caption = DISPLAYTEXT.Item("TBar-Activate")
            oIcons.setIcon(22, btnActivateReceiver, "TOOLS")
        End With


        ' The caption is a fixed string rather than a DISPLAYTEXT lookup, so it is not translated
        ' with the rest of the menu.
        btnResponseWareWeb = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnResponseWareWeb
            .Caption = "ResponseWare"
        End With

        ' Tooltip and caption use the same lookup, so both show the same localized text.
        btnSettings = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnSettings
            oIcons.setIcon(21, btnSettings, "TOOLS")
            .Caption = DISPLAYTEXT.Item("Settings")
            .TooltipText = DISPLAYTEXT.Item("Settings")
        End With


        ' Created hidden. It holds a place in the Tools menu but appears only if its Visible
        ' property is set to True after the build.
        btnAcceptDevice = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnAcceptDevice
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("AcceptPresenter")
            .TooltipText = DISPLAYTEXT.Item("AcceptPresenter")
            .Visible = False
        End With

        ' Added to the bar itself and hidden, with a built-in face id instead of an image from
        ' frmIcons.
        btnRespDeviceWiz = CType(TPBar.Controls.Add(1), CommandBarButton)
        With Me.btnRespDeviceWiz
            .BeginGroup = True
            .FaceId = 346
            .Caption = DISPLAYTEXT.Item("TBar-RDWiz")
            .Visible = False
        End With

        ' Input-source selector placed directly on the bar, with a fixed width of 130.
        cboInputSource = CType(TPBar.Controls.Add(MsoControlType.msoControlComboBox), CommandBarComboBox)
        With cboInputSource
            .Width = 130
            ' A DropDownWidth of -1 makes the drop-down list as wide as its longest item, so long
            ' localized entries are not cut to the 130 width of the box.
            .DropDownWidth = -1
            .Caption = DISPLAYTEXT.Item("TBar-InputSrc")
            .Style = MsoComboStyle.msoComboNormal
            ' The three entries are added in a fixed order: response device, keyboard, simulator.
            ' The saved InputSource value is applied as a position in this list, so reordering
            ' these calls changes which source a stored value selects.
            .AddItem(DISPLAYTEXT.Item("TBar-SelectRespDev"))
            .AddItem(DISPLAYTEXT.Item("TBar-SelectKeybrd"))
            .AddItem(DISPLAYTEXT.Item("TBar-SelectSim"))
            .ListIndex = CInt(m_oSettings.PresentationSettings.InputSource)
            ' The field starts with the same value given to ListIndex, so the combo box and
            ' _InputSourceIndex agree when the build ends.
            _InputSourceIndex = CInt(m_oSettings.PresentationSettings.InputSource)
        End With

        ' Re-reads the bar by the name it was created with. This returns the same bar TPBar
        ' already holds, as long as no other bar answers to that name.
        TPBar = PPApp.CommandBars.Item("TurningPoint")
        ' Participants popup, set apart by a separator.
        pop1 = CType(TPBar.Controls.Add(MsoControlType.msoControlPopup), CommandBarPopup)
        With pop1
            .Caption = DISPLAYTEXT.Item("TBar-Parts")
            .BeginGroup = True
        End With

        ' msoControlButton is the named form of the 1 passed to Controls.Add elsewhere in this
        ' method; both add a plain button.
        btnPartMon = CType(pop1.Controls.Add(MsoControlType.msoControlButton), CommandBarButton)
        With btnPartMon
            oIcons.setIcon(0, btnPartMon, "PARTICIPANTS")
            .Caption = DISPLAYTEXT.Item("TBar-PartMon")
        End With

        btnCPList = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnCPList
            .BeginGroup = True
            oIcons.setIcon(1, btnCPList, "PARTICIPANTS")
            .Caption = DISPLAYTEXT.Item("TBar-PlistWiz")
            If bNonTouchSimulator = True Then
                .Enabled = False
            End If
        End With

        btnIPList = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnIPList
            oIcons.setIcon(2, btnIPList, "PARTICIPANTS")
            .Caption = DISPLAYTEXT.Item("TBar-ImpPlist")
            If bNonTouchSimulator = True Then
                .Enabled = False
            End If
        End With

        btnEPList = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnEPList
            oIcons.setIcon(3, btnEPList, "PARTICIPANTS")
            .Caption = DISPLAYTEXT.Item("TBar-EditPlist")
            If bNonTouchSimulator = True Then
                .Enabled = False
            End If
        End With
        btnDPList = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnDPList
            oIcons.setIcon(4, btnDPList, "PARTICIPANTS")
            .Caption = DISPLAYTEXT.Item("TBar-DelPlist")
            If bNonTouchSimulator = True Then
                .Enabled = False
            End If
        End With

        ' Separator before the registration and list-display entries that end the participants
        ' menu.
        btnRealTimeRegister = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnRealTimeRegister
            oIcons.setIcon(6, btnRealTimeRegister, "PARTICIPANTS")
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("RegToolHeader")
        End With

        btnPListDisplay = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnPListDisplay
            oIcons.setIcon(5, btnPListDisplay, "PARTICIPANTS")
            .Caption = DISPLAYTEXT.Item("PartListDisplay")
        End With

        ' Another lookup by name, returning the same bar again before the list selector is added.
        TPBar = PPApp.CommandBars.Item("TurningPoint")
        cboPList = CType(TPBar.Controls.Add(MsoControlType.msoControlComboBox), CommandBarComboBox)
        With cboPList
            ' Clear empties the new combo box before either list source is consulted.
            .Clear()
            .DropDownWidth = -1
            .Width = 130
            .Caption = DISPLAYTEXT.Item("TBar-SelPlist")
            .Style = MsoComboStyle.msoComboNormal
            'use this section for Backstage Intergration
            If Val(PPApp.Version) > 11 AndAlso m_oPartTaskPane IsNot Nothing AndAlso Not m_oPartTaskPane.IsDisposed Then
                ' The folder passed is TPSavePath with "\TurningPoint\Participants" appended; a
                ' save path of D:\Data gives D:\Data\TurningPoint\Participants. The backslash is
                ' added here, so a TPSavePath ending in one yields a doubled separator.
                m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\" & "Participants")
                ' The default is given as the localized text of the Auto key, not as a fixed
                ' string, so it follows the current language.
                m_oPartTaskPane.setDefaultList(DISPLAYTEXT.Item("Auto"))
            Else
                ' Fallback for older hosts, or when the pane is missing or disposed. After
                ' FillParticipantLists runs, ListIndex is set to the fixed position 2, so which
                ' entry ends up selected depends on the order in which entries were placed in the
                ' box.
                Call FillParticipantLists()
                'use this section for Dock/Toolbar build
                .ListIndex = 2
            End If

        End With

        ' Jump button on the bar, created both disabled and hidden.
        btnJumpTo = CType(TPBar.Controls.Add(MsoControlType.msoControlButton), CommandBarButton)
        With btnJumpTo
            .BeginGroup = True
            ' Assigning a FaceId can throw if the host does not accept that id. The catch falls
            ' back to 59, so the button still gets a built-in face and the rest of the build
            ' continues instead of stopping here.
            Try
                .FaceId = 3462
            Catch ex As Exception
                .FaceId = 59
            End Try

            .Caption = DISPLAYTEXT.Item("TBar-Jump")
            ' Because it is disabled as well as hidden, making it visible later does not by itself
            ' make it usable; it also has to be enabled.
            .Enabled = False
            .Visible = False
        End With


        ' Third lookup of the same bar by name, before the import popup is added.
        TPBar = PPApp.CommandBars.Item("TurningPoint")
        ' Import popup. Its first two entries have fixed captions, and the rest use localized
        ' captions after a separator.
        pop1 = CType(TPBar.Controls.Add(MsoControlType.msoControlPopup), CommandBarPopup)
        With pop1
            .Caption = DISPLAYTEXT.Item("Parser-strPromptImport")
        End With



        btnQPParser = CType(pop1.Controls.Add(MsoControlType.msoControlButton), CommandBarButton)
        With btnQPParser
            oIcons.setIcon(19, btnQPParser, "TOOLS")
            ' Caption and tooltip are the same fixed string and are not localized.
            .Caption = "QuestionPoint"
            .TooltipText = "QuestionPoint"
        End With


        btnTXLTImp = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnTXLTImp
            .Caption = "TestingPoint"
            oIcons.setIcon(12, btnTXLTImp, "TOOLS")
        End With
        ' Separator between the fixed-caption entries above and the document-type importers below.
        btnExcelParser = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnExcelParser
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("TBar-ExcelSpread")
            oIcons.setIcon(26, btnExcelParser, "TOOLS")
        End With
        btnQTIParser = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnQTIParser
            .Caption = DISPLAYTEXT.Item("TBar-QTIDoc")
            oIcons.setIcon(24, btnQTIParser, "TOOLS")
        End With
        btnWordParser = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnWordParser
            .Caption = DISPLAYTEXT.Item("TBar-WordDoc")
            oIcons.setIcon(25, btnWordParser, "TOOLS")
        End With
        btnXMLParser = CType(pop1.Controls.Add(1), CommandBarButton)
        With btnXMLParser
            .Caption = DISPLAYTEXT.Item("TBar-XMLDoc")
            oIcons.setIcon(27, btnXMLParser, "TOOLS")
        End With

        ' Top-level button near the end of the bar, with a tooltip matching its caption.
        btnTurningTalk = CType(TPBar.Controls.Add(1), CommandBarButton)
        With btnTurningTalk
            oIcons.setIcon(9, btnTurningTalk, "MainImages")
            .Caption = DISPLAYTEXT.Item("TBar-TurningTalk")
            .TooltipText = DISPLAYTEXT.Item("TBar-TurningTalk")
        End With


        ' Help is the last control added to the bar, set apart by a separator.
        btnHelp = CType(TPBar.Controls.Add(1), CommandBarButton)
        With btnHelp
            .BeginGroup = True
            .Caption = DISPLAYTEXT.Item("TBar-TPHelp")
        End With
        ' The image is applied after the With block; it is the same button object, so the order
        ' relative to the caption does not matter.
        oIcons.setIcon(8, btnHelp, "MainImages")

        ' Shows the bar only now that every control is in place, reversing the hidden state set
        ' when the bar was created.
        TPBar.Visible = True

        ' Processes pending window messages while the icon form is still alive, before it is
        ' disposed on the next line.
        System.Windows.Forms.Application.DoEvents()
        ' The icon form is needed only while images are assigned. It is disposed and the local
        ' cleared once the bar is complete, so each call to this method creates its own.
        oIcons.Dispose()
        oIcons = Nothing
    End Sub

End Class
End Namespace
