' These handlers drive a running slide show from three sources: hooked key presses, events raised
' by the response devices and the keypad simulator, and a periodic timer. Key presses first go to
' show-bar actions that apply to every slide, then to actions chosen by the current slide's type,
' such as data slicing, chart toggles and score refreshes. Device and simulator events update the
' show-bar counters, the feedback list and the vPad link, then queue each response in
' m_aNewResponses. The timer tick drains that shared queue into the slide's response grid, updates
' the reminder counter and, on "M" chart slides, extends and redraws the running mean series.
Option Explicit On
Option Strict Off
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Module ControlModule


#Region "Public Globals"

#Region "Interactive Devices"
#End Region

#End Region

#Region "Private Globals"

    '**************************************************************************
    'Keystroke Custom Handlers
    '**************************************************************************
    Private Sub m_oKeystrokes_KeyDown(ByVal KeyCode As Integer, ByVal Other As Boolean) Handles m_oKeystrokes.KeyDown
        ' Keys do nothing unless at least one slide show window is open.
        If PPApp.SlideShowWindows.Count > 0 Then
            ' F9 to F12, and F5 when Other is set, exit here, so no slide-type handling runs for
            ' them. F1, and F5 without Other, match a case but fall through to the handling below.
            Select Case KeyCode
                Case 112 'F1
                Case 116 'F5
                    If Other Then
                        m_oShowbar.ShowCustomQuestion()
                        Exit Sub
                    End If
                Case 120 'F9
                    m_oShowbar.ToggleShowbar()
                    Exit Sub
                Case 121 'F10
                    m_oShowbar.GoToNextSlide()
                    Exit Sub
                Case 122 'F11
                    m_oShowbar.ShowFeedback()
                    Exit Sub
                Case 123 'F12
                    m_oShowbar.ShowPartMon()
                    Exit Sub
            End Select

            ' Everything below needs a current show slide.
            If Not m_oCurrentShowSlide Is Nothing Then
                'If Fusion charts are being displayed, and the close polling with voting
                'help text is showing, I don't want key presses to take us off slide.
                If m_bFusionChartsDisplayed AndAlso Not m_oResponseDevices.PollingOpen Then
                    Exit Sub
                End If
                Dim iSlicedValue As Integer
                Dim sChartValueFormat As String

                ' A "ValueFormat" tag on the slide overrides the presentation-wide chart value
                ' format. An empty tag falls back to the setting.
                sChartValueFormat = m_oCurrentShowSlide.Tags("ValueFormat")
                If sChartValueFormat = "" Then sChartValueFormat = m_oSettings.PresentationSettings.ChartValueFormat

                Dim oSlicingFrm As frmSlicing
                Select Case m_oCurShowSlideInfo.slideType
                    Case "Q", "E", "F", "M", "W"
                        ' Key codes 48 to 57 are the top-row digits and 96 to 105 are the numeric
                        ' keypad digits.
                        If (KeyCode > 47 And KeyCode < 58) Or (KeyCode > 95 And KeyCode < 106) Then    'A number 0-9 has been pressed
                            'Check if we can answer with a number, if yes we need to move it into add response
                            'and take it out of the data slicing block
                            If Not m_oResponseDevices.PollingOpen And m_oKeySim.PollingOpen And m_oToolBarMenus.InputSourceIndex = 2 Then
                                ' A digit becomes a simulated keypad response only while device
                                ' polling is closed, simulator polling is open and input source 2
                                ' is selected. Keypad code 101 gives "5", and top-row code 53 also
                                ' gives "5".
                                If KeyCode > 57 Then
                                    m_oKeySim.AddResponse((KeyCode - 96).ToString)
                                Else
                                    m_oKeySim.AddResponse((KeyCode - 48).ToString)
                                End If
                            Else
                                If m_oCurShowSlideInfo.slideType = "Q" Then
                                    If KeyCode > 57 Then
                                        ' For slicing, digits map to zero-based answer indexes.
                                        ' Key "1" (49 or 97) gives 0 and "9" gives 8. Key "0"
                                        ' gives -1, which the next line turns into 9, the tenth
                                        ' answer.
                                        iSlicedValue = KeyCode - 97
                                    Else
                                        iSlicedValue = KeyCode - 49
                                    End If
                                    If Not (iSlicedValue >= 0) Then iSlicedValue = 9
                                    ' AndAlso stops the evaluation before Questions is indexed
                                    ' with SelectedQuestion -1. The digit is ignored when its
                                    ' index is past the last answer of the selected slicing
                                    ' question.
                                    If m_oDataSlicing.Count > 0 AndAlso _
                                       m_oDataSlicing.SelectedQuestion <> -1 AndAlso _
                                       (iSlicedValue <= UBound(m_oDataSlicing.Questions(m_oDataSlicing.SelectedQuestion).Answers)) Then
                                        oSlicingFrm = New frmSlicing
                                        m_oDataSlicing.SelectedAnswer = iSlicedValue
                                        m_oCurShowSlideInfo.CurrentFormat = sChartValueFormat

                                        ' The paragraph count of the "TPAnswers" shape is passed
                                        ' as the number of answers the chart strings are built
                                        ' for.
                                        BuildSlicingChartStrings(m_oCurrentShowSlide, m_oCurrentShowSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count, "", False, False)
                                        m_oShowbar.ToggleChart(sChartValueFormat)
                                        m_oDisplayBar.lblDisplay.Text = DISPLAYTEXT("CtlMod-SlicedBy") & " " & m_oCurrentShowSlide.Tags("SlicedItem")
                                        m_oDisplayBar.Visible = True
                                    End If
                                End If
                            End If
                        End If

                        ' F2, F3, F6 and the g key act only on "Q" slides. The Pause, F4, F7 and
                        ' F8 keys below work for all five question-style types.
                        If m_oCurShowSlideInfo.slideType = "Q" Then
                            Select Case KeyCode
                                Case 113 'F2
                                    m_oShowbar.TogglePercentCount()
                                Case 114 'F3
                                    m_oShowbar.DataSlicing()
                                Case 117 'F6
                                    m_oShowbar.ShowOriginalChart()
                                Case 71 'g key - slice by group
                                    'PPT2007 EOL Interaction issue fixed: If you try to slice by group with the
                                    '             feedback screen up you will cause a crash in PPT2007 because our
                                    '             slicing form opens and doesn't allow a close. (Only with 2007 though).
                                    '             The PPT2007 and PPT2010 feedback views also no longer supports the
                                    '             Interactive Model.
                                    If Not m_oData.m_oGroupInfo.HasGroups OrElse m_oFeedback.Visible Then Exit Sub

                                    ' Each g press moves GroupIndex one position and wraps to 0
                                    ' after the upper bound. For example, with an upper bound of
                                    ' 2, index 2 goes back to 0.
                                    If m_oDataSlicing.GroupIndex < UBound(m_oData.m_oGroupInfo.GroupIndex) Then

                                        m_oDataSlicing.GroupIndex += 1

                                    Else
                                        m_oDataSlicing.GroupIndex = 0
                                    End If

                                    ' The position is mapped through the group-info array to the
                                    ' group value that is actually used for slicing.
                                    m_oDataSlicing.SelectedGroup = m_oData.m_oGroupInfo.GroupIndex(m_oDataSlicing.GroupIndex)

                                    m_oCurShowSlideInfo.CurrentFormat = sChartValueFormat
                                    BuildSlicingChartStrings(m_oCurrentShowSlide, m_oCurrentShowSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count, "", False, False)
                                    m_oShowbar.ToggleChart(sChartValueFormat)
                                    m_oDisplayBar.lblDisplay.Text = DISPLAYTEXT("CtlMod-SlicedBy") & " " & m_oCurrentShowSlide.Tags("SlicedItem")
                                    m_oDisplayBar.Visible = True
                            End Select
                        End If

                        Select Case KeyCode
                            Case 19 'Pause
                                ' Pause does nothing when no countdown form exists.
                                If Not m_ofrmCountdown Is Nothing Then
                                    m_ofrmCountdown.ToggleTimer()
                                End If
                            Case 118 'F7
                                m_oShowbar.ShowRespondersGrid()
                            Case 119 'F8
                                m_oShowbar.ShowNonRespondersGrid()
                            Case 115 'F4
                                m_oShowbar.RepollSlide()
                        End Select
                    Case "R"
                        Select Case KeyCode
                            Case 9 'Tab
                                ' m_bTogglingChart is set around each ranking-chart rebuild, so a
                                ' Tab, F2 or F6 press that arrives while a rebuild is running is
                                ' ignored instead of starting a second one. Each key passes a
                                ' different pair of flags to PopulateRankingChart.
                                If Not m_bTogglingChart Then
                                    m_bTogglingChart = True
                                    m_oCharts.PopulateRankingChart(m_oCurrentShowSlide, False, False)
                                    m_bTogglingChart = False
                                End If
                            Case 113 'F2
                                If Not m_bTogglingChart Then
                                    m_bTogglingChart = True
                                    m_oCharts.PopulateRankingChart(m_oCurrentShowSlide, False, True)
                                    m_bTogglingChart = False
                                End If
                            Case 117 'F6
                                If Not m_bTogglingChart Then
                                    m_bTogglingChart = True
                                    m_oCharts.PopulateRankingChart(m_oCurrentShowSlide, True, False)
                                    m_bTogglingChart = False
                                End If
                        End Select
                    Case "CL"
                        If KeyCode = 113 Then 'F2
                            m_oShowbar.TogglePercentCount()
                        End If
                    Case "DC"
                        Select Case KeyCode
                            Case 113 'F2
                                m_oShowbar.TogglePercentCount()
                            Case 117 'F6
                                m_oShowbar.ShowOriginalChart()
                        End Select
                    Case "MVP"
                        If KeyCode = 9 Then 'Tab
                            FillTeamMVPs()
                        End If
                    Case "T"
                        If KeyCode = 9 Then 'Tab
                            Dim bAccumulatePoints As Boolean
                            ' The "AccumulatePoints" tag is compared case-insensitively. Any value
                            ' other than "true", including an empty one, leaves the flag False.
                            If LCase(m_oCurrentShowSlide.Tags("AccumulatePoints")) = "true" Then
                                bAccumulatePoints = True
                            End If
                            FillScores(GetGroupScores(bAccumulatePoints, False), "0")
                        End If
                End Select
            End If

            Select Case KeyCode
                Case 112 'F1
                Case 116 'F5
                    If Other Then m_oShowbar.ShowCustomQuestion()
                Case 120 'F9
                    m_oShowbar.ToggleShowbar()
                Case 121 'F10
                    m_oShowbar.GoToNextSlide()
                Case 122 'F11
                    m_oShowbar.ShowFeedback()
                Case 123 'F12
                    m_oShowbar.ShowPartMon()
            End Select
        End If

    End Sub

    '**************************************************************************
    'Response Devices Event Handlers
    '**************************************************************************

    Private Sub m_oResponseDevices_NewPresComment(ByVal Message As String) Handles m_oResponseDevices.NewPresComment
        ' The presenter comment is stored with source "P" and the current long time. Any failure
        ' is swallowed so it cannot leave this event handler.
        Try
            m_oData.WriteFeedback("P", Now.ToLongTimeString, Message)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub m_oResponseDevices_NewPresenterCommand(ByVal NewCmd As Integer) Handles m_oResponseDevices.NewPresenterCommand
        ' CChar keeps only the first character of the number's text. For example, command 7 is
        ' stored as "7", and 12 would be stored as "1".
        m_oRDPresenterCommands.Add(CChar(CStr(NewCmd)))
    End Sub

    Private Sub m_oResponseDevices_NewQuestionComment(ByVal DeviceID As String, ByVal Message As String) Handles m_oResponseDevices.NewQuestionComment
        Try
            Dim sNow As String = Now.ToLongTimeString

            ' A missing device ID is replaced with an empty string so that the Replace call on the
            ' next line cannot fail on Nothing.
            If DeviceID Is Nothing Then DeviceID = ""
            ' Each entry is a header made of the device ID and the time with all spaces removed,
            ' then a new line and the message. For example, "AB 12" at "3:04:05 PM" gives "[AB12
            ' 3:04:05PM_]".
            m_oResponseDevices.FeedbackList.Add("[" & DeviceID.Replace(" ", "") & " " & Replace(sNow, " ", "") & "_]" & vbNewLine & Message)

            ' The show-bar feedback count always follows the length of the feedback list.
            m_oShowbar.UserFeedback = m_oResponseDevices.FeedbackList.Count
            m_oData.WriteFeedback(DeviceID, sNow, Message)
            If Not m_oFeedback Is Nothing Then
                m_oFeedback.updateFeedback()
            End If
            If m_oSettings.PresentationSettings.EnablePresentervPad = True Then
                ' The vPad host is sent "vp2UQ_|" followed by the new list length and "_]",
                ' encoded as UTF-8. Send errors fall into the swallowed catch below.
                vPadPresHost.Send(System.Text.Encoding.UTF8.GetBytes("vp2UQ_|" & m_oResponseDevices.FeedbackList.Count & "_]"))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub m_oResponseDevices_NewResponse(ByVal DeviceID As String, ByVal Response As String) Handles m_oResponseDevices.NewResponse
        ' The device response count is pushed to the show bar before the response is queued. Only
        ' the vPad send is guarded against errors.
        m_oShowbar.Responses = m_oResponseDevices.ResponseCount
        If m_oSettings.PresentationSettings.EnablePresentervPad = True Then
            Try
                vPadPresHost.Send(System.Text.Encoding.UTF8.GetBytes("vp2RC_|" & m_oResponseDevices.ResponseCount & "_]"))
            Catch ex As Exception

            End Try
        End If
        ' The response is only queued here. The timer tick marks it in the response grid later, on
        ' the UI timer's thread of control.
        m_aNewResponses.Add(New NewResp(DeviceID, Response))
    End Sub

    Private Sub m_oKeySim_NewResponse1(ByVal DeviceID As String, ByVal Response As String) Handles m_oKeySim.NewResponse
        ' The show bar and vPad are updated only when the simulator count differs from the
        ' displayed count, so a repeated count sends nothing.
        If m_oShowbar.Responses <> m_oKeySim.ResponseCount Then
            m_oShowbar.Responses = m_oKeySim.ResponseCount
            If m_oSettings.PresentationSettings.EnablePresentervPad = True Then
                Try
                    vPadPresHost.Send(System.Text.Encoding.UTF8.GetBytes("vp2RC_|" & m_oKeySim.ResponseCount & "_]"))
                Catch ex As Exception

                End Try
            End If
        End If
        m_aNewResponses.Add(New NewResp(DeviceID, Response))
    End Sub

    '**************************************************************************
    'Timer Event Handlers
    '**************************************************************************

    Private Sub m_oResponseTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oResponseTimer.Tick
        Dim iCount As Integer
        If m_oCurShowSlideInfo.HasResponseCounter Then
            ' Input source 1 reads the device count, and every other source reads the simulator
            ' count. IIf evaluates both counts each tick.
            iCount = IIf(m_oToolBarMenus.InputSourceIndex = 1, m_oResponseDevices.ResponseCount, m_oKeySim.ResponseCount)
            ' m_iLastCount makes the reminder counter increment only when the count actually
            ' changes, not on every tick.
            If m_iLastCount <> iCount Then
                m_iLastCount = iCount
                m_oResponseReminders.IncrementRespCounter(iCount)
            End If
        End If

        ' The queue is drained only on slides with a table or a response grid. On other slides
        ' responses stay queued until such a slide is shown. Items are taken from the front, so
        ' they are marked in arrival order, and on a table slide without a grid they are dropped
        ' unmarked.
        If (m_oCurShowSlideInfo.HasTable Or (Not m_oCurShowSlideInfo.ResponseGrid Is Nothing)) Then
            Dim oNewResponse As NewResp
            Do While m_aNewResponses.Count > 0
                oNewResponse = m_aNewResponses.Item(0)
                m_aNewResponses.RemoveAt(0)
                If Not m_oCurShowSlideInfo.ResponseGrid Is Nothing Then
                    m_oCurShowSlideInfo.ResponseGrid.MarkResponse(oNewResponse.DeviceID, oNewResponse.Response)
                End If
            Loop
        End If
        'MeanTimer handler support
        If m_oCurShowSlideInfo.slideType = "M" And m_oCurShowSlideInfo.hasChart Then
            ' The duration text below treats each tick as a tenth of a second, so 10 ticks count
            ' as one second.
            m_oM2MInfo.Counter += 1

            ' Polling ends once the accumulated tab-separated response string is longer than 28800
            ' characters.
            If m_oM2MInfo.Responses.Length > 28800 Then 'Greater than one hour worth of responses is a WHOLE LOTTA MEAN TIMER! Let's stop polling...
                EndPolling(False)
            End If
            ' The chart is rebuilt only on ticks where Counter is a multiple of Denominator, not
            ' on every tick.
            If m_oM2MInfo.Counter Mod m_oM2MInfo.Denominator = 0 Then
                Dim SecOrMin As String = ""
                ' For example, Counter 750 gives Int(1.25) = 1 minute and 75 Mod 60 = 15 seconds,
                ' which is shown as "1 minute and 15 seconds". A zero part is left out, and so is
                ' the "and" between the parts.
                Dim iMin As Integer = Int(m_oM2MInfo.Counter / 10 / 60)
                Dim iSec As Integer = m_oM2MInfo.Counter / 10 Mod 60
                If iMin > 0 Then
                    SecOrMin = iMin & IIf(iMin = 1, " " & DISPLAYTEXT("CtlMod-minute"), " " & DISPLAYTEXT("CtlMod-minutes"))
                End If
                If iSec > 0 Then
                    If SecOrMin <> "" Then
                        SecOrMin += " " & DISPLAYTEXT("CtlMod-and") & " "
                    End If
                    SecOrMin += iSec & IIf(iSec = 1, " " & DISPLAYTEXT("CtlMod-second"), " " & DISPLAYTEXT("CtlMod-seconds"))
                End If
                ' Each sample is appended with a leading tab. Substring(1) on the next line drops
                ' the first tab, so the chart gets a plain tab-separated list of means.
                m_oM2MInfo.Responses += vbTab & m_oResponseDevices.GetM2MMeanResponse().ToString
                m_oCharts.PopulateM2MChart(m_oCurrentShowSlide.Shapes("TPChart"), m_oM2MInfo.Responses.Substring(1), DISPLAYTEXT("CtlMod-Duration") & " " & SecOrMin)
            End If
        End If

    End Sub
#End Region

End Module
End Namespace
