' Closes the current poll on the running slide show and turns what was gathered into stored data,
' charts and branching for the current slide. EndPolling first removes the live polling aids: the
' response grid, the countdown form, the on-slide AnswerNow, CountdownNew and ResponseCounter
' shapes, and the response timer. Only if the device layer or the key simulator had polling open
' does it close polling, record the question, tag the slide and dispatch on the SlideType tag.
' Question slides have their chart strings built and then shown through one of several chart
' paths. Work passes through the shared module fields m_oCurrentShowSlide and m_oCurShowSlideInfo
' and through slide tags, which are read only after BuildChartStrings has run.
#Region "Imports"
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Text
Imports qpdata
#End Region

Namespace TurningPoint
Partial Module ControlModule

#Region "Public Declarations"
#End Region

#Region "Private Declarations"
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' FromObject only controls the closing auto-advance step; with the default False that step is
    ''' skipped, though some chart paths below still move the show to the next slide on their own.
    ''' </summary>
    Public Sub EndPolling(Optional ByVal FromObject As Boolean = False)
        ' These defaults matter when neither response source had polling open: bResponsesGathered
        ' stays False, all processing is skipped and only the showbar state is refreshed at the
        ' end.
        Dim lNumResponses As Integer = 0
        Dim lPrevResponses As Integer = 0
        Dim bResponsesGathered As Boolean = False
        Dim sResponses As String
        Dim lStartTime As Long
        Dim lEndTime As Long
        Dim sChartStr As String
        Dim vShape As PowerPoint.Shape
        Dim vChartType As Charts.TPChartType
        Dim lResponseCount As Long
        Dim sFormat As String
        Dim eStdChartType As Charts.TPChartType
        Dim bUsingFusionChart As Boolean = False
        Dim sFusionChartFile As String = ""
        Dim dFusionDataValues() As Double
        Dim sFusionChartChoices() As String


        '   ensure the response grid is unloaded if it is loaded.
        If m_oCurShowSlideInfo.ResponseGrid IsNot Nothing Then
            ' KillGrid runs before the reference is dropped, so the grid is torn down and not
            ' merely forgotten.
            m_oCurShowSlideInfo.ResponseGrid.KillGrid()
            m_oCurShowSlideInfo.ResponseGrid = Nothing
        End If
        ' The form is closed only if it is not already disposed, but the reference is cleared in
        ' both cases so the next poll starts without a stale form.
        If m_ofrmCountdown IsNot Nothing Then
            If Not m_ofrmCountdown.IsDisposed Then
                m_ofrmCountdown.Close()
            End If
            m_ofrmCountdown = Nothing
        End If
        ' The Has flags guard each lookup of the fixed shape names, so a slide that lacks one of
        ' these shapes is never asked for it.
        If m_oCurShowSlideInfo.HasAnswerNow Then
            m_oCurrentShowSlide.Shapes.Item("AnswerNow").Visible = MsoTriState.msoFalse
        End If
        If m_oCurShowSlideInfo.HasCountdown Then
            m_oCurrentShowSlide.Shapes.Item("CountdownNew").Visible = MsoTriState.msoFalse
        End If
        If m_oCurShowSlideInfo.HasResponseCounter Then
            m_oCurrentShowSlide.Shapes.Item("ResponseCounter").Visible = MsoTriState.msoFalse
        End If
        ' Stopping the timer here keeps later ticks from working on a poll that is closing.
        If m_oResponseTimer.Enabled Then
            m_oResponseTimer.Stop()
        End If
        ' Or evaluates both sides, and either open source is enough; both EndPolling calls then
        ' run whichever source was open.
        If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then
            ' lPrevResponses is read before the devices close polling. lNumResponses is read after
            ' EndPolling, decides whether the responses are processed and is stored as
            ' TotalResponses further down.
            lPrevResponses = m_oResponseDevices.ResponseCount
            m_oResponseDevices.EndPolling()
            m_oKeySim.EndPolling()
            lNumResponses = m_oResponseDevices.ResponseCount
            ' From here the flag, not the sources' PollingOpen state, decides whether results are
            ' processed, because both sources have just been closed.
            bResponsesGathered = True
        End If

        If bResponsesGathered Then
            DeleteLastEvent()
            ' The showbar is taken out of polling mode here; its buttons are refreshed by
            ' ChangeButtonState at the end of the method.
            m_oShowbar.Polling = False

            If m_oSettings.PresentationSettings.EnablePresentervPad Then
                ' A failed send is ignored, so an unreachable presenter link does not stop results
                ' processing.
                Try
                    vPadPresHost.Send(System.Text.Encoding.UTF8.GetBytes("vp2POLL_|FALSE_]"))
                Catch ex As Exception
                End Try
            End If

            ' With zero responses no data is written and no chart is built; a question slide only
            ' gets TotalResponses set to 0 in the Else branch.
            If lNumResponses > 0 Then
                sResponses = m_oResponseDevices.GetResponses
                lStartTime = m_oResponseDevices.PollingStartTime
                lEndTime = m_oResponseDevices.PollingEndTime
                ' The question record is written before any participant list update and before the
                ' slide tags and charts are changed.
                m_oData.WriteQuestion()

                'if current polling participant list is not the regular 1 participant list then we need to write out responses to all those lists.
                If (m_oToolBarMenus.ParticipantsIndex = 2 OrElse m_oToolBarMenus.ParticipantsIndex > 2 OrElse (m_oToolBarMenus.InputSourceIndex <> 1 And m_oToolBarMenus.ParticipantsIndex > 1)) Then
                    m_oData.UpdateParticipantList()
                End If

                m_oCurrentShowSlide.Tags.Add("ResponsesGathered", "True")
                'add in update for stat objects
                If m_oCurShowSlideInfo.HasStatObject Then
                    m_oStatObjects.UpdateStatObjects(m_oCurrentShowSlide, sResponses)
                End If

                ' TotalResponses uses the count read after the devices closed polling, not
                ' lPrevResponses.
                m_oCurrentShowSlide.Tags.Add("TotalResponses", lNumResponses)

                ' Only Q, F and E slides get further processing; M, W and any other SlideType
                ' value fall through with nothing done.
                Select Case m_oCurrentShowSlide.Tags.Item("SlideType")
                    Case "Q"
                        Try
                            ' The answer count passed is the number of paragraphs in TPAnswers,
                            ' for example 4 for four answer lines.
                            BuildChartStrings(m_oCurrentShowSlide, sResponses, lStartTime, lEndTime, m_oCurrentShowSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs().Count)

                            If m_oData.m_oGroupInfo.HasGroups Then
                                CalculateGroupScores()
                            End If

                            If LCase(m_oCurrentShowSlide.Tags.Item("ResponsesOnly")) <> "true" Then
                                vShape = m_oCurrentShowSlide.Shapes.Item("TPChart")
                                ' Val turns the ChartType tag into the enum value. Responses-only
                                ' slides have no chart shape, so Vertical is used instead, which
                                ' later picks the Std strings.
                                vChartType = Val(vShape.Tags.Item("ChartType"))
                            Else
                                vChartType = Charts.TPChartType.Vertical
                            End If
                            ' Data-slicing errors are absorbed by their own Try, so a failure here
                            ' does not stop chart population below.
                            Try
                                'added zero based pass in
                                Dim bPriority As Boolean
                                ' The tag text is converted implicitly to Boolean; an empty tag
                                ' means no priority ranking.
                                If m_oCurrentShowSlide.Tags.Item("PriorityRanking") <> "" Then
                                    bPriority = m_oCurrentShowSlide.Tags.Item("PriorityRanking")
                                Else
                                    bPriority = False
                                End If
                                'Data Slicing
                                If Val(PPApp.Version) > 11 Then 'office 2007 or higher
                                    ' When ZeroBased is set, its tag text is passed through
                                    ' implicit conversion; otherwise False is passed.
                                    If (m_oCurrentShowSlide.Tags.Item("ZeroBased") <> vbNullString) Then
                                        m_oDataSlicing.Add(m_oCurrentShowSlide.Tags.Item("SlideGUID"), m_oCurrentShowSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text, Split(m_oCurrentShowSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text, vbCr), sResponses, m_oCurrentShowSlide.Tags.Item("ZeroBased"), bPriority)
                                    Else
                                        m_oDataSlicing.Add(m_oCurrentShowSlide.Tags.Item("SlideGUID"), m_oCurrentShowSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text, Split(m_oCurrentShowSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text, vbCr), sResponses, False, bPriority)
                                    End If
                                Else
                                    If (m_oCurrentShowSlide.Tags.Item("ZeroBased") <> vbNullString) Then
                                        m_oDataSlicing.Add(m_oCurrentShowSlide.Tags.Item("SlideGUID"), m_oCurrentShowSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text, Split(m_oCurrentShowSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text, vbCrLf), sResponses, m_oCurrentShowSlide.Tags.Item("ZeroBased"), bPriority)
                                    Else
                                        m_oDataSlicing.Add(m_oCurrentShowSlide.Tags.Item("SlideGUID"), m_oCurrentShowSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text, Split(m_oCurrentShowSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text, vbCrLf), sResponses, False, bPriority)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            If LCase(m_oCurrentShowSlide.Tags.Item("ResponsesOnly")) <> "true" Then
                                vShape = m_oCurrentShowSlide.Shapes.Item("TPChart")
                            End If
                            ' If the slide has no ValueFormat, the presentation default is used
                            ' and saved back onto the slide, so later polls of this slide keep the
                            ' same format.
                            sFormat = m_oCurrentShowSlide.Tags.Item("ValueFormat")
                            If sFormat = "" Then
                                sFormat = m_oSettings.PresentationSettings.ChartValueFormat
                                m_oCurrentShowSlide.Tags.Add("ValueFormat", sFormat)
                            End If
                            m_oCurShowSlideInfo.CurrentFormat = sFormat
                            ' Format "0" selects the count strings, and any other format selects
                            ' the tags ending in Per. Horizontal and Offset charts take the Rev
                            ' tags, while every other chart type takes the Std tags.
                            Select Case sFormat
                                Case "0"
                                    If vChartType = Charts.TPChartType.Horizontal Or _
                                     vChartType = Charts.TPChartType.Offset Then
                                        sChartStr = m_oCurrentShowSlide.Tags.Item("ChartStringRev")
                                    Else
                                        sChartStr = m_oCurrentShowSlide.Tags.Item("ChartStringStd")
                                    End If
                                Case Else
                                    If vChartType = Charts.TPChartType.Horizontal Or _
                                     vChartType = Charts.TPChartType.Offset Then
                                        sChartStr = m_oCurrentShowSlide.Tags.Item("ChartStringRevPer")
                                    Else
                                        sChartStr = m_oCurrentShowSlide.Tags.Item("ChartStringStdPer")
                                    End If
                            End Select

                            ' With comparative links, GetLinkChartStrings gets the string chosen
                            ' above and replaces it with its own result.
                            If m_oCurrentShowSlide.Tags.Item("ComparativeLinks") <> vbNullString Then
                                sChartStr = GetLinkChartStrings(m_oCurrentShowSlide, vChartType, sFormat, sChartStr)
                            End If


                            ' The device count is the default; a non-empty ResponseCount tag
                            ' overrides it through Val, so a tag of "12" gives 12.
                            lResponseCount = m_oResponseDevices.ResponseCount
                            If m_oCurrentShowSlide.Tags.Item("ResponseCount") <> vbNullString Then
                                lResponseCount = Val(m_oCurrentShowSlide.Tags.Item("ResponseCount"))
                            End If

                            ' Responses-only slides have no chart, so the chosen string feeds
                            ' PopulatePercentages instead.
                            If LCase(m_oCurrentShowSlide.Tags.Item("ResponsesOnly")) = "true" Then
                                PopulatePercentages(m_oCurrentShowSlide, sChartStr, sFormat)
                            Else
                                ' ChartType tags "50" to "56" each select a .swf file under the
                                ' FusionCharts path and defer drawing to the dialog below. Every
                                ' other value fills the TPChart shape now.
                                Select Case vShape.Tags.Item("ChartType")
                                    Case "50" 'fusioncharts
                                        bUsingFusionChart = True
                                        sFusionChartFile = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Column3D.swf"
                                    Case "51" 'fusioncharts
                                        bUsingFusionChart = True
                                        sFusionChartFile = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Column2D.swf"
                                    Case "52" 'fusioncharts
                                        bUsingFusionChart = True
                                        sFusionChartFile = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Pie3D.swf"
                                    Case "53" 'fusioncharts
                                        bUsingFusionChart = True
                                        sFusionChartFile = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Pie2D.swf"
                                    Case "54" 'fusioncharts
                                        bUsingFusionChart = True
                                        sFusionChartFile = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Doughnut3D.swf"
                                    Case "55" 'fusioncharts
                                        bUsingFusionChart = True
                                        sFusionChartFile = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Doughnut2D.swf"
                                    Case "56" 'fusioncharts
                                        bUsingFusionChart = True
                                        sFusionChartFile = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Bar2D.swf"
                                    Case Else
                                        If m_oCharts.UseExcelCharts = False Then
                                            m_oCharts.PopulateChart(vShape, sChartStr, sFormat, lResponseCount, m_oCurrentShowSlide, False)
                                        Else
                                            ' The PopulateChart2008 path gets values separated by
                                            ' vbCr instead of vbTab, so "3" & vbTab & "5" becomes
                                            ' two lines.
                                            sChartStr = Replace(sChartStr, vbTab, vbCr)
                                            m_oCharts.PopulateChart2008(vShape, sChartStr, sFormat, lResponseCount, m_oCurrentShowSlide, False)
                                        End If
                                End Select

                                ' An empty ReviewOnly tag compares equal to Nothing in VB, so
                                ' untagged slides count as not review-only here. The settings
                                ' default used further down is not consulted.
                                If m_oCurrentShowSlide.Tags.Item("ReviewOnly") = Nothing OrElse Not CBool(m_oCurrentShowSlide.Tags.Item("ReviewOnly")) Then
                                    'update web viewers
                                    If m_oResponseDevices.m_oWebPadHost IsNot Nothing AndAlso m_oResponseDevices.m_oWebPadHost.IsConnected Then
                                        ' Web viewers always get the ChartStringStd values,
                                        ' whatever format was chosen above. A non-numeric entry
                                        ' makes CDbl throw, and the outer Catch then skips the
                                        ' remaining chart steps.
                                        sFusionChartChoices = Split(m_oCurrentShowSlide.Tags.Item("ChartStringStd"), vbTab)
                                        ' An upper bound of Length - 1 gives one slot per choice,
                                        ' for example indexes 0 to 3 for four values.
                                        ReDim dFusionDataValues(sFusionChartChoices.Length - 1)
                                        ' lPrevResponses is reused here as the loop index. Its
                                        ' earlier value is not needed any more.
                                        For lPrevResponses = 0 To sFusionChartChoices.Length - 1
                                            dFusionDataValues(lPrevResponses) = CDbl(sFusionChartChoices(lPrevResponses))
                                        Next
                                        m_oResponseDevices.m_oWebPadHost.ShowResults(m_oResponseDevices.GetSlideQuestion(m_oCurrentShowSlide), dFusionDataValues, lResponseCount)
                                    End If
                                End If

                                If bUsingFusionChart Then

                                    ' Here the presentation setting is the default and a non-empty
                                    ' slide tag overrides it. When review-only, the else branch
                                    ' below builds a standard chart in place of the dialog.
                                    Dim bReviewOnly As Boolean = m_oSettings.PresentationSettings.ReviewOnly
                                    If (m_oCurrentShowSlide.Tags.Item("ReviewOnly") <> String.Empty) Then
                                        bReviewOnly = CBool(m_oCurrentShowSlide.Tags.Item("ReviewOnly"))
                                    End If

                                    If bReviewOnly = False Then
                                        Dim bSuccess As Boolean = True

                                        Dim m_iCurrentSlideNumber As Integer
                                        Try
                                            m_iCurrentSlideNumber = PPApp.SlideShowWindows(1).View.LastSlideViewed.SlideIndex
                                        Catch ex As Exception
                                        End Try

                                        If bSuccess = True Then
                                            Try
                                                ' The flag is True only while the dialog is up. It
                                                ' is reset after the dialog closes and also in the
                                                ' Catch, so an exception does not leave it set.
                                                m_bFusionChartsDisplayed = True
                                                Dim frmFusionCharts As New frmFusionCharts(True, Integer.Parse(vShape.Tags.Item("ChartType")))
                                                m_oCharts.PopulateFusionChartNETForm(frmFusionCharts.oFusionChart, sChartStr, sFormat, lResponseCount, m_oCurrentShowSlide, sFusionChartFile, False, Integer.Parse(vShape.Tags.Item("ChartType")))

                                                ' ShowDialog blocks until the dialog closes, and
                                                ' m_bNavigateForward is read before the form is
                                                ' closed and disposed.
                                                frmFusionCharts.ShowDialog()
                                                Dim bNavigateForward As Boolean = frmFusionCharts.m_bNavigateForward

                                                frmFusionCharts.Close()
                                                frmFusionCharts.Dispose()
                                                frmFusionCharts = Nothing
                                                m_bFusionChartsDisplayed = False

                                                ' The show advances only if the dialog asked for it,
                                                ' which is why the auto-advance step below is
                                                ' skipped for these chart types.
                                                If bNavigateForward Then
                                                    PPApp.SlideShowWindows(1).View.Next()
                                                End If

                                                Dim bRestoreChart As Boolean = False
                                                ' The chart shape is made visible again once the
                                                ' dialog is gone.
                                                m_oCurrentShowSlide.Shapes.Item("TPChart").Visible = True
                                                ' The tag text is converted implicitly to Boolean;
                                                ' without the tag the chart keeps its current size.
                                                If m_oCurrentShowSlide.Tags.Item("RestoreChart") <> vbNullString Then
                                                    bRestoreChart = m_oCurrentShowSlide.Tags.Item("RestoreChart")
                                                End If
                                                If bRestoreChart Then
                                                    Dim sngFusionChartHeight As Single
                                                    Dim sngFusionChartWidth As Single
                                                    ' Val gives 0 for a missing or non-numeric size tag.
                                                    sngFusionChartHeight = Val(m_oCurrentShowSlide.Tags.Item("ChartHeight"))
                                                    sngFusionChartWidth = Val(m_oCurrentShowSlide.Tags.Item("ChartWidth"))
                                                    m_oCurrentShowSlide.Shapes.Item("TPChart").Height = sngFusionChartHeight
                                                    m_oCurrentShowSlide.Shapes.Item("TPChart").Width = sngFusionChartWidth
                                                    ' Resetting the tag to False makes the size restore
                                                    ' run once per request.
                                                    m_oCurrentShowSlide.Tags.Add("RestoreChart", "False")
                                                End If
                                            Catch ex As Exception
                                                m_bFusionChartsDisplayed = False
                                            End Try
                                        End If

                                    Else
                                        ' A ChartLabels tag of 1 turns the review chart option on;
                                        ' without the tag, the Bullets setting decides.
                                        Dim bReviewChart As Boolean = False
                                        If m_oCurrentShowSlide.Tags.Item("ChartLabels") <> vbNullString Then
                                            If Val(m_oCurrentShowSlide.Tags.Item("ChartLabels")) = 1 Then
                                                bReviewChart = True
                                            End If
                                        Else
                                            If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then
                                                bReviewChart = True
                                            End If
                                        End If
                                        ' A StandardChartType not listed here leaves eStdChartType
                                        ' at its default enum value.
                                        Select Case m_oSettings.PresentationSettings.StandardChartType
                                            Case TPPresentationSettings.TPStdCharts.DistributedPie
                                                eStdChartType = Charts.TPChartType.DisPie
                                            Case TPPresentationSettings.TPStdCharts.Doughnut
                                                eStdChartType = Charts.TPChartType.Doughnut
                                            Case TPPresentationSettings.TPStdCharts.Horizontal
                                                eStdChartType = Charts.TPChartType.Horizontal
                                            Case TPPresentationSettings.TPStdCharts.Offset
                                                eStdChartType = Charts.TPChartType.Offset
                                            Case TPPresentationSettings.TPStdCharts.Pie
                                                eStdChartType = Charts.TPChartType.Pie
                                            Case TPPresentationSettings.TPStdCharts.Vertical
                                                eStdChartType = Charts.TPChartType.Vertical
                                        End Select
                                        If m_oCharts.UseExcelCharts = False Then
                                            ' The standard chart is inserted, fetched by its
                                            ' TPChart name, filled while hidden and kept hidden,
                                            ' and then the show moves to the next slide.
                                            m_oCharts.InsertChart(m_oCurrentShowSlide, False, eStdChartType, bReviewChart, False, True, False, False)
                                            vShape = m_oCurrentShowSlide.Shapes.Item("TPChart")
                                            vShape.Visible = MsoTriState.msoFalse
                                            m_oCharts.PopulateChart(vShape, sChartStr, sFormat, lResponseCount, m_oCurrentShowSlide, False)
                                            vShape.Visible = MsoTriState.msoFalse
                                            PPApp.SlideShowWindows(1).View.Next()
                                        Else
                                            m_oCharts.InsertChart2008(m_oCurrentShowSlide, False, eStdChartType, bReviewChart, False, True, False)
                                            vShape = m_oCurrentShowSlide.Shapes.Item("TPChart")
                                            vShape.Visible = MsoTriState.msoFalse
                                            ' The same tab-to-vbCr conversion as on the other
                                            ' PopulateChart2008 path.
                                            sChartStr = Replace(sChartStr, vbTab, vbCr)
                                            m_oCharts.PopulateChart2008(vShape, sChartStr, sFormat, lResponseCount, m_oCurrentShowSlide, False)
                                            vShape.Visible = MsoTriState.msoFalse
                                            PPApp.SlideShowWindows(1).View.Next()
                                        End If
                                    End If
                                End If
                            End If

                            vShape = Nothing
                        Catch ex As Exception
                        End Try
                        Try
                            ' Branch checks have their own Try, so they still run when any step in
                            ' the charting block above threw.
                            CheckBranches(m_oCurrentShowSlide)
                        Catch ex As Exception
                        End Try
                    Case "F", "E"
                        ' Only F slides fill keyword result strings; E slides go straight to group
                        ' scores and branches.
                        If m_oCurrentShowSlide.Tags.Item("SlideType") = "F" Then
                            FillResultsKeywordsStrings(m_oCurrentShowSlide, False)
                        End If

                        If m_oData.m_oGroupInfo.HasGroups Then
                            CalculateGroupScores()
                        End If

                        Try
                            CheckBranches(m_oCurrentShowSlide)
                        Catch ex As Exception
                        End Try
                    ' M and W slides need no processing after polling.
                    Case "M"
                    Case "W"
                End Select
            Else 'if no responses
                ' Question slides with no responses still get TotalResponses set to 0. Errors from
                ' Tags.Add are ignored.
                If Not m_oCurrentShowSlide Is Nothing Then
                    Select Case m_oCurrentShowSlide.Tags.Item("SlideType")
                        Case "Q" 'question
                            Try
                                m_oCurrentShowSlide.Tags.Add("TotalResponses", 0)
                            Catch ex As Exception
                            End Try
                    End Select
                End If
            End If

            ' Auto-advance runs only when requested by the caller, with a show window open and a
            ' current slide, on slides that are neither responses-only nor type F. A non-empty
            ' AutoAdvance tag overrides the presentation setting. It is skipped for the dialog
            ' chart types, whose own path handles navigation.
            If FromObject = True Then
                If PPApp.SlideShowWindows.Count > 0 Then
                    If Not m_oCurrentShowSlide Is Nothing Then
                        If Not m_oCurrentShowSlide.Tags.Item("ResponsesOnly") = "true" Then
                            If m_oCurrentShowSlide.Tags.Item("SlideType") <> "F" Then
                                Dim AutoAdv As Boolean = m_oSettings.PresentationSettings.AutoAdvance
                                If Not m_oCurrentShowSlide.Tags.Item("AutoAdvance") = "" Then
                                    AutoAdv = CBool(m_oCurrentShowSlide.Tags.Item("AutoAdvance"))
                                End If

                                If AutoAdv AndAlso Not bUsingFusionChart Then
                                    PPApp.SlideShowWindows(1).View.Next()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Runs on every call, including when no poll was open, so the showbar buttons match the
        ' current polling state.
        m_oShowbar.ChangeButtonState()
    End Sub

#End Region


End Module
End Namespace
