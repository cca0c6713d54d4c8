' Reacts to the slide show moving to a new slide. It first closes any poll that is still open,
' then resets the outgoing slide's display state and hides helper windows. If the incoming slide
' has a SlideGUID tag, it becomes m_oCurrentShowSlide, and its SlideType tag decides what happens
' next: fill a score, race, chart or channel slide, or open a new poll on the selected input
' source. A slide without that tag clears the current-slide state and hides the showbar and
' display bar. Finally it may insert a finish-line slide, logs the slide change, may step back one
' slide, and gives focus back to the show window.
#If Win32 Then
Imports OpenLicense
#End If
Imports System.Text.RegularExpressions
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.Office.Interop
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Windows.Forms
Imports TurningPoint.QPDataClass

Imports System.Security
Imports System.Drawing
Imports ZaltaRo
Imports ChilkatDotNet.Chilkat
Imports System.Text
Imports Excel = Microsoft.Office.Interop.Excel
Namespace TurningPoint
Partial Module ControlModule

#Region "   PPApp Events"
    ''' <summary>
    ''' Wn.View.Slide is the slide that has just been shown. m_oCurrentShowSlide still holds the
    ''' previous managed slide until it is reassigned further down. The whole body sits inside a
    ''' catch-all Try, so any exception silently ends the handler partway through.
    ''' </summary>
    Public Sub PPApp_SlideShowNextSlide(ByVal Wn As PowerPoint.SlideShowWindow) Handles PPApp.SlideShowNextSlide
        Try
            ' m_bDontClosePolling is a one-shot flag. When it is set, this call clears it and
            ' returns at once, so the open poll and all slide state stay as they are for exactly
            ' one slide change.
            If m_bDontClosePolling Then
                m_bDontClosePolling = False

                Return
            End If

            ' m_bAlreadyHitChart is reset on every slide change that gets past the flag check
            ' above.
            m_bAlreadyHitChart = False

            ' Or evaluates both PollingOpen properties. Closing the poll here means every path
            ' below starts with no poll open. If no poll was open, a connected web pad host is
            ' still told that polling is closed.
            If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then
                EndPolling(False)
            Else
                If m_oResponseDevices.m_oWebPadHost IsNot Nothing Then
                    If m_oResponseDevices.m_oWebPadHost.IsConnected Then
                        m_oResponseDevices.m_oWebPadHost.ShowPollingClosed()
                    End If
                End If

            End If

            Dim sPreviousScores(,) As String
            Dim sCurScores(,) As String
            Dim iChartNumber As Integer
            Dim sResponseType As String
            Dim i As Short
            Dim j As Short
            Dim k As Short
            Dim bShowRevealAnswers As Boolean
            Dim bIsDemo As Boolean
            Dim iNumResponses As Integer
            Dim bContinue As Boolean

            ' i, j and k become the second, fourth and fifth arguments of StartPolling. i starts
            ' from the presentation's NumResponses setting and can be overridden by the slide's
            ' NumResponses tag. j and k start at 1 and 10; word cloud, data-slicing and moment
            ' slides replace k.
            i = CShort(m_oSettings.PresentationSettings.NumResponses)
            j = 1
            k = 10
            iNumResponses = -1
            ' bIsDemo starts from the AllowDuplicates setting. Word cloud slides force it to
            ' False, and the slide's AllowDuplicates tag overrides either value.
            bIsDemo = m_oSettings.PresentationSettings.AllowDuplicates
            ' bContinue is the accumulate flag passed to the score functions. Team and participant
            ' slides set it to False unless their AccumulatePoints tag is "True".
            bContinue = True

            ' Collects the point values of a data-slicing or text slide so that
            ' CalculateSlideMaxPoints can derive m_dPrevSlideMaxPoints.
            Dim oPreviousValues As New List(Of Double)

            ' m_oCurrentShowSlide still refers to the slide being left here. Its animations are
            ' restored, and on review-only chart slides the TPChart shape is made visible again.
            If Not (m_oCurrentShowSlide Is Nothing) Then
                ReAnimateShapes()
                If m_oCurShowSlideInfo.HasChart Then
                    If m_oCurShowSlideInfo.ReviewOnly Then
                        Try
                            ' Looking up a shape by a name that does not exist raises an error,
                            ' which is ignored here.
                            m_oCurrentShowSlide.Shapes.Item("TPChart").Visible = True
                        Catch ex As Exception

                        End Try
                    End If
                    
                End If
                ' Resets the AnonymousTemp tag of the outgoing slide to "False".
                m_oCurrentShowSlide.Tags.Add("AnonymousTemp", "False")
            End If

            Try
                If Not (m_oCurrentShowSlide Is Nothing) Then
                    ' Applies only when the outgoing slide is of type F or E and the host reports
                    ' version 10. In that case the stored m_oCurLastEvent is deleted and released.
                    ' Any error in this block is ignored.
                    If m_oCurrentShowSlide.Tags.Item("SlideType") = "F" Or m_oCurrentShowSlide.Tags.Item("SlideType") = "E" Then
                        If Val(PPApp.Version) = 10 And m_oCurLastEvent IsNot Nothing Then
                            m_oCurLastEvent.Delete()
                            m_oCurLastEvent = Nothing
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try

            ' Hiding the display bar also clears the data-slicing selection: question and answer
            ' go to -1 and the group to an empty string.
            If Not (m_oDisplayBar Is Nothing) Then
                If m_oDisplayBar.Visible Then
                    m_oDataSlicing.SelectedQuestion = -1
                    m_oDataSlicing.SelectedAnswer = -1
                    m_oDataSlicing.SelectedGroup = ""
                    m_oDisplayBar.Visible = False
                End If
            End If

            ' Showing the last slide marks the race as won. This handler never clears
            ' m_bRacingGameWon again.
            If Wn.View.Slide.SlideIndex = PPApp.ActivePresentation.Slides.Count Then
                m_bRacingGameWon = True
            End If

            ' Once the race is won, a TR slide directly after the current one is hidden so the
            ' show skips it. Moving on then lands on the next slide, which fires this event again
            ' and hides its own TR successor. Example: slides 8, 9 and 10 are all TR and 7 is the
            ' current slide. Slide 8 is hidden, the show lands on 9, which hides 10, and so on.
            If m_bRacingGameWon Then
                If m_oSettings.PresentationSettings.SkipRemainingRaceSlides Then
                    If PPApp.ActivePresentation.Slides.Count > Wn.View.Slide.SlideIndex Then
                        If PPApp.ActivePresentation.Slides.Item(Wn.View.Slide.SlideIndex + 1).Tags.Item("SlideType") = "TR" Then
                            PPApp.ActivePresentation.Slides.Item(Wn.View.Slide.SlideIndex + 1).SlideShowTransition.Hidden = True
                        End If
                    End If
                End If
            End If

            ' Closes and drops the anonymous-response form from the previous slide.
            If Not m_oShowbar.m_ofrmAnonymous Is Nothing Then
                m_oShowbar.m_ofrmAnonymous.Visible = False
                m_oShowbar.m_ofrmAnonymous = Nothing
            End If

            ' Tags.Item returns an empty string when a tag is missing, so only slides carrying a
            ' SlideGUID are handled as managed slides. All other slides take the Else branch
            ' below.
            If Wn.View.Slide.Tags.Item("SlideGUID") <> "" Then

                ''vpad send slide type to device
                If m_oSettings.PresentationSettings.EnablePresentervPad Then
                    Try
                        ' Tells the presenter vPad that the current slide is a managed slide. Send
                        ' errors are ignored.
                        vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2TPSLIDE_|TRUE_]"))
                    Catch ex As Exception

                    End Try
                End If

                ' From here on, m_oCurrentShowSlide is the incoming slide. The rest of the handler
                ' and the later tag reads depend on this assignment.
                m_oCurrentShowSlide = Wn.View.Slide

                If Not (m_oCurrentShowSlide Is Nothing) Then
                    CheckSlide(m_oCurrentShowSlide, True)
                End If
                ' Per-slide data is cleared before being rebuilt from the new slide's tags.
                m_oResponseDevices.FeedbackListLimit.Clear()
                m_oCurShowSlideInfo.ClearInfo()
                m_oCurShowSlideInfo.SlideType = m_oCurrentShowSlide.Tags.Item("SlideType")
                Try
                    ' CBool throws on an empty or non-boolean tag, so a missing ResponsesOnly tag
                    ' counts as False.
                    m_oCurShowSlideInfo.ResponsesOnly = CBool(m_oCurrentShowSlide.Tags.Item("ResponsesOnly"))
                Catch ex As Exception
                    m_oCurShowSlideInfo.ResponsesOnly = False
                End Try

                sResponseType = m_oCurrentShowSlide.Tags.Item("SlideType")

                ' ChangeShowbar runs in both branches. Only the showbar's visibility and topmost
                ' state depend on the visibility setting and m_bSuppressShowbar.
                If m_oSettings.PresentationSettings.ShowbarVisible And Not m_bSuppressShowbar Then
                    m_oShowbar.ChangeShowbar(m_oSettings.PresentationSettings.ExpandShowbar)
                    m_oShowbar.Visible = True
                    m_oShowbar.TopMost = True
                Else
                    m_oShowbar.ChangeShowbar(m_oSettings.PresentationSettings.ExpandShowbar)
                End If


                If Not (m_oCurrentShowSlide Is Nothing) Then
                    If m_oCurrentShowSlide.Tags.Item("Anonymous") = "True" Then
                        m_oShowbar.ShowAnonymous()
                    End If
                End If

                ' Gives focus back to the show window after the showbar may have taken it.
                Wn.Activate()
                
                ' Chooses the slide's behaviour from its SlideType tag. Only the Case Else branch
                ' opens a poll.
                Select Case sResponseType
                    Case "MVP"
                        ' Restarts the MVP sequence at index 0 before FillTeamMVPs fills the
                        ' slide.
                        m_iMVPIndex = 0
                        FillTeamMVPs()

                    Case "TR"
                        Dim iMode As Integer = 1

                        ' A RaceType tag other than H, C or B leaves m_eRaceType at its previous
                        ' value.
                        Select Case Wn.View.Slide.Tags.Item("RaceType")
                            Case "H"
                                m_eRaceType = RaceType.Horse
                            Case "C"
                                m_eRaceType = RaceType.Custom
                            Case "B"
                                m_eRaceType = RaceType.Balloon
                        End Select
                        ' RaceSlideEnd selects the first argument of GetGroupScores. A tag value
                        ' of 0, or no tag, passes True. A value of 1 or 2 passes False.
                        If Wn.View.Slide.Tags.Item("RaceSlideEnd") <> "" Then
                            Select Case Val(Wn.View.Slide.Tags.Item("RaceSlideEnd"))
                                Case 0
                                    sCurScores = GetGroupScores(True, True)
                                Case 1
                                    sCurScores = GetGroupScores(False, True)
                                Case 2
                                    sCurScores = GetGroupScores(False, True)
                            End Select
                        Else
                            sCurScores = GetGroupScores(True, True)
                        End If

                        ' Race shapes are built only on the first showing. The racingslideshown
                        ' tag is then set to "true", so showing the slide again reuses the
                        ' existing shapes.
                        If m_oCurrentShowSlide.Tags.Item("racingslideshown") = "" OrElse Not CBool(m_oCurrentShowSlide.Tags.Item("racingslideshown")) Then

                            BuildRacingSlideShapes(sCurScores, Wn)
                        End If
                        m_oCurrentShowSlide.Tags.Add("racingslideshown", "true")

                        ' Keeps these scores in the module-level m_sPreviousScores for later race
                        ' slides.
                        m_sPreviousScores = sCurScores

                        ' Inserts a finish-line slide with the top two teams by accumulated group
                        ' score. It is inserted only once the race is won, insertion is enabled,
                        ' and m_bFinishLineSlideInserted is still False.
                        If m_bRacingGameWon AndAlso m_bInsertFinishLineSlide AndAlso Not m_bFinishLineSlideInserted Then
                            m_oShowbar.ChangeButtonState()
                            m_oSlides.InsertNewSlide(Slides.TPSlideType.FinishLine, 2, False, "", "", Nothing, Nothing, Nothing, True, ReturnTop2Teams(GetGroupScores(True, True)), 0, False, False, Nothing)
                        End If
                    ' These slide types fill nothing and open no poll.
                    Case "FL", "A"

                    Case "T"
                        ' Points m_iCurTeamIndex at the last team.
                        m_iCurTeamIndex = m_oData.m_oGroupInfo.TeamsCount - 1
                        If m_oCurrentShowSlide.Tags.Item("AccumulatePoints") <> "True" Then
                            bContinue = False
                        End If

                        ' The table is filled from group scores, either accumulated or not, with
                        ' bContinue as set above.
                        FillScores(GetGroupScores(bContinue, False), "")

                    Case "P"

                        If m_oCurrentShowSlide.Tags.Item("AccumulatePoints") <> "True" Then
                            bContinue = False
                        End If

                        FillScores(GetParticipantScores(bContinue), "")
                    Case "S"
                        FillScores(GetFastestResponders(), "")

                    Case "V"
                        PrepvPadLogIn(m_oCurrentShowSlide)
                    Case "RC"
                        Try
                            ' Branches on the length of what GetRFChannels returns, minus one.
                            ' Example: a length of 1 lists no channel. A length of 2, such as
                            ' "41", uses the one-channel wording. A length of 3 or more uses the
                            ' channel-choices wording. Bold, italic and underline are cleared
                            ' first so the formatting below starts clean.
                            If m_oResponseDevices.GetRFChannels.Length > 0 Then
                                Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                                Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoFalse
                                Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Font.Italic = Microsoft.Office.Core.MsoTriState.msoFalse
                                Select Case m_oResponseDevices.GetRFChannels.Length - 1
                                    Case 0
                                        Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst4")

                                    Case 1
                                        Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                                             "   " & DISPLAYTEXT.Item("Slides-RFOneChannel") & " " & m_oResponseDevices.GetRFChannels & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst4")

                                    Case Is > 1
                                        Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                                             "   " & DISPLAYTEXT.Item("Slides-RFChannelChoices") & " " & m_oResponseDevices.GetRFChannels() & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                                End Select
                                ' LastIndexOf is zero-based and Characters is one-based, hence the
                                ' +1. Example: a match at index 10 bolds and italicises characters
                                ' 11 through 26. The title's full length is then underlined from
                                ' the first character.
                                Dim strSetRFChan As String = DISPLAYTEXT.Item("Slides-SetRFChan")
                                Dim iRFPos As Integer = strSetRFChan.LastIndexOf("ResponseCard RF")
                                Dim iRFLength As Integer = strSetRFChan.Length
                                If iRFPos >= 0 Then
                                    Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Characters(iRFPos + 1, 16).Font.Bold = True
                                    Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Characters(iRFPos + 1, 16).Font.Italic = True
                                End If
                                Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Characters(1, iRFLength).Font.Underline = True
                            Else
                                ' With no channel text, a channel line is written only when a
                                ' channel change is forced and RecvChannel exists. It then shows
                                ' the first element of RecvChannel.
                                If m_oResponseDevices.m_oRDSettings.ForceChannelChange Then
                                    If Not m_oResponseDevices.m_oRDSettings.RecvChannel Is Nothing Then
                                        Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                                      "   " & DISPLAYTEXT.Item("Slides-RFOneChannel") & " " & m_oResponseDevices.m_oRDSettings.RecvChannel(0) & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                                    End If
                                End If

                            End If
                        Catch ex As Exception
                            ' Any failure above falls back to the instructions without a channel
                            ' line and applies the same title formatting. The font size is also
                            ' set to 24.
                            Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                            Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                            Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoFalse
                            Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Font.Italic = Microsoft.Office.Core.MsoTriState.msoFalse
                            Dim strRFChanTitle As String = DISPLAYTEXT.Item("Slides-SetRFChan")
                            Dim iRFPos As Integer = strRFChanTitle.LastIndexOf("ResponseCard RF")
                            If iRFPos >= 0 Then
                                Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Characters(iRFPos + 1, 16).Font.Bold = True
                                Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Characters(iRFPos + 1, 16).Font.Italic = True
                            End If
                            Dim iRFLength As Integer = DISPLAYTEXT.Item("Slides-SetRFChan").ToString().Length
                            Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Characters(1, iRFLength).Font.Underline = True
                            Wn.View.Slide.Shapes.Item(1).TextFrame.TextRange.Font.Size = 24
                        End Try
                    Case "R" 'Ranking
                        ' PopulateRankingChart returns -1 when there is nothing to chart.
                        ' Otherwise it returns an index into m_oRanking.Group. The first write for
                        ' a group passes False and marks the group as Written. Later showings pass
                        ' True.
                        iChartNumber = m_oCharts.PopulateRankingChart(m_oCurrentShowSlide, True, False)
                        If iChartNumber > -1 Then
                            If m_oData.m_oRanking.Group(iChartNumber).Written = False Then
                                m_oData.WriteRankingData(iChartNumber, False)
                                m_oData.m_oRanking.Group(iChartNumber).Written = True
                            Else
                                m_oData.WriteRankingData(iChartNumber, True)
                            End If
                        End If

                    Case "DC" 'Demo Compare
                        ' The slide's ValueFormat tag overrides the presentation's chart format. A
                        ' format of "0" selects the stored count string. Any other format selects
                        ' the percent string.
                        Dim strValueFormat As String = m_oCurrentShowSlide.Tags.Item("ValueFormat")
                        Dim strDCValue As String
                        If strValueFormat = "" Then
                            strValueFormat = m_oSettings.PresentationSettings.ChartValueFormat
                        End If
                        m_oCurShowSlideInfo.CurrentFormat = strValueFormat
                        FillDemoCompareSlide(m_oCurrentShowSlide, False)
                        If strValueFormat = "0" Then
                            strDCValue = m_oCurrentShowSlide.Tags.Item("DCCountString")
                        Else
                            strDCValue = m_oCurrentShowSlide.Tags.Item("DCPercentString")
                        End If
                        m_oCharts.PopulateDemoCompareChart(m_oCurrentShowSlide.Shapes.Item("TPChart"), m_oCurrentShowSlide.Tags.Item("DCTitle"), strDCValue, strValueFormat, False)
                    Case "CL" 'Comparative Link
                        ' Same format choice as the demo-compare case. Afterwards the link between
                        ' the two slide GUIDs is written to the data store.
                        Dim strValueFormat As String = m_oCurrentShowSlide.Tags.Item("ValueFormat")
                        Dim strCLValue As String
                        If strValueFormat = "" Then
                            strValueFormat = m_oSettings.PresentationSettings.ChartValueFormat
                        End If
                        m_oCurShowSlideInfo.CurrentFormat = strValueFormat
                        FillComparativeLinkSlide(m_oCurrentShowSlide, False)
                        If strValueFormat = "0" Then
                            strCLValue = m_oCurrentShowSlide.Tags.Item("CompCountString")
                        Else
                            strCLValue = m_oCurrentShowSlide.Tags.Item("CompPercentString")
                        End If
                        m_oCharts.PopulateComparativeLinkChart(m_oCurrentShowSlide.Shapes.Item("TPChart"), m_oCurrentShowSlide.Tags.Item("CLTitle"), strCLValue, strValueFormat, False)
                        m_oData.WriteComparativeLink(m_oCurrentShowSlide.Tags.Item("CompSlideGUID"), m_oCurrentShowSlide.Tags.Item("CompLinkToGUID"))
                    Case Else
                        ' A poll opens when this slide's responses have not been gathered yet, or
                        ' always when AlwaysOpenPoll is set. Otherwise a sliced slide shows its
                        ' slicing label in the display bar, and any other slide hides the bar.
                        If m_oCurrentShowSlide.Tags.Item("ResponsesGathered") <> "True" Or m_oSettings.PresentationSettings.AlwaysOpenPoll Then
                            Dim eSlideTypes As ResponseDevices.SlideTypes
                            eSlideTypes = ResponseDevices.SlideTypes.Standard
                            If m_oSettings.PresentationSettings.AlwaysOpenPoll Then
                                ' With AlwaysOpenPoll set, slides of type F or N are reset before
                                ' they are polled again.
                                If sResponseType = "F" Or sResponseType = "N" Then
                                    ResetSlide(m_oCurrentShowSlide)
                                End If
                            End If
                            PrepSlideForPolling(m_oCurrentShowSlide)
                            ' Every poll starts with a new response grid.
                            m_oCurShowSlideInfo.ResponseGrid = New frmGrid
                            Dim bRevealType As Boolean = False
                            Select Case sResponseType
                                Case "W" 'word cloud

                                    ' Word cloud polls use 1 and 5 as the fourth and fifth
                                    ' StartPolling arguments and never allow duplicates.
                                    j = CShort(1)
                                    k = CShort(5)
                                    bIsDemo = False
                                    If m_oCurrentShowSlide.Tags.Item("ZeroBased") = "True" Then
                                        eSlideTypes = ResponseDevices.SlideTypes.StandardZero
                                    End If
                                Case "Q" 'Data Slicing Questions
                                    If Not m_oData Is Nothing Then
                                        If Not m_oData.m_oGroupInfo.GroupIndex Is Nothing Then
                                            ' GroupIndex becomes the upper bound of the group
                                            ' index array, not its element count.
                                            m_oDataSlicing.GroupIndex = UBound(m_oData.m_oGroupInfo.GroupIndex)
                                        End If
                                    End If
                                    If m_oCurrentShowSlide.Tags.Item("ZeroBased") = "True" Then
                                        eSlideTypes = ResponseDevices.SlideTypes.StandardZero
                                    End If
                                    ' k becomes the number of paragraphs in the TPAnswers shape.
                                    ' If that shape is missing, the error ends the whole handler
                                    ' through the outer Try.
                                    k = CShort(m_oCurrentShowSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs.Count)

                                    If m_oCurrentShowSlide.Tags.Item("Values") <> "" Then
                                        ' Values holds one entry per answer, separated by DEL1.
                                        ' The array is padded to indices 0–9 so the loop below can
                                        ' read ten entries. Entries beyond the tenth are ignored.
                                        Dim asTempValues() As String = Split(m_oCurrentShowSlide.Tags.Item("Values"), m_oSettings.DEL1)
                                        Dim dCorrectPoints As Double
                                        Dim dIncorrectPoints As Double
                                        If UBound(asTempValues) < 9 Then ReDim Preserve asTempValues(9)
                                        dCorrectPoints = CDbl(m_oSettings.PresentationSettings.CorrectPointValue)
                                        dIncorrectPoints = CDbl(m_oSettings.PresentationSettings.IncorrectPointValue)
                                        ' Non-empty slide tags override the presentation's correct
                                        ' and incorrect point values.
                                        If m_oCurrentShowSlide.Tags.Item("CorrectPointValue") <> "" Then
                                            dCorrectPoints = Val(m_oCurrentShowSlide.Tags.Item("CorrectPointValue"))
                                        End If
                                        If m_oCurrentShowSlide.Tags.Item("IncorrectPointValue") <> "" Then
                                            dIncorrectPoints = Val(m_oCurrentShowSlide.Tags.Item("IncorrectPointValue"))
                                        End If
                                        Dim lIndex As Integer
                                        ' Maps an entry position to an answer index. On zero-based
                                        ' slides the index equals x. Otherwise positions 0–8 map
                                        ' to answers 1–9 and position 9 maps to answer 0. Example:
                                        ' "Correct" in position 9 of a one-based slide marks
                                        ' answer 0.
                                        For x As Integer = 0 To 9
                                            If m_oCurrentShowSlide.Tags.Item("ZeroBased") = "True" Then
                                                lIndex = x
                                            Else
                                                lIndex = CInt(IIf(x = 9, 0, x + 1))
                                            End If
                                            ' A numeric entry becomes that answer's points and
                                            ' makes the slide gradeable. Only values above zero
                                            ' also mark the answer correct. Example: "5" is worth
                                            ' 5 points and is correct. "0" is gradeable but not
                                            ' correct. Text other than "Correct" or "Incorrect"
                                            ' leaves the answer unscored.
                                            If IsNumeric(asTempValues(x)) Then
                                                m_oCurShowSlideInfo.AnswerPoints(lIndex) = Val(asTempValues(x))
                                                oPreviousValues.Add(Val(asTempValues(x)))
                                                m_oCurShowSlideInfo.Gradeable = True
                                                If Val(asTempValues(x)) > 0 Then
                                                    m_oCurShowSlideInfo.CorrectAnswers(lIndex) = True
                                                End If
                                            Else
                                                If asTempValues(x) = "Correct" Then
                                                    m_oCurShowSlideInfo.CorrectAnswers(lIndex) = True
                                                    m_oCurShowSlideInfo.AnswerPoints(lIndex) = dCorrectPoints
                                                    oPreviousValues.Add(dCorrectPoints)
                                                    m_oCurShowSlideInfo.Gradeable = True

                                                ElseIf asTempValues(x) = "Incorrect" Then
                                                    m_oCurShowSlideInfo.AnswerPoints(lIndex) = dIncorrectPoints
                                                    m_oCurShowSlideInfo.IncorrectAnswers(lIndex) = True
                                                    oPreviousValues.Add(dIncorrectPoints)
                                                    m_oCurShowSlideInfo.Gradeable = True
                                                End If
                                            End If
                                        Next
                                        ' With no recognised entries the maximum is 0. Otherwise
                                        ' it comes from NumResponses and the collected point
                                        ' values.
                                        If oPreviousValues.Count = 0 Then
                                            m_dPrevSlideMaxPoints = 0
                                        Else
                                            m_dPrevSlideMaxPoints = CalculateSlideMaxPoints(m_oCurShowSlideInfo.NumResponses, oPreviousValues)
                                        End If
                                    Else
                                        m_dPrevSlideMaxPoints = 0
                                    End If
                                ' Types F and E are polled as text. E also passes the reveal flag
                                ' to StartPolling.
                                Case "F", "E"
                                    If sResponseType = "E" Then
                                        bRevealType = True
                                    End If

                                    Dim dCorrectPoints As Double
                                    Dim dIncorrectPoints As Double
                                    Try
                                        ' Val of an empty tag gives 0, so missing point tags score
                                        ' 0.
                                        dCorrectPoints = Val(m_oCurrentShowSlide.Tags.Item("CorrectPointValue"))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        dIncorrectPoints = Val(m_oCurrentShowSlide.Tags.Item("IncorrectPointValue"))
                                    Catch ex As Exception

                                    End Try
                                    ' Only the larger of the two point values goes into the list.
                                    ' Example: 10 and -5 add 10. Equal values add that value.
                                    If dCorrectPoints > dIncorrectPoints Then
                                        oPreviousValues.Add(dCorrectPoints)
                                    Else
                                        oPreviousValues.Add(dIncorrectPoints)
                                    End If
                                    ' A numeric Values tag sets the points of answer 0. Any
                                    ' non-numeric tag sets answer 1 to the incorrect points. Only
                                    ' the exact text "Correct" also marks answer 0 correct with
                                    ' the correct points. The maximum is computed for a single
                                    ' response.
                                    If m_oCurrentShowSlide.Tags.Item("Values") <> "" Then
                                        If IsNumeric(m_oCurrentShowSlide.Tags.Item("Values")) Then
                                            m_oCurShowSlideInfo.AnswerPoints(0) = Val(m_oCurrentShowSlide.Tags.Item("Values"))
                                        Else
                                            If m_oCurrentShowSlide.Tags.Item("Values") = "Correct" Then
                                                m_oCurShowSlideInfo.CorrectAnswers(0) = True
                                                m_oCurShowSlideInfo.AnswerPoints(0) = dCorrectPoints
                                            End If
                                            m_oCurShowSlideInfo.AnswerPoints(1) = dIncorrectPoints
                                        End If
                                        m_dPrevSlideMaxPoints = CalculateSlideMaxPoints(1, oPreviousValues)
                                    Else
                                        m_dPrevSlideMaxPoints = 0
                                    End If
                                    eSlideTypes = ResponseDevices.SlideTypes.Textual
                                Case "M" 'Moment 2 Moment
                                    ' The slide's PollingCycle tag overrides the presentation
                                    ' setting, and the denominator is ten times the cycle.
                                    ' Example: a tag of "3" gives 30.
                                    eSlideTypes = ResponseDevices.SlideTypes.Moment2Moment
                                    k = 5
                                    m_oM2MInfo.Clear()
                                    Dim iDenom As Integer
                                    If m_oCurrentShowSlide.Tags.Item("PollingCycle") <> "" Then
                                        iDenom = CInt(Val(m_oCurrentShowSlide.Tags.Item("PollingCycle")))
                                    Else
                                        iDenom = m_oSettings.PresentationSettings.PollingCycle
                                    End If
                                    m_oM2MInfo.Denominator = iDenom * 10
                            End Select

                            ' CBool throws on tag text that is not boolean. Such an error ends the
                            ' handler through the outer Try.
                            If m_oCurrentShowSlide.Tags.Item("AllowDuplicates") <> "" Then
                                bIsDemo = CBool(m_oCurrentShowSlide.Tags.Item("AllowDuplicates"))
                            End If

                            If m_oCurrentShowSlide.Tags.Item("NumResponses") <> "" Then
                                i = CShort(Val(m_oCurrentShowSlide.Tags.Item("NumResponses")))
                            End If
                            ' Repeats the grid creation from above in case ResponseGrid is Nothing
                            ' at this point.
                            If m_oCurShowSlideInfo.ResponseGrid Is Nothing Then
                                m_oCurShowSlideInfo.ResponseGrid = New frmGrid
                            End If
                            m_oCurShowSlideInfo.Keywords = m_oCurrentShowSlide.Tags.Item("Keywords")
                            m_aNewResponses.Clear()
                            ' Input source 1 polls the response devices and clears
                            ' m_oContinuedSession. Source 3 polls the key simulator with bIsWow
                            ' set. Any other source polls the key simulator without it. The last
                            ' argument tells the key simulator whether the slide is zero-based.
                            If m_oToolBarMenus.InputSourceIndex = 1 Then
                                m_oResponseDevices.StartPolling(eSlideTypes, i, bIsDemo, j, k, False, False, m_oCurShowSlideInfo.NumericResponse, bRevealType)
                                m_oContinuedSession = False
                            Else
                                Dim bIsWow As Boolean = False
                                If m_oToolBarMenus.InputSourceIndex = 3 Then
                                    bIsWow = True
                                End If
                                m_oKeySim.StartPolling(bIsWow, i, bIsDemo, j, k, IIf(eSlideTypes = ResponseDevices.SlideTypes.StandardZero, True, False))
                            End If
                            ' The showbar count and m_iLastCount are reset before the 100 ms
                            ' response timer starts, so counting begins from zero for this poll.
                            m_oShowbar.Responses = 0
                            m_oShowbar.UserFeedback = m_oResponseDevices.FeedbackList.Count
                            m_oResponseTimer.Interval = 100
                            m_iLastCount = 0
                            m_oResponseTimer.Start()
                            m_oShowbar.Polling = True

                            If m_oSettings.PresentationSettings.EnablePresentervPad Then
                                Try
                                    ' Tells the presenter vPad that a poll is open. Send errors
                                    ' are ignored.
                                    vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2POLL_|TRUE_]"))
                                Catch ex As Exception

                                End Try
                            End If

                            ' If the countdown shape is not animated, the countdown is toggled
                            ' immediately instead of waiting for its animation.
                            If m_oCurShowSlideInfo.HasCountdown Then
                                If Not m_oCurrentShowSlide.Shapes.Item("CountdownNew").AnimationSettings.Animate Then

                                    ToggleCountdown(m_oCurrentShowSlide, False)
                                End If
                            End If

                            ' Response or non-response grids open only if a poll actually opened.
                            ' The chosen grid depends on the slide's TableName.
                            If m_oCurShowSlideInfo.HasTable Then
                                If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then
                                    If m_oCurShowSlideInfo.ResponseGrid Is Nothing Then m_oCurShowSlideInfo.ResponseGrid = New frmGrid
                                    If m_oCurShowSlideInfo.TableName = "ResponseGrid" Then
                                        m_oShowbar.ShowRespondersGrid()
                                    ElseIf m_oCurShowSlideInfo.TableName = "NonResponseGrid" Then
                                        m_oShowbar.ShowNonRespondersGrid()
                                    End If
                                End If
                            End If

                        ElseIf m_oCurrentShowSlide.Tags.Item("Sliced") = "True" Then
                            m_oDisplayBar.lblDisplay.Text = DISPLAYTEXT.Item("CtlMod-SlicedBy") & " " & m_oCurrentShowSlide.Tags.Item("SlicedItem")
                            If Not m_oDisplayBar.Visible Then m_oDisplayBar.Visible = True
                        Else
                            m_oDisplayBar.Visible = False
                        End If
                End Select

            Else

                ' Tells the presenter vPad that the current slide is not a managed slide.
                If m_oSettings.PresentationSettings.EnablePresentervPad Then
                    Try
                        vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2TPSLIDE_|FALSE_]"))
                    Catch ex As Exception

                    End Try
                End If

                ' Leaving managed slides clears the current-slide state and hides both bars.
                m_oCurrentShowSlide = Nothing
                m_oCurShowSlideInfo.ClearInfo()


                m_oShowbar.Visible = False
                m_oDisplayBar.Visible = False
            End If

            ' On the last slide the race has already been marked won above. So the finish-line
            ' slide is inserted here whenever a race was started and none has been inserted yet.
            If Wn.View.Slide.SlideIndex = PPApp.ActivePresentation.Slides.Count Then
                If m_bRaceStarted Then
                    If m_bRacingGameWon Then
                        If Not m_bFinishLineSlideInserted Then
                            m_oShowbar.ChangeButtonState()
                            m_oSlides.InsertNewSlide(Slides.TPSlideType.FinishLine, 2, False, "", "", Nothing, Nothing, Nothing, True, ReturnTop2Teams(GetGroupScores(True, True)), 0, False, False, Nothing)

                        End If
                    End If
                End If
            End If
           
            m_oShowbar.ChangeButtonState()
            ' Logs the time of the slide change and the slide's index as a feedback entry.
            m_oData.WriteFeedback("", Now.ToLongTimeString, DISPLAYTEXT.Item("CtlMod-Slide") & " " & Wn.View.Slide.SlideIndex & " " & DISPLAYTEXT.Item("CtlMod-Displayed"))
            ' Defaults to "True" so that reading the tag from a Nothing slide fails without
            ' triggering the step back below.
            Dim ResponsesGathered As String = "True"
            Try
                ResponsesGathered = m_oCurrentShowSlide.Tags("ResponsesGathered")
            Catch ex As Exception

            End Try
            ' Moving backwards onto a managed slide whose responses were not gathered steps the
            ' show back one more slide. This fires the event again. Example: going from slide 7
            ' back to an ungathered slide 6 moves on to slide 5.
            If m_iLastIndex > Wn.View.Slide.SlideIndex And Not ResponsesGathered = "True" Then
                Wn.View.Previous()
            End If
            ' Records this slide's index so the next call can tell forward from backward movement.
            m_iLastIndex = Wn.View.Slide.SlideIndex

                ' When the host reports version 12, the slide is also refreshed through
                ' RefreshSlide2007.
                If Val(PPApp.Version) = 12 Then
                    RefreshSlide2007()
                End If

            ' Gives focus back to the show window after the windows and slides changed above.
            Wn.Activate()
       
        Catch
        End Try
    End Sub

#End Region

End Module
End Namespace
