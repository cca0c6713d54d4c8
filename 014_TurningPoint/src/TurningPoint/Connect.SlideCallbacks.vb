Namespace TurningPoint
    Partial Public Class Connect
#Region "Admin Tab"
#Region "TurningPoint Group"
        ''' <summary>
        ''' Upgrade a TurningPoint file to the current version
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the upgrade is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlInformation(ByVal control As Microsoft.Office.Core.IRibbonControl)
            ' The second argument is a literal, so nothing the toolbar handler writes back to it
            ' reaches this caller.
            m_oToolBarMenus.btnUpgrade_Click(Nothing, False)
        End Sub

        ''' <summary>
        ''' Completely reset and clean up a TurningPoint file
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlResetSession(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnResetSession_Click(Nothing, False)
            ' This runs after the reset, so the participant task pane gets the toolbar's
            ' ParticipantList as it stands once the reset has finished.
            m_oPartTaskPane.ExternalSelectList(m_oToolBarMenus.ParticipantList, True)
        End Sub

        ''' <summary>
        ''' Remove all Response data from the current slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlResetSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnResetSlide_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Remove all Response data from all slide in the current selection
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlResetAllSlides(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnResetAllSlides_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Continue Slide to the current Session
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlContinueSession(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnContSession_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Save the current TurningPoint file
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlSaveSession(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnSave_Click(Nothing, False)
        End Sub
#End Region
#End Region

#Region "Add Slides Tab"
#Region "Scale Slides Group"
        ''' <summary>
        ''' Add a vertical scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlVerticalSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnVertical_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a horizontal scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlHorizontalSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnHorizontal_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a 3D Pie scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub control3DPieSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btn3D_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Distributed Pie scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlDistributedPieSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnD3D_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add an Offset scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlOffsetSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnOffset_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Doughnut scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlDoughnutSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnDoughnut_Click(Nothing, False)
        End Sub
#End Region

#Region "Activity Slides Group"
        ''' <summary>
        ''' Add a Team Assign slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlTeamSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnTeamAssign_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Participant Leaderboard slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlPartLeaderBoard(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnPartBoard_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Team Leaderboard slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlTeamLeaderBoard(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnTeamBoard_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Numeric Response slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlNumericResponse(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnNumericResponse_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Team MVP slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlTeamMVP(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnTeamMVP_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Fastest Responders slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlFastestResponders(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnFastest_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Yes/No slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlYesNo(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnYN_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a True/False slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlTrueFalse(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnTF_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Yes/No/Abstain (Aye/Nay/Abstain) slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlYesNoAbstain(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnYNA_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Responses Only slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlResponsesOnly(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnResponsesOnly_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Four Scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlFourScale(ByVal control As Microsoft.Office.Core.IRibbonControl)
            ' Among the scale handlers, only the second argument differs, and it matches the
            ' number in the handler's name. All the other arguments are the same as those the quiz
            ' and game handlers pass.
            m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 4, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a Five Scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlFiveScale(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 5, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a Seven Scale slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlSevenScale(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 7, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
#End Region

#Region "Quiz Slides Group"
        ''' <summary>
        ''' Add a 2 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control2Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            ' Quiz slides differ from the scale slides above only in the slide type. The second
            ' argument again matches the number in the handler's name, from 2 to 10.
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a 3 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control3Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a 4 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control4Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a 5 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control5Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a 6 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control6Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a 7 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control7Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a 8 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control8Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a 9 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control9Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        ''' <summary>
        ''' Add a 10 Answer quiz slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control10Answer(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
#End Region

#Region "GamePlay Slides"
        ''' <summary>
        ''' Both game handlers pass 2 as the second argument and differ only in the slide type.
        ''' </summary>
        Sub controlHorseRace(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.HorseRaceSlide, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
        Sub controlBalloonRace(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oSlides.InsertNewSlide(Slides.TPSlideType.BalloonRace, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
        End Sub
#End Region

#Region "Pre Test/Post Test Slides Group"
#Region "Pre/Post Test Slides Group"
        ''' <summary>
        ''' Add an Analogy slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlAnalogy(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnAnalogy_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Word Scramble slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlWordScramble(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnWordScramble_Click(Nothing, False)
        End Sub
#End Region

#Region "RF Slides Group"
        ''' <summary>
        ''' Add a RF Channel slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlRFChannelSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnKPChannel_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add vPad Login information to the current slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlvPadLogIn(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnLogIn_Click(Nothing, False)
        End Sub
#End Region

#Region "Other Reports Slides Group"
        ''' <summary>
        ''' Add a Wager slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlWagerSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnWagerSlide_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Fill In The Blank slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlFillInTheBlankSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnFillInBlank_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add an Essay slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlEssaySlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnEssay_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Priority Ranking slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlPriorityRanking(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnPriorityRanking_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Demographic Slide slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlDemographicComparison(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnDemoCompare_Click(Nothing, False)
        End Sub
        ''' <summary>
        ''' Add a Moment to Moment slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlMomentToMoment(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnM2M_Click(Nothing, False)
        End Sub
#End Region

#Region "Multimedia Slides"
        ''' <summary>
        ''' Add a Picture slide
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        ''' <remarks>
        ''' The control button click handler will be called from a Ribbon XML 
        ''' callback, the control object will be passed to the callback. However
        ''' since all the code to do the reset is written for toolbar cmdBar buttons
        ''' a dummy parameter will be passed into the button click handler.
        ''' </remarks>
        Sub controlPictureSlide(ByVal control As Microsoft.Office.Core.IRibbonControl)
            m_oToolBarMenus.btnPicSlide_Click(Nothing, False)
        End Sub
#End Region
#End Region

#Region "Result Object Insert Group"
        ''' <summary>
        ''' Insert a Vertical Bar Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlVerticalObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            ' The handlers in this group differ only in the literal passed to AddChart.
            AddChart("Vertical")
        End Sub
        ''' <summary>
        ''' Insert a Responses Only Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub ControlResponsesOnlyObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("Responses Only")
        End Sub
        ''' <summary>
        ''' Insert a Horizontal Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlHorizontalObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("Horizontal")
        End Sub
        ''' <summary>
        ''' Insert a 3D Pie Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub control3DPieObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("3D Pie")
        End Sub
        ''' <summary>
        ''' Insert a Distributed Pie Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlDistributedPieObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("Distributed Pie")
        End Sub
        ''' <summary>
        ''' Insert an Offset Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlOffsetObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("Offset")
        End Sub
        ''' <summary>
        ''' Insert a Doughnut Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlDoughnutObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("Doughnut")
        End Sub
        ''' <summary>
        ''' Insert a 3D Column Result Chart
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlThreeDColumnObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("3D Column Chart")
        End Sub
        ''' <summary>
        ''' Insert a 2D Column Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlTwoDColumnObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("2D Column Chart")
        End Sub
        ''' <summary>
        ''' Insert a 3D Pie Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlThreeDPieObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            ' "3D Pie Chart" here and "3D Pie" in control3DPieObject are different literals. The
            ' two handlers therefore request different charts, even though their summaries match.
            AddChart("3D Pie Chart")
        End Sub
        ''' <summary>
        ''' Insert a 2D Pie Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlTwoDPieObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("2D Pie Chart")
        End Sub
        ''' <summary>
        ''' Insert a 3D Doughnut Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlThreeDDoughnutObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("3D Doughnut Chart")
        End Sub
        ''' <summary>
        ''' Insert a 2D Doughnut Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlTwoDDoughnutObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("2D Doughnut Chart")
        End Sub
        ''' <summary>
        ''' Insert a 2D Bar Result Object
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlTwoDBarObject(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddChart("2D Bar Chart")
        End Sub
        ''' <summary>
        ''' Display the sample charts
        ''' </summary>
        ''' <param name="control">The current RibbonControl object</param>
        Sub controlViewSampleCharts(ByVal control As Microsoft.Office.Core.IRibbonControl)
            ' This is the one handler in the group that does not call AddChart; it goes through
            ' the toolbar handler like the Admin tab buttons.
            m_oToolBarMenus.btnSampleCharts_Click(Nothing, False)
        End Sub
#End Region
#End Region

#Region "Slide Objects And Graphics Tab"
#Region "AnswerNow Group"
        ''' <summary>
        ''' Each literal in this group must match a Case label in AnswerNowButtons.
        ''' </summary>
        Sub controlBevel(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Bevel")
        End Sub
        Sub controlLeftExplosion(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Left Explosion")
        End Sub
        Sub controlRightExplosion(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Right Explosion")
        End Sub
        Sub controlScroll(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Scroll")
        End Sub
        Sub controlBolt(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Bolt")
        End Sub
        Sub controlPrompt(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Prompt")
        End Sub
        Sub controlMoon(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Moon")
        End Sub
        Sub controlSun(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Sun")
        End Sub
        Sub controlBanner(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Banner")
        End Sub
        Sub controlMarquis(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Marquis")
        End Sub
        Sub controlSmiley(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Smiley")
        End Sub
        Sub controlTwilight(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AnswerNowButtons("Twilight")
        End Sub


        ''' <summary>
        ''' Add AnswerNow images 
        ''' </summary>
        ''' <param name="sDescriptionText">The description of the AnswerNow style</param>
        Public Sub AnswerNowButtons(ByVal sDescriptionText As String)
            Dim currentStyle As ResponseReminders.AnswerNowStyle

            ' Each Case label must match the literal passed by the matching ribbon handler above.
            ' The two lists are kept in step by hand.
            Select Case sDescriptionText
                Case "Bevel"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Bevel
                Case "Left Explosion"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_LeftExplosion
                Case "Right Explosion"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_RightExplosion
                Case "Scroll"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Scroll
                Case "Bolt"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Bolt
                Case "Prompt"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Prompt
                Case "Moon"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Moon
                Case "Sun"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Sun
                Case "Banner"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Banner
                Case "Marquis"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Marquis
                Case "Smiley"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Smiley
                Case "Twilight"
                    currentStyle = ResponseReminders.AnswerNowStyle.Style_Twilight
            End Select


            ' The window and its selection are only read when a presentation is open. With none
            ' open, the handler does nothing.
            If PPApp.Presentations.Count > 0 Then
                Dim oProg As frmProgress = Nothing
                Try
                    oProg = New frmProgress
                    Dim counter As Integer = 1
                    Dim i As Integer
                    oProg.lblCaption.Text = DISPLAYTEXT("TBar-ProgressAnsNow")
                    oProg.PBar.Value = 0
                    ' The bar's maximum is the number of selected slides, and counter goes from 1
                    ' up to that number, so the last slide fills the bar exactly. For 3 selected
                    ' slides the value goes 1, 2, 3 against a maximum of 3.
                    oProg.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                    oProg.Show()
                    ' Show is modeless, and DoEvents lets the form paint before the loop holds the
                    ' UI thread for the rest of the work.
                    Application.DoEvents()

                    ' SlideRange is 1-based, so the loop runs from 1 to Count inclusive. With no
                    ' slides selected, Count is 0 and the body never runs.
                    For i = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                        ' The bar moves before the slide is processed, so it shows the slide being
                        ' worked on rather than the slides already finished.
                        oProg.PBar.Value = counter
                        ' A slide without a SlideGUID tag is not a polling slide and is skipped.
                        ' PowerPoint returns an empty string for a tag that was never set, so a
                        ' missing tag needs no separate check.
                        If PPApp.ActiveWindow.Selection.SlideRange.Item(i).Tags("SlideGUID") <> "" Then
                            Select Case PPApp.ActiveWindow.Selection.SlideRange.Item(i).Tags("SlideType")
                                ' Only these SlideType tag values get an AnswerNow image, and
                                ' every other tagged slide in the selection is skipped without
                                ' notice. The countdown loop below uses the same list without "M",
                                ' so the two lists have to be edited separately.
                                Case "Q", "E", "F", "M", "W"
                                    ' Every qualifying slide gets the one style chosen above,
                                    ' whatever its slide type.
                                    m_oResponseReminders.AddAnswerNow(PPApp.ActiveWindow.Selection.SlideRange.Item(i), currentStyle)
                            End Select
                        End If
                        ' counter always equals i at the top of each pass; it is simply kept apart
                        ' from the loop index.
                        counter = counter + 1
                    Next
                    ' This is reached only when every selected slide has been visited without an
                    ' exception.
                    oProg.Close()
                    oProg = Nothing
                Catch oErr As Exception
                    System.Windows.Forms.MessageBox.Show(oErr.Message)
                Finally
                    If oProg IsNot Nothing Then oProg.Dispose()
                End Try
            End If
        End Sub
#End Region

#Region "Response Grid Group"
        Sub ControlResponseGrid(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddResponseGrid()
        End Sub
        Sub ControlNonResponseGrid(ByVal control As Microsoft.Office.Core.IRibbonControl)
            AddTransNonResponseGrid()
        End Sub
        ''' <summary>
        ''' Countdowns follow the same steps as AnswerNowButtons: the open-presentation check, the
        ''' selected-slide loop, the SlideGUID check and the progress bar.
        ''' </summary>
        Sub ControlCountdown(ByVal control As Microsoft.Office.Core.IRibbonControl)
            If PPApp.Presentations.Count > 0 Then
                Dim oProg As frmProgress = Nothing
                Try
                    oProg = New frmProgress
                    Dim counter As Integer = 1
                    Dim i As Integer
                    oProg.lblCaption.Text = DISPLAYTEXT("TBar-ProgressCDown")
                    oProg.PBar.Value = 0
                    oProg.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                    oProg.Show()
                    Application.DoEvents()

                    For i = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                        ' The bar advances the same way as in AnswerNowButtons, one step per
                        ' selected slide, starting at 1.
                        oProg.PBar.Value = counter
                        If PPApp.ActiveWindow.Selection.SlideRange.Item(i).Tags("SlideGUID") <> "" Then
                            Select Case PPApp.ActiveWindow.Selection.SlideRange.Item(i).Tags("SlideType")
                                ' This is the AnswerNow filter without "M". A selection that mixes
                                ' slide types can therefore get countdowns on fewer slides than it
                                ' gets AnswerNow images.
                                Case "Q", "E", "F", "W"
                                    m_oResponseReminders.AddTranslatedCountdown(PPApp.ActiveWindow.Selection.SlideRange.Item(i), -1)
                            End Select
                        End If
                        counter = counter + 1
                    Next
                    oProg.Close()
                    oProg = Nothing
                Catch oErr As Exception
                    ' An exception ends the loop, so slides after the failing one get no
                    ' countdown. The error text goes to the console and is also shown to the
                    ' user.
                    Console.WriteLine(oErr.ToString)
                    System.Windows.Forms.MessageBox.Show(oErr.Message)
                Finally
                    If oProg IsNot Nothing Then oProg.Dispose()
                End Try
            End If
        End Sub
#End Region
#End Region

    End Class
End Namespace
