' Resets a PowerPoint slide to its state before polling, choosing the work by the slide's
' "SlideType" tag. FL slides are deleted outright, and TR slides are unhidden with their standings
' text, its animation and race-tagged shapes removed; both return early. Any other slide gets one
' pass over its shapes that clears percentages, stat objects and result and keyword tables, and
' zeroes, replaces or repopulates the chart according to its tags. After that pass an M-type chart
' is rebuilt, response grids are shown, response reminders and slide tags are reset, and the chart
' legend is reformatted through Graph or Excel interop. The culture switched by SetCulture is
' restored at each of the three exits when it was changed.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports TurningPoint.Utils

Namespace TurningPoint
Partial Module ControlModule

    ''' <summary>
    ''' Works entirely through CurSlide's Tags and Shapes collections; the slide object itself is
    ''' never reassigned.
    ''' </summary>
    Public Sub ResetSlide(ByRef CurSlide As PowerPoint.Slide)
        Dim iCounter As Int32
        Dim iCount As Int32
        Dim lResponseCount As Int64
        ' Records which reminder-related shapes (countdown, answer-now, response counter) the loop
        ' finds, for the call to ResetResponseReminders near the end.
        Dim uSlideInfo As TPSlideInfo
        Dim bHasCountDown As Boolean
        Dim bHasGrid As Boolean
        ' Built as one "0" per answer paragraph, joined by tabs for Graph charts or carriage
        ' returns for Excel charts; the trailing separator is cut off before use. With four
        ' answers on the Graph path it becomes "0\t0\t0\t0\t" and is passed as "0\t0\t0\t0".
        Dim sNewResponseValues As String = ""
        Dim oChartShape As PowerPoint.Shape
        Dim fChartHeight As Single
        Dim fChartWidth As Single
        Dim iChartType As Int32
        Dim bIsAnimated As Boolean
        Dim iAnimationOrder As Int32
        Dim oAdvanceMode As PowerPoint.PpAdvanceMode
        Dim oEntryEffect As PowerPoint.PpEntryEffect
        Dim bGetAnimations As Boolean
        Dim fChartLeft As Single
        Dim fChartTop As Single
        ' The M chart is rebuilt after the shape loop rather than inside it, because deleting
        ' TPChart mid-loop would shift the indices the loop is still walking.
        Dim bRebuildChart As Boolean = False

        uSlideInfo.ClearInfo()

        bHasCountDown = False
        bHasGrid = False
        ' RestoreCulture is called at the end only when this returns True. The FL and TR branches
        ' make the same call before they return.
        Dim bCultureChanged As Boolean = SetCulture()

        'Delete fl slides
        If CurSlide.Tags("SlideType") = "FL" Then
            ' Once the slide is deleted nothing else applies, so the culture is restored right
            ' here before returning.
            CurSlide.Delete()
            If bCultureChanged = True Then RestoreCulture()
            Return
        End If

        If CurSlide.Tags("SlideType") = "TR" Then
            'unhide the slide
            CurSlide.SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoFalse
            CurSlide.Tags.Delete("racingslideshown")
            Try
                ' Shapes.Item by name raises an error when no TPStandings shape exists; the empty
                ' Catch lets slides without it go on to the race-shape cleanup.
                CurSlide.Shapes.Item("TPStandings").TextFrame.TextRange.Text = ""
                Dim oEffect As PowerPoint.Effect = CurSlide.TimeLine.MainSequence.FindFirstAnimationFor(CurSlide.Shapes.Item("TPStandings"))
                If Not oEffect Is Nothing Then
                    oEffect.Delete()
                End If
                CurSlide.Shapes.Item("TPStandings").Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            Catch ex As System.Exception
            End Try
            ' Walks from the last shape downward so a deletion never shifts the shapes still to be
            ' visited; the loop stops at index 2, so shape 1 is never examined.
            iCount = CurSlide.Shapes.Count
            'delete all racing shapes
            While (iCount >= 2)
                ' A shape without a "raceshape" tag returns an empty string and is kept.
                If CurSlide.Shapes.Item(iCount).Tags("raceshape").ToLower = "true" Then
                    CurSlide.Shapes.Item(iCount).Delete()
                End If
                iCount -= 1
            End While
            If bCultureChanged = True Then RestoreCulture()
            Return
        End If

        ' Wagers are cleared in the shared device data, not per slide, before the shape pass
        ' begins.
        If CurSlide.Tags("SlideType") = "W" Then
            'delete all wagers
            m_oResponseDevices.DeviceData.ClearAllWagers()
        End If

        ' VB evaluates Shapes.Count once; the picture swap in the Q branch deletes one shape and
        ' adds one, so the count and indices stay aligned.
        For iCounter = 1 To CurSlide.Shapes.Count
            Select Case CurSlide.Shapes.Item(iCounter).Name
                Case "TPPercentages"
                    UpdatePercentageText(CurSlide, True)
                Case "CountdownNew"
                    bHasCountDown = True
                    uSlideInfo.HasCountdown = True
                Case "TPChart"
                    uSlideInfo.HasChart = True
                    Select Case CurSlide.Tags("SlideType")
                        Case "Q"
                            If m_oSettings.PresentationSettings.ResetCharts Then

                                Try
                                    ' The original answer text is copied into the AnswerText tag
                                    ' only when the tag is empty, so later resets keep the first
                                    ' captured text.
                                    If CurSlide.Shapes.Item("TPAnswers").Tags.Item("AnswerText") = "" Then
                                        CurSlide.Shapes.Item("TPAnswers").Tags.Add("AnswerText", CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text)
                                    End If
                                Catch ex As Exception

                                End Try

                                If Not m_oCharts.UseExcelCharts Then
                                    ' Paragraphs(-1, -1) yields every paragraph of the answer box,
                                    ' giving one zero per answer line.
                                    For iCount = 1 To CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                                        sNewResponseValues &= "0" & vbTab
                                    Next
                                Else
                                    For iCount = 1 To CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                                        sNewResponseValues &= "0" & vbCr
                                    Next
                                End If

                                ' A ResponseCount tag on the slide overrides the live device
                                ' count; Val reads the leading number and returns 0 for text that
                                ' doesn't start with one.
                                lResponseCount = m_oResponseDevices.ResponseCount
                                If CurSlide.Tags("ResponseCount") <> "" Then
                                    lResponseCount = CLng(Val(CurSlide.Tags("ResponseCount")))
                                End If

                                ' Chart types 50 to 56 are not repopulated; the chart shape is
                                ' replaced by a bitmap from the FusionCharts path. Any other chart
                                ' type falls to the Else branch and is refilled with zeros.
                                If CurSlide.Shapes.Item(iCounter).Tags("ChartType") = "50" Or
                                        CurSlide.Shapes.Item(iCounter).Tags("ChartType") = "51" Or
                                        CurSlide.Shapes.Item(iCounter).Tags("ChartType") = "52" Or
                                        CurSlide.Shapes.Item(iCounter).Tags("ChartType") = "53" Or
                                        CurSlide.Shapes.Item(iCounter).Tags("ChartType") = "54" Or
                                        CurSlide.Shapes.Item(iCounter).Tags("ChartType") = "55" Or
                                        CurSlide.Shapes.Item(iCounter).Tags("ChartType") = "56" Then

                                    'attempt to fit chart
                                    bGetAnimations = False
                                    ' When RestoreChart is set, the stored ChartHeight and
                                    ' ChartWidth are applied first and the tag is set to "False",
                                    ' so this resize happens only once.
                                    If CurSlide.Tags("RestoreChart") <> "" Then
                                        bGetAnimations = CType(CurSlide.Tags("RestoreChart"), Boolean)
                                    End If

                                    If (bGetAnimations = True) Then
                                        fChartHeight = CType(Val(CurSlide.Tags("ChartHeight")), Single)
                                        fChartWidth = CType(Val(CurSlide.Tags("ChartWidth")), Single)
                                        CurSlide.Shapes.Item(iCounter).Height = fChartHeight
                                        CurSlide.Shapes.Item(iCounter).Width = fChartWidth
                                        CurSlide.Tags.Add("RestoreChart", "False")
                                    End If

                                    'delete the old chart and insert a new one
                                    iChartType = Integer.Parse(CurSlide.Shapes.Item(iCounter).Tags("ChartType"))

                                    ' Geometry is read after any restore above, so the new picture
                                    ' takes the restored size.
                                    fChartLeft = CurSlide.Shapes.Item(iCounter).Left
                                    fChartWidth = CurSlide.Shapes.Item(iCounter).Width
                                    fChartHeight = CurSlide.Shapes.Item(iCounter).Height
                                    fChartTop = CurSlide.Shapes.Item(iCounter).Top

                                    bGetAnimations = True

                                    ' Animation settings are captured before the old chart is
                                    ' deleted; if reading any of them fails, bGetAnimations turns
                                    ' False and none are copied to the new picture.
                                    Try
                                        bIsAnimated = CurSlide.Shapes.Item("TPChart").AnimationSettings.Animate
                                        iAnimationOrder = CurSlide.Shapes.Item("TPChart").AnimationSettings.AnimationOrder
                                        'NOTE: these are part for transition and entry effect
                                        oAdvanceMode = CurSlide.Shapes.Item("TPChart").AnimationSettings.AdvanceMode
                                        oEntryEffect = CurSlide.Shapes.Item("TPChart").AnimationSettings.EntryEffect
                                    Catch animEx As System.Exception
                                        bGetAnimations = False

                                    End Try
                                    CurSlide.Shapes.Item(iCounter).Delete()
                                    ' Each type picks one bitmap placed at the old chart's left,
                                    ' top, width and height; for example type 53 loads
                                    ' "\2DPie.bmp".
                                    Select Case iChartType
                                        Case 50
                                            oChartShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) &
                                                                                     "\3DColumn.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, fChartLeft, fChartTop, fChartWidth, fChartHeight)
                                        Case 51
                                            oChartShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) &
                                                                                     "\2DColumn.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, fChartLeft, fChartTop, fChartWidth, fChartHeight)
                                        Case 52
                                            oChartShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) &
                                                                                     "\3DPie.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, fChartLeft, fChartTop, fChartWidth, fChartHeight)
                                        Case 53
                                            oChartShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) &
                                                                                       "\2DPie.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, fChartLeft, fChartTop, fChartWidth, fChartHeight)
                                        Case 54
                                            oChartShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) &
                                                                                     "\3DDoughnut.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, fChartLeft, fChartTop, fChartWidth, fChartHeight)
                                        Case 55
                                            oChartShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) &
                                                                                     "\2DDoughnut.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, fChartLeft, fChartTop, fChartWidth, fChartHeight)
                                        Case 56
                                            oChartShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) &
                                                                                       "\2DBar.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, fChartLeft, fChartTop, fChartWidth, fChartHeight)
                                    End Select
                                    ' AddPicture puts the new shape on top of the stack. Sending
                                    ' it backward one step at a time returns it to the old chart's
                                    ' position: with six shapes and the chart at 3, the deletion
                                    ' leaves five, the picture lands at 6 and moves 6, 5, 4, 3.
                                    Do While oChartShape.ZOrderPosition > iCounter
                                        oChartShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendBackward)
                                    Loop
                                    ' The name and ChartType tag are copied so the next reset
                                    ' recognises this picture as TPChart again and takes the same
                                    ' branch.
                                    oChartShape.Name = "TPChart"
                                    oChartShape.Tags.Add("ChartType", CStr(iChartType))
                                    If (bGetAnimations) Then
                                        ' CType maps True to -1 (msoTrue) and False to 0
                                        ' (msoFalse).
                                        oChartShape.AnimationSettings.Animate = CType(bIsAnimated, Microsoft.Office.Core.MsoTriState)
                                        oChartShape.AnimationSettings.AnimationOrder = iAnimationOrder
                                        oChartShape.AnimationSettings.AdvanceMode = oAdvanceMode
                                        oChartShape.AnimationSettings.EntryEffect = oEntryEffect
                                    End If
                                    oChartShape = Nothing

                                Else
                                    If Not m_oCharts.UseExcelCharts Then
                                        ' Substring drops the trailing separator added by the loop
                                        ' above; each chart is reset to zeros with "0%" as its
                                        ' value text.
                                        m_oCharts.PopulateChart(CurSlide.Shapes.Item(iCounter), sNewResponseValues.Substring(0, sNewResponseValues.Length - 1), "0%", lResponseCount, CurSlide, False)
                                    Else
                                        m_oCharts.PopulateChart2008(CurSlide.Shapes.Item(iCounter), sNewResponseValues.Substring(0, sNewResponseValues.Length - 1), "0%", lResponseCount, CurSlide, False)
                                    End If
                                End If
                            End If
                        ' F and E slides keep their charts unchanged.
                        Case "F"
                        Case "E"
                        Case "M"
                            'the chart is deleted and recreated after the loop
                            bRebuildChart = True

                        Case "CL"
                            ' An empty ValueFormat tag falls back to the presentation default; a
                            ' format of "0" selects the count string and any other selects the
                            ' percentage string.
                            Dim sValueFormat As String = CurSlide.Tags("ValueFormat")
                            If sValueFormat = "" Then
                                sValueFormat = m_oSettings.PresentationSettings.ChartValueFormat
                            End If
                            ' The slide is refilled before its CompCountString and
                            ' CompPercentString tags are read.
                            FillComparativeLinkSlide(CurSlide, True)
                            Dim sValueString As String
                            If sValueFormat = "0" Then
                                sValueString = CurSlide.Tags("CompCountString")
                            Else
                                sValueString = CurSlide.Tags("CompPercentString")
                            End If
                            ' Vertical tabs are stripped from the stored title before it goes to
                            ' the chart.
                            m_oCharts.PopulateComparativeLinkChart(CurSlide.Shapes.Item("TPChart"), CurSlide.Tags("CLTitle").Replace(vbVerticalTab, ""), sValueString, sValueFormat, True)
                        Case "DC"
                            Dim sValueFormat As String = CurSlide.Tags("ValueFormat")

                            If sValueFormat = "" Then
                                sValueFormat = m_oSettings.PresentationSettings.ChartValueFormat
                            End If
                            ' Same order as the CL branch: the slide is refilled before the DC
                            ' count or percent tag is read.
                            FillDemoCompareSlide(CurSlide, True)
                            Dim sValueString As String
                            If sValueFormat = "0" Then
                                sValueString = CurSlide.Tags("DCCountString")
                            Else
                                sValueString = CurSlide.Tags("DCPercentString")
                            End If
                            m_oCharts.PopulateDemoCompareChart(CurSlide.Shapes.Item("TPChart"), CurSlide.Tags("DCTitle").Replace(vbVerticalTab, ""), sValueString, sValueFormat, False)
                    End Select
                Case "ResponseCounter"
                    uSlideInfo.HasResponseCounter = True
                Case "AnswerNow"
                    uSlideInfo.HasAnswerNow = True
                Case Else
                    ' Matches any shape whose name contains "StatObject" anywhere.
                    If (CurSlide.Shapes.Item(iCounter).Name.IndexOf("StatObject") > -1) Then
                        m_oStatObjects.Clear(CurSlide.Shapes.Item(iCounter))
                    ElseIf CurSlide.Shapes.Item(iCounter).Tags("IsRespTable") = "True" OrElse CurSlide.Shapes.Item(iCounter).Tags("IsRespGrid") = "True" Then
                        bHasGrid = True
                    ElseIf CurSlide.Shapes.Item(iCounter).Tags("IsResults") = "True" Then
                        Try
                            'clear slide text
                            'leave question answer string
                            For iCount = 1 To 10
                                Dim iRow As Integer
                                Dim iCol As Integer
                                If iCount < 6 Then
                                    iRow = iCount
                                    iCol = 1
                                Else
                                    iRow = iCount - 5
                                    iCol = 3
                                End If
                                CurSlide.Shapes.Item(iCounter).Table.Cell(iRow, iCol).Shape.TextFrame.TextRange.Text = ""
                                CurSlide.Shapes.Item(iCounter).Table.Cell(iRow, iCol + 1).Shape.TextFrame.TextRange.Text = ""
                            Next
                        Catch ex As Exception
                        End Try
                    ElseIf CurSlide.Shapes.Item(iCounter).Tags("IsKeywords") = "True" Then
                        'clear keywords text
                        Try
                            ' Only the first two rows of column 1 are cleared.
                            CurSlide.Shapes.Item(iCounter).Table.Cell(1, 1).Shape.TextFrame.TextRange.Text = ""
                            CurSlide.Shapes.Item(iCounter).Table.Cell(2, 1).Shape.TextFrame.TextRange.Text = ""
                        Catch ex As Exception
                        End Try
                    End If
            End Select
        Next

        ' The M chart is deleted and inserted again as an MMLine chart, with Graph or Excel chosen
        ' by UseExcelCharts.
        If bRebuildChart Then
            'delete the chart
            CurSlide.Shapes.Item("TPChart").Delete()

            'need to recreate the chart from scratch
            If Not m_oCharts.UseExcelCharts Then
                m_oCharts.InsertM2M(CurSlide, Charts.TPChartType.MMLine)
            Else
                m_oCharts.InsertM2M2008(CurSlide, Charts.TPChartType.MMLine)
            End If
        End If

        If bHasGrid Then
            ' Runs from the top of the stack down, and compares both grid names in upper case, so
            ' the match ignores case. Each grid is made visible and brought to the front.
            For iCounter = CurSlide.Shapes.Count To 1 Step -1
                If CurSlide.Shapes.Item(iCounter).Name.ToUpper = "RESPONSEGRID" OrElse CurSlide.Shapes.Item(iCounter).Name.ToUpper = "NONRESPONSEGRID" Then
                    CurSlide.Shapes.Item(iCounter).Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    CurSlide.Shapes.Item(iCounter).ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End If
            Next
        End If

        ' Both countdown flags are passed: the one in uSlideInfo and the local copy set in the
        ' same case.
        m_oResponseReminders.ResetResponseReminders(CurSlide, uSlideInfo.HasAnswerNow, uSlideInfo.HasCountdown, uSlideInfo.HasResponseCounter, bHasCountDown)
        ' Marks the slide as having no gathered responses, so it reads as unpolled after the
        ' reset.
        CurSlide.Tags.Add("ResponsesGathered", "False")
        CurSlide.Tags.Add("AnonymousTemp", "False")
        CurSlide.Tags.Delete("CurrentSlideFormat")
        DeleteBranchShape()

        ' Any slide without a TPChart, or whose chart object isn't of the expected type, raises an
        ' error here that the empty Catch absorbs, so the legend step is skipped.
        Try
            If m_oCharts.UseExcelCharts = False Then
                ' On the Graph path the legend entries are reformatted and the chart updated, then
                ' the Graph application is quit and its COM reference released.
                Dim oGraph As Microsoft.Office.Interop.Graph.Chart = CurSlide.Shapes.Item("TPChart").OLEFormat.Object          'need to reformat the charts with legends
                If oGraph.HasLegend Then
                    m_oCharts.FormatLegEntryLength(oGraph)
                    oGraph.Application.Update()
                End If
                oGraph.Application.Quit()
                ReleaseCOMObjects(oGraph)
            Else
                ' On the Excel path the OLE object is a workbook; its ActiveChart carries the
                ' legend, which is reformatted and refreshed before both COM references are
                ' released.
                Dim oWorkbook As Microsoft.Office.Interop.Excel.Workbook = CurSlide.Shapes.Item("TPChart").OLEFormat.Object
                Dim oSheet As Microsoft.Office.Interop.Excel.Chart = oWorkbook.ActiveChart
                If oSheet.HasLegend Then
                    m_oCharts.FormatLegEntryLength2008(CurSlide.Shapes.Item("TPChart"), oSheet)
                    oSheet.Refresh()
                End If
                ReleaseCOMObjects(oSheet)
                ReleaseCOMObjects(oWorkbook)
            End If
        Catch ex As Exception
        End Try

        ' Restores the culture only if SetCulture reported changing it at the start.
        If bCultureChanged = True Then
            RestoreCulture()
        End If
    End Sub

End Module
End Namespace
