' Prepares a PowerPoint slide for live polling, keeps the right-click menu in step with the
' selected slide, rebuilds polling charts after a colour scheme change, and finds a paragraph by
' its top position. PrepSlideForPolling reads the slide's tags into m_oCurShowSlideInfo. It then
' walks the shapes, keeping one of each named polling shape and deleting the rest, and shrinks or
' hides the countdown, chart and table while saving their sizes in slide tags. Finally it reads
' the build list and may append an invisible click target, tracked in m_oCurLastEvent and
' m_aBuilds. The culture is switched at the start and restored in a Finally block, so it is
' restored even when a tag conversion throws.
Imports System.Windows.Forms
Imports System.Math
Imports TurningPoint.Charts
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Namespace TurningPoint
Partial Module ControlModule

#Region "Event Handlers"

    ''' <summary>
    ''' Fills the shared show state (m_oCurShowSlideInfo, m_oResponseTable, m_aBuilds,
    ''' m_oCurLastEvent) for the slide about to be polled and changes the slide itself. Shrunk
    ''' shapes are recorded in the Restore* tags.
    ''' </summary>
    Public Sub PrepSlideForPolling(ByRef oSlide As PowerPoint.Slide)
        Dim bNeedsTPLastEvent As Boolean
        Dim bMakeActive As Boolean

        bNeedsTPLastEvent = False
        bMakeActive = False

        ' SetCulture reports whether it changed anything, so RestoreCulture in the Finally runs
        ' only when needed.
        Dim bCultureChanged As Boolean = SetCulture()
        Try

        ' Each flag is only ever set to True here, when the tag is exactly "True". Any other value
        ' leaves whatever m_oCurShowSlideInfo already held.
        If oSlide.Tags("NumericResponse") = "True" Then
            m_oCurShowSlideInfo.NumericResponse = True
            ' The range bounds are assigned straight from the tag strings, with no check that they
            ' are present or numeric.
            m_oCurShowSlideInfo.RangeMin = oSlide.Tags("NRMinimum")
            m_oCurShowSlideInfo.RangeMax = oSlide.Tags("NRMaximum")
        End If

        If oSlide.Tags("SpeedScoring") = "True" Then
            m_oCurShowSlideInfo.SpeedScoring = True
        End If

        If oSlide.Tags("ZeroBased") = "True" Then
            m_oCurShowSlideInfo.ZeroBased = True
        End If

        If oSlide.Tags("Anonymous") = "True" Then
            m_oCurShowSlideInfo.Anonymous = True
        End If

        ' A missing tag defaults to one response. A non-numeric value, or one above 32767, makes
        ' CType throw, and the method then leaves through the Finally.
        If Not oSlide.Tags("NumResponses") = "" Then
            m_oCurShowSlideInfo.NumResponses = CType(oSlide.Tags("NumResponses"), Short)
        Else
            m_oCurShowSlideInfo.NumResponses = 1
        End If

        Dim nCount As Integer
        ' Cleared on every preparation so a countdown seen on an earlier slide does not carry
        ' over.
        m_bCountdownPreviouslyViewed = False
        'Make sure that we only reference slide objects for TP slides
        nCount = oSlide.Shapes.Count

        ' Walks from the last shape down to 1 so that a Delete only shifts shapes that have
        ' already been visited. Counting upward would skip the shape that slides into the deleted
        ' index.
        Do While nCount >= 1

            ' Exact name match. Once a Has* flag is set, every later shape with the same name in
            ' this walk is deleted.
            Select Case oSlide.Shapes.Item(nCount).Name
                Case "CountdownNew"
                    If Not m_oCurShowSlideInfo.HasCountdown Then ' hide
                        m_oCurShowSlideInfo.HasCountdown = True
                        ' The countdown is never made visible here. It stays shrunk until it is
                        ' restored from the tags saved below.
                        bMakeActive = False

                        oSlide.Tags.Add("RestoreCountdownTimer", "True")


                        ' CInt rounds the size, so a shape already shrunk to 0.01 reads as 0 and
                        ' is skipped. This stops a second preparation from overwriting the saved
                        ' real size with the shrunk size.
                        If CInt(oSlide.Shapes.Item(nCount).Height) <> 0 AndAlso CInt(oSlide.Shapes.Item(nCount).Width) <> 0 Then
                            oSlide.Tags.Add("CountdownHeight", CStr(oSlide.Shapes.Item(nCount).Height))
                            oSlide.Tags.Add("CountdownWidth", CStr(oSlide.Shapes.Item(nCount).Width))
                            ' Shrinks the shape rather than hiding or deleting it, so it stays on
                            ' the slide with its animations.
                            oSlide.Shapes.Item(nCount).Width = 0.01
                            oSlide.Shapes.Item(nCount).Height = 0.01
                        End If

                        Dim i As Integer
                        ' Blanks the two text parts of the countdown group so no old value shows
                        ' before the timer runs.
                        For i = 1 To oSlide.Shapes.Item(nCount).GroupItems.Count
                            If oSlide.Shapes.Item(nCount).GroupItems.Item(i).Name = "CDText" Then
                                oSlide.Shapes.Item(nCount).GroupItems.Item(i).TextFrame.TextRange.Text = ""
                            End If
                            If oSlide.Shapes.Item(nCount).GroupItems.Item(i).Name = "CDTransText" Then
                                oSlide.Shapes.Item(nCount).GroupItems.Item(i).TextFrame.TextRange.Text = ""
                            End If
                        Next
                    Else
                        ' A second countdown on the same slide is removed, leaving only the first
                        ' one found in the backward walk.
                        oSlide.Shapes.Item(nCount).Delete()
                    End If

                Case "TPChart"
                    If Not m_oCurShowSlideInfo.HasChart Then
                        m_oCurShowSlideInfo.HasChart = True
                        'We are not going to delete the Chart and place it after the slide is shown
                        'If not using excel charts for the current slide we must modify the chart in order to clear out the slide values
                        'Reloading the chart into Powerpoint upon completion of the slideshow would allow
                        'Less of an impact on Powerpoint

                        'Determine Review charts only setting for the slide, if none use the global setting
                        Dim bReviewOnly As Boolean
                        ' The global setting applies unless the slide has its own ReviewOnly tag.
                        ' CBool throws if that tag is not a boolean string.
                        bReviewOnly = m_oSettings.PresentationSettings.ReviewOnly
                        If Not (oSlide.Tags("ReviewOnly") = "") Then
                            bReviewOnly = CBool(oSlide.Tags("ReviewOnly"))
                        End If

                        ' In review-only mode the chart is hidden during polling. Otherwise
                        ' bMakeActive makes it visible below.
                        If bReviewOnly Then
                            m_oCurShowSlideInfo.ReviewOnly = True
                            oSlide.Shapes.Item(nCount).Visible = MSOTriState.msoFalse
                        Else
                            bMakeActive = True
                        End If

                    Else
                        oSlide.Shapes.Item(nCount).Delete()
                    End If

                Case "ResponseCounter"
                    If Not m_oCurShowSlideInfo.HasResponseCounter Then ' hide
                        m_oCurShowSlideInfo.HasResponseCounter = True
                        ' Called with 0 when the first response counter is found, before polling
                        ' starts.
                        m_oResponseReminders.IncrementRespCounter(0)
                        bMakeActive = True
                    Else
                        oSlide.Shapes.Item(nCount).Delete()
                    End If

                Case "AnswerNow" ' We have to manipulate this so that it knows that it is hidden
                    If Not m_oCurShowSlideInfo.HasAnswerNow Then ' hide
                        m_oCurShowSlideInfo.HasAnswerNow = True
                        bMakeActive = True
                    Else
                        oSlide.Shapes.Item(nCount).Delete()
                    End If

                ' ResponseGrid and NonResponseGrid share the HasTable flag. Only one table of
                ' either kind survives, and any later table of either name is deleted.
                Case "ResponseGrid"
                    If Not m_oCurShowSlideInfo.HasTable Then ' hide
                        m_oCurShowSlideInfo.HasTable = True
                        m_oCurShowSlideInfo.TableName = oSlide.Shapes.Item(nCount).Name
                        ' Keeps a reference to the live table shape for m_oResponseTable while the
                        ' shape itself stays hidden.
                        m_oResponseTable.m_oCurrentTable = oSlide.Shapes.Item(nCount)
                        oSlide.Shapes.Item(nCount).Visible = MSOTriState.msoFalse
                    Else
                        oSlide.Shapes.Item(nCount).Delete()
                    End If

                Case "NonResponseGrid"
                    If Not m_oCurShowSlideInfo.HasTable Then ' hide
                        m_oCurShowSlideInfo.HasTable = True
                        m_oCurShowSlideInfo.TableName = oSlide.Shapes.Item(nCount).Name
                        m_oResponseTable.m_oCurrentTable = oSlide.Shapes.Item(nCount)
                        oSlide.Shapes.Item(nCount).Visible = MSOTriState.msoFalse
                    Else
                        oSlide.Shapes.Item(nCount).Delete()
                    End If
                Case Else
                    ' These are substring tests, and StatObject is tested first, so a name
                    ' containing both words counts as a StatObject.
                    If oSlide.Shapes.Item(nCount).Name.IndexOf("StatObject") > -1 Then ' non Response shape
                        m_oCurShowSlideInfo.HasStatObject = True
                        bMakeActive = True
                    ElseIf oSlide.Shapes.Item(nCount).Name.IndexOf("Message") > -1 Then
                        ' An unanimated Message shape means the text is sent as soon as the slide
                        ' is prepared. A failed send is ignored so preparation goes on.
                        If oSlide.Shapes.Item(nCount).AnimationSettings.Animate = MSOTriState.msoFalse Then 'User has indicated to send
                            'message during slide show so fire it.
                            Try
                                m_oResponseDevices.SendTextMessage(oSlide.Shapes.Item(nCount).Tags("TextMessage"), "")
                            Catch ex As Exception
                            End Try
                        End If
                    End If
            End Select
            ' bMakeActive is only set in branches that keep the shape, so nCount still points at
            ' that shape. It is reset on each pass so it cannot leak to the next shape.
            If bMakeActive Then
                If oSlide.Shapes.Item(nCount).Visible = MSOTriState.msoFalse Then ' hide
                    oSlide.Shapes.Item(nCount).Visible = MSOTriState.msoTrue
                    oSlide.Shapes.Item(nCount).ZOrder(MsoZOrderCmd.msoBringToFront)
                End If
                bMakeActive = False
            End If

            nCount -= 1
        Loop

        'Idiosyncracy in the PPT to adjust the size of the charts based on the Responses.
        Try
            ' Item("TPChart") throws when the slide has no chart. The Try turns that into "no Mac
            ' geometry recorded" and leaves the m_dShape* fields unchanged.
            If oSlide.Shapes.Item("TPChart").Tags("Mac") = "True" Then
                m_dShapeHeight = oSlide.Shapes.Item("TPChart").Height
                m_dShapeWidth = oSlide.Shapes.Item("TPChart").Width
                m_dShapeTop = oSlide.Shapes.Item("TPChart").Top
                m_dShapeLeft = oSlide.Shapes.Item("TPChart").Left
            End If
        Catch ex As Exception
        End Try
        ' By this point at most one TPChart remains, so lookup by name finds the shape that was
        ' kept.
        If m_oCurShowSlideInfo.HasChart Then
            ' Chart type tags 50 through 56 are compared as strings and treated like the
            ' countdown: flagged for restore, sizes saved and the shape shrunk. The same guard
            ' against an already-shrunk chart applies.
            If oSlide.Shapes.Item("TPChart").Tags("ChartType") = "50" Or _
            oSlide.Shapes.Item("TPChart").Tags("ChartType") = "51" Or _
            oSlide.Shapes.Item("TPChart").Tags("ChartType") = "52" Or _
            oSlide.Shapes.Item("TPChart").Tags("ChartType") = "53" Or _
            oSlide.Shapes.Item("TPChart").Tags("ChartType") = "54" Or _
            oSlide.Shapes.Item("TPChart").Tags("ChartType") = "55" Or _
            oSlide.Shapes.Item("TPChart").Tags("ChartType") = "56" Then
                oSlide.Tags.Add("RestoreChart", "True")
                If CInt(oSlide.Shapes.Item("TPChart").Height) <> 0 AndAlso CInt(oSlide.Shapes.Item("TPChart").Width) <> 0 Then

                    oSlide.Tags.Add("ChartHeight", CStr(oSlide.Shapes.Item("TPChart").Height))
                    oSlide.Tags.Add("ChartWidth", CStr(oSlide.Shapes.Item("TPChart").Width))
                    oSlide.Shapes.Item("TPChart").Width = 0.01
                    oSlide.Shapes.Item("TPChart").Height = 0.01
                End If
            ElseIf Not m_oCharts.UseExcelCharts Then ' clear chart
                Dim oChart As Graph.Chart
                Try
                    ' Opens the embedded Graph object, clears datasheet row 2, pushes the change
                    ' and quits the Graph server. Any failure on the way is ignored and the chart
                    ' is left as it was.
                    oChart = oSlide.Shapes.Item("TPChart").OLEFormat.Object
                    oChart.Application.DataSheet.Rows(2).clearcontents()
                    oChart.Application.Update()
                    oChart.Application.Quit()
                    ReleaseCOMObjects(oChart)
                Catch ex As Exception
                End Try
            End If

        End If

        'Get builds if any
        If Val(PPApp.Version) > 9.0 Then
            ' m_aBuilds is read right after this step. CountBuilds is wrapped so that its failure
            ' on older versions does not stop preparation.
            CheckTimeline(oSlide.SlideIndex)
        Else
            Try
                CountBuilds(oSlide.SlideIndex)
            Catch ex As Exception
            End Try
        End If

        ' New code which allows users to launch new types of questions anytime during the slide show
        ' without having to know which slide during the slide show has the Change Question master buildevent
        ' NOTE: This code is dependent upon CorShape naming which is so named (to cover up spelling error)
        ' We dont do this check for a chart in the same slide as of 4.3 - TPChart handles are getting recycled by powerpoint so we never know when it 
        ' has a chart in the current slide  

        If m_aBuilds.Contains("TPChart") Then

            ' Scans builds from the end. If TPChart comes after every countdown, answer-now and
            ' counter build, no extra event is needed. For example, [AnswerNow, TPChart] stops at
            ' TPChart, leaving False, while [TPChart, AnswerNow] stops at AnswerNow and sets True.
            For nCount = m_aBuilds.Count - 1 To 0 Step -1
                If m_aBuilds.Item(nCount) = "TPChart" Then
                    Exit For
                ElseIf m_aBuilds.Item(nCount) = "CountdownNew" Or _
                       m_aBuilds.Item(nCount) = "AnswerNow" Or _
                       m_aBuilds.Item(nCount) = "ResponseCounter" Then
                    bNeedsTPLastEvent = True
                    Exit For
                End If
            Next

        Else

            ' With no chart build, the extra event is needed unless some build name contains
            ' "CorShape".
            bNeedsTPLastEvent = True
            For nCount = m_aBuilds.Count - 1 To 0 Step -1

                If Convert.ToString(m_aBuilds.Item(nCount)).IndexOf("CorShape") <> -1 Then
                    bNeedsTPLastEvent = False
                    Exit For
                End If
            Next
        End If

        If bNeedsTPLastEvent Then
            ' A 1x1 rectangle at the top-left corner with full transparency and no outline. It is
            ' an invisible shape whose appear effect serves as the slide's final click.
            m_oCurLastEvent = oSlide.Shapes.AddShape(MSOAutoShapeType.msoShapeRectangle, _
                                0, 0, 1, 1)

            m_oCurLastEvent.Fill.Transparency = 1
            m_oCurLastEvent.Line.Visible = MSOTriState.msoFalse
            'Disable this due to Microsoft issue http://support.microsoft.com/kb/886406 - Patched with service pack 2
            If Val(PPApp.Version) > 9.0 Then
                ' Index -1 appends the effect at the end of the main sequence, triggered on a
                ' click.
                oSlide.TimeLine.MainSequence.AddEffect(m_oCurLastEvent, PowerPoint.MsoAnimEffect.msoAnimEffectAppear, _
                                                         PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, _
                                                         PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, _
                                                         -1)
            Else
                ' Older versions have no timeline object, so the legacy animation flag is used
                ' instead.
                m_oCurLastEvent.AnimationSettings.Animate = MSOTriState.msoTrue
            End If
            ' Recorded in the build list so later build handling sees the added final event.
            m_aBuilds.Add("TPLastEvent")

        Else
            ' Cleared so a last-event shape from a previous slide is not reused.
            m_oCurLastEvent = Nothing
        End If

        ' Branch shapes are added only when the slide has a non-empty Branches tag.
        If oSlide.Tags("Branches") <> "" Then
            AddBranchShape(oSlide)
        End If


        Finally
        If bCultureChanged Then RestoreCulture()
        End Try

    End Sub

    ''' <summary>
    ''' Right-click handler. It records the clicked slide as m_oCurrentSlide, then sets which
    ''' context-menu items show for it. Any exception is swallowed so the right-click is never
    ''' blocked.
    ''' </summary>
    Private Sub PPApp_WindowBeforeRightClick(ByVal Sel As PowerPoint.Selection, ByRef Cancel As Boolean) Handles PPApp.WindowBeforeRightClick
        Try
            If Sel.Type = PowerPoint.PpSelectionType.ppSelectionSlides Then
                ' Only the first slide of a multi-slide selection becomes current.
                If Sel.SlideRange.Count > 0 Then m_oCurrentSlide = Sel.SlideRange.Item(1)
            End If

            ' Versions above 11 use a single pair of calls: hide the thumbnail items, then show
            ' them only for slides with a SlideGUID.
            If Val(PPApp.Version) > 11.0 Then
                m_oToolBarMenus.SetRCThumbnail2008Invisible()
                If Sel.Type = PowerPoint.PpSelectionType.ppSelectionSlides Then
                    If Sel.SlideRange.Item(1).Tags("SlideGUID") <> "" Then
                        m_oToolBarMenus.SetRCThumbnail2008Visible()
                    End If
                End If
            Else
                ' Every item is hidden first, so nothing stays visible from the previous
                ' right-click. The checks below then switch items back on.
                m_oToolBarMenus.btnDemographic.Visible = False
                m_oToolBarMenus.btnPR.Visible = False
                m_oToolBarMenus.DemoteItemsVisible = False
                m_oToolBarMenus.DefCorICorItemsVisible = False
                m_oToolBarMenus.AnswerValueItemsVisible = False
                m_oToolBarMenus.btnResetValues.Visible = False
                m_oToolBarMenus.btnResetValues2.Visible = False
                m_oToolBarMenus.CountdownSoundItemsVisible = False
                m_oToolBarMenus.DemographicItemVisible = False
                m_oToolBarMenus.PriorityRankingItemVisible = False
                m_oToolBarMenus.MultipleResponseItemVisible = False
                m_oToolBarMenus.NotDemoItemVisible = False

                ' The selection type is tested first, so SlideRange is only read when something is
                ' selected.
                If Not Sel.Type = PowerPoint.PpSelectionType.ppSelectionNone AndAlso Sel.SlideRange.Count > 0 Then

                    If Sel.SlideRange.Item(1).Tags("SlideGUID") <> "" Then

                        ' Any polling slide except type W gets the demote items. Types Q and F
                        ' also get the correct/incorrect items, and only Q gets the
                        ' multiple-response, demographic and priority items.
                        If Sel.SlideRange.Item(1).Tags("SlideType") <> "W" Then
                            m_oToolBarMenus.DemoteItemsVisible = True
                            If Sel.SlideRange.Item(1).Tags("SlideType") = "Q" Or _
                                Sel.SlideRange.Item(1).Tags("SlideType") = "F" Then
                                m_oToolBarMenus.DefCorICorItemsVisible = True
                            End If

                            If Sel.SlideRange.Item(1).Tags("SlideType") = "Q" Then
                                m_oToolBarMenus.MultipleResponseItemVisible = True

                                ' At slide level the Demographic item shows unless the tag is
                                ' exactly "True", including when the tag is empty. The
                                ' PriorityRanking block below follows the same rule.
                                If Not Sel.SlideRange.Item(1).Tags("Demographic") Is Nothing Then
                                    If Not Sel.SlideRange.Item(1).Tags("Demographic") = "" Then
                                        If Sel.SlideRange.Item(1).Tags("Demographic") = "True" Then
                                            m_oToolBarMenus.DemographicItemVisible = False
                                        Else
                                            m_oToolBarMenus.DemographicItemVisible = True
                                        End If
                                    Else
                                        m_oToolBarMenus.DemographicItemVisible = True
                                    End If
                                Else
                                    m_oToolBarMenus.DemographicItemVisible = True
                                End If

                                If Not Sel.SlideRange.Item(1).Tags("PriorityRanking") Is Nothing Then
                                    If Not Sel.SlideRange.Item(1).Tags("PriorityRanking") = "" Then
                                        If Sel.SlideRange.Item(1).Tags("PriorityRanking") = "True" Then
                                            m_oToolBarMenus.PriorityRankingItemVisible = False
                                        Else
                                            m_oToolBarMenus.PriorityRankingItemVisible = True
                                        End If
                                    Else
                                        m_oToolBarMenus.PriorityRankingItemVisible = True
                                    End If
                                Else
                                    m_oToolBarMenus.PriorityRankingItemVisible = True
                                End If
                            End If

                            ' ShapeRange throws when no shape is selected. This inner Try keeps
                            ' the slide-level choices already made.
                            Try
                                If Sel.ShapeRange.Item(1).Name = "TPAnswers" Then
                                    ' Paragraphs(-1, -1) covers all paragraphs of the selected
                                    ' text. At least one is needed before the answer-value items
                                    ' apply.
                                    If Sel.TextRange.Paragraphs(-1, -1).Count > 0 Then

                                        ' Answer-value items appear for the answers shape only
                                        ' when text itself is selected. The reset buttons appear
                                        ' for any selection of it.
                                        If Sel.Type = PowerPoint.PpSelectionType.ppSelectionText Then
                                            m_oToolBarMenus.AnswerValueItemsVisible = True
                                        End If

                                        m_oToolBarMenus.btnResetValues.Visible = True
                                        m_oToolBarMenus.btnResetValues2.Visible = True

                                        ' On the answers shape, an empty or missing Demographic
                                        ' tag hides the item. At slide level the same case shows
                                        ' it.
                                        If Not Sel.SlideRange.Item(1).Tags("Demographic") Is Nothing Then
                                            If Not Sel.SlideRange.Item(1).Tags("Demographic") = "" Then
                                                If Sel.SlideRange.Item(1).Tags("Demographic") = "True" Then
                                                    m_oToolBarMenus.DemographicItemVisible = False
                                                Else
                                                    m_oToolBarMenus.DemographicItemVisible = True
                                                End If
                                            Else
                                                m_oToolBarMenus.DemographicItemVisible = False
                                            End If
                                        Else
                                            m_oToolBarMenus.DemographicItemVisible = False
                                        End If

                                        If Not Sel.SlideRange.Item(1).Tags("PriorityRanking") Is Nothing Then
                                            If Not Sel.SlideRange.Item(1).Tags("PriorityRanking") = "" Then
                                                If Sel.SlideRange.Item(1).Tags("PriorityRanking") = "True" Then
                                                    m_oToolBarMenus.PriorityRankingItemVisible = False
                                                Else
                                                    m_oToolBarMenus.PriorityRankingItemVisible = True
                                                End If
                                            Else
                                                m_oToolBarMenus.PriorityRankingItemVisible = True
                                            End If
                                        Else
                                            m_oToolBarMenus.PriorityRankingItemVisible = True
                                        End If

                                    End If
                                ElseIf Sel.ShapeRange.Item(1).Name = "CountdownNew" Then
                                    m_oToolBarMenus.CountdownSoundItemsVisible = True
                                ElseIf Sel.ShapeRange.Item(1).Name.Contains("Picture Choice") Then
                                    m_oToolBarMenus.AnswerValueItemsVisible = True

                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only writes a line to the console.
    ''' </summary>
    Private Sub PPApp_PresentationPrint(ByVal Pres As PowerPoint.Presentation) Handles PPApp.PresentationPrint
        Console.WriteLine("PPApp_PresentationPrint" & vbCrLf)
    End Sub

    ''' <summary>
    ''' After a colour scheme change on versions above 11, it rebuilds the chart on every polling
    ''' slide in the range, with a progress form shown during the work.
    ''' </summary>
    Private Sub PPApp_ColorSchemeChanged(ByVal SldRange As PowerPoint.SlideRange) Handles PPApp.ColorSchemeChanged

        If Val(PPApp.Version) > 11.0 Then
            Dim oPBarForm As New frmProgress
            Dim oSlide As PowerPoint.Slide
            Dim oChartShp As PowerPoint.Shape = Nothing
            oPBarForm.lblCaption.Text = DISPLAYTEXT("Parser-ProgessDblChk")
            oPBarForm.PBar.Value = 0
            ' The maximum counts all slides in the range, but the bar only advances for slides
            ' with a SlideGUID. That is why it is forced to the maximum at the end.
            oPBarForm.PBar.Maximum = SldRange.Count
            oPBarForm.Show()
            ' Lets the progress form paint before the loop begins.
            Application.DoEvents()

            For Each oSlide In SldRange
                If Not oSlide.Tags("SlideGUID") = "" Then
                    Try
                        ' The bar advances before the chart lookup. A polling slide with no
                        ' TPChart throws at Item, is counted, and is skipped without a message.
                        oPBarForm.PBar.Value = oPBarForm.PBar.Value + 1
                        oChartShp = oSlide.Shapes.Item("TPChart")
                        Dim oType As TPChartType = CInt(Val(oChartShp.Tags("ChartType")))
                        Dim bLabels As Boolean = False

                        ' A slide tag of 1 turns labels on and any other non-empty value turns
                        ' them off. With no tag, labels follow the global setting and are on only
                        ' for Bullets.
                        If Not oSlide.Tags("ChartLabels") = "" Then
                            If Val(oSlide.Tags("ChartLabels")) = 1 Then
                                bLabels = True
                            End If
                        Else
                            If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then bLabels = True
                        End If
                        m_oCharts.InsertChart(oSlide, True, TPChartType.Update, bLabels, False, True, True, False)

                    Catch ex As Exception
                    Finally
                        ' The shape reference is released after each slide, whether or not the
                        ' rebuild worked.
                        ReleaseCOMObjects(oChartShp)

                    End Try

                End If
            Next
            oPBarForm.PBar.Value = oPBarForm.PBar.Maximum
            oPBarForm.Close()
            oSlide = Nothing
            oChartShp = Nothing
            oPBarForm = Nothing
        End If
    End Sub
#End Region

#Region "Utils Needed in multiple modules"

    ''' <summary>
    ''' Returns the 1-based index of the first paragraph whose BoundTop exactly equals BTop, or -1
    ''' if none matches. For example, with tops 100, 130.5 and 161, a BTop of 130.5 gives 2 and a
    ''' BTop of 130 gives -1. The match is exact equality on Single values.
    ''' </summary>
    Public Function GetParagraphIndexFromBHTop(ByRef oTextRange As PowerPoint.TextRange, ByVal BTop As Single) As Integer
        Dim nCount As Integer
        For nCount = 1 To oTextRange.Paragraphs(-1, -1).Count
            If oTextRange.Paragraphs(nCount).BoundTop = BTop Then
                Return nCount
            End If
        Next
        Return -1
    End Function

#End Region

End Module
End Namespace
