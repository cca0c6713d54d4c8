' Runs a small toolbar window during a PowerPoint slide show that shows polling state, response
' and feedback counts, and offers commands on the slide being shown. Most state lives in
' ControlModule and in string tags on the current slide (ValueFormat, CurrentSlideFormat, Sliced,
' and the ChartString and SliceString families). The toggle, slicing and restore commands read and
' rewrite those tags before asking ControlModule.m_oCharts to redraw. Callers push counts and
' polling state through properties that only set flags; a 100 ms timer, enabled only while the
' form is visible, copies them into the labels. Layout methods resize the bar, snap it to a screen
' edge and keep ControlModule.m_oDisplayBar beside it.
Option Explicit On

Imports Microsoft.Office.Interop

Namespace TurningPoint
''' <summary>
''' Several members below reach other forms, and even this bar's own position, through ControlModule
''' fields (m_oShowbar, m_oDisplayBar, m_oPartMon, m_oFeedback) rather than through Me, so their
''' effect depends on what those fields hold when the call runs.
''' </summary>
Friend Class frmShowBar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passes the form itself as the container and leaves the alignment rules to
    ''' Language.RTLAlignContainer.
    ''' </summary>
    Public Sub ManualRightToLeftAlign()
        Language.RTLAlignContainer(Me)
    End Sub

    ''' <summary>
    ''' True from the moment a toolbar drop-down opens until the pointer next enters a faded
    ''' toolbar; while it is set, the timer tick skips activating the slide show window.
    ''' </summary>
    Private m_bInMenu As Boolean = False

    ''' <summary>
    ''' Builds the bar in a fixed order: designer controls first, then localized tooltips and menu
    ''' texts, then horizontal placement, then the label prefixes, and last the button states. The
    ''' update timer gets its 100 ms interval here but is not started; frmShowBar_VisibleChanged
    ''' enables it whenever the form becomes visible.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Requests a repaint of the toolbar now that InitializeComponent has created its buttons.
        ToolBar1.Invalidate()
        ' Tooltips and menu captions are set before ChangeButtonState runs, so the buttons it
        ' enables already carry their localized text.
        SetFormText()

        'Add any initialization after the InitializeComponent() call
        m_oUpdateTimer.Interval = 100
        ' Only the horizontal position is set: Left is chosen so the bar's right edge meets the
        ' working area's right edge. With a working area starting at 0 and 1920 wide and a bar 730
        ' wide, Left becomes 0 + 1920 - 730 = 1190. Top keeps its designer value.
        Dim oWorkingArea As Screen = ControlModule.GetScreen
        Me.Left = oWorkingArea.WorkingArea.Left + oWorkingArea.WorkingArea.Width - Me.Width

        ' These three localized prefixes replace the English defaults from the field declarations;
        ' every later label rebuild, in Load, ChangePollingDisplay and the timer tick, starts from
        ' them.
        m_sRespString = CType(ControlModule.DISPLAYTEXT.Item("TBar-showbarResp"), String)
        m_sFeedbackString = CType(ControlModule.DISPLAYTEXT.Item("Showbar-UserFeedback"), String)
        m_sPollingString = CType(ControlModule.DISPLAYTEXT.Item("Showbar-Polling"), String)

        ' Runs last because it reads the current slide and _PollingOpen, which is still False at
        ' this point, so on a Q slide the result-changing buttons start enabled and the grid
        ' buttons disabled.
        Call ChangeButtonState()
    End Sub

    ''' <summary>
    ''' Rotates the toolbar buttons rather than reversing them: each pass moves the first button to
    ''' the end, Count - 1 times. With buttons A, B, C, D the passes give B C D A, then C D A B,
    ''' then D A B C, so only the last button changes place and now stands first while the others
    ''' keep their order.
    ''' </summary>
    Public Sub RightToLeftToolbar()

        Dim i As Integer
        Dim oTmpButton As ToolBarButton
        ' The loop runs Count - 1 times; with one button or none the upper bound is below zero and
        ' nothing moves.
        For i = 0 To ToolBar1.Buttons.Count - 2
            oTmpButton = ToolBar1.Buttons.Item(0)
            ToolBar1.Buttons.RemoveAt(0)
            ToolBar1.Buttons.Add(oTmpButton)
        Next
    End Sub

    ''' <summary>
    ''' Raised when the pointer leaves the bar; the next timer tick consumes it by reactivating the
    ''' slide show window and then clears it.
    ''' </summary>
    Private m_bFocus As Boolean = False
    ''' <summary>
    ''' Dirty flag for the two count labels, raised by the Responses and UserFeedback setters and
    ''' cleared by the timer tick after it rebuilds both labels.
    ''' </summary>
    Private m_bUpdate As Boolean = False
    ''' <summary>
    ''' Dirty flag for the polling label, raised by the Polling setter; the timer tick calls
    ''' ChangePollingDisplay and clears it.
    ''' </summary>
    Private m_bUpdatePolling As Boolean = False
    ''' <summary>
    ''' English fallbacks only; the constructor overwrites all three with DISPLAYTEXT entries before
    ''' any label is built.
    ''' </summary>
    Private m_sRespString As String = "responses:"
    Private m_sFeedbackString As String = "user feedback:"
    Private m_sPollingString As String = "polling:"

    ''' <summary>
    ''' Re-entry guard for ShowOriginalChart; a second call while one is running returns at once.
    ''' </summary>
    Private bInShowOrigChart As Boolean = False
    ''' <summary>
    ''' True selects the wide layouts: 730 pixels in ChangeShowbar, and the lblPolling-based or
    ''' 685-pixel widths in MoveableShowBar. It starts True and is flipped by btnInfo through
    ''' ChangeShowbar.
    ''' </summary>
    Private infoButtonPressed As Boolean = True

    ''' <summary>
    ''' Only stores the flag; the width change that goes with it is done by ChangeShowbar, which
    ''' sets the backing field directly and also saves it to the presentation settings.
    ''' </summary>
    Public Property Expanded() As Boolean
        Get
            Return _Expanded
        End Get
        Set(ByVal value As Boolean)
            _Expanded = value
        End Set
    End Property

    ''' <summary>
    ''' Storing the value does not move or restyle the form; MoveableShowBar applies the border and
    ''' position and then records the value here.
    ''' </summary>
    Public Property Moveable() As Boolean
        Get
            Return _Moveable
        End Get
        Set(ByVal value As Boolean)
            _Moveable = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only and deferred: the new state reaches lblPolling on the next timer tick, and button
    ''' enabling follows only when ChangeButtonState is called, since this setter does not call it.
    ''' </summary>
    Public WriteOnly Property Polling() As Boolean
        Set(ByVal value As Boolean)
            _PollingOpen = value
            m_bUpdatePolling = True
        End Set
    End Property

    ''' <summary>
    ''' Fills every tooltip and menu caption by key from ControlModule.DISPLAYTEXT, so changing a
    ''' key here changes which localized text appears on that control.
    ''' </summary>
    Private Sub SetFormText()
        btnInfo.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipDisplayInfo"))
        btnMoveable.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipMoveableShowbar"))
        btnHide.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipHideShowShowbar"))
        btnToggle.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipPercCounts"))
        btnSlicing.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipDataSlice"))
        btnOrgChart.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipShowOrigChart"))
        btnRepoll.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipRepoll"))
        btnRespGrid.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipShowRespGrid"))
        btnNonRespGrid.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipShowNonRespGrid"))
        btnGoTo.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipNextSlide"))
        btnPartMon.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipDisplayPartMon"))
        btnOnTheFly.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-TTipOnTheFly"))
        btnAnonymous.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-SetSlideAnonymous"))
        btnFusionCharts.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-AnimatedCharts"))
        btnCountdown.ToolTipText = CStr(ControlModule.DISPLAYTEXT.Item("ToggleCountdown"))
        MenuItem1.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-YesNo"))
        MenuItem2.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-TrueFalse"))
        MenuItem3.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-YesNoAbst"))
        MenuItem4.Text = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-Likert"))
        MenuItem5.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-4Scale"))
        MenuItem6.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-5Scale"))
        MenuItem7.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-7Scale"))
        MenuItem8.Text = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-Generic"))
        MenuItem9.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-2Ans"))
        MenuItem10.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-3Ans"))
        MenuItem11.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-4Ans"))
        MenuItem12.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-5Ans"))
        MenuItem13.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-6Ans"))
        MenuItem14.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-7Ans"))
        MenuItem15.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-8Ans"))
        MenuItem16.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-9Ans"))
        MenuItem17.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-10Ans"))
        MenuItem18.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-VPLogin"))
        MenuItem19.Text = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-FillInTheBlank"))
        MenuItem20.Text = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-Essay"))
        MenuItem21.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-RFChannel"))
        MenuItem22.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-TmLeadBrd"))
        MenuItem23.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-PartLeadBrd"))
        ' The accumulating leaderboard entries reuse the plain leaderboard text and append the
        ' AccumulatePoints text in parentheses, with no space before the opening bracket.
        MenuItem24.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-TmLeadBrd") & "(" & ControlModule.DISPLAYTEXT.Item("AccumulatePoints") & ")")
        MenuItem25.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-PartLeadBrd") & "(" & ControlModule.DISPLAYTEXT.Item("AccumulatePoints") & ")")
        MenuItem27.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-3DColumnChart"))
        MenuItem29.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-2DColumnChart"))
        MenuItem30.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-3DPieChart"))
        MenuItem31.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-2DPieChart"))
        MenuItem32.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-3DDoughnutChart"))
        MenuItem33.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-2DDoughnutChart"))
        MenuItem34.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-2DBarChart"))
        MenuItem35.Text = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-AnonSlide"))
        mnuPRank.Text = CStr(ControlModule.DISPLAYTEXT.Item("TBar-PriorityRank"))
        ' This one tooltip is a fixed literal rather than a DISPLAYTEXT lookup, so it reads the
        ' same in every language.
        btnResponseWareWeb.ToolTipText = "ResponseWare"
        mnuShowLoginInfo.Text = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-ShowLoginInfo"))
        mnuResponseWareWeb.Text = CStr(ControlModule.DISPLAYTEXT.Item("Showbar-RWWebEnable"))
    End Sub

    ''' <summary>
    ''' Rebuilds lblPolling from _PollingOpen as the polling prefix, a line break and the Open or
    ''' Closed text, with matching colours. Setting the text raises TextChanged, which proper-cases
    ''' it. Called directly by ChangeButtonState and, after a Polling set, from the timer tick.
    ''' </summary>
    Private Sub ChangePollingDisplay()
        If _PollingOpen Then
            ' When polling is open, the device response count is copied into _Responses without
            ' raising m_bUpdate, so lblResponses shows it only after the next Responses or
            ' UserFeedback set.
            _Responses = ControlModule.m_oResponseDevices.ResponseCount
            lblPolling.Text = CStr(m_sPollingString & vbCrLf & ControlModule.DISPLAYTEXT.Item("Showbar-Open"))
            lblPolling.ForeColor = System.Drawing.Color.Black
            lblPolling.BackColor = System.Drawing.Color.Chartreuse
        Else
            lblPolling.Text = CStr(m_sPollingString & vbCrLf & ControlModule.DISPLAYTEXT.Item("Showbar-Closed"))
            lblPolling.ForeColor = System.Drawing.Color.White
            lblPolling.BackColor = System.Drawing.Color.IndianRed
        End If
    End Sub

    ''' <summary>
    ''' Setting the count only records it and raises m_bUpdate; both count labels are rebuilt
    ''' together on the next timer tick, so many sets within 100 ms cost one rebuild.
    ''' </summary>
    Public Property Responses() As Integer
        Get
            Return _Responses
        End Get
        Set(ByVal value As Integer)
            _Responses = value
            m_bUpdate = True
        End Set
    End Property

    ''' <summary>
    ''' Same deferred pattern as Responses; there is no getter, so the value is visible only through
    ''' lblUserFeedback.
    ''' </summary>
    Public WriteOnly Property UserFeedback() As Integer
        Set(ByVal value As Integer)
            _UserFeedback = value
            m_bUpdate = True
        End Set
    End Property

    ''' <summary>
    ''' Sets which toolbar buttons are enabled from two inputs: the SlideType of
    ''' ControlModule.m_oCurShowSlideInfo and _PollingOpen. In the per-type cases, buttons that
    ''' rework results follow bEnabled where allowed, so they work only while polling is closed. The
    ''' grid buttons, and the countdown where allowed, follow _PollingOpen, so they work only while
    ''' it is open. Hide, info, go-to, btnPartMon, btnOnTheFly, moveable and btnResponseWareWeb are
    ''' never touched here.
    ''' </summary>
    Public Sub ChangeButtonState()
        Dim bEnabled As Boolean = False
        ' bEnabled is simply the inverse of _PollingOpen: closed polling gives True.
        bEnabled = CBool(IIf(_PollingOpen, False, True))
        ' Without a current slide every managed button is disabled regardless of polling state,
        ' though lblPolling is still refreshed at the end.
        If (Not ControlModule.m_oCurrentShowSlide Is Nothing) Then
            Select Case ControlModule.m_oCurShowSlideInfo.SlideType
                Case "Q" 'Standard Question or Quiz Question
                    ToolBar1.Buttons(btnToggle.Name).Enabled = bEnabled
                    ToolBar1.Buttons(btnSlicing.Name).Enabled = bEnabled
                    ToolBar1.Buttons(btnOrgChart.Name).Enabled = bEnabled
                    ToolBar1.Buttons(btnRepoll.Name).Enabled = bEnabled
                    ToolBar1.Buttons(btnFusionCharts.Name).Enabled = bEnabled

                    ' A Q slide whose TeamAssign tag is exactly True never allows the anonymous
                    ' button; any other value, including an empty tag, lets it follow
                    ' _PollingOpen.
                    If ((ControlModule.m_oCurrentShowSlide.Tags("TeamAssign") <> "True")) Then
                        ToolBar1.Buttons(btnAnonymous.Name).Enabled = _PollingOpen
                    Else
                        ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
                    End If
                    ToolBar1.Buttons(btnCountdown.Name).Enabled = _PollingOpen
                Case "E", "F" 'Essay and Fill in the Blank
                    ToolBar1.Buttons(btnToggle.Name).Enabled = False
                    ToolBar1.Buttons(btnSlicing.Name).Enabled = False
                    ToolBar1.Buttons(btnOrgChart.Name).Enabled = False
                    ToolBar1.Buttons(btnRepoll.Name).Enabled = bEnabled
                    ToolBar1.Buttons(btnFusionCharts.Name).Enabled = False
                    ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
                    ToolBar1.Buttons(btnCountdown.Name).Enabled = _PollingOpen
                Case "M" 'Matching
                    ToolBar1.Buttons(btnToggle.Name).Enabled = False
                    ToolBar1.Buttons(btnSlicing.Name).Enabled = False
                    ToolBar1.Buttons(btnOrgChart.Name).Enabled = False
                    ToolBar1.Buttons(btnRepoll.Name).Enabled = bEnabled
                    ToolBar1.Buttons(btnFusionCharts.Name).Enabled = False
                    ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
                    ToolBar1.Buttons(btnCountdown.Name).Enabled = False
                ' Ranking and differential compare slides keep toggle and original chart enabled
                ' even while polling is open, because these two cases do not use bEnabled.
                Case "R" 'Ranking
                    ToolBar1.Buttons(btnToggle.Name).Enabled = True
                    ToolBar1.Buttons(btnSlicing.Name).Enabled = False
                    ToolBar1.Buttons(btnOrgChart.Name).Enabled = True
                    ToolBar1.Buttons(btnRepoll.Name).Enabled = False
                    ToolBar1.Buttons(btnFusionCharts.Name).Enabled = False
                    ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
                    ToolBar1.Buttons(btnCountdown.Name).Enabled = False
                Case "DC" 'Differential Compare Slide
                    ToolBar1.Buttons(btnToggle.Name).Enabled = True
                    ToolBar1.Buttons(btnSlicing.Name).Enabled = False
                    ToolBar1.Buttons(btnOrgChart.Name).Enabled = True
                    ToolBar1.Buttons(btnRepoll.Name).Enabled = False
                    ToolBar1.Buttons(btnFusionCharts.Name).Enabled = False
                    ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
                    ToolBar1.Buttons(btnCountdown.Name).Enabled = False
                ' Comparative link slides allow only the percent/count toggle, and only while
                ' polling is closed.
                Case "CL" 'Comparative Link
                    ToolBar1.Buttons(btnToggle.Name).Enabled = bEnabled
                    ToolBar1.Buttons(btnSlicing.Name).Enabled = False
                    ToolBar1.Buttons(btnOrgChart.Name).Enabled = False
                    ToolBar1.Buttons(btnRepoll.Name).Enabled = False
                    ToolBar1.Buttons(btnFusionCharts.Name).Enabled = False
                    ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
                    ToolBar1.Buttons(btnCountdown.Name).Enabled = False
                Case "W" 'Word Cloud
                    ToolBar1.Buttons(btnToggle.Name).Enabled = False
                    ToolBar1.Buttons(btnSlicing.Name).Enabled = False
                    ToolBar1.Buttons(btnOrgChart.Name).Enabled = False
                    ToolBar1.Buttons(btnRepoll.Name).Enabled = bEnabled
                    ToolBar1.Buttons(btnFusionCharts.Name).Enabled = False
                    ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
                    ToolBar1.Buttons(btnCountdown.Name).Enabled = _PollingOpen
                ' Unrecognised slide types, including an empty SlideType, get every per-type
                ' button disabled; the two grid buttons below still follow _PollingOpen.
                Case Else
                    ToolBar1.Buttons(btnToggle.Name).Enabled = False
                    ToolBar1.Buttons(btnSlicing.Name).Enabled = False
                    ToolBar1.Buttons(btnOrgChart.Name).Enabled = False
                    ToolBar1.Buttons(btnRepoll.Name).Enabled = False
                    ToolBar1.Buttons(btnFusionCharts.Name).Enabled = False
                    ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
                    ToolBar1.Buttons(btnCountdown.Name).Enabled = False
            End Select
            ' Applied after the Select Case, so for every slide type the grid buttons depend only
            ' on polling state.
            ToolBar1.Buttons(btnRespGrid.Name).Enabled = _PollingOpen
            ToolBar1.Buttons(btnNonRespGrid.Name).Enabled = _PollingOpen
        Else
            ToolBar1.Buttons(btnToggle.Name).Enabled = False
            ToolBar1.Buttons(btnSlicing.Name).Enabled = False
            ToolBar1.Buttons(btnOrgChart.Name).Enabled = False
            ToolBar1.Buttons(btnRepoll.Name).Enabled = False
            ToolBar1.Buttons(btnRespGrid.Name).Enabled = False
            ToolBar1.Buttons(btnNonRespGrid.Name).Enabled = False
            ToolBar1.Buttons(btnFusionCharts.Name).Enabled = False
            ToolBar1.Buttons(btnAnonymous.Name).Enabled = False
            ToolBar1.Buttons(btnCountdown.Name).Enabled = False
        End If
        ' Called unconditionally so lblPolling matches _PollingOpen at once, without waiting for
        ' the timer.
        ChangePollingDisplay()
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the instance and its fields survive for the next ToggleShowbar.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Each activation refreshes the m_oWebPadHost menu text and button image, so a connection
    ''' change made while another window had focus shows as soon as the bar is activated.
    ''' </summary>
    Private Sub frmShowBar_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        CheckWebvPadStatus()
    End Sub

    ''' <summary>
    ''' Only the Alt+F4 combination is marked handled; every other key passes through untouched.
    ''' </summary>
    Private Sub frmShowBar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Alt AndAlso e.KeyCode = Keys.F4 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the initial label texts before the first timer tick. Polling is shown as Open here
    ''' regardless of _PollingOpen; the next ChangePollingDisplay call sets the real state.
    ''' </summary>
    Private Sub frmShowBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ControlModule.m_eLangSelection = ControlModule.LangSelection.English Then
            lblPolling.Text = m_sPollingString + vbCrLf + CType(ControlModule.DISPLAYTEXT.Item("Showbar-Open"), String)
        Else
            ' For languages other than English a long prefix keeps the value on the same line: a
            ' polling prefix over 12 characters is followed by a space, a shorter one by a line
            ' break. With the default polling: (8 characters) the value goes to a second line,
            ' while a 15-character prefix would give one line.
            lblPolling.Text = m_sPollingString + IIf(m_sPollingString.Length > 12, " ", vbCrLf).ToString + CType(ControlModule.DISPLAYTEXT.Item("Showbar-Open"), String)
        End If

        If ControlModule.m_eLangSelection = ControlModule.LangSelection.English Then
            lblUserFeedback.Text = m_sFeedbackString + vbCrLf + _UserFeedback.ToString()
            lblResponses.Text = m_sRespString + vbCrLf + _Responses.ToString
        Else
            ' Feedback and responses use 11 as the limit instead of 12, so a 12-character prefix
            ' is joined with a space here but would be broken onto two lines in the polling label.
            lblUserFeedback.Text = m_sFeedbackString + IIf(m_sFeedbackString.Length > 11, " ", vbCrLf).ToString + _UserFeedback.ToString()
            lblResponses.Text = m_sRespString + IIf(m_sRespString.Length > 11, " ", vbCrLf).ToString + _Responses.ToString
        End If

        ' btnResponseWareWeb is made visible only after the status check has chosen its image.
        CheckWebvPadStatus()
        btnResponseWareWeb.Visible = True
    End Sub

    ''' <summary>
    ''' Every text change is rewritten in proper case, capitalising each word and lowering the rest,
    ''' so POLLING: OPEN displays as Polling: Open. Setting Text from inside the handler raises
    ''' TextChanged once more, but the second pass yields the same string, so the chain stops there.
    ''' </summary>
    Private Sub ShowBarTxtFormatting_lblPolling(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPolling.TextChanged
        lblPolling.Text = StrConv(lblPolling.Text, VbStrConv.ProperCase)
    End Sub

    Private Sub ShowBarTxtFormatting_lblUserFeedback(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUserFeedback.TextChanged
        ' Czech is the one language whose feedback label keeps the casing it was given; all others
        ' are proper-cased like the other two labels.
        If ControlModule.m_eLangSelection <> ControlModule.LangSelection.Czech Then
            lblUserFeedback.Text = StrConv(lblUserFeedback.Text, VbStrConv.ProperCase)
        End If
    End Sub

    Private Sub ShowBarTxtFormatting_lblResponses(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblResponses.TextChanged
        lblResponses.Text = StrConv(lblResponses.Text, VbStrConv.ProperCase)
    End Sub

    ''' <summary>
    ''' Serves both the toolbar and the form. m_bFocus is raised first, even when the pointer is
    ''' still over the bar, so the next timer tick reactivates the slide show unless a drop-down is
    ''' open.
    ''' </summary>
    Private Sub ToolBar1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolBar1.MouseLeave, Me.MouseLeave
        m_bFocus = True
        Dim oLoc As System.Drawing.Point = Me.PointToClient(Control.MousePosition)
        ' The pointer counts as still inside when its client coordinates are below both the form
        ' width and height; only then is the immediate reactivation skipped.
        If (oLoc.X < Me.Width AndAlso oLoc.Y < Me.Height) Then Exit Sub
        ' Prefers the first slide show window; with no show running the application window itself
        ' is activated.
        If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
            ControlModule.PPApp.SlideShowWindows(1).Activate()
        Else
            ControlModule.PPApp.Activate()
        End If
    End Sub

    ''' <summary>
    ''' A faded bar (Opacity other than 1) is restored to full opacity, repainted and given toolbar
    ''' focus, and m_bInMenu is cleared so the timer's focus handling resumes; the form takes focus
    ''' in every case.
    ''' </summary>
    Private Sub ToolBar1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolBar1.MouseEnter
        If Me.Opacity <> 1 Then
            Me.Opacity = 1
            Me.Refresh()
            ToolBar1.Focus()
            m_bInMenu = False
        End If
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked button's Name, compared with each designer button's Name; enabled
    ''' checks and ending polling are done inside the called methods, not here. A button with no
    ''' matching case does nothing.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case e.Button.Name
            Case btnHide.Name
                ToggleShowbar()
                Exit Sub
            Case btnToggle.Name
                TogglePercentCount()
                Exit Sub
            Case btnSlicing.Name
                DataSlicing()
                Exit Sub
            Case btnOrgChart.Name
                ShowOriginalChart()
                Exit Sub
            Case btnRepoll.Name
                RepollSlide()
                Exit Sub
            Case btnRespGrid.Name
                ShowRespondersGrid()
                Exit Sub
            Case btnNonRespGrid.Name
                ShowNonRespondersGrid()
                Exit Sub
            Case btnGoTo.Name
                GoToNextSlide()
                Exit Sub
            Case btnPartMon.Name
                ShowPartMon()
                Exit Sub
            Case btnOnTheFly.Name
                ShowCustomQuestion()
                Exit Sub
            Case btnInfo.Name
                ' btnInfo flips the stored infoButtonPressed value rather than reading the
                ' button's Pushed state, so the wide and narrow layouts alternate on each click.
                ChangeShowbar(Not infoButtonPressed)
                Exit Sub
            Case btnResponseWareWeb.Name
                ' Reuses the menu handler, passing the toolbar event arguments through as
                ' EventArgs, so the button and the menu item open the same dialog.
                mnuResponseWareWeb_Click(sender, e)
                Exit Sub
            Case btnMoveable.Name
                ' Unlike btnInfo, the moveable toggle passes the button's own Pushed state, so the
                ' layout follows what the toolbar shows.
                MoveableShowBar(e.Button.Pushed)
                Exit Sub
            Case btnFusionCharts.Name
                ' Same as choosing the 3D column entry from the chart menu (MenuItem27).
                AddChart("3D Column Chart")
            Case btnAnonymous.Name
                MakeSlideAnonymous()
            Case btnCountdown.Name
                ' The countdown toggle needs a current slide; with none the click is ignored.
                If (Not ControlModule.m_oCurrentShowSlide Is Nothing) Then
                    ControlModule.ToggleCountdown(ControlModule.m_oCurrentShowSlide, False)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Marks the current slide anonymous for this run only. The AnonymousTemp tag makes the call
    ''' one-shot: once it reads True, later calls do nothing. The slide info's Anonymous flag is set
    ''' and the anonymous notice is shown through ControlModule.m_oShowbar.
    ''' </summary>
    Public Sub MakeSlideAnonymous()
        If (Not ControlModule.m_oCurrentShowSlide Is Nothing) AndAlso ControlModule.m_oCurrentShowSlide.Tags("AnonymousTemp").ToString <> "True" Then
            'We need to track that we made this anonymous so that we can undo it during repolling
            'We can't use the normal anonymous tag, because our temporary anonymous option shouldn't make all resulting slides anonymous
            ControlModule.m_oCurrentShowSlide.Tags.Add("AnonymousTemp", "True")
            ControlModule.m_oCurShowSlideInfo.Anonymous = True
            ControlModule.m_oShowbar.ShowAnonymous()
        End If
    End Sub

    ''' <summary>
    ''' Switches the bar between a fixed borderless strip and a bordered window and snaps it to the
    ''' top edge of the working area in both cases, top-right for left-to-right and top-left for
    ''' right-to-left. The form is hidden during the change and shown again only when the
    ''' ShowbarVisible setting is True, so with that setting off the bar stays hidden afterwards.
    ''' </summary>
    Public Sub MoveableShowBar(ByVal Moveable As Boolean)
        Dim oScreen As Screen = ControlModule.GetScreen
        Me.Visible = False
        If ControlModule.m_bRightToLeft = False Then
            If Not Moveable Then
                If infoButtonPressed Then
                    ' The fixed strip ends where lblPolling ends in the wide layout, or matches
                    ' the toolbar width otherwise; for example with lblPolling at 603 and 120
                    ' wide, Width becomes 723.
                    Me.Width = lblPolling.Left + lblPolling.Width
                Else
                    Me.Width = ToolBar1.Width
                End If
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                ' The display bar is put 1 pixel left of the bar while fixed, and 10 pixels left
                ' while moveable.
                ControlModule.m_oDisplayBar.Left = Me.Left - (ControlModule.m_oDisplayBar.Width + 1)
            Else
                If infoButtonPressed Then
                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
                    Me.Width = lblPolling.Left + lblPolling.Width
                    Me.Refresh()
                Else
                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
                    ' The bordered narrow form is 4 pixels wider than the toolbar, whereas the
                    ' borderless narrow one matches it exactly.
                    Me.Width = ToolBar1.Width + 4
                End If
                ' The caption is set only in the bordered branches, since a form with no border
                ' shows no title bar.
                Me.Text = "TurningPoint " + CType(ControlModule.DISPLAYTEXT.Item("Showbar-Showbar"), String)
                ControlModule.m_oDisplayBar.Left = Me.Left - (ControlModule.m_oDisplayBar.Width + 10)
            End If
            ' The display bar copies the border style and takes the bar's Top before the bar
            ' itself is moved, so it keeps the old vertical position. When the Left and Top
            ' changes below actually move the form, Move fires and frmShowBar_Move places the
            ' display bar again, 10 pixels to the left and level with the new Top.
            ControlModule.m_oDisplayBar.FormBorderStyle = Me.FormBorderStyle
            ControlModule.m_oDisplayBar.Top = Me.Top
            Me.Top = oScreen.WorkingArea.Top
            ' Same right-edge snap as the constructor: working area left plus working area width
            ' minus Width.
            Me.Left = oScreen.WorkingArea.Left + oScreen.WorkingArea.Width - Me.Width
            Me.Moveable = Moveable
        Else
            ' Right-to-left layouts use fixed widths instead of label positions: 685 for the wide
            ' layout and 290 for the narrow one, bordered or not.
            If Not Moveable Then
                If infoButtonPressed Then
                    Me.Width = 685
                    Me.Refresh()
                Else
                    Me.Width = 290
                    Me.Refresh()
                End If

                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                ControlModule.m_oDisplayBar.Left = Me.Left - (ControlModule.m_oDisplayBar.Width + 1)
            Else
                If infoButtonPressed Then
                    Me.Width = 685
                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
                    Me.Refresh()
                Else
                    Me.Width = 290
                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
                    Me.Refresh()
                End If

                Me.Text = "TurningPoint " + CType(ControlModule.DISPLAYTEXT.Item("Showbar-Showbar"), String)
                ControlModule.m_oDisplayBar.Left = Me.Left - (ControlModule.m_oDisplayBar.Width + 10)
            End If
            ControlModule.m_oDisplayBar.FormBorderStyle = Me.FormBorderStyle
            ' Right-to-left puts the display bar at the top of the working area rather than
            ' copying the bar's old Top.
            ControlModule.m_oDisplayBar.Top = oScreen.WorkingArea.Top
            Me.Top = oScreen.WorkingArea.Top
            Me.Left = oScreen.WorkingArea.Left
            Me.Moveable = Moveable
            Me.Refresh()
        End If

        If ControlModule.m_oSettings.PresentationSettings.ShowbarVisible Then Me.Visible = True
    End Sub

    ''' <summary>
    ''' Initialised from the saved ExpandShowbar setting when the form is created, so
    ''' ControlModule.m_oSettings must exist before a frmShowBar is constructed; ChangeShowbar
    ''' writes the value back after each change.
    ''' </summary>
    Private _Expanded As Boolean = ControlModule.m_oSettings.PresentationSettings.ExpandShowbar
    Private _Moveable As Boolean = False
    Private _PollingOpen As Boolean = False
    Private _Responses As Integer = 0
    Private _UserFeedback As Integer = 0
    ''' <summary>
    ''' Declared WithEvents so m_oUpdateTimer_Tick is attached; being a Windows Forms timer, its
    ''' Tick runs on the UI thread and may touch the labels directly.
    ''' </summary>
    Private WithEvents m_oUpdateTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer

    ''' <summary>
    ''' Shows or hides the bar. Showing also makes it TopMost and hands activation back to the first
    ''' slide show window when one exists, so the presentation keeps keyboard input.
    ''' </summary>
    Public Sub ToggleShowbar()
        If Me.Visible = True Then
            Me.Visible = False
        Else
            Me.Visible = True
            Me.TopMost = True
            If Not ControlModule.PPApp.SlideShowWindows.Count = 0 Then
                ControlModule.PPApp.SlideShowWindows(1).Activate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches the current slide between counts (format 0) and percentages. The button's enabled
    ''' state is checked first, so callers other than the toolbar are refused too while
    ''' ChangeButtonState has it disabled. Open polling is ended, then the format is resolved,
    ''' flipped, saved to the CurrentSlideFormat tag and applied by one of four routes depending on
    ''' slide type.
    ''' </summary>
    Public Sub TogglePercentCount()
        If Not ToolBar1.Buttons(btnToggle.Name).Enabled Then Exit Sub
        Dim ChartString As String = ""

        'End Active Polling Session
        If ControlModule.m_oResponseDevices.PollingOpen Or ControlModule.m_oKeySim.PollingOpen Then
            ControlModule.EndPolling(False)
        End If

        ' Ranking slides take the last branch and are repopulated instead of flipped.
        If Not ControlModule.m_oCurShowSlideInfo.SlideType = "R" Then
            ' The format now on screen is found by fallback: the CurrentSlideFormat tag, then the
            ' ValueFormat tag, then the presentation's ChartValueFormat setting; an empty tag
            ' counts as absent.
            ControlModule.m_oCurShowSlideInfo.CurrentFormat = ControlModule.m_oCurrentShowSlide.Tags("CurrentSlideFormat")
            If ControlModule.m_oCurShowSlideInfo.CurrentFormat = "" Then
                ControlModule.m_oCurShowSlideInfo.CurrentFormat = ControlModule.m_oCurrentShowSlide.Tags("ValueFormat")
                If ControlModule.m_oCurShowSlideInfo.CurrentFormat = "" Then
                    ControlModule.m_oCurShowSlideInfo.CurrentFormat = ControlModule.m_oSettings.PresentationSettings.ChartValueFormat
                End If
            End If

            ' Flip rule: a current 0 becomes a percentage format, any other format becomes 0. With
            ' ValueFormat 0%, current 0% gives 0, and the next toggle finds 0, sees ValueFormat is
            ' neither 0 nor empty and restores 0%. With ValueFormat 0 itself, 0 becomes the
            ' literal 0% and 0% goes back to 0.
            If ControlModule.m_oCurShowSlideInfo.CurrentFormat = "0" Then
                If ControlModule.m_oCurrentShowSlide.Tags("ValueFormat") = "0" Then
                    ControlModule.m_oCurShowSlideInfo.CurrentFormat = "0%"
                ElseIf ControlModule.m_oCurrentShowSlide.Tags("ValueFormat") <> "" Then
                    ControlModule.m_oCurShowSlideInfo.CurrentFormat = ControlModule.m_oCurrentShowSlide.Tags("ValueFormat")
                Else
                    ' With no ValueFormat tag the setting's format is used and also saved as the
                    ' slide's ValueFormat, so later toggles find it on the slide.
                    ControlModule.m_oCurShowSlideInfo.CurrentFormat = ControlModule.m_oSettings.PresentationSettings.ChartValueFormat
                    ControlModule.m_oCurrentShowSlide.Tags.Add("ValueFormat", ControlModule.m_oSettings.PresentationSettings.ChartValueFormat)
                End If
            Else 'shoud be "0%"
                ControlModule.m_oCurShowSlideInfo.CurrentFormat = "0"
            End If
            ' Saved on every toggle so the next call starts from the state now shown.
            ControlModule.m_oCurrentShowSlide.Tags.Add("CurrentSlideFormat", ControlModule.m_oCurShowSlideInfo.CurrentFormat)
            If ControlModule.m_oCurShowSlideInfo.SlideType = "DC" Then
                ' m_bTogglingChart is the shared guard that keeps one redraw from starting while
                ' another is in progress; each chart branch checks it, sets it, redraws and clears
                ' it.
                If Not ControlModule.m_bTogglingChart Then
                    ControlModule.m_bTogglingChart = True
                    ' Differential compare slides keep separate prebuilt count and percent strings
                    ' in tags, chosen here by the new format.
                    If ControlModule.m_oCurShowSlideInfo.CurrentFormat = "0" Then
                        ChartString = ControlModule.m_oCurrentShowSlide.Tags("DCCountString")
                    Else
                        ChartString = ControlModule.m_oCurrentShowSlide.Tags("DCPercentString")
                    End If

                    ControlModule.m_oCharts.PopulateDemoCompareChart(ControlModule.m_oCurrentShowSlide.Shapes("TPChart"), ControlModule.m_oCurrentShowSlide.Tags("DCTitle"), ChartString, ControlModule.m_oCurShowSlideInfo.CurrentFormat, False)
                    ControlModule.m_bTogglingChart = False
                End If
            ElseIf ControlModule.m_oCurShowSlideInfo.SlideType = "CL" Then 'need to toggle comp link chart
                If Not ControlModule.m_bTogglingChart Then
                    ControlModule.m_bTogglingChart = True
                    If ControlModule.m_oCurShowSlideInfo.CurrentFormat = "0" Then
                        ChartString = ControlModule.m_oCurrentShowSlide.Tags("CompCountString")
                    Else
                        ChartString = ControlModule.m_oCurrentShowSlide.Tags("CompPercentString")
                    End If

                    ControlModule.m_oCharts.PopulateComparativeLinkChart(ControlModule.m_oCurrentShowSlide.Shapes("TPChart"), ControlModule.m_oCurrentShowSlide.Tags("CLTitle"), ChartString, ControlModule.m_oCurShowSlideInfo.CurrentFormat, False)
                    ControlModule.m_bTogglingChart = False
                End If
            ElseIf ControlModule.m_oCurShowSlideInfo.ResponsesOnly Then 'we only changing responses not chart
                ' Slides flagged ResponsesOnly change only the response texts through
                ' TogglePercentages; the chart is left alone.
                TogglePercentages(ControlModule.m_oCurShowSlideInfo.CurrentFormat)
            Else
                If Not ControlModule.m_bTogglingChart Then

                    ControlModule.m_bTogglingChart = True
                    ToggleChart(ControlModule.m_oCurShowSlideInfo.CurrentFormat)
                    ControlModule.m_bTogglingChart = False
                End If
            End If
        Else 'RankingSlide...Not toggling...Repopulating
            ' The ranking repopulation swallows any error from PopulateRankingChart, so the guard
            ' is cleared afterwards even when it fails.
            If Not ControlModule.m_bTogglingChart Then
                ControlModule.m_bTogglingChart = True
                Try
                    ControlModule.m_oCharts.PopulateRankingChart(ControlModule.m_oCurrentShowSlide, False, True)
                Catch ex As Exception

                End Try

                ControlModule.m_bTogglingChart = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the slicing dialog when its button is enabled and, if the user picked something,
    ''' rebuilds the slide with slice data. m_bDialogUp stays True for the whole dialog and is
    ''' cleared in Finally even when an exception is swallowed.
    ''' </summary>
    Public Sub DataSlicing()
        If ToolBar1.Buttons(btnSlicing.Name).Enabled Then
            ControlModule.m_bDialogUp = True
            Try
                'End Active Polling Session
                If ControlModule.m_oResponseDevices.PollingOpen Or ControlModule.m_oKeySim.PollingOpen Then
                    ControlModule.EndPolling(False)
                End If


                Dim ofrmSlicing As New frmSlicing
                ofrmSlicing.ShowDialog()
                ofrmSlicing = Nothing
                ' Any one selection is enough: an answer or question index above -1, or a
                ' non-empty group. These -1 and empty values are the same ones ShowOriginalChart
                ' writes back to mean no slice.
                If ControlModule.m_oDataSlicing.SelectedAnswer > -1 Or ControlModule.m_oDataSlicing.SelectedQuestion > -1 Or ControlModule.m_oDataSlicing.SelectedGroup <> "" Then
                    ' Slicing always starts from the slide's stored ValueFormat (or the setting),
                    ' not from the format last reached by toggling.
                    Dim sFormat As String = ControlModule.m_oCurrentShowSlide.Tags("ValueFormat")
                    If sFormat = "" Then
                        sFormat = ControlModule.m_oSettings.PresentationSettings.ChartValueFormat
                    End If
                    ControlModule.m_oCurShowSlideInfo.CurrentFormat = sFormat
                    ' Builds the slicing chart strings for the current slide, passing the number
                    ' of paragraphs in the TPAnswers shape's text as the count argument, before
                    ' the response texts or chart are redrawn in sFormat.
                    ControlModule.BuildSlicingChartStrings(ControlModule.m_oCurrentShowSlide, ControlModule.m_oCurrentShowSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count, "", False, False)

                    If ControlModule.m_oCurShowSlideInfo.ResponsesOnly Then 'we only changing responses not chart
                        TogglePercentages(sFormat)
                    Else
                        ToggleChart(sFormat)
                    End If
                    ' The display bar names the slice using the SlicedItem tag and is made
                    ' visible; ShowOriginalChart hides it again.
                    ControlModule.m_oDisplayBar.lblDisplay.Text = ControlModule.DISPLAYTEXT.Item("Slicing-SlicedBy") & " " & ControlModule.m_oCurrentShowSlide.Tags("SlicedItem")
                    ControlModule.m_oDisplayBar.Visible = True
                End If
            Catch ex As Exception

            Finally
                ControlModule.m_bDialogUp = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Restores the unsliced chart in the slide's stored format. bInShowOrigChart blocks
    ''' overlapping calls, and open polling is ended first. Non-ranking slides change only when the
    ''' TotalResponses tag is above 0; a missing tag reads as 0 through Val, so nothing happens.
    ''' Ranking slides are always repopulated.
    ''' </summary>
    Public Sub ShowOriginalChart()
        If Not ToolBar1.Buttons(btnOrgChart.Name).Enabled Then
            Exit Sub
        End If

        If bInShowOrigChart Then
            Exit Sub
        Else
            bInShowOrigChart = True
        End If
        Dim ChartString As String = ""
        'End Active Polling Session
        If ControlModule.m_oResponseDevices.PollingOpen Or ControlModule.m_oKeySim.PollingOpen Then
            ControlModule.EndPolling(False)
        End If

        If Not ControlModule.m_oCurShowSlideInfo.SlideType = "R" Then
            If Val(ControlModule.m_oCurrentShowSlide.Tags("TotalResponses")) > 0 Then
                Dim sFormatValue As String
                sFormatValue = ControlModule.m_oCurrentShowSlide.Tags("ValueFormat")
                If sFormatValue = "" Then
                    sFormatValue = ControlModule.m_oSettings.PresentationSettings.ChartValueFormat
                End If
                ControlModule.m_oCurShowSlideInfo.CurrentFormat = sFormatValue
                ' CurrentSlideFormat is reset to the stored format, so a later TogglePercentCount
                ' flips from the restored state.
                ControlModule.m_oCurrentShowSlide.Tags.Add("CurrentSlideFormat", sFormatValue)
                If ControlModule.m_oCurShowSlideInfo.SlideType = "DC" Then
                    If ControlModule.m_oCurShowSlideInfo.CurrentFormat = "0" Then
                        ChartString = ControlModule.m_oCurrentShowSlide.Tags("DCCountString")
                    Else
                        ChartString = ControlModule.m_oCurrentShowSlide.Tags("DCPercentString")
                    End If
                    ControlModule.m_oCharts.PopulateDemoCompareChart(ControlModule.m_oCurrentShowSlide.Shapes("TPChart"), ControlModule.m_oCurrentShowSlide.Tags("DCTitle"), ChartString, sFormatValue, False)
                Else
                    ' Sliced is set to False before redrawing so TogglePercentages and ToggleChart
                    ' pick the ChartString tags instead of the SliceString ones.
                    ControlModule.m_oCurrentShowSlide.Tags.Add("Sliced", "False")
                    If ControlModule.m_oCurShowSlideInfo.ResponsesOnly Then 'we only changing responses not chart
                        TogglePercentages(sFormatValue)
                    Else
                        ToggleChart(sFormatValue)
                    End If
                End If
                ControlModule.m_oDisplayBar.Visible = False
                ' Clearing the selection to -1, -1 and empty returns it to the no-slice values
                ' DataSlicing tests for.
                ControlModule.m_oDataSlicing.SelectedQuestion = -1
                ControlModule.m_oDataSlicing.SelectedAnswer = -1
                ControlModule.m_oDataSlicing.SelectedGroup = ""
            End If
        Else
            ' The flags here are True, False, while TogglePercentCount passes False, True; in this
            ' file that pair is the only difference between restoring and repopulating a ranking
            ' chart.
            ControlModule.m_oCharts.PopulateRankingChart(ControlModule.m_oCurrentShowSlide, True, _
                False)
        End If
        bInShowOrigChart = False
    End Sub


    ''' <summary>
    ''' Restarts polling on the current slide. Unless the show has ended, the slide is reset through
    ''' ControlModule.ResetSlide and then re-entered, with the re-entry method chosen by the
    ''' PowerPoint version string.
    ''' </summary>
    Public Sub RepollSlide()
        If Not ToolBar1.Buttons(btnRepoll.Name).Enabled Then
            Exit Sub
        End If
        'End Active Polling Session
        If ControlModule.m_oResponseDevices.PollingOpen Or ControlModule.m_oKeySim.PollingOpen Then
            ControlModule.EndPolling(False)
        End If

        ' A show sitting at its end screen (ppSlideShowDone) is left untouched.
        If Not ControlModule.PPApp.SlideShowWindows.Item(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowDone Then
            ControlModule.ResetSlide(ControlModule.m_oCurrentShowSlide)

            If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
                ' When the version parses to 14 the slide timer is reset, the view goes back to
                ' click 0 and the next-slide handler is called directly; other versions re-enter
                ' the current position with GotoSlide and ResetSlide set to msoTrue.
                If Val(ControlModule.PPApp.Version) = 14 Then
                    ControlModule.PPApp.SlideShowWindows.Item(1).View.ResetSlideTime()
                    ControlModule.PPApp.SlideShowWindows.Item(1).View.GotoClick(0)
                    ControlModule.PPApp_SlideShowNextSlide(ControlModule.PPApp.SlideShowWindows.Item(1))
                Else
                    ControlModule.PPApp.SlideShowWindows(1).View.GotoSlide(ControlModule.PPApp.SlideShowWindows.Item(1).View.CurrentShowPosition, Microsoft.Office.Core.MsoTriState.msoTrue)
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Toggles the responders grid, only while polling is open. One frmGrid per slide info is
    ''' created on first use and reused; its NonResponders flag decides which list it shows.
    ''' </summary>
    Public Sub ShowRespondersGrid()
        If ControlModule.m_oResponseDevices.PollingOpen Or ControlModule.m_oKeySim.PollingOpen Then
            If ControlModule.m_oCurShowSlideInfo.ResponseGrid Is Nothing Then
                ControlModule.m_oCurShowSlideInfo.ResponseGrid = New frmGrid()
            End If
            ' A grid showing non-responders is hidden here, so the test below falls into the show
            ' branch and the click switches it to responders instead of closing it. Traces:
            ' visible responders become hidden, visible non-responders become visible responders,
            ' hidden becomes visible responders.
            If ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible And ControlModule.m_oCurShowSlideInfo.ResponseGrid.NonResponders Then
                ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible = False
            End If
            If ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible Then
                ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible = False
            Else
                ControlModule.m_oCurShowSlideInfo.ResponseGrid.NonResponders = False
                ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible = True
                ' Focus goes back to the slide show so the presentation keeps input; any failure
                ' doing so is ignored.
                Try
                    If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
                        ControlModule.PPApp.SlideShowWindows(1).Activate()
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of ShowRespondersGrid with the mode test inverted: a visible responders grid is
    ''' switched to non-responders, a visible non-responders grid is hidden.
    ''' </summary>
    Public Sub ShowNonRespondersGrid()
        If ControlModule.m_oResponseDevices.PollingOpen Or ControlModule.m_oKeySim.PollingOpen Then
            If ControlModule.m_oCurShowSlideInfo.ResponseGrid Is Nothing Then
                ControlModule.m_oCurShowSlideInfo.ResponseGrid = New frmGrid()
            End If
            If ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible And Not ControlModule.m_oCurShowSlideInfo.ResponseGrid.NonResponders Then
                ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible = False
            End If
            If ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible Then
                ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible = False
            Else
                ControlModule.m_oCurShowSlideInfo.ResponseGrid.NonResponders = True
                ControlModule.m_oCurShowSlideInfo.ResponseGrid.Visible = True
                Try
                    If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
                        ControlModule.PPApp.SlideShowWindows(1).Activate()
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends polling, then moves the show forward one slide with GotoSlide and ResetSlide msoTrue.
    ''' On slide 10 of 10, 11 exceeds the count and nothing happens; errors from the view are
    ''' ignored.
    ''' </summary>
    Public Sub GoToNextSlide()
        'End Active Polling Session
        If ControlModule.m_oResponseDevices.PollingOpen Or ControlModule.m_oKeySim.PollingOpen Then
            ControlModule.EndPolling(False)
        End If

        If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
            Try
                If ControlModule.PPApp.SlideShowWindows(1).View.Slide.SlideIndex + 1 <= ControlModule.PPApp.SlideShowWindows(1).Presentation.Slides.Count Then
                    ControlModule.PPApp.SlideShowWindows(1).View.GotoSlide(ControlModule.PPApp.SlideShowWindows(1).View.Slide.SlideIndex + 1, Microsoft.Office.Core.MsoTriState.msoTrue)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Ends polling, then steps back one slide. From the end screen it jumps to the last slide
    ''' instead; on slide 1, 1 - 1 = 0 fails the test and nothing happens.
    ''' </summary>
    Public Sub GoToPreviousSlide()
        'End Active Polling Session
        If ControlModule.m_oResponseDevices.PollingOpen Or ControlModule.m_oKeySim.PollingOpen Then
            ControlModule.EndPolling(False)
        End If

        If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
            Try
                'make sure going back slide is NOT in black slide mode
                If ControlModule.PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowDone Then
                    ControlModule.PPApp.SlideShowWindows(1).View.GotoSlide(ControlModule.PPApp.SlideShowWindows(1).Presentation.Slides.Count, Microsoft.Office.Core.MsoTriState.msoTrue)
                ElseIf ControlModule.PPApp.SlideShowWindows(1).View.Slide.SlideIndex - 1 >= 1 Then
                    ControlModule.PPApp.SlideShowWindows(1).View.GotoSlide(ControlModule.PPApp.SlideShowWindows(1).View.Slide.SlideIndex - 1, Microsoft.Office.Core.MsoTriState.msoTrue)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens frmPartMonitor modally, or closes it if already visible, with m_bDialogUp True while
    ''' that runs. Afterwards the Finally block re-enters the current slide and activates the show
    ''' window, inside its own Try so failures there are ignored.
    ''' </summary>
    Public Sub ShowPartMon()
        ControlModule.m_bDialogUp = True
        Try
            If ControlModule.m_oPartMon Is Nothing Then
                ControlModule.m_oPartMon = New frmPartMonitor
            End If
            If Not ControlModule.m_oPartMon.Visible Then
                ' ShowDialog blocks until the form closes, so the Finally block below runs only
                ' after the user is done with it.
                ControlModule.m_oPartMon.ShowDialog()
            Else
                ControlModule.m_oPartMon.Close()
            End If
        Catch ex As Exception
        Finally
            ControlModule.m_bDialogUp = False
            Try
                ' Version 14 calls the next-slide handler directly; other versions re-enter the
                ' current position with GotoSlide and ResetSlide msoFalse, keeping the slide's
                ' state, then activate the application.
                If Val(ControlModule.PPApp.Version) = 14 Then
                    ControlModule.PPApp_SlideShowNextSlide(ControlModule.PPApp.SlideShowWindows.Item(1))
                Else

                    ControlModule.PPApp.SlideShowWindows(1).View.GotoSlide(ControlModule.PPApp.SlideShowWindows.Item(1).View.CurrentShowPosition, Microsoft.Office.Core.MsoTriState.msoFalse)
                    ControlModule.PPApp.Activate()
                End If
                ControlModule.PPApp.SlideShowWindows(1).Activate()
            Catch ex As Exception

            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the shared window in ControlModule.m_oFeedback, creating it on first use; its
    ''' content is refreshed through updateFeedback each time it is shown, not while it stays open.
    ''' </summary>
    Public Sub ShowFeedback()
        If ControlModule.m_oFeedback Is Nothing Then
            ControlModule.m_oFeedback = New frmFeedback
        End If
        If ControlModule.m_oFeedback.Visible Then
            ControlModule.m_oFeedback.Visible = False
        Else
            ControlModule.m_oFeedback.updateFeedback()
            ControlModule.m_oFeedback.Visible = True
            ControlModule.m_oFeedback.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Collects a title and body through frmCustomQuestion and inserts a Custom slide. m_bDialogUp
    ''' is True for the dialog and cleared in the outer Finally; errors inside are swallowed by the
    ''' inner Try.
    ''' </summary>
    Public Sub ShowCustomQuestion()
        ControlModule.m_bDialogUp = True
        Try
            Dim ofrmCustomQuestion As frmCustomQuestion
            Try
                ofrmCustomQuestion = New frmCustomQuestion(False)
                ofrmCustomQuestion.ShowDialog()
                ' Both title and body must be non-empty; leaving either blank inserts nothing.
                If ofrmCustomQuestion.Title <> "" And ofrmCustomQuestion.Body <> "" Then
                    If (ofrmCustomQuestion.chkAnonymous.Checked) Then
                        ' The anonymous checkbox changes only the twelfth argument of
                        ' InsertNewSlide, True or False; the second argument is -1 for custom
                        ' slides.
                        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Custom, -1, True, ofrmCustomQuestion.Title, ofrmCustomQuestion.Body, 0, Nothing, False, True, Nothing, 0, True, False, Nothing)
                    Else
                        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Custom, -1, True, ofrmCustomQuestion.Title, ofrmCustomQuestion.Body, 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    End If
                End If
                ofrmCustomQuestion = Nothing
            Catch ex As Exception

            End Try
        Finally
            ControlModule.m_bDialogUp = False
        End Try
    End Sub


    ''' <summary>
    ''' Chooses the response-string tag for the format and lets ControlModule.PopulatePercentages
    ''' write it to the slide. Format 0 selects the count strings, any other value the Per strings;
    ''' a Sliced tag of True selects slice strings over chart strings. Errors are swallowed without
    ''' any report.
    ''' </summary>
    Public Sub TogglePercentages(ByVal Format As String)
        'Toggles a current question between displaying numbers and displaying percentages
        'However, does not alter the chart
        Try
            Dim iResponseCount As Long = ControlModule.m_oResponseDevices.ResponseCount
            Dim SlideStrings As String = ""

            'Handles case in which polling has closed
            If ControlModule.m_oCurrentShowSlide.Tags("ResponseCount") <> "" Then
                ' A ResponseCount tag, when present, replaces the live device count.
                iResponseCount = CLng(Val(ControlModule.m_oCurrentShowSlide.Tags("ResponseCount")))
            End If

            'Retrieves correct data to apply to lblResponses
            If ControlModule.m_oCurrentShowSlide.Tags("Sliced") <> "True" Then
                ' For example format 0% on an unsliced slide reads ChartStringStdPer, and on a
                ' sliced one SliceStringStdPer.
                Select Case Format
                    Case "0"
                        SlideStrings = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStd")
                    Case Else
                        SlideStrings = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStdPer")
                End Select
            Else
                Select Case Format
                    Case "0"
                        SlideStrings = ControlModule.m_oCurrentShowSlide.Tags("SliceStringStd")
                    Case Else
                        SlideStrings = ControlModule.m_oCurrentShowSlide.Tags("SliceStringStdPer")
                End Select
            End If

            Call ControlModule.PopulatePercentages(ControlModule.m_oCurrentShowSlide, SlideStrings, Format)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Redraws the chart on the current slide in the given format through m_oCharts.PopulateChart.
    ''' It acts only when the TotalResponses tag is above 0, and returns early for the seven chart
    ''' types AddChart uses, so those are never toggled here. Errors are swallowed.
    ''' </summary>
    Public Sub ToggleChart(ByVal Format As String)
        'Function: Toggles a current question between displaying
        '          numbers or percentages on both the chart and the responses
        Try
            If Val(ControlModule.m_oCurrentShowSlide.Tags("TotalResponses")) > 0 Then
                Dim ChartString As String = ""
                Dim Shape As PowerPoint.Shape
                Dim iChartType As Charts.TPChartType

                Shape = ControlModule.m_oCurrentShowSlide.Shapes("TPChart")
                ' The chart type comes from the ChartType tag on the TPChart shape; a missing tag
                ' reads as 0 through Val.
                iChartType = CType(CInt(Val(Shape.Tags("ChartType"))), Charts.TPChartType)
                If iChartType = Charts.TPChartType.ThreeDColumn Or iChartType = Charts.TPChartType.TwoDColumn _
                    Or iChartType = Charts.TPChartType.ThreeDPie Or iChartType = Charts.TPChartType.TwoDPie Or iChartType = Charts.TPChartType.ThreeDDoughnut Or iChartType = Charts.TPChartType.TwoDDoughnut Or iChartType = Charts.TPChartType.TwoDBar Then

                    Exit Sub 'when displaying a fusion chart...do not toggle
                End If

                Shape = ControlModule.m_oCurrentShowSlide.Shapes("TPChart")
                ' The live device count is only the fallback; a ResponseCount tag takes over just
                ' below.
                Dim iResponseCount As Long = ControlModule.m_oResponseDevices.ResponseCount

                'Handles case in which polling has closed
                If ControlModule.m_oCurrentShowSlide.Tags("ResponseCount") <> "" Then
                    iResponseCount = CLng(Val(ControlModule.m_oCurrentShowSlide.Tags("ResponseCount")))
                End If

                'Case that chart is not sliced
                If ControlModule.m_oCurrentShowSlide.Tags("Sliced") <> "True" Then
                    Select Case Format
                        Case "0"
                            ' Horizontal and Offset charts read the Rev strings, every other type
                            ' the Std strings; format 0 picks counts, anything else the Per
                            ' version. So format 0% on an unsliced Horizontal chart uses
                            ' ChartStringRevPer.
                            If iChartType = Charts.TPChartType.Horizontal Or iChartType = Charts.TPChartType.Offset Then
                                ChartString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringRev")
                            Else
                                ChartString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStd")
                            End If
                        Case Else
                            If iChartType = Charts.TPChartType.Horizontal Or iChartType = Charts.TPChartType.Offset Then
                                ChartString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringRevPer")
                            Else
                                ChartString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStdPer")
                            End If
                    End Select
                    'This condition handles the comparative links that are not sliced
                    If ControlModule.m_oCurrentShowSlide.Tags("ComparativeLinks") <> "" Then
                        ' For slides with comparative links, GetLinkChartStrings receives the
                        ' chosen string and returns the one actually drawn.
                        ChartString = ControlModule.GetLinkChartStrings(ControlModule.m_oCurrentShowSlide, iChartType, Format, ChartString)
                    End If

                    ControlModule.m_oCharts.PopulateChart(Shape, ChartString, Format, iResponseCount, ControlModule.m_oCurrentShowSlide, True)
                Else 'Else Sliced
                    ' Sliced slides apply the same Rev/Std and Per rules to the SliceString tags,
                    ' and comparative links are not applied.
                    Select Case Format
                        Case "0"
                            If iChartType = Charts.TPChartType.Horizontal Or iChartType = Charts.TPChartType.Offset Then
                                ControlModule.m_oCharts.PopulateChart(Shape, ControlModule.m_oCurrentShowSlide.Tags("SliceStringRev"), Format, iResponseCount, ControlModule.m_oCurrentShowSlide, True)
                            Else
                                ControlModule.m_oCharts.PopulateChart(Shape, ControlModule.m_oCurrentShowSlide.Tags("SliceStringStd"), Format, iResponseCount, ControlModule.m_oCurrentShowSlide, True)
                            End If
                        Case Else
                            If iChartType = Charts.TPChartType.Horizontal Or iChartType = Charts.TPChartType.Offset Then
                                ControlModule.m_oCharts.PopulateChart(Shape, ControlModule.m_oCurrentShowSlide.Tags("SliceStringRevPer"), Format, iResponseCount, ControlModule.m_oCurrentShowSlide, True)
                            Else
                                ControlModule.m_oCharts.PopulateChart(Shape, ControlModule.m_oCurrentShowSlide.Tags("SliceStringStdPer"), Format, iResponseCount, ControlModule.m_oCurrentShowSlide, True)
                            End If
                    End Select
                End If 'If ControlModule.m_oCurrentShowSlide.Tags("Sliced") <> "True" Then
                Shape = Nothing
            End If 'If Val(ControlModule.m_oCurrentShowSlide.Tags("TotalResponses")) > 0 Then
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Switches between the wide layout (730 pixels) and a narrow one, then repositions the
    ''' toolbar, labels, the bar and the display bar. Narrow is 320 while btnResponseWareWeb is
    ''' pushed and 235 otherwise; only the second case shows or hides the other buttons. The result
    ''' is saved to ExpandShowbar in the presentation settings.
    ''' </summary>
    Public Sub ChangeShowbar(ByVal Pushed As Boolean)
        infoButtonPressed = Pushed
        ' While btnResponseWareWeb is pushed, choosing the wide layout also restores full opacity.
        If ToolBar1.Buttons.Item(btnResponseWareWeb.Name).Pushed Then
            If Pushed Then
                If Me.Opacity <> 1 Then
                    Me.Opacity = 1
                End If

                Me.Width = 730
                _Expanded = True
            Else
                Me.Width = 320
                _Expanded = False
            End If
        Else
            If infoButtonPressed Then
                Me.Width = 730
                _Expanded = True
            Else
                Me.Width = 235
                _Expanded = False
            End If
            ShowHideButtons(_Expanded)
        End If

        ' Three layout cases: narrower than the toolbar left-to-right, narrower than the toolbar
        ' right-to-left, or at least as wide right-to-left; a wide left-to-right bar keeps its
        ' designer layout. With Width 235 and a wider toolbar, the first case pins the toolbar to
        ' Left 0, trims the form to 233 and starts lblPolling 2 pixels before lblResponses ends.
        If Me.Width < Me.ToolBar1.Width And Not ControlModule.m_bRightToLeft Then
            Me.ToolBar1.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.ToolBar1.Left = 0
            Me.Width = Me.Width - 2
            Me.lblResponses.Left = 24
            Me.lblPolling.Left = Me.lblResponses.Left + Me.lblResponses.Width - 2
        ElseIf Me.Width < Me.ToolBar1.Width And ControlModule.m_bRightToLeft Then 'and right to left
            Me.ToolBar1.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.ToolBar1.Left = Me.Width - 26
            Me.lblPolling.Left = -1
            Me.lblResponses.Left = Me.lblPolling.Width - 2
        ElseIf ControlModule.m_bRightToLeft Then 'width >= toolbar1.width and right to left
            Me.Left = 0
            Me.ToolBar1.Left = Me.Width - Me.ToolBar1.Width + 2
            Dim oBtn As ToolBarButton
            ' In the wide right-to-left layout btnInfo is moved from first to last place and given
            ' image 22; the name check keeps a later call from moving whatever button is first by
            ' then.
            If Me.ToolBar1.Buttons(0).Name = "btnInfo" Then
                oBtn = Me.ToolBar1.Buttons(0)
                oBtn.ImageIndex = 22
                Me.ToolBar1.Buttons.RemoveAt(0)
                Me.ToolBar1.Buttons.Add(oBtn)
            End If
            Me.lblPolling.Left = -1
            Me.lblUserFeedback.Left = Me.lblPolling.Width - 2
            Me.lblResponses.Left = Me.lblUserFeedback.Left + Me.lblUserFeedback.Width - 1
        End If

        ' A bar not in moveable mode is snapped back to the right edge of the working area (left
        ' edge for right-to-left) now that its width has changed.
        If Not ToolBar1.Buttons.Item(btnMoveable.Name).Pushed Then
            Dim oScreen As Screen = ControlModule.GetScreen
            If Not ControlModule.m_bRightToLeft Then
                ControlModule.m_oShowbar.Left = oScreen.WorkingArea.Left + oScreen.WorkingArea.Width - ControlModule.m_oShowbar.Width
            Else
                ControlModule.m_oShowbar.Left = oScreen.WorkingArea.Left
            End If
        End If

        ' The display bar always ends up 1 pixel to the left of ControlModule.m_oShowbar.
        ControlModule.m_oDisplayBar.Left = ControlModule.m_oShowbar.Left - (ControlModule.m_oDisplayBar.Width + 1)

        ' Right-to-left bars are also forced to the top-left corner whatever the moveable state.
        If ControlModule.m_bRightToLeft Then
            Dim oScreen2 As Screen = ControlModule.GetScreen
            Me.Left = oScreen2.WorkingArea.Left

            Me.Top = oScreen2.WorkingArea.Top
        End If
        ' Saved so the next frmShowBar starts in this layout through the _Expanded field
        ' initializer.
        ControlModule.m_oSettings.PresentationSettings.ExpandShowbar = _Expanded
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Sets every toolbar button's visibility, then overrides two: btnInfo always stays visible so
    ''' the layout can be switched back, and btnGoTo always stays hidden. The labels move to fixed
    ''' positions for each layout, and btnInfo's image swaps between 21 and 22, with right-to-left
    ''' using the opposite image.
    ''' </summary>
    Private Sub ShowHideButtons(ByVal ShowButtons As Boolean)

        For Each oBut As ToolBarButton In ToolBar1.Buttons
            oBut.Visible = ShowButtons
        Next

        btnInfo.Visible = True
        btnGoTo.Visible = False
        lblUserFeedback.Visible = ShowButtons

        If ShowButtons = False Then 'trying to contract
            If Not ControlModule.m_bRightToLeft Then
                ' Left-to-right positions are form-relative: 22 and 95 collapsed, 412 and 603
                ' expanded, all at y -1.
                lblResponses.Location = New System.Drawing.Point(22, -1)
                lblPolling.Location = New System.Drawing.Point(95, -1)
            Else
                ' Right-to-left positions add the form's screen Left, so they depend on where the
                ' bar currently is; ChangeShowbar reassigns several label positions right after
                ' this call.
                lblResponses.Left = Me.Left + 22
                lblPolling.Left = Me.Left + 95
            End If
            If Not ControlModule.m_bRightToLeft Then
                btnInfo.ImageIndex = 22
            Else
                btnInfo.ImageIndex = 21
            End If
        Else 'trying to expand
            If Not ControlModule.m_bRightToLeft Then
                lblResponses.Location = New System.Drawing.Point(412, -1)
                lblPolling.Location = New System.Drawing.Point(603, -1)
            Else 'RTL
                lblResponses.Left = Me.Left + 412
                lblPolling.Left = Me.Left + 603
            End If
            If Not ControlModule.m_bRightToLeft Then
                btnInfo.ImageIndex = 21
            Else
                btnInfo.ImageIndex = 22
            End If
        End If

    End Sub
    ''' <summary>
    ''' Generic answer slides: the second argument is the answer count, 2 here and rising to 10 in
    ''' MenuItem17.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    ''' <summary>
    ''' Likert slides with 4, 5 or 7 points come from MenuItem5, 6 and 7 respectively.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 4, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 5, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 7, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' YesAbstainNo, TrueFalse, YesNo and the remaining fixed types all pass 2 as the second
        ' argument.
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.YesAbstainNo, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.TrueFalse, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.YesNo, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.vPadLogIn, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    ''' <summary>
    ''' Any drop-down opening raises m_bInMenu so the timer does not pull focus to the slide show
    ''' while the menu is in use.
    ''' </summary>
    Private Sub ToolBar1_ButtonDropDown(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonDropDown
        m_bInMenu = True
    End Sub

    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.RespCardChannel, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    ''' <summary>
    ''' Applies deferred UI changes every 100 ms while visible: rebuilds both count labels when
    ''' m_bUpdate is set, refreshes lblPolling when m_bUpdatePolling is set, and reactivates the
    ''' slide show after the pointer has left the bar. Each flag is cleared after its work, so
    ''' nothing repeats until a setter or MouseLeave raises it again.
    ''' </summary>
    Private Sub m_oUpdateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_oUpdateTimer.Tick
        If m_bUpdate Then
            ' Same line-break rule as frmShowBar_Load, using the 11-character limit for both
            ' labels.
            If ControlModule.m_eLangSelection = ControlModule.LangSelection.English Then
                lblUserFeedback.Text = m_sFeedbackString + vbCrLf + _UserFeedback.ToString()
                lblResponses.Text = m_sRespString + vbCrLf + _Responses.ToString
            Else
                lblUserFeedback.Text = m_sFeedbackString + IIf(m_sFeedbackString.Length > 11, " ", vbCrLf).ToString + _UserFeedback.ToString
                lblResponses.Text = m_sRespString + IIf(m_sRespString.Length > 11, " ", vbCrLf).ToString + _Responses.ToString
            End If

            m_bUpdate = False
        End If
        If m_bUpdatePolling Then
            ChangePollingDisplay()
            m_bUpdatePolling = False
        End If
        If m_bFocus Then
            Try
                ' Activation is skipped while a toolbar menu is open; m_bFocus is cleared either
                ' way, so a skipped reactivation is not retried.
                If ControlModule.PPApp.SlideShowWindows.Count > 0 And Not m_bInMenu Then
                    ControlModule.PPApp.SlideShowWindows(1).Activate()
                End If
            Catch ex As Exception

            End Try
            m_bFocus = False
        End If

    End Sub

    ''' <summary>
    ''' Keeps the display bar attached whenever the bar moves: same border style, 10 pixels to its
    ''' left and level with its top.
    ''' </summary>
    Private Sub frmShowBar_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ControlModule.m_oDisplayBar.FormBorderStyle = Me.FormBorderStyle
        ControlModule.m_oDisplayBar.Left = Me.Left - (ControlModule.m_oDisplayBar.Width + 10)
        ControlModule.m_oDisplayBar.Top = Me.Top
    End Sub

    Private Sub frmShowBar_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        'Only update while showbar is visible...this causes focus issues
        m_oUpdateTimer.Enabled = Me.Visible
    End Sub

    ''' <summary>
    ''' TeamBoard and PartBoard each have two menu entries; MenuItem22 and 23 pass False as the
    ''' ninth argument, while MenuItem24 and 25 pass True, matching their menu texts that add the
    ''' AccumulatePoints string.
    ''' </summary>
    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamBoard, 2, True, "", "", 0, Nothing, False, False, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.PartBoard, 2, True, "", "", 0, Nothing, False, False, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamBoard, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.PartBoard, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    ''' <summary>
    ''' Picks the menu text and button image from m_oResponseDevices.m_oWebPadHost: image 12 with
    ''' the enable text when no host exists or it is not connected, image 13 with the disable text
    ''' when connected. OrElse keeps IsConnected from being read on a null host.
    ''' </summary>
    Private Sub CheckWebvPadStatus()
        If ControlModule.m_oResponseDevices.m_oWebPadHost Is Nothing OrElse ControlModule.m_oResponseDevices.m_oWebPadHost.IsConnected = False Then
            mnuResponseWareWeb.Text = CType(ControlModule.DISPLAYTEXT.Item("Showbar-RWWebEnable"), String)
            btnResponseWareWeb.ImageIndex = 12
        Else
            mnuResponseWareWeb.Text = CType(ControlModule.DISPLAYTEXT.Item("Showbar-RWWebDisable"), String)
            btnResponseWareWeb.ImageIndex = 13
        End If
    End Sub

    ''' <summary>
    ''' Created on first use and kept for later clicks, so the same dialog object is shown each
    ''' time.
    ''' </summary>
    Private m_ofrmRWPoll As frmRWPoll

    ''' <summary>
    ''' Also reached from the toolbar button through ToolBar1_ButtonClick. After the modal dialog
    ''' closes, the status check runs so the menu text and image reflect any connection change;
    ''' m_bDialogUp is cleared in Finally.
    ''' </summary>
    Private Sub mnuResponseWareWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResponseWareWeb.Click
        Try
            ControlModule.m_bDialogUp = True
            If m_ofrmRWPoll Is Nothing Then m_ofrmRWPoll = New frmRWPoll
            m_ofrmRWPoll.ShowDialog()
            CheckWebvPadStatus()
        Catch ex As Exception

        Finally
            ControlModule.m_bDialogUp = False
        End Try
    End Sub
    Public m_ofrmLoginInfo As frmLoginInfo   'used for VPad log in info current frmLoginInfo
    ''' <summary>
    ''' Created once by ShowAnonymous and only shown again later; the login info methods refresh it
    ''' through ControlModule.m_oShowbar after showing or hiding the login box.
    ''' </summary>
    Public m_ofrmAnonymous As frmAnonymous 'used for vpad anonymous info
    ''' <summary>
    ''' Builds the login message and shows or hides frmLoginInfo. The message has a session line
    ''' when m_oWebPadHost is connected, then a channels line with one entry per device in
    ''' m_oGarmeNex. On first use the box is created at the bottom centre but shown only if the
    ''' message has visible text; later calls update the message and flip visibility, with the menu
    ''' text following.
    ''' </summary>
    Public Sub ShowLoginInfo()

        'Show login information
        Dim sMessage As String = ""
        Dim i As Short
        ' For example a connected host with session ABC gives the session-name text, a colon, a
        ' space and ABC, then a line break before the channels.
        If Not ControlModule.m_oResponseDevices.m_oWebPadHost Is Nothing AndAlso ControlModule.m_oResponseDevices.m_oWebPadHost.IsConnected Then
            sMessage = CType(ControlModule.DISPLAYTEXT.Item("Settings-SessionName"), String) + ": " + ControlModule.m_oResponseDevices.m_oWebPadHost.SessionID
        End If
        If sMessage <> "" Then
            sMessage = sMessage + vbCrLf
        End If
        ' Two devices, an RF one whose RecvChannel is 41 and one of another type, give the
        ' channels label, two spaces, 41, a space and the NA text, because each entry adds its own
        ' leading space after the label's trailing one.
        If ControlModule.m_oResponseDevices.m_oGarmeNex.Count > 0 Then
            sMessage = sMessage + CStr(ControlModule.DISPLAYTEXT.Item("Settings-Channels-Colon")) + " "
            For i = 0 To ControlModule.m_oResponseDevices.m_oGarmeNex.Count - 1
                ' Device i in m_oGarmeNex and channel i in m_oRDSettings must refer to the same
                ' receiver. Strings.Right keeps the last two characters, or the whole string if it
                ' is shorter.
                If ControlModule.m_oResponseDevices.m_oGarmeNex.Type(i) = "RF" Then
                    sMessage = sMessage + " " + Strings.Right(ControlModule.m_oResponseDevices.m_oRDSettings.RecvChannel(i), 2)
                Else
                    sMessage = sMessage + " " + CType(ControlModule.DISPLAYTEXT.Item("NA"), String)
                End If

            Next
        End If
        If m_ofrmLoginInfo Is Nothing Then
            m_ofrmLoginInfo = New frmLoginInfo(sMessage)
            m_ofrmLoginInfo.SetPosition(frmLoginInfo.eTopOrBottom.Bottom, frmLoginInfo.eLeftOrRight.Center)

            ' A blank message leaves the new box created but hidden and the menu text unchanged.
            If Trim(sMessage) <> "" Then
                m_ofrmLoginInfo.Show()
                mnuShowLoginInfo.Text = CType(ControlModule.DISPLAYTEXT.Item("Showbar-HideLoginInfo"), String)
                m_ofrmLoginInfo.Refresh()
                If Not (ControlModule.m_oShowbar.m_ofrmAnonymous Is Nothing) Then
                    ControlModule.m_oShowbar.m_ofrmAnonymous.Refresh()
                End If
            End If

        Else
            ' On later calls the message is replaced even when the box is about to be hidden.
            m_ofrmLoginInfo.Message = sMessage
            If m_ofrmLoginInfo.Visible = False Then
                m_ofrmLoginInfo.Show()
                mnuShowLoginInfo.Text = CType(ControlModule.DISPLAYTEXT.Item("Showbar-HideLoginInfo"), String)
                m_ofrmLoginInfo.Refresh()
                If Not (ControlModule.m_oShowbar.m_ofrmAnonymous Is Nothing) Then
                    ControlModule.m_oShowbar.m_ofrmAnonymous.Refresh()
                End If
            Else
                m_ofrmLoginInfo.Hide()

                mnuShowLoginInfo.Text = CType(ControlModule.DISPLAYTEXT.Item("Showbar-ShowLoginInfo"), String)

                m_ofrmLoginInfo.Refresh()
                If Not (ControlModule.m_oShowbar.m_ofrmAnonymous Is Nothing) Then
                    ControlModule.m_oShowbar.m_ofrmAnonymous.Refresh()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the anonymous notice, creating it on the first call with the TBar-Anon2 text at the
    ''' bottom centre. Nothing here hides it; later calls only show it again if something else hid
    ''' it.
    ''' </summary>
    Public Sub ShowAnonymous()
        Dim sMessage As String = CType(ControlModule.DISPLAYTEXT.Item("TBar-Anon2"), String)

        If m_ofrmAnonymous Is Nothing Then
            m_ofrmAnonymous = New frmAnonymous(sMessage)
            m_ofrmAnonymous.SetPosition(frmAnonymous.eTopOrBottom.Bottom, frmAnonymous.eLeftOrRight.Center)
            m_ofrmAnonymous.Show()
        End If
        If m_ofrmAnonymous.Visible = False Then
            m_ofrmAnonymous.Show()
        End If
    End Sub

    ''' <summary>
    ''' Menu-driven counterpart of ShowLoginInfo with the same message building. It differs in two
    ''' ways: a blank message returns before any form is created or changed, and first creation does
    ''' not refresh the anonymous notice.
    ''' </summary>
    Public Sub ToggleLoginInfo()
        'Show login information
        Dim sMessage As String = ""
        Dim i As Short
        If Not ControlModule.m_oResponseDevices.m_oWebPadHost Is Nothing AndAlso ControlModule.m_oResponseDevices.m_oWebPadHost.IsConnected Then
            sMessage = CType(ControlModule.DISPLAYTEXT.Item("Settings-SessionName"), String) + ": " + ControlModule.m_oResponseDevices.m_oWebPadHost.SessionID
        End If
        If sMessage <> "" Then
            sMessage = sMessage + vbCrLf
        End If
        If ControlModule.m_oResponseDevices.m_oGarmeNex.Count > 0 Then
            sMessage = sMessage + CStr(ControlModule.DISPLAYTEXT.Item("Settings-Channels-Colon")) + " "
            For i = 0 To ControlModule.m_oResponseDevices.m_oGarmeNex.Count - 1
                If ControlModule.m_oResponseDevices.m_oGarmeNex.Type(i) = "RF" Then
                    sMessage = sMessage + " " + Strings.Right(ControlModule.m_oResponseDevices.m_oRDSettings.RecvChannel(i), 2)
                Else
                    sMessage = sMessage + " " + CType(ControlModule.DISPLAYTEXT.Item("NA"), String)
                End If
            Next
        End If

        ' With no connected host and no devices the message is empty, so the menu click does
        ' nothing.
        If Trim(sMessage) = "" Then
            Exit Sub
        End If
        If m_ofrmLoginInfo Is Nothing Then
            m_ofrmLoginInfo = New frmLoginInfo(sMessage)
            m_ofrmLoginInfo.SetPosition(frmLoginInfo.eTopOrBottom.Bottom, frmLoginInfo.eLeftOrRight.Center)
            m_ofrmLoginInfo.Show()
            mnuShowLoginInfo.Text = CType(ControlModule.DISPLAYTEXT.Item("Showbar-HideLoginInfo"), String)
            m_ofrmLoginInfo.Refresh()
        Else
            m_ofrmLoginInfo.Message = sMessage
            If m_ofrmLoginInfo.Visible = False Then
                m_ofrmLoginInfo.Show()
                mnuShowLoginInfo.Text = CType(ControlModule.DISPLAYTEXT.Item("Showbar-HideLoginInfo"), String)
                m_ofrmLoginInfo.Refresh()
                If Not (ControlModule.m_oShowbar.m_ofrmAnonymous Is Nothing) Then
                    ControlModule.m_oShowbar.m_ofrmAnonymous.Refresh()
                End If
            Else
                m_ofrmLoginInfo.Hide()
                mnuShowLoginInfo.Text = CType(ControlModule.DISPLAYTEXT.Item("Showbar-ShowLoginInfo"), String)
                m_ofrmLoginInfo.Refresh()
                If Not (ControlModule.m_oShowbar.m_ofrmAnonymous Is Nothing) Then
                    ControlModule.m_oShowbar.m_ofrmAnonymous.Refresh()
                End If
            End If
        End If

    End Sub

    Private Sub mnuShowLoginInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowLoginInfo.Click
        ToggleLoginInfo()
    End Sub

    ''' <summary>
    ''' Each chart menu entry passes a description string that AddChart matches exactly; any other
    ''' string falls to AddChart's Case Else.
    ''' </summary>
    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        AddChart("3D Column Chart")
    End Sub

    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        AddChart("2D Column Chart")
    End Sub

    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click
        AddChart("3D Pie Chart")
    End Sub

    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click
        AddChart("2D Pie Chart")
    End Sub

    Private Sub MenuItem32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem32.Click
        AddChart("3D Doughnut Chart")
    End Sub

    Private Sub MenuItem33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem33.Click
        AddChart("2D Doughnut Chart")
    End Sub

    Private Sub MenuItem34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem34.Click
        AddChart("2D Bar Chart")
    End Sub

    Private Sub MenuItem35_Click(sender As System.Object, e As System.EventArgs) Handles MenuItem35.Click
        InsertAnonymous()
    End Sub

    ''' <summary>
    ''' Same flow as ShowCustomQuestion, but the anonymous box starts checked; the user can still
    ''' clear it, in which case a normal custom slide is inserted.
    ''' </summary>
    Public Sub InsertAnonymous()
        ControlModule.m_bDialogUp = True
        Try
            Dim ofrmCustomQuestion As frmCustomQuestion
            Try
                ofrmCustomQuestion = New frmCustomQuestion(False)
                ofrmCustomQuestion.chkAnonymous.Checked = True
                ofrmCustomQuestion.ShowDialog()
                If ofrmCustomQuestion.Title <> "" And ofrmCustomQuestion.Body <> "" Then
                    If (ofrmCustomQuestion.chkAnonymous.Checked) Then
                        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Custom, -1, True, ofrmCustomQuestion.Title, ofrmCustomQuestion.Body, 0, Nothing, False, True, Nothing, 0, True, False, Nothing)
                    Else
                        ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Custom, -1, True, ofrmCustomQuestion.Title, ofrmCustomQuestion.Body, 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    End If
                End If
                ofrmCustomQuestion = Nothing
            Catch ex As Exception

            End Try
        Finally
            ControlModule.m_bDialogUp = False
        End Try
    End Sub

    ''' <summary>
    ''' Reuses frmCustomQuestion in its True mode for a PriorityRanking slide: the anonymous box is
    ''' hidden and the response-count combo shown. m_bDialogUp covers the dialog and is cleared in
    ''' Finally.
    ''' </summary>
    Public Sub InsertPriorityRanking()
        ControlModule.m_bDialogUp = True
        Try
            Dim ofrmCustomQuestion As frmCustomQuestion
            Try
                ofrmCustomQuestion = New frmCustomQuestion(True)
                ofrmCustomQuestion.chkAnonymous.Visible = False
                ofrmCustomQuestion.lblResps.Visible = True
                ofrmCustomQuestion.cboResps.Visible = True
                ofrmCustomQuestion.ShowDialog()
                If ofrmCustomQuestion.Title <> "" And ofrmCustomQuestion.Body <> "" Then
                    ' The answer count is the numeric value Val reads from the selected combo
                    ' item, so an item of 5 gives 5.
                    ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.PriorityRanking, CInt(Val(ofrmCustomQuestion.cboResps.SelectedItem)), True, ofrmCustomQuestion.Title, ofrmCustomQuestion.Body, 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                End If
                ofrmCustomQuestion = Nothing
            Catch ex As Exception

            End Try
        Finally
            ControlModule.m_bDialogUp = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens a modal frmFusionCharts window for the current slide's results. Nothing happens when
    ''' the live device count is 0. The description picks a .swf file under the configured chart
    ''' path and a TPChartType; slide tags then supply the count and data strings. After the window
    ''' closes, a forward result advances the show, otherwise focus returns to it.
    ''' </summary>
    Private Sub AddChart(ByVal sDescriptionText As String)

        Dim iResponseCount As Long = ControlModule.m_oResponseDevices.ResponseCount
        If iResponseCount = 0 Then
            Exit Sub
        End If
        Dim sChartPath As String
        Dim sSlideString As String
        Dim sValueFormat As String
        Dim iChartType As Integer
        Dim lResponseCount As Long = iResponseCount

        ' For example 2D Pie Chart gives the configured chart folder plus \Pie2D.swf and TwoDPie.
        Select Case sDescriptionText
            Case "3D Column Chart"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Column3D.swf"
                iChartType = Charts.TPChartType.ThreeDColumn
            Case "2D Column Chart"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Column2D.swf"
                iChartType = Charts.TPChartType.TwoDColumn
            Case "3D Pie Chart"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Pie3D.swf"
                iChartType = Charts.TPChartType.ThreeDPie
            Case "2D Pie Chart"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Pie2D.swf"
                iChartType = Charts.TPChartType.TwoDPie
            Case "3D Doughnut Chart"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Doughnut3D.swf"
                iChartType = Charts.TPChartType.ThreeDDoughnut
            Case "2D Doughnut Chart"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Doughnut2D.swf"
                iChartType = Charts.TPChartType.TwoDDoughnut
            Case "2D Bar Chart"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Bar2D.swf"
                iChartType = Charts.TPChartType.TwoDBar
            ' Case Else keeps the 3D column file and leaves iChartType at 0.
            Case Else
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Column3D.swf"
        End Select

        Try


            ' A ResponseCount tag, when present, replaces the device count for the chart, but only
            ' after the zero check above has already passed on the live count.
            If ControlModule.m_oCurrentShowSlide.Tags("ResponseCount") <> "" Then
                lResponseCount = CLng(Val(ControlModule.m_oCurrentShowSlide.Tags("ResponseCount")))
            End If

            ' Format and data come from ValueFormat: 0 uses ChartStringStd, any other stored
            ' format ChartStringStdPer. Without the tag the setting's format is used but always
            ' with the percent strings.
            If ControlModule.m_oCurrentShowSlide.Tags("ValueFormat") <> "" Then
                sValueFormat = ControlModule.m_oCurrentShowSlide.Tags("ValueFormat")
                If sValueFormat = "0" Then
                    sSlideString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStd")
                Else
                    sSlideString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStdPer")
                End If
            Else
                sValueFormat = ControlModule.m_oSettings.PresentationSettings.ChartValueFormat
                sSlideString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStdPer")
            End If
            Dim bSuccess As Boolean
            ' m_bFusionChartsDisplayed is True only while the chart window is open; it is cleared
            ' after Close and also in the Catch block.
            ControlModule.m_bFusionChartsDisplayed = True
            Dim ofrmFusionCharts As New frmFusionCharts(False, iChartType)
            ControlModule.m_oCharts.PopulateFusionChartNETForm(ofrmFusionCharts.oFusionChart, sSlideString, sValueFormat, lResponseCount, ControlModule.m_oCurrentShowSlide, sChartPath, False, iChartType)
            ofrmFusionCharts.ShowDialog()
            ' The result is read after ShowDialog returns and before Close.
            bSuccess = ofrmFusionCharts.m_bNavigateForward

            ofrmFusionCharts.Close()
            ofrmFusionCharts = Nothing
            ControlModule.m_bFusionChartsDisplayed = False

            ' A forward result calls View.Next on the first slide show window; otherwise that
            ' window is activated again.
            If bSuccess Then
                ControlModule.PPApp.SlideShowWindows.Item(1).View.Next()
            Else
                ControlModule.PPApp.SlideShowWindows.Item(1).Activate()
            End If

        Catch ex As Exception
            ControlModule.m_bFusionChartsDisplayed = False
        End Try
    End Sub

    Private Sub mnuPRank_Click(sender As System.Object, e As System.EventArgs) Handles mnuPRank.Click
        InsertPriorityRanking()
    End Sub
End Class
End Namespace
