' Handles toolbar clicks that insert question slides, reset session state for the whole
' presentation or for the selected slides, demote the current slide, and set default correct and
' incorrect point values on the selected slides. Each insert handler passes a slide type and an
' answer count to m_oSlides.InsertNewSlide. The reset handlers clear shared session flags and data
' objects, then call ResetSlide on each slide whose SlideGUID tag is not empty. The point-value
' handlers prompt for a number, validate it, and write it as a tag on each selected slide. The
' reset and point-value loops show a frmProgress window while they run.
#Region "Imports"

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.Web.Services.Protocols
Imports System.Net.Mail

#End Region
Namespace TurningPoint
Partial Public Class ToolBarMenus

#Region "New Toolbar"
    ''' <summary>
    ''' Inserts a doughnut slide with a fixed count of 2. The other arguments are the same fixed
    ''' values that every single-type insert handler in this region passes.
    ''' </summary>
    Sub btnDoughnut_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.StdDoughnut, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    ''' <summary>
    ''' The count comes from the clicked button's DescriptionText through Val, so one handler can
    ''' serve several buttons that differ only in that text. Val reads the leading number: "5" gives
    ''' 5, and text with no leading digits gives 0.
    ''' </summary>
    Private Sub btnGeneric_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, Val(Ctrl.DescriptionText), False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    ''' <summary>
    ''' Works like btnGeneric_Click, for example a DescriptionText of "7" inserts a Likert slide
    ''' with count 7.
    ''' </summary>
    Private Sub btnLikert_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, Val(Ctrl.DescriptionText), False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    ''' <summary>
    ''' This handler and the fixed-type handlers that follow differ only in the TPSlideType they
    ''' pass. Each uses a count of 2.
    ''' </summary>
    Sub btnYN_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.YesNo, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Sub btnYNA_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.YesAbstainNo, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Sub btnTF_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.TrueFalse, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Sub btnLogIn_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.vPadLogIn, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Sub btnKPChannel_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.RespCardChannel, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Private Sub btnKPMatching_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.RespCardMatching, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Sub btnEssay_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Sub btnFillInBlank_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Sub btnM2M_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.M2M, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Sub btnPartBoard_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.PartBoard, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    ''' <summary>
    ''' Sets each stored toolbar and combo-box reference to Nothing so the class stops holding them.
    ''' After this call, any handler that reads one of these fields, such as the session reset
    ''' reading cboPList, finds Nothing.
    ''' </summary>
    Sub CleanUpMemory()
        btnUpgrade = Nothing
        btnResetSession = Nothing
        btnResetSlide = Nothing
        btnSave = Nothing
        btnVertical = Nothing
        btnHorizontal = Nothing
        btn3D = Nothing
        btnD3D = Nothing
        btnOffset = Nothing
        btnTeamAssign = Nothing
        btnPartBoard = Nothing
        btnTeamBoard = Nothing
        btnYN = Nothing
        btnTF = Nothing
        btnYNA = Nothing
        btnL4 = Nothing
        btnL5 = Nothing
        btnL7 = Nothing
        btnG2 = Nothing
        btnG3 = Nothing
        btnG4 = Nothing
        btnG5 = Nothing
        btnG6 = Nothing
        btnG7 = Nothing
        btnG8 = Nothing
        btnG9 = Nothing
        btnG10 = Nothing
        btnLogIn = Nothing
        btnFillInBlank = Nothing
        btnEssay = Nothing
        btnM2M = Nothing
        btnSSVertical = Nothing
        btnSSHorizontal = Nothing
        btnSS3D = Nothing
        btnSSD3D = Nothing
        btnSSOffset = Nothing
        btnQTIParser = Nothing
        btnWordParser = Nothing
        btnExcelParser = Nothing
        btnXMLParser = Nothing
        btnQPParser = Nothing
        btnRanking = Nothing
        btnQMark = Nothing
        btnPicSlide = Nothing
        btnRespDeviceWiz = Nothing
        btnSettings = Nothing
        btnBevel = Nothing
        btnLExplosion = Nothing
        btnRExplosion = Nothing
        btnScroll = Nothing
        btnBolt = Nothing
        btnPrompt = Nothing
        btnMoon = Nothing
        btnSun = Nothing
        btnBanner = Nothing
        btnMarquis = Nothing
        btnSmiley = Nothing
        btnTwilight = Nothing
        btnBallDrop = Nothing
        btnLetter = Nothing
        btnClock = Nothing
        btnHourglass = Nothing
        btnTimer = Nothing
        btnCandle = Nothing
        btnSunset = Nothing
        btnNoVote = Nothing
        btnTPLogo = Nothing
        btnSecondHand = Nothing
        btnGemstone = Nothing
        btnFlagPole = Nothing
        btnMeter = Nothing
        btnBubble = Nothing
        btnGuage = Nothing
        btnTube = Nothing
        btnFixTable = Nothing
        btnRotTable = Nothing
        btnCustomMsg = Nothing
        btnMean = Nothing
        btnMedian = Nothing
        btnVariance = Nothing
        btnStdDeviation = Nothing
        btnCVertical = Nothing
        btnCHorizontal = Nothing
        btnC3D = Nothing
        btnCD3D = Nothing
        btnCOffset = Nothing
        cboInputSource = Nothing
        cboPList = Nothing
        btnPartMon = Nothing
        btnCPList = Nothing
        btnIPList = Nothing
        btnEPList = Nothing
        btnDPList = Nothing
        btnReports = Nothing
        btnJumpTo = Nothing
        btnHelp = Nothing
        btnDemoCompare = Nothing
    End Sub


    ''' <summary>
    ''' Resets the whole session in this order: clear the race and continuation flags, confirm
    ''' through CheckForSaveSession, and clear data slicing, response-device, feedback,
    ''' participant-monitor, session, group and ranking data. It then reloads the current
    ''' participant list and resets every slide that has a SlideGUID tag, with a progress bar.
    ''' </summary>
    Sub btnResetSession_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Dim prg As New frmProgress
        Dim i As Integer
        Dim sListItem As String

        ' These flags are cleared before the save check, so they stay cleared even when the user
        ' cancels at that prompt.
        m_oContinuedSession = False
        m_bRacingGameWon = False
        m_bRaceStarted = False

        m_bInsertFinishLineSlide = False
        m_bFinishLineSlideInserted = False
        m_bContinuingSession = False
        m_sPreviousScores = Nothing

        Try
            ' This inner Try swallows any error from probing the window and selection, so a
            ' missing window or selection never stops the reset.
            Try
                If PPApp.Presentations.Count > 0 Then
                    If PPApp.ActiveWindow IsNot Nothing Then
                        If PPApp.ActiveWindow.Selection IsNot Nothing Then
                            If PPApp.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionText Then
                                If PPApp.ActiveWindow.Selection.ShapeRange IsNot Nothing Then
                                    If PPApp.ActiveWindow.Selection.ShapeRange.Count > 0 Then
                                        i = 0
                                        For i = 1 To PPApp.ActiveWindow.Selection.ShapeRange.Count
                                            If PPApp.ActiveWindow.Selection.ShapeRange.Item(i).Name = "TPAnswers" Then
                                                'This is a hack to clear out the selection - prevents the answer layout from being selected from the preview toolbar.
                                                PPApp.ActiveWindow.Selection.Unselect()
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

            ' m_bResettingSession is True from here until the handler ends. It is set back to
            ' False on each exit path: a cancel at the save check, a normal end, and the outer
            ' Catch.
            m_bResettingSession = True
            ' A False result ends the handler before any session data is cleared or any slide is
            ' reset.
            If CheckForSaveSession(False) = False Then
                m_bResettingSession = False
                Exit Sub
            End If

            ' i counts slides from 1, so its last value equals the slide count used as
            ' PBar.Maximum. For example, 12 slides move the bar through 1 to 12 and never past its
            ' maximum.
            i = 1
            prg.lblCaption.Text = DISPLAYTEXT("TBar-ProgressResetAll")
            prg.PBar.Value = 0
            'Tell prg frmProgress how many Maximum slides there are so it won't produced a negative exception error.
            If PPApp.Presentations.Count > 0 Then prg.PBar.Maximum = PPApp.ActivePresentation.Slides.Count
            prg.Show()
            System.Windows.Forms.Application.DoEvents()

            m_oDataSlicing.Clear()

            'Clear out Feedback list and Initialize Response Device class. 
            m_oResponseDevices.ClearFeedbackList()
            m_oResponseDevices.DeviceData.Initialize()
            m_oResponseDevices.InitializevPadHost(m_oResponseDevices.m_oRDSettings.vPadEnabled, True)
            ' The web pad host is reset only when InitializevPadHost has left one in place.
            If m_oResponseDevices.m_oWebPadHost IsNot Nothing Then m_oResponseDevices.m_oWebPadHost.ResetSession()

            If m_oFeedback IsNot Nothing Then m_oFeedback.ClearFeedback()
            'Clear the CurrentParticpantList 
            m_oPartMon.ClearPartMonInfo()
            ' Session data gets Init here, before the participant list is reloaded, and Clear
            ' after the reload.
            m_oData.m_oSessionData.Init()
            m_oData.m_oGroupInfo.Clear()
            m_oData.m_oCurrentParticipantList.Initialize()
            'Reload Participant list in combo box incase password or a particpant name changed from within ClassManger. 
            If Val(PPApp.Version) < 12 Then
                sListItem = cboPList.Text
                SelectListFromName(sListItem, False)
                'This re-loads the Participant info for that list
                cboPList_Change(cboPList)
            Else
                'Load Participant info for the currently selected list
                CallChangeListEvent()

            End If
            m_oData.m_oSessionData.Clear()

            m_oData.m_oRanking.Clear()

            'Track that a SessionData file was created to save on presentation close. 
            m_oData.JustSaved = False
            If PPApp.Presentations.Count > 0 Then
                For tmpSlideIndex = 1 To PPApp.ActivePresentation.Slides.Count
                    prg.PBar.Value = i
                    'check for non TP slides before reset slide
                    If PPApp.ActivePresentation.Slides.Item(tmpSlideIndex) IsNot Nothing AndAlso PPApp.ActivePresentation.Slides(tmpSlideIndex).Tags("SlideGUID") <> "" Then
                        Dim Slide As PowerPoint.Slide = PPApp.ActivePresentation.Slides(tmpSlideIndex)
                        ResetSlide(Slide)
                    End If
                    i += 1
                Next
            End If

            'Reset the ShowBar to the correct initial settings. 
            Try
                ' This statement has its own Try so that a failure while setting the label still
                ' lets m_bResettingSession be cleared on the next line.
                m_oShowbar.lblResponses.Text = DISPLAYTEXT("TBar-ShowBarResp") & " 0"
            Catch ex As Exception
            End Try

            m_bResettingSession = False

        Catch ex As Exception
            m_bResettingSession = False
        End Try

        ' The window is closed after the outer Try, so it closes after a normal end and after a
        ' caught error alike. On the cancel path the handler exits before the window is ever
        ' shown.
        prg.Close()
        prg = Nothing

    End Sub
    ''' <summary>
    ''' Resets only the slides in the current selection, and does nothing when no presentation is
    ''' open.
    ''' </summary>
    Sub btnResetSlide_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        If PPApp.Presentations.Count > 0 Then

            Dim Slide As PowerPoint.Slide
            Dim prg As New frmProgress

            Try

                Dim i As Integer

                i = 1
                prg.lblCaption.Text = DISPLAYTEXT("TBar-ProgressResetCurSlide")
                prg.PBar.Value = 0
                ' The maximum equals the number of selected slides, which matches the final value
                ' of i in the loop below.
                prg.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                prg.Show()
                System.Windows.Forms.Application.DoEvents()


                ' As in the session reset, only slides carrying a non-empty SlideGUID tag are
                ' passed to ResetSlide.
                For Each Slide In PPApp.ActiveWindow.Selection.SlideRange
                    prg.PBar.Value = i

                    'If the Slide is a non Turning Point slide don't call the ResetSlide method.
                    If Slide.Tags("SlideGUID") <> "" Then
                        ResetSlide(Slide)
                    End If

                    i += 1
                Next

                ' After the loop, Slide refers to the last slide it visited, and that reference is
                ' released here.
                ReleaseCOMObjects(Slide)

            Catch ex As Exception

            Finally
            End Try

            ' Errors inside the Try are swallowed, and the progress window is still closed here
            ' afterward.
            If prg IsNot Nothing Then
                prg.Close()
                prg = Nothing
            End If

        End If

    End Sub


    ''' <summary>
    ''' After DemoteSlide runs, the current-slide reference is cleared. A second click then does
    ''' nothing until m_oCurrentSlide is set again.
    ''' </summary>
    Private Sub btnDemote1_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Try

            'Code added to turn answer shape into question. 
            'Gets current slide information held in CurrentSlide. 
            If m_oCurrentSlide IsNot Nothing Then
                DemoteSlide(m_oCurrentSlide)
                m_oCurrentSlide = Nothing
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Prompts for a correct point value and writes it as the CorrectPointValue tag on each
    ''' selected slide. It also pushes the value into the answer task pane defaults on newer
    ''' versions.
    ''' </summary>
    Private Sub btnSetDefCorVal_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Try
            Dim strValue As String

            ' The prompt starts at 100 when there is no current slide. Otherwise it starts with
            ' that slide's CorrectPointValue tag, which may be empty.
            strValue = "100"
            If m_oCurrentSlide IsNot Nothing Then
                strValue = m_oCurrentSlide.Tags("CorrectPointValue")
            End If
            strValue = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("TBar-InpEntCorVal"), strValue, False)

            ' An empty reply ends the handler and changes nothing.
            If strValue = "" Then Exit Sub

            ' Input must pass both IsNumeric and Double.Parse. Either failure shows the same
            ' invalid-entry message and exits.
            If Not IsNumeric(strValue) Then
                TPMessageBox(DISPLAYTEXT("TBar-MsgInvalidEntry"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            Else
                'Try to convert a Double
                Try
                    ' The parsed Double is stored back into the string, so the tag holds its
                    ' normalized text. For example, a reply of "2.50" is stored as "2.5".
                    strValue = Double.Parse(strValue)
                Catch ex As Exception
                    TPMessageBox(DISPLAYTEXT("TBar-MsgInvalidEntry"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End Try
            End If

            'Slide data tag values stored as single values.
            If strValue >= -10000 And strValue <= 10000 Then

                ' This point is reached only when the value, compared as a number, lies within
                ' -10000 to 10000 inclusive. For example, 250 continues, while 20000 ends the
                ' handler without changing any slide and without a message.
                If PPApp.Presentations.Count > 0 Then
                    Try
                        Dim Slide As PowerPoint.Slide
                        Dim prg As New frmProgress
                        Dim i As Integer

                        i = 1
                        prg.lblCaption.Text = DISPLAYTEXT("TBar-ProgressCDown")
                        prg.PBar.Value = 0
                        ' The progress maximum is the number of selected slides, and i runs from 1
                        ' up to that count.
                        prg.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                        prg.Show()
                        System.Windows.Forms.Application.DoEvents()


                        For Each Slide In PPApp.ActiveWindow.Selection.SlideRange
                            prg.PBar.Value = i
                            ' Tags.Add sets the tag on the slide and replaces any earlier value
                            ' under the same name. On version 12 and later, the task pane defaults
                            ' then get the new correct value paired with the slide's incorrect
                            ' tag, or the presentation setting when that tag is empty.
                            Slide.Tags.Add("CorrectPointValue", strValue)
                            'update the anstaskpane default CorrectPointValue. 
                            If Val(PPApp.Version) > 11 Then m_oAnsTaskPane.setDefaultValues(strValue, IIf(Slide.Tags("IncorrectPointValue") = "", m_oSettings.PresentationSettings.IncorrectPointValue, Slide.Tags("IncorrectPointValue")))

                            i += 1
                        Next

                        'releasing a com objct for memory cleanup!
                        prg.Close()
                        prg = Nothing
                        ' Slide refers to the last selected slide here. An exception inside the
                        ' loop skips both the window close and this release.
                        ReleaseCOMObjects(Slide)

                    Catch ex As Exception
                        Console.WriteLine(ex.ToString)
                    End Try

                End If

            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors btnSetDefCorVal_Click for the IncorrectPointValue tag, with a prompt default of 0
    ''' when there is no current slide.
    ''' </summary>
    Private Sub btnSetDefICorVal_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Try
            Dim strValue As String

            strValue = "0"
            If m_oCurrentSlide IsNot Nothing Then
                strValue = m_oCurrentSlide.Tags("IncorrectPointValue")
            End If
            strValue = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("TBar-InpEntIncorVal"), strValue, False)

            ' An empty reply ends the handler and changes nothing.
            If strValue = "" Then Exit Sub

            If Not IsNumeric(strValue) Then
                TPMessageBox(DISPLAYTEXT("TBar-MsgInvalidEntry"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            Else
                'Try to convert a Double
                Try
                    ' As in the correct-value handler, the parsed Double is written back as text
                    ' before the range check.
                    strValue = Double.Parse(strValue)
                Catch ex As Exception
                    TPMessageBox(DISPLAYTEXT("TBar-MsgInvalidEntry"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End Try
            End If

            'Slide data tag values stored as single values.
            If strValue >= -10000 And strValue <= 10000 Then

                ' This point is reached only for values from -10000 to 10000 inclusive. Anything
                ' outside that range leaves every slide unchanged.
                If PPApp.Presentations.Count > 0 Then

                    Try
                        Dim Slide As PowerPoint.Slide
                        Dim prg As New frmProgress
                        Dim i As Integer

                        i = 1
                        prg.lblCaption.Text = DISPLAYTEXT("TBar-ProgressCDown")
                        prg.PBar.Value = 0
                        prg.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                        prg.Show()
                        System.Windows.Forms.Application.DoEvents()


                        For Each Slide In PPApp.ActiveWindow.Selection.SlideRange
                            prg.PBar.Value = i
                            ' The tag is written on each selected slide. On version 12 and later,
                            ' the task pane defaults pair this value with the slide's correct tag,
                            ' or with the presentation's CorrectPointValue when that tag is empty.
                            Slide.Tags.Add("IncorrectPointValue", strValue)
                            'update the anstaskpane default IncorrectPointValue.
                            If Val(PPApp.Version) > 11 Then m_oAnsTaskPane.setDefaultValues(IIf(Slide.Tags("CorrectPointValue") = "", m_oSettings.PresentationSettings.CorrectPointValue, Slide.Tags("CorrectPointValue")), strValue)
                            i += 1
                        Next

                        'releasing a com objct for memory cleanup!
                        prg.Close()
                        prg = Nothing
                        ' As in the correct-value handler, this releases the last slide of the
                        ' loop after the window is closed.
                        ReleaseCOMObjects(Slide)

                    Catch ex As Exception
                        Console.WriteLine(ex.ToString)
                    End Try

                End If
            End If

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region


End Class
End Namespace
