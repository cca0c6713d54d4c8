' Manages the settings form: its constructor localizes the controls, sizes fonts for some
' languages and tells the answer task pane that settings are open, and the Load handler selects
' the tree node for the current slide. CustomChartColors writes a chart color index string either
' to one slide or to the presentation settings. When ApplyAll is set, it also writes that string
' to every eligible question slide and recolors their embedded Graph charts. PositionCustomHeader
' pads a list view group header with spaces so that a second piece of text starts near the middle
' of the list.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Data.OleDb
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports TurningPoint.Charts
Imports Microsoft.Office.Interop
Imports TurningPoint.QuestionAnswerData
Imports System.Runtime.InteropServices

Namespace TurningPoint
Partial Public Class frmSettings
	Inherits System.Windows.Forms.Form
	Private m_bHasPres As Boolean = True
	Private m_bHasSlides As Boolean = False
	Private m_bActivated As Boolean = False
	Private m_bLangChanged As Boolean = False
	Private m_bInUse As Boolean = False
	''' <summary>
	''' Twelve comma-separated values kept as one string.
	''' </summary>
	Private m_sDefaults As String = "10,3,11,14,13,1,46,9,5,16,10,3"
    Private m_RefreshList As Boolean = False
	''' <summary>
	''' The current and new language fields start from the same lookup, so they hold the same value
	''' until one of them is assigned.
	''' </summary>
	Private m_sCurLang As String = DISPLAYTEXT("CurLanguage")
	Private m_sNewLanguage As String = DISPLAYTEXT("CurLanguage")
	Private sUserInfo As String = ""
	Private m_bInCombo As Boolean = False
	Private m_bApply As Boolean = False
	Private sOriginalSetting As String = ""
	Private m_bRefreshDisplay As Boolean = False
    Private m_bAlreadyPrompted As Boolean = False
    ''' <summary>
    ''' SortedList keeps its keys ordered, and adding a key that is already present throws, so each
    ''' key can map to only one ListViewItem.
    ''' </summary>
    Private oDeviceLookup As New SortedList(Of String, ListViewItem)


	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

        'Fix RTL problem
        Call Language.RTLAlignForm(Me)
        SetFormText()

        FormatSettingsControlsForLanguages()
        CountdownSoundDlg.Title = "TurningPoint - " & DISPLAYTEXT("CountdownSound")

        GetLanguages()

        ' The timer is created stopped with a 100 ms interval, so something else has to start it
        ' before it ever fires.
        tmrNewPollItem = New System.Windows.Forms.Timer
        tmrNewPollItem.Interval = 100                 'Set to fire after 1/10th of a second
        tmrNewPollItem.Stop()

        ' Val reads the leading number of the version string, for example "12.0" gives 12, so the
        ' task pane is notified only for PowerPoint versions above 11.
        If Val(PPApp.Version) > 11 Then
            If Not m_oAnsTaskPane Is Nothing Then
                If Not m_oCurrentSlide Is Nothing Then
                    ' The pane gets the current slide's GUID tag, or an empty string when no slide
                    ' is current.
                    m_oAnsTaskPane.SettingsOpened(True, m_oCurrentSlide.Tags.Item("SlideGUID"))
                Else
                    m_oAnsTaskPane.SettingsOpened(True, "")
                End If
            End If
        End If
    End Sub

    Public Sub FormatSettingsControlsForLanguages()
        Select Case m_eLangSelection
            ' Only these five languages get the smaller 7-point Tahoma font; every other language
            ' keeps the font set by the designer.
            Case LangSelection.French, LangSelection.Spanish, LangSelection.Portuguese, LangSelection.German, LangSelection.Dutch
                btnRestoreDefaults.Font = New System.Drawing.Font("Tahoma", 7.0!)
                btnDefaults.Font = New System.Drawing.Font("Tahoma", 7.0!)
                btnApplyAll.Font = New System.Drawing.Font("Tahoma", 7.0!)
                optCommon.Font = New System.Drawing.Font("Tahoma", 7.0!)
                optAdvanced.Font = New System.Drawing.Font("Tahoma", 7.0!)
                btnTest.Font = New System.Drawing.Font("Tahoma", 7.0!)
                btnDone.Font = New System.Drawing.Font("Tahoma", 7.0!)
        End Select
    End Sub
    Private Sub SetFormText()
        btnDone.Text = DISPLAYTEXT("Done")
        btnRestoreDefaults.Text = DISPLAYTEXT("Settings-TTipRestoreDefaults")
        Me.Text = "TurningPoint - " & DISPLAYTEXT("Settings")
        TabSettings.Text = DISPLAYTEXT("Settings")
        TabPolling.Text = DISPLAYTEXT("Setup-RunPollTest")
        optCommon.Text = DISPLAYTEXT("Settings-CommonSettings")
        optAdvanced.Text = DISPLAYTEXT("Settings-AllSettings")
        chkMag.Text = DISPLAYTEXT("Setup-Magnify")
        btnTest.Text = DISPLAYTEXT("Setup-StartTest")
        btnApplyAll.Text = DISPLAYTEXT("Settings-ApplyAll")
        lblUserInfo.Text = DISPLAYTEXT("Settings-UserInformation")
        btnDefaults.Text = DISPLAYTEXT("Settings-Defaults")
        ' The " (0)" suffix starts the device ID column header with a count of zero.
        ColumnHeader13.Text = DISPLAYTEXT("FieldDevID") & " (0)"
        ColumnHeader4.Text = DISPLAYTEXT("Settings-Channel")
        ColumnHeader5.Text = DISPLAYTEXT("Settings-Response")
        ToolTip1.SetToolTip(btnRestoreDefaults, DISPLAYTEXT("Settings-TTipRestoreDefaults"))
        ToolTip1.SetToolTip(btnDefaults, DISPLAYTEXT("Settings-DefaultChartColors"))
        ToolTip1.SetToolTip(btnApplyAll, DISPLAYTEXT("Settings-ApplyAllApplicable"))
    End Sub

    Private Sub frmSettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The device list is flagged for an update on every Load, even when the guarded setup
        ' below is skipped.
        m_oResponseDevices.m_bDevicesNeedUpdated = True
        ' The m_bActivated flag limits the tree filling and node selection to the first Load of
        ' this form instance.
        If Not m_bActivated Then
            tmrRefreshDeviceList.Enabled = True
            FillTreeView()
            optAdvanced.Checked = m_oSettings.PresentationSettings.AdvancedSettingsView
            SettingCombo1.Visible = False

            m_bActivated = True

            ' When m_bRISettings is set, the first root node is selected and the flag is cleared,
            ' so the request only applies once.
            If m_bRISettings Then
                TVSelection.SelectedNode = TVSelection.Nodes(0)
                m_bRISettings = False
            Else
                If Not m_oCurrentSlide Is Nothing Then
                    If m_oCurrentSlide.Tags.Item("SlideGUID") <> "" Then
                        Dim n As Integer
                        Dim j As Integer

                        Dim lActiveIndex = m_oCurrentSlide.SlideIndex
                        Dim strCurrentSlideName As String = ""
                        Dim FoundID As Boolean = False
                        If lActiveIndex > -1 Then
                            TVSelection.BeginUpdate()

                            ' The title shape depends on the slide type, and the node text is the
                            ' slide index, two spaces, then the title. For example, slide 3 with
                            ' the question "Favorite color" gives "3  Favorite color". Any other
                            ' slide type leaves the name empty and skips the search.
                            Select Case m_oCurrentSlide.Tags.Item("SlideType")
                                Case "Q", "E", "F", "M", "W"
                                    strCurrentSlideName = m_oCurrentSlide.SlideIndex & "  " & m_oCurrentSlide.Shapes("TPQuestion").TextFrame.TextRange.Text
                                Case "P", "T", "S"
                                    strCurrentSlideName = m_oCurrentSlide.SlideIndex & "  " & m_oCurrentSlide.Shapes("TPBoardTitle").TextFrame.TextRange.Text
                                Case "TR"
                                    strCurrentSlideName = m_oCurrentSlide.SlideIndex & "  " & m_oCurrentSlide.Shapes("TPRacingTitle").TextFrame.TextRange.Text
                            End Select

                            If strCurrentSlideName <> "" Then
                                ' Only root nodes are searched, and the first node whose text
                                ' matches exactly wins.
                                For j = 0 To TVSelection.Nodes.Count - 1
                                    If TVSelection.Nodes(j).Text = strCurrentSlideName Then
                                        n = TVSelection.Nodes(j).Index
                                        FoundID = True
                                        Exit For
                                    End If
                                Next
                            End If

                            TVSelection.EndUpdate()
                            ' Selection is made after EndUpdate so that the tree is drawn again
                            ' before the selection changes.
                            If FoundID Then TVSelection.SelectedNode = TVSelection.Nodes(n)
                        End If
                    End If
                End If
            End If

            If TVSelection.SelectedNode Is Nothing Then
                ' If no node has been chosen, the second root node is used, so the tree needs at
                ' least two root nodes here.
                TVSelection.SelectedNode = TVSelection.Nodes(1)
            End If
        End If
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    Private Sub cboSlides_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub AddUserInfo(ByVal DeviceID As String, ByVal Info As String)
        ' Each call overwrites the previous value, so only the latest entry is kept. For example,
        ' DeviceID "D1" with Info "Row 4" stores "D1: Row 4".
        sUserInfo = DeviceID & ": " & Info
    End Sub

    Private Sub SlideChanged()

    End Sub
    Private Sub cboAnswers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub frmSettings_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    Private Sub CustomChartColors(ByVal ColorIndices As String, Optional ByVal SettingType As SettingTypes = SettingTypes.PresentationSettings, Optional ByVal ApplyAll As Boolean = False, Optional ByVal SlideIndex As Integer = -1)
        Dim oChart As Microsoft.Office.Interop.Graph.Chart
        Dim oSlide As PowerPoint.Slide

        Dim sOrignalIndex As String = ""
        Dim bIsNativeChart As Boolean = False
        ' SetCulture reports whether it changed the culture, and RestoreCulture at the end runs
        ' only in that case.
        Dim bCultureInfoSet As Boolean = SetCulture()

        ' An empty index string changes nothing; the method then only restores the culture and
        ' releases the chart reference.
        If ColorIndices <> "" Then
            ' In the slide-settings branch, SlideIndex must name an existing slide, because the
            ' default of -1 is not a valid index into Slides.
            If SettingType = SettingTypes.SlideSettings Then

                Dim ChartType As String = PPApp.ActivePresentation.Slides(SlideIndex).Shapes("TPChart").Tags("ChartType")

                ' Chart types "50" through "56" count as native charts. They keep the new tag but
                ' skip the OLE Graph recoloring below.
                If ChartType = "50" Then
                    bIsNativeChart = True
                ElseIf ChartType = "51" Then
                    bIsNativeChart = True
                ElseIf ChartType = "52" Then
                    bIsNativeChart = True
                ElseIf ChartType = "53" Then
                    bIsNativeChart = True
                ElseIf ChartType = "54" Then
                    bIsNativeChart = True
                ElseIf ChartType = "55" Then
                    bIsNativeChart = True
                ElseIf ChartType = "56" Then
                    bIsNativeChart = True
                End If

                PPApp.ActivePresentation.Slides(SlideIndex).Tags.Add("ChartColorIndices", ColorIndices)
                If bIsNativeChart = False Then
                    oChart = PPApp.ActivePresentation.Slides(SlideIndex).Shapes("TPChart").OLEFormat.Object
                    Dim sChartColors As String = PPApp.ActivePresentation.Slides(SlideIndex).Tags.Item("ChartColors")
                    ' A slide without its own ChartColors tag falls back to the presentation
                    ' setting.
                    If sChartColors = "" Then
                        sChartColors = m_oSettings.PresentationSettings.ChartColors
                    End If
                    If sChartColors <> "" Then
                        ' A ChartColors value of 1 recolors the chart by its chart type, and 2
                        ' recolors its points from the slide's Values tag. Val returns 0 for text
                        ' that does not start with a number, so any other value leaves the chart
                        ' as it is.
                        If Val(sChartColors) = 1 Then
                            m_oCharts.SetChartColors(oChart, Val(PPApp.ActivePresentation.Slides(SlideIndex).Shapes("TPChart").Tags("ChartType")), ColorIndices)
                        ElseIf Val(sChartColors) = 2 Then
                            Dim sChartValues As String = PPApp.ActivePresentation.Slides(SlideIndex).Tags.Item("Values")
                            Dim sOldChartType As String = PPApp.ActivePresentation.Slides(SlideIndex).Shapes("TPChart").Tags("ChartType")

                            m_oCharts.SetCorrectPoints(oChart, sChartValues, CInt(sOldChartType), ColorIndices)
                        End If
                    End If
                End If
            Else
                m_oSettings.ChartColorIndices = ColorIndices

                Try
                    ' A failure to save the setting to the presentation XML is ignored, so the
                    ' in-memory value and the apply-all pass still go ahead.
                    m_oSettings.PresentationSettings.UpdatePresSettingXML("chartcolorindices", m_oSettings.ChartColorIndices)
                Catch ex As Exception

                End Try

                If ApplyAll Then
                    For Each oSlide In PPApp.ActivePresentation.Slides
                        ' Only slides with a GUID whose ResponsesOnly tag is not "TRUE", compared
                        ' without regard to case, are touched, and among those only slides of type
                        ' "Q".
                        If oSlide.Tags.Item("SlideGUID") <> "" AndAlso oSlide.Tags.Item("ResponsesOnly").ToUpper <> "TRUE" Then
                            Select Case oSlide.Tags.Item("SlideType")
                                Case "Q"
                                    oSlide.Tags.Add("ChartColorIndices", ColorIndices)
                                    Dim ChartType As String = oSlide.Shapes("TPChart").Tags("ChartType")
                                    ' bIsNativeChart is shared across loop iterations, so it is
                                    ' reset for each slide; otherwise a native chart would make
                                    ' every later slide skip recoloring.
                                    bIsNativeChart = False
                                    If ChartType = "50" Then
                                        bIsNativeChart = True
                                    ElseIf ChartType = "51" Then
                                        bIsNativeChart = True
                                    ElseIf ChartType = "52" Then
                                        bIsNativeChart = True
                                    ElseIf ChartType = "53" Then
                                        bIsNativeChart = True
                                    ElseIf ChartType = "54" Then
                                        bIsNativeChart = True
                                    ElseIf ChartType = "55" Then
                                        bIsNativeChart = True
                                    ElseIf ChartType = "56" Then
                                        bIsNativeChart = True
                                    End If

                                    If bIsNativeChart = False Then
                                        oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                                        Dim sChartColors As String = oSlide.Tags.Item("ChartColors")
                                        If sChartColors = "" Then
                                            sChartColors = m_oSettings.PresentationSettings.ChartColors
                                        End If
                                        If sChartColors <> "" Then
                                            If Val(sChartColors) = 1 Then
                                                m_oCharts.SetChartColors(oChart, Val(oSlide.Shapes("TPChart").Tags("ChartType")), ColorIndices)
                                            ElseIf Val(sChartColors) = 2 Then
                                                Dim sChartValues As String = oSlide.Tags.Item("Values")
                                                Dim sOldChartType As String = oSlide.Shapes("TPChart").Tags("ChartType")

                                                m_oCharts.SetCorrectPoints(oChart, sChartValues, CInt(sOldChartType), ColorIndices)
                                            End If
                                        End If
                                        ' For versions above 11 the chart is refreshed, and
                                        ' DoEvents lets pending messages run before the Graph
                                        ' server is updated and closed.
                                        If Val(PPApp.Version) > 11 Then
                                            oChart.Refresh()
                                            System.Windows.Forms.Application.DoEvents()
                                        End If
                                        ' The Graph application is updated and then quit for each
                                        ' recolored slide, so each chart's server is closed before
                                        ' the next slide is opened.
                                        oChart.Application.Update()
                                        oChart.Application.Quit()
                                    End If
                            End Select
                        End If
                    Next
                    ' Releases the COM reference still held in oSlide once the loop has finished.
                    ReleaseCOMObjects(oSlide)
                End If
            End If
        End If
        If bCultureInfoSet Then
            RestoreCulture()
        End If
        ReleaseCOMObjects(oChart)
    End Sub

    Private Sub PositionCustomHeader(ByVal HeaderKey As String, ByVal HeaderName As String, ByVal HeaderSubItem As String)
        Dim MeasuredWidth As Integer
        Dim strTemp As String = ""
        Dim g As Graphics = Me.CreateGraphics()
        Dim sf As New StringFormat()
        Dim lvg As ListViewGroup = SettingsView.Groups(HeaderKey)

        ' An existing group is reused under its own name; HeaderName is used as the group name
        ' only when the group is created here.
        If lvg Is Nothing Then lvg = SettingsView.Groups.Add(HeaderKey, HeaderName)

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Near

        ' The start point passed to MeasureString does not affect the measured width.
        MeasuredWidth = CInt(g.MeasureString(HeaderName, SettingsView.Font, New PointF(100.0!, 100.0!), sf).Width)

        ' Spaces are added one at a time until the text is at least half the list width minus 27.
        ' For example, a list 400 pixels wide gives a target of 173. A name that is already wider
        ' than the target gets no padding.
        While MeasuredWidth < SettingsView.Width / 2 - 27
            strTemp = strTemp & " "
            ' A trailing "." is measured because MeasureString drops trailing spaces by default,
            ' which would keep the width from growing and never end the loop.
            MeasuredWidth = CInt(g.MeasureString(HeaderName & strTemp & ".", SettingsView.Font, New PointF(100.0!, 100.0!), sf).Width)
        End While

        ' The padding places HeaderSubItem just past the middle of the header.
        lvg.Header = HeaderName & strTemp & HeaderSubItem
        ' The Graphics object and the StringFormat are disposed here because they were created in
        ' this method.
        sf.Dispose()
        g.Dispose()
    End Sub
End Class
End Namespace
