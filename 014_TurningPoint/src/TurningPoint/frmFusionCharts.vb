' Shows the current slide's poll results in a full-screen chart window whose style can be switched
' among seven variants and whose values can be toggled between percentages and counts. The chart
' is redrawn from chart strings stored in the current slide's tags, using the chart file that
' matches the numeric type code in m_sChartType. Keys and the buttons close the form, and a
' two-second timer must fire before key navigation and toggling are allowed. When the form was
' built with the screenshot flag, closing first photographs the screen and puts that image on the
' slide in place of the shape named "TPChart".
Namespace TurningPoint
Public Class frmFusionCharts

#Region "Member Vars"
    '----------------------MEMBER VARS---------------------
    Public m_bNavigateForward As Boolean = True
    ''' <summary>
    ''' Stays False until tmrKeyPress first fires. Until then KeyDown does nothing and
    ''' TogglePercentCounts returns early, including when it is called from the toggle button.
    ''' </summary>
    Public m_bAcceptKeyPress As Boolean = False
    ''' <summary>
    ''' True only while the Load handler runs. It makes cmbFusionCharts_SelectedIndexChanged ignore
    ''' the SelectedIndex that Load sets, so the chart is not populated during load.
    ''' </summary>
    Public m_bFusionFormLoading As Boolean = False
    Public m_bTakeScreenShot As Boolean = False
    ''' <summary>
    ''' True means the chart currently shows the "ChartStringStdPer" data; False means it shows the
    ''' "ChartStringStd" data.
    ''' </summary>
    Public m_bPercent As Boolean = False
    ''' <summary>
    ''' The slide's own "ValueFormat" tag, or the presentation default. The toggle returns to this
    ''' format when it switches back to percent mode.
    ''' </summary>
    Public m_sOriginalChartValueFormat As String
    Public m_sCurrentChartValueFormat As String
    Public m_sChartType As String
    ''' <summary>
    ''' Points at the most recently constructed instance. It is set in New and set back to Nothing
    ''' when any instance closes.
    ''' </summary>
    Public Shared oLatestFusionChart As frmFusionCharts
#End Region

#Region "Control's Events"
    '----------------------CONTROL'S EVENHANDLERS-----------------------------
    Private Sub btnClose_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ExitFusionChartForm()
    End Sub

    ''' <summary>
    ''' Records a backward move before taking the same exit path as Close.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        m_bNavigateForward = False
        ExitFusionChartForm()
    End Sub
#End Region

#Region "Business Rules"
    '----------------------BUSINESS RULES IMPLEMENTATION----------------------

    Public Function GetScreenShot() As System.Drawing.Bitmap
        ' Copies the full bounds of the screen returned by GetScreen into a 32-bit ARGB bitmap.
        ' The caller owns the bitmap and must dispose it.
        Dim oClonedSlideShowWindow As Screen = GetScreen()
        Dim bmpScreenshot As New System.Drawing.Bitmap(oClonedSlideShowWindow.Bounds.Width, oClonedSlideShowWindow.Bounds.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmpScreenshot)
        g.CopyFromScreen(oClonedSlideShowWindow.Bounds.X, oClonedSlideShowWindow.Bounds.Y, 0, 0, oClonedSlideShowWindow.Bounds.Size, CopyPixelOperation.SourceCopy)
        g.Dispose()
        Return bmpScreenshot
    End Function

    Private Sub frmFusionCharts_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Drops the shared reference so nothing keeps reaching a closed form.
        oLatestFusionChart = Nothing
    End Sub

    Private Sub frmFusionCharts_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Key presses are ignored during the first two seconds after load, until tmrKeyPress sets
        ' this flag.
        If m_bAcceptKeyPress = True Then
            ' These are the Windows key codes for Right, Space, Enter, Down and PageDown, which
            ' all move forward through ExitFusionChartForm.
            If ((e.KeyValue = 39) Or (e.KeyValue = 32) Or (e.KeyValue = 13) Or (e.KeyValue = 40) Or (e.KeyValue = 34)) Then    'right
                ExitFusionChartForm()

            ElseIf ((e.KeyValue = 37) Or (e.KeyValue = 38) Or (e.KeyValue = 33)) Then    'left
                ' Left, Up and PageUp also leave through ExitFusionChartForm, so the screenshot is
                ' still taken, but the direction is marked as backward.
                m_bNavigateForward = False
                ExitFusionChartForm()

            ElseIf e.KeyValue = 113 Then
                ' Key code 113 is F2.
                TogglePercentCounts()

            ElseIf e.KeyValue = 27 Then 'escape out of chart - otherwise closed.
                ' Closes directly without calling ExitFusionChartForm, so no screenshot replaces
                ' the slide shape.
                Me.Close()
            End If
        End If
    End Sub

    Private Sub TogglePercentCounts()
        ' The shared ControlModule flag blocks a second toggle while a redraw is in progress. It
        ' is set only once key presses are accepted and is cleared after
        ' PopulateFusionChartNETForm returns.
        If ControlModule.m_bTogglingChart = False Then
            If m_bAcceptKeyPress = True Then
                ControlModule.m_bTogglingChart = True
            Else
                Return
            End If
            Dim sChartPath As String
            ' The chart control is stopped and rewound before it is loaded again with different
            ' data.
            oFusionChart.Stop()
            oFusionChart.Rewind()

            ' Each type code maps to its chart file in the FusionCharts folder. The same mapping
            ' appears in cmbFusionCharts_SelectedIndexChanged and must stay in step with it.
            Select Case m_sChartType
                Case "50"
                    sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Column3D.swf"
                Case "51"
                    sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Column2D.swf"
                Case "52"
                    sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Pie3D.swf"
                Case "53"
                    sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Pie2D.swf"
                Case "54"
                    sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Doughnut3D.swf"
                Case "55"
                    sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Doughnut2D.swf"
                Case "56"
                    sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Bar2D.swf"
            End Select

            ' Starts from the live device count. A non-empty "ResponseCount" slide tag overrides
            ' it, and Val reads only the tag's leading numeric part, so a tag of "12 votes" gives
            ' 12.
            Dim iResponseCount As Long = ControlModule.m_oResponseDevices.ResponseCount()

            If ControlModule.m_oCurrentShowSlide.Tags("ResponseCount") <> "" Then
                iResponseCount = CLng(Val(ControlModule.m_oCurrentShowSlide.Tags("ResponseCount")))
            End If

            Dim sChartString As String
            Dim sFormat As String

            ' Flips the mode and picks the matching tag data. For example, with an original format
            ' of "0.0%" the form starts in percent mode, the first toggle shows counts with "0",
            ' and the second restores "0.0%".
            If m_bPercent = True Then
                m_bPercent = False
                sFormat = "0"
                sChartString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStd")
            Else
                m_bPercent = True
                ' A plain "0" original format would show bare numbers in percent mode, so "0%" is
                ' used instead. Every other original format is reused unchanged.
                If m_sOriginalChartValueFormat = "0" Then
                    sFormat = "0%"
                Else
                    sFormat = m_sOriginalChartValueFormat
                End If
                sChartString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStdPer")
            End If

            m_sCurrentChartValueFormat = sFormat

            ' The toggle passes True as the seventh argument, while a style change from the combo
            ' box passes False.
            ControlModule.m_oCharts.PopulateFusionChartNETForm(oFusionChart, sChartString, m_sCurrentChartValueFormat, iResponseCount, ControlModule.m_oCurrentShowSlide, sChartPath, True, Integer.Parse(m_sChartType))
            ' Reached only after a successful populate. If PopulateFusionChartNETForm throws, the
            ' flag stays set and later toggles are skipped.
            ControlModule.m_bTogglingChart = False
        End If
    End Sub

    '-------------------- FORM MANIPULATION/UI SHOWHIDE-------------------------------------------------------
    Private Sub frmFusionCharts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Raised first so that setting cmbFusionCharts.SelectedIndex below does not trigger a
        ' chart redraw.
        m_bFusionFormLoading = True

        ' Center Formradfor dual monitors
        Dim CurrentScreen As Screen = ControlModule.GetScreen()
        ' The form and chart fill the working area of the screen that ControlModule.GetScreen
        ' picks, and both are made 30 pixels taller than that area.
        Me.Top = CurrentScreen.WorkingArea.Top
        Me.Left = CurrentScreen.WorkingArea.Left
        Me.Width = CurrentScreen.WorkingArea.Width
        Me.Height = CurrentScreen.WorkingArea.Height + 30

        oFusionChart.Top = 0
        oFusionChart.Left = 0

        oFusionChart.Width = CurrentScreen.WorkingArea.Width
        oFusionChart.Height = CurrentScreen.WorkingArea.Height + 30

        ' The order of these items must match the type codes: index 0 is "50" and index 6 is "56".
        ' Both the Select below and the combo-box handler depend on that order.
        cmbFusionCharts.Items.Add(DISPLAYTEXT("TBar-3DColumnChart"))
        cmbFusionCharts.Items.Add(DISPLAYTEXT("TBar-2DColumnChart"))
        cmbFusionCharts.Items.Add(DISPLAYTEXT("TBar-3DPieChart"))
        cmbFusionCharts.Items.Add(DISPLAYTEXT("TBar-2DPieChart"))
        cmbFusionCharts.Items.Add(DISPLAYTEXT("TBar-3DDoughnutChart"))
        cmbFusionCharts.Items.Add(DISPLAYTEXT("TBar-2DDoughnutChart"))
        cmbFusionCharts.Items.Add(DISPLAYTEXT("TBar-2DBarChart"))


        ' A type code outside "50" to "56" leaves the combo box with no selection.
        Select Case m_sChartType
            Case "50"
                cmbFusionCharts.SelectedIndex = 0
            Case "51"
                cmbFusionCharts.SelectedIndex = 1
            Case "52"
                cmbFusionCharts.SelectedIndex = 2
            Case "53"
                cmbFusionCharts.SelectedIndex = 3
            Case "54"
                cmbFusionCharts.SelectedIndex = 4
            Case "55"
                cmbFusionCharts.SelectedIndex = 5
            Case "56"
                cmbFusionCharts.SelectedIndex = 6
        End Select

        ' A format stored on the slide takes priority over the presentation-wide ChartValueFormat
        ' setting.
        If ControlModule.m_oCurrentShowSlide.Tags("ValueFormat") <> "" Then
            m_sOriginalChartValueFormat = ControlModule.m_oCurrentShowSlide.Tags("ValueFormat")
        Else
            m_sOriginalChartValueFormat = ControlModule.m_oSettings.PresentationSettings.ChartValueFormat
        End If

        ' Only the exact format "0" starts in count mode. Every other format, including
        ' unrecognised ones, starts in percent mode.
        Select Case m_sOriginalChartValueFormat
            Case "0"
                m_bPercent = False
            Case "0%"
                m_bPercent = True
            Case "0.0%"
                m_bPercent = True
            Case "0.00%"
                m_bPercent = True
            Case Else
                m_bPercent = True
        End Select

        m_sCurrentChartValueFormat = m_sOriginalChartValueFormat

        ' Starts the two-second delay. Its Tick handler enables key handling and toggling.
        tmrKeyPress.Interval = 2000
        tmrKeyPress.Start()

        m_bFusionFormLoading = False
    End Sub
#End Region

#Region "ctor"
    ''' <summary>
    ''' bTakeScreenShot decides whether ExitFusionChartForm replaces the slide shape. iChartType is
    ''' stored as text so it can be matched against the "50" to "56" cases.
    ''' </summary>
    Public Sub New(ByVal bTakeScreenShot As Boolean, ByVal iChartType As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Language.RTLAlignForm(Me)

        m_bTakeScreenShot = bTakeScreenShot
        m_sChartType = iChartType.ToString()

        ' Publishes the new form through the shared field before it is shown.
        oLatestFusionChart = Me
    End Sub
#End Region


#Region "Exit Fusion Chart Form"

    Public Sub ExitFusionChartForm()
        Try
            'bTakeScreenShot is true when user hits next or previous button.  When user clicks on the shape or the keypress,
            'bTakeScreenShot is false. This is because we dont want to take a screenshot, then go back to PPT. This  is un neccessary
            'Previously when user clicks on shape or hits keys, it goes back to back set chart - inefficient to go back to PPT.
            If m_bTakeScreenShot = True Then
                ' Geometry, the "ChartType" tag, the shape Id and the animation settings of the
                ' existing "TPChart" shape are read before it is deleted, so the pasted screenshot
                ' can take over all of them.
                Dim bAnimationSetting As Boolean
                Dim iAnimationOrder As Integer
                Dim oAdvanceMode As Microsoft.Office.Interop.PowerPoint.PpAdvanceMode
                Dim oEntryEffect As Microsoft.Office.Interop.PowerPoint.PpEntryEffect
                Dim sShapes As Microsoft.Office.Interop.PowerPoint.ShapeRange
                Dim bInsertFirst As Boolean = True
                Dim sChartType As String

                sChartType = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").Tags.Item("ChartType").ToString
                Dim fLeft As Single = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").Left
                Dim fTop As Single = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").Top
                Dim fWidth As Single = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").Width
                Dim fHeight As Single = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").Height
                ' The old Id is kept so entries in m_oAnimationProperties that point at it can be
                ' moved to the new shape.
                Dim iPrevShapeID As Integer = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").Id

                Try
                    ' This should be wrapped since an exception is thrown by
                    ' ShapeRange.AnimationSettings.animate if the range is all text
                    bAnimationSetting = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").AnimationSettings.Animate
                    iAnimationOrder = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").AnimationSettings.AnimationOrder
                    oAdvanceMode = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").AnimationSettings.AdvanceMode
                    oEntryEffect = ControlModule.m_oCurrentShowSlide.Shapes("TPChart").AnimationSettings.EntryEffect
                Catch ex As Exception
                    ' If the animation settings cannot be read, the new shape gets no copied
                    ' animation.
                    bInsertFirst = False
                End Try

                'Take screenshot and convert to bitmap for clipboard
                Dim screenShotBitmap As System.Drawing.Bitmap = GetScreenShot()
                ' The bitmap reaches the slide by way of the clipboard, and Paste returns the new
                ' ShapeRange. The bitmap is disposed only after the paste.
                System.Windows.Forms.Clipboard.SetDataObject(screenShotBitmap)
                sShapes = ControlModule.m_oCurrentShowSlide.Shapes.Paste
                screenShotBitmap.Dispose()

                ' Deleted only after the paste, so the old shape's Id and properties were all
                ' captured before it disappears.
                ControlModule.m_oCurrentShowSlide.Shapes("TPChart").Delete()

                ' The new shape starts hidden and with its aspect ratio unlocked, so it can be
                ' stretched to the old shape's exact box even when the screen's proportions
                ' differ.
                sShapes.Visible = False
                sShapes.LockAspectRatio = False
                sShapes.Name = "TPChart"
                ' The new shape takes the old shape's name and type tag so that later lookups of
                ' "TPChart" find it.
                sShapes.Tags.Add("ChartType", sChartType)
                sShapes.Left = fLeft
                sShapes.Top = fTop
                sShapes.Width = fWidth
                sShapes.Height = fHeight
                Try
                    ' Any failure while rewriting these Ids is ignored.
                    For i As Integer = 0 To ControlModule.m_oAnimationProperties.Count - 1
                        If ControlModule.m_oAnimationProperties.Item(i).iEffectsShapeID = iPrevShapeID Then
                            ControlModule.m_oAnimationProperties.Item(i).iEffectsShapeID = sShapes.Id
                        End If
                    Next
                Catch ex As Exception
                End Try

                ' Animation is restored only when all four settings were read without error.
                If bInsertFirst = True Then
                    sShapes.AnimationSettings.Animate = bAnimationSetting
                    sShapes.AnimationSettings.AnimationOrder = iAnimationOrder
                    sShapes.AnimationSettings.AdvanceMode = oAdvanceMode
                    sShapes.AnimationSettings.EntryEffect = oEntryEffect
                End If

                ' Clearing the clipboard and calling DoEvents lets pending messages run before the
                ' form closes.
                System.Windows.Forms.Clipboard.Clear()
                System.Windows.Forms.Application.DoEvents()
            End If
        Catch ex As Exception
        End Try

        ' Runs even if any step of the replacement throws, because the outer Catch swallows the
        ' error.
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Goes through the same guards as F2, so it has no effect during the first two seconds.
    ''' </summary>
    Private Sub btnToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggle.Click
        TogglePercentCounts()
    End Sub

    Private Sub btnToggle_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToggle.MouseHover
        ' The tooltip text is looked up through DISPLAYTEXT each time the pointer hovers over the
        ' button.
        ttToggle.SetToolTip(btnToggle, DISPLAYTEXT("Pres-PercentCnt"))
    End Sub
 
    Private Sub cmbFusionCharts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFusionCharts.SelectedIndexChanged
        ' Skipped during Load. After that, each selection sets m_sChartType and redraws the chart
        ' while keeping the current percent or count mode.
        If m_bFusionFormLoading = True Then Return
        Dim sChartPath As String
        Select Case cmbFusionCharts.SelectedIndex
            Case 0
                m_sChartType = "50"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Column3D.swf"
            Case 1
                m_sChartType = "51"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Column2D.swf"
            Case 2
                m_sChartType = "52"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Pie3D.swf"
            Case 3
                m_sChartType = "53"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Pie2D.swf"
            Case 4
                m_sChartType = "54"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Doughnut3D.swf"
            Case 5
                m_sChartType = "55"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Doughnut2D.swf"
            Case 6
                m_sChartType = "56"
                sChartPath = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) + "\Bar2D.swf"
        End Select


        ' The response count is found the same way as in TogglePercentCounts, with a non-empty
        ' slide tag taking priority over the device count.
        Dim iResponseCount As Long = ControlModule.m_oResponseDevices.ResponseCount()

        If ControlModule.m_oCurrentShowSlide.Tags("ResponseCount") <> "" Then
            iResponseCount = CLng(Val(ControlModule.m_oCurrentShowSlide.Tags("ResponseCount")))
        End If

        Dim sChartString As String

        ' The current m_bPercent chooses the data set, and m_sCurrentChartValueFormat is passed
        ' unchanged, so changing the style never changes the mode.
        If m_bPercent = True Then
            sChartString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStdPer")
        Else
            sChartString = ControlModule.m_oCurrentShowSlide.Tags("ChartStringStd")
        End If

        ' Unlike the toggle, this path does not stop or rewind oFusionChart first and does not set
        ' m_bTogglingChart.
        ControlModule.m_oCharts.PopulateFusionChartNETForm(oFusionChart, _
                                                        sChartString, _
                                                        m_sCurrentChartValueFormat, _
                                                        iResponseCount, _
                                                        ControlModule.m_oCurrentShowSlide, _
                                                        sChartPath, _
                                                        False, _
                                                        Integer.Parse(m_sChartType))
    End Sub

#Region "Odd Bug Fixing Code"
    ''When the chart form loaded and the person clicked too early, it caused form to hang.c
    ''To prevent this, made a keypress timer which allowed some degree of time before they could
    ''click next slide to progress, etc.
    Public WithEvents tmrKeyPress As New Timer

    ''' <summary>
    ''' The timer fires only once, because it stops itself before allowing key handling and
    ''' toggling.
    ''' </summary>
    Private Sub tmrKeyPress_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrKeyPress.Tick
        tmrKeyPress.Stop()
        m_bAcceptKeyPress = True
    End Sub
#End Region

End Class
End Namespace
