' Builds the ribbon definition for a custom tab as a customUI XML string and returns it to the
' caller. CreateLanguageXML builds an XmlDocument tree from the top down: customUI, ribbon, tabs,
' one tab and one group. That group then receives large buttons, menus, nested submenus and one
' dropdown, in the order they should appear. Visible text comes from DISPLAYTEXT keys, and the
' m_bRightToLeft field drops a few entries when it is set. The controls carry only callback names
' (onAction, getImage, getVisible and the dropdown item callbacks), which Office looks up by name
' on the add-in object at run time. The finished tree is written through an XmlTextWriter into a
' StringWriter, and the resulting text is returned.
Imports System
Imports Extensibility
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Xsl
Imports TurningPoint.LicenseManagement
Imports System.Management
Imports System.IO.StringReader
Imports TurningPoint.ClickerMessage
Imports System.Threading
Imports System.Environment

Namespace TurningPoint
    Partial Public Class Connect
        Implements Extensibility.IDTExtensibility2
        Implements Microsoft.Office.Core.IRibbonExtensibility
        Implements Microsoft.Office.Core.ICustomTaskPaneConsumer


        ''' <summary>
        ''' Creates the XML file which describes how the Turning Ribbon should be structured.
        ''' </summary>
        ''' <returns>String. An XML string which represents the structure of the Turning Ribbon.</returns>
        Public Function CreateLanguageXML() As String
            ' The XmlDocument is used only as a node factory and serializer. Elements made by its
            ' CreateElement belong to this document and can be appended only to nodes from the
            ' same document. The root customUI element is built detached and is attached to the
            ' document near the end, just before serialization.
            Dim ribbonXML As New Xml.XmlDocument


            'Top Level
            '------------------------------------------------//
            Dim NewElem As Xml.XmlElement = ribbonXML.CreateElement("customUI")
            ' Setting xmlns as a plain attribute makes the serialized root declare the Office 2007
            ' customUI namespace. Office checks that namespace when it reads ribbon markup.
            NewElem.SetAttribute("xmlns", "http://schemas.microsoft.com/office/2006/01/customui")
            ' Office calls the method named OnLoad once the ribbon has loaded and passes it the
            ' ribbon UI object. Renaming that method without changing this string stops the call
            ' from happening.
            NewElem.SetAttribute("onLoad", "OnLoad")

            Dim ribbonEl As Xml.XmlElement = ribbonXML.CreateElement("ribbon")
            ' With startFromScratch set to false, the built-in tabs stay in place and the custom
            ' tab is added beside them instead of replacing the whole ribbon.
            ribbonEl.SetAttribute("startFromScratch", "false")
            NewElem.AppendChild(ribbonEl)

            'Our top-level tab control
            Dim tabElement As Xml.XmlElement = ribbonXML.CreateElement("tabs")
            ' The tabs element is only a container. The single custom tab below is its only child.
            ribbonEl.AppendChild(tabElement)

            'Add the tab
            Dim tabTurningPoint As Xml.XmlElement = ribbonXML.CreateElement("tab")
            ' Control ids must be unique across the whole customUI document. Office refuses to
            ' load a ribbon that contains a duplicate id, so any new tab, group, menu, separator
            ' or button needs an id not used anywhere in this method.
            tabTurningPoint.SetAttribute("id", "TurningPoint.Tab")
            ' This label is a fixed string and does not go through DISPLAYTEXT, so it reads the
            ' same whatever display text is in effect. The group label below is fixed in the same
            ' way.
            tabTurningPoint.SetAttribute("label", "TurningPoint 2008")
            tabTurningPoint.SetAttribute("visible", "1")
            ' insertBeforeMso names a built-in tab by its Office id. This places the custom tab to
            ' the left of the Home tab rather than at the end of the tab row.
            tabTurningPoint.SetAttribute("insertBeforeMso", "TabHome")
            tabElement.AppendChild(tabTurningPoint)

            'Insert our first and only Group
            '------------------------------------------------//
            Dim groupElement As Xml.XmlElement = ribbonXML.CreateElement("group")
            ' All controls live in this one group. The order of the AppendChild calls on
            ' groupElement sets the left-to-right order on screen: Activate, Reset,
            ' ContinueSession, SaveSession, InsertSlide, PictureSlide, InsertObject, Tools,
            ' InputSource, Participants, Import, TurningTalk, Help.
            groupElement.SetAttribute("id", "VSTO.Group")
            groupElement.SetAttribute("label", "TurningPoint 2008")
            groupElement.SetAttribute("visible", "1")
            tabTurningPoint.AppendChild(groupElement)

            'Info Activate Core Controls
            '------------------------------------------------//
            Dim buttonElement As Xml.XmlElement = ribbonXML.CreateElement("button")
            ' The id and the onAction name differ here. The onAction string picks the handler
            ' Office calls, while the id is what that handler receives to tell controls apart.
            ' Changing either one affects a different part of the wiring.
            buttonElement.SetAttribute("id", "Activate")
            ' DISPLAYTEXT is given a key and its return value becomes the visible label.
            ' SetAttribute stores the text as is, and serialization later escapes ampersands,
            ' angle brackets and quotes. Returned text therefore does not need to be escaped in
            ' advance.
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Information"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("TBar-Information"))
            buttonElement.SetAttribute("onAction", "controlInformation")
            ' Only controls appended directly to the group get size large. Children of menus leave
            ' size out and take the menu item layout.
            buttonElement.SetAttribute("size", "large")
            ' GetImage is shared by the buttons here and by the top-level menus. Office passes the
            ' control to it, so the control id is the only thing that tells one image request from
            ' another. A renamed or new id must also be known to GetImage.
            buttonElement.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(buttonElement)

            'Start of the Ribbon
            '------------------------------------------------//

            '-------- Streamlined Begin
            'Reset
            Dim resetElement As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' A menu has no onAction of its own. Clicking it only opens the list, and the work is
            ' done by the child buttons appended to resetElement.
            resetElement.SetAttribute("id", "Reset")
            resetElement.SetAttribute("label", DISPLAYTEXT("TBar-Reset"))
            resetElement.SetAttribute("size", "large")
            resetElement.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(resetElement)

            ' buttonElement is reused for every button in this method. Each element must be appended
            ' before the variable is reassigned, or the previous element is dropped without ever
            ' reaching the document.
            buttonElement = ribbonXML.CreateElement("button")
            ' The first of three reset choices. Handlers are chosen through onAction, so the three
            ' buttons reach three different methods: controlResetSession, controlResetSlide and
            ' controlResetAllSlides.
            buttonElement.SetAttribute("id", "Session")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-RstSession"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlResetSession")
            resetElement.AppendChild(buttonElement)

            ' menuSeparator elements need ids too. Separator ids used in this method are div1 to
            ' div12 except div13 and div15, plus div14, div16, div17 and div18, so a new separator
            ' must pick a name outside that set.
            Dim divider1 As Xml.XmlElement = ribbonXML.CreateElement("menuSeparator")
            divider1.SetAttribute("id", "div1")
            resetElement.AppendChild(divider1)

            buttonElement = ribbonXML.CreateElement("button")
            ' This and the next button sit below the separator inside the Reset menu. They act on
            ' slides, while the button above the separator acts on the session.
            buttonElement.SetAttribute("id", "CurrentSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-RstCurSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlResetSlide")
            resetElement.AppendChild(buttonElement)


            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "AllSlides")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-RstAllSlides"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlResetAllSlides")
            resetElement.AppendChild(buttonElement)


            'Continue Session
            buttonElement = ribbonXML.CreateElement("button")
            ' ContinueSession is appended to the group, not to the Reset menu, so it appears as
            ' its own large button beside that menu.
            buttonElement.SetAttribute("id", "ContinueSession")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ContSess"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("TBar-ContSess"))
            buttonElement.SetAttribute("onAction", "controlContinueSession")
            buttonElement.SetAttribute("size", "large")
            buttonElement.SetAttribute("getImage", "GetImage")

            groupElement.AppendChild(buttonElement)

            'Save Session
            buttonElement = ribbonXML.CreateElement("button")
            ' SaveSession follows ContinueSession in the group, so the two session buttons sit
            ' next to each other between the Reset menu and the InsertSlide menu.
            buttonElement.SetAttribute("id", "SaveSession")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-SaveSess"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("TBar-SaveSess"))
            buttonElement.SetAttribute("onAction", "controlSaveSession")
            buttonElement.SetAttribute("size", "large")
            buttonElement.SetAttribute("getImage", "GetImage")

            groupElement.AppendChild(buttonElement)

            Dim InsSlide As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' InsertSlide is the largest menu in the group. Its children are added in display
            ' order: chart slide types, then a separator, then team and competition slides, then
            ' answer-format slides, then response-type slides.
            InsSlide.SetAttribute("id", "InsertSlide")
            InsSlide.SetAttribute("label", DISPLAYTEXT("TBar-InsSlide"))
            InsSlide.SetAttribute("size", "large")
            InsSlide.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(InsSlide)

            'Insert Vertical Slide
            buttonElement = ribbonXML.CreateElement("button")
            ' The menu opens with the vertical and horizontal slide buttons, ahead of the pie and
            ' doughnut variants that follow.
            buttonElement.SetAttribute("id", "VerticalSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-VertSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlVerticalSlide")
            InsSlide.AppendChild(buttonElement)

            'Insert Horizontal Slide
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "HorizontalSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-HorizSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlHorizontalSlide")
            InsSlide.AppendChild(buttonElement)

            '-------- Graph Slide Begin


            '3D Pie Graph
            buttonElement = ribbonXML.CreateElement("button")
            ' The next five buttons are further chart styles for an inserted slide, each with its
            ' own onAction handler.
            buttonElement.SetAttribute("id", "ThreeDPieSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-3DPieSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control3DPieSlide")
            InsSlide.AppendChild(buttonElement)

            'Distributed Pie Graph
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "DistributedPieSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-DisPieSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlDistributedPieSlide")
            InsSlide.AppendChild(buttonElement)

            'Offset Pie
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "OffsetSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-OffSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlOffsetSlide")
            InsSlide.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "DoughnutSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-DoughSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlDoughnutSlide")
            InsSlide.AppendChild(buttonElement)

            'Responses Only
            buttonElement = ribbonXML.CreateElement("button")
            ' ResponsesOnly uses the label key TBar-RespOnly. The same key is used again later for
            ' the ResponsesOnlyChart object button, which is why that button needs a separate id
            ' even though both show the same text.
            buttonElement.SetAttribute("id", "ResponsesOnly")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-RespOnly"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlResponsesOnly")
            InsSlide.AppendChild(buttonElement)

            Dim subDiv As Xml.XmlElement = ribbonXML.CreateElement("menuSeparator")
            ' div2 separates the chart-style slide buttons from the team, leaderboard and game
            ' slides that follow.
            subDiv.SetAttribute("id", "div2")
            InsSlide.AppendChild(subDiv)

            'TeamAssignmentSlide
            buttonElement = ribbonXML.CreateElement("button")
            ' The next three buttons, for team assignment and the leaderboards, have onAction
            ' names that do not simply repeat their ids: controlTeamSlide, controlPartLeaderBoard
            ' and controlTeamLeaderBoard.
            buttonElement.SetAttribute("id", "TeamAssignmentSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-TmAssignSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTeamSlide")
            InsSlide.AppendChild(buttonElement)

            'ParticipantLeaderBoard
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ParticipantLeaderBoard")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-PartLeadBrd"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlPartLeaderBoard")
            InsSlide.AppendChild(buttonElement)

            'TeamLeaderBoard
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "TeamLeaderBoard")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-TmLeadBrd"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTeamLeaderBoard")
            InsSlide.AppendChild(buttonElement)

            'TeamMVP
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "TeamMVP")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-btnTeamMVP"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTeamMVP")
            InsSlide.AppendChild(buttonElement)

            'FastestRespondersSlide()
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "FastestResponders")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-FastResp"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlFastestResponders")
            InsSlide.AppendChild(buttonElement)

            'Balloon Race menu
            Dim balloonRaceSlide As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' A menu nested in another menu gets no size and no getImage. It shows as a submenu
            ' entry in the InsertSlide list, holding the balloon race and horse race buttons.
            balloonRaceSlide.SetAttribute("id", "RacingGameSlides")
            balloonRaceSlide.SetAttribute("label", DISPLAYTEXT("TBar-RacingGameSlides"))
            InsSlide.AppendChild(balloonRaceSlide)

            'Insert balloon race 
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "BalloonRaceSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-BalloonRaceSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlBalloonRace")
            balloonRaceSlide.AppendChild(buttonElement)

            'Horse Race
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "HorseRaceSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-HorseRaceSlide"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlHorseRace")
            balloonRaceSlide.AppendChild(buttonElement)

            'Wager Slide
            buttonElement = ribbonXML.CreateElement("button")
            ' WagerSlide is appended to InsSlide, not to balloonRaceSlide, so it appears in the
            ' main insert list directly after the racing submenu.
            buttonElement.SetAttribute("id", "WagerSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Wager"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlWagerSlide")
            InsSlide.AppendChild(buttonElement)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' The subDiv variable is reused for each later separator in the same way as
            ' buttonElement. Its new element must be appended before the next reassignment.
            subDiv.SetAttribute("id", "div3")
            InsSlide.AppendChild(subDiv)

            'YesNo
            buttonElement = ribbonXML.CreateElement("button")
            ' YesNo, TrueFalse and YesNoAbstain are appended straight into the main insert list,
            ' ahead of the Likert and generic answer submenus.
            buttonElement.SetAttribute("id", "YesNo")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-YesNo"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlYesNo")
            InsSlide.AppendChild(buttonElement)

            'TrueFalse
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "TrueFalse")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-TrueFalse"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTrueFalse")
            InsSlide.AppendChild(buttonElement)

            'YesNoAbstain
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "YesNoAbstain")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-YesNoAbst"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlYesNoAbstain")
            InsSlide.AppendChild(buttonElement)

            'FourScale
            Dim FourScale As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' The variable FourScale holds the Likert submenu, whose id is LikertSlides. A button
            ' with the id FourScale follows. Variable names and ids are unrelated, and only the id
            ' reaches Office.
            FourScale.SetAttribute("id", "LikertSlides")
            FourScale.SetAttribute("label", DISPLAYTEXT("TBar-LikertSlide"))
            InsSlide.AppendChild(FourScale)

            buttonElement = ribbonXML.CreateElement("button")
            ' The three Likert buttons, FourScale, FiveScale and SevenScale, each map to their own
            ' handler.
            buttonElement.SetAttribute("id", "FourScale")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-4Scale"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlFourScale")
            FourScale.AppendChild(buttonElement)

            'FiveScale
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "FiveScale")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-5Scale"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlFiveScale")
            FourScale.AppendChild(buttonElement)

            'SevenScale
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "SevenScale")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-7Scale"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlSevenScale")
            FourScale.AppendChild(buttonElement)


            Dim GenericSlides As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' GenericSlides holds nine buttons, TwoAnswer through TenAnswer. Each id, label key
            ' and onAction name follows the same pattern, for example TwoAnswer, TBar-2Ans and
            ' control2Answer.
            GenericSlides.SetAttribute("id", "GenericSlides")
            GenericSlides.SetAttribute("label", DISPLAYTEXT("TBar-GenericSlide"))
            InsSlide.AppendChild(GenericSlides)

            buttonElement = ribbonXML.CreateElement("button")
            ' Adding an eleventh answer count would take a new id, a DISPLAYTEXT key, an onAction
            ' name and GetImage support, and the new button must be appended to GenericSlides.
            buttonElement.SetAttribute("id", "TwoAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-2Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control2Answer")
            GenericSlides.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ThreeAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-3Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control3Answer")
            GenericSlides.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "FourAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-4Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control4Answer")
            GenericSlides.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "FiveAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-5Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control5Answer")
            GenericSlides.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "SixAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-6Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control6Answer")
            GenericSlides.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "SevenAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-7Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control7Answer")
            GenericSlides.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "EightAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-8Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control8Answer")
            GenericSlides.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "NineAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-9Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control9Answer")
            GenericSlides.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "TenAnswer")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-10Ans"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control10Answer")
            GenericSlides.AppendChild(buttonElement)

            'IceBreaker
            If Not m_bRightToLeft Then
                Dim IceBreaker As Xml.XmlElement = ribbonXML.CreateElement("menu")
                IceBreaker.SetAttribute("id", "IceBreakerSlides")
                IceBreaker.SetAttribute("label", DISPLAYTEXT("TBar-IceBreaker"))
                InsSlide.AppendChild(IceBreaker)

                'Insert Analogy
                buttonElement = ribbonXML.CreateElement("button")
                ' These two buttons are the only children of IceBreaker, so their handlers can be
                ' invoked only when the right-to-left flag is false.
                buttonElement.SetAttribute("id", "Analogy")
                buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Analogy"))
                buttonElement.SetAttribute("getImage", "GetImage")
                buttonElement.SetAttribute("onAction", "controlAnalogy")
                IceBreaker.AppendChild(buttonElement)

                'Word Scramble Slide
                buttonElement = ribbonXML.CreateElement("button")
                buttonElement.SetAttribute("id", "WordScramble")
                buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-WScramble"))
                buttonElement.SetAttribute("getImage", "GetImage")
                buttonElement.SetAttribute("onAction", "controlWordScramble")
                IceBreaker.AppendChild(buttonElement)
            End If


            ' div4 is outside the condition. With the flag true it follows the GenericSlides
            ' submenu directly, and with the flag false it follows the IceBreaker submenu.
            subDiv = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div4")
            InsSlide.AppendChild(subDiv)

            'RFChannelSlide
            buttonElement = ribbonXML.CreateElement("button")
            ' RFChannelSlide and vPadLogIn are the first buttons after div4. The vPadLogIn
            ' onAction name keeps the lower-case v of its id, as controlvPadLogIn.
            buttonElement.SetAttribute("id", "RFChannelSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-RFChannel"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlRFChannelSlide")
            InsSlide.AppendChild(buttonElement)

            'vPadLogIn
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "vPadLogIn")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-VPLogin"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlvPadLogIn")
            InsSlide.AppendChild(buttonElement)

            'Fill in the blank
            buttonElement = ribbonXML.CreateElement("button")
            ' The next buttons cover free-form and computed response slides: fill in the blank,
            ' numeric response, essay and priority ranking.
            buttonElement.SetAttribute("id", "FillInTheBlankSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-FillBlank"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlFillInTheBlankSlide")
            InsSlide.AppendChild(buttonElement)

            'Numeric Response Slide
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "NumericResponse")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-NumericResponse"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlNumericResponse")
            InsSlide.AppendChild(buttonElement)

            'Essay
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "EssaySlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Essay"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlEssaySlide")
            InsSlide.AppendChild(buttonElement)

            'Priority Ranking
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "PriorityRanking")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-PriorityRank"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlPriorityRanking")
            InsSlide.AppendChild(buttonElement)

            'Demographic Slide
            buttonElement = ribbonXML.CreateElement("button")
            ' DemographicComparison and ComparativeLinks are inserted next, each through its own
            ' onAction handler.
            buttonElement.SetAttribute("id", "DemographicComparison")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-DemoCompare"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlDemographicComparison")
            InsSlide.AppendChild(buttonElement)

            'Comparative Link Slide
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ComparativeLinks")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-CompLinks"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlComparativeLinks")
            InsSlide.AppendChild(buttonElement)

            'Moment to Moment
            buttonElement = ribbonXML.CreateElement("button")
            ' MomentToMoment is the last child of InsSlide. Any further slide type added after it
            ' appears at the bottom of the InsertSlide menu.
            buttonElement.SetAttribute("id", "MomentToMoment")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-M2M"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlMomentToMoment")
            InsSlide.AppendChild(buttonElement)

            'End Streamlined Response Ribbon Conundrum

            'Insert Picture Slide
            buttonElement = ribbonXML.CreateElement("button")
            ' PictureSlide goes back to the group as a large button, placing it between the
            ' InsertSlide and InsertObject menus.
            buttonElement.SetAttribute("id", "PictureSlide")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ConvPicSlide"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("TBar-ConvPicSlide"))
            buttonElement.SetAttribute("onAction", "controlPictureSlide")
            buttonElement.SetAttribute("size", "large")
            buttonElement.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(buttonElement)

            '----------------Begin Respoonses comparison slides ---------
            Dim InsCompObj As Xml.XmlElement
            ' InsertObject is the second large menu. It holds chart submenus, the countdown, grid,
            ' answer-now, response-counter, indicator and statistics entries, and a text message
            ' button, split by separators div5, div6 and div7.
            InsCompObj = ribbonXML.CreateElement("menu")
            InsCompObj.SetAttribute("id", "InsertObject")
            InsCompObj.SetAttribute("label", DISPLAYTEXT("TBar-InsObj"))
            InsCompObj.SetAttribute("size", "large")
            InsCompObj.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(InsCompObj)

            ''Scope of Standards Project
            'Static Charts
            Dim ChartsObject As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' The Charts submenu mirrors the chart slide types above but inserts objects. Its ids
            ' end in Object so they do not clash with the slide ids such as VerticalSlide.
            ChartsObject.SetAttribute("id", "Charts")
            ChartsObject.SetAttribute("label", DISPLAYTEXT("TBar-Charts"))
            InsCompObj.AppendChild(ChartsObject)

            'Vertical Object
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "VerticalObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Vert"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlVerticalObject")
            ChartsObject.AppendChild(buttonElement)

            'Horizontal Object
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "HorizontalObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Horiz"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlHorizontalObject")
            ChartsObject.AppendChild(buttonElement)

            ''Three D Pie Object
            buttonElement = ribbonXML.CreateElement("button")
            ' This button uses control3DPieObject. The animated 3D pie further down uses
            ' controlThreeDPieObject. The two handler names differ only in 3D against ThreeD, and
            ' swapping them sends a click to the other handler.
            buttonElement.SetAttribute("id", "ThreeDPieObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-3DPie"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "control3DPieObject")
            ChartsObject.AppendChild(buttonElement)

            'Distributed Pie Object
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "DistributedPieObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-DisPie"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlDistributedPieObject")
            ChartsObject.AppendChild(buttonElement)

            ' Offset Doughnut Object
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "OffsetObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Offset"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlOffsetObject")
            ChartsObject.AppendChild(buttonElement)

            ' Doughnut Object
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "DoughnutObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Doughnut"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlDoughnutObject")
            ChartsObject.AppendChild(buttonElement)

            ' Responses Only Object
            buttonElement = ribbonXML.CreateElement("button")
            ' The id ResponsesOnlyChart differs from the ResponsesOnly slide button even though
            ' both show the TBar-RespOnly label. Labels may repeat, but a second ResponsesOnly id
            ' would stop the ribbon from loading.
            buttonElement.SetAttribute("id", "ResponsesOnlyChart")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-RespOnly"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlResponsesOnlyObject")
            ChartsObject.AppendChild(buttonElement)

            'Animated Pie Objects
            Dim AnimatedPieObj As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' The animated charts submenu is a sibling of Charts inside InsertObject. Its seven
            ' chart buttons are followed by a separator and a ViewSampleCharts entry.
            AnimatedPieObj.SetAttribute("id", "AnimatedChartsObject")
            AnimatedPieObj.SetAttribute("label", DISPLAYTEXT("TBar-AnimatedCharts"))
            InsCompObj.AppendChild(AnimatedPieObj)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ThreeDColumnObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-3DColumnChart"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlThreeDColumnObject")
            AnimatedPieObj.AppendChild(buttonElement)

            'TwoDColumnChart insertion
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "TwoDColumnObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-2DColumnChart"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTwoDColumnObject")
            AnimatedPieObj.AppendChild(buttonElement)

            'PieChart3DInsert
            buttonElement = ribbonXML.CreateElement("button")
            ' The id ThreeDPieAnimatedObject is deliberately distinct from ThreeDPieObject in the
            ' Charts submenu. The onAction names differ as well.
            buttonElement.SetAttribute("id", "ThreeDPieAnimatedObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-3DPieChart"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlThreeDPieObject")
            AnimatedPieObj.AppendChild(buttonElement)

            'TwoDPieChart
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "TwoDPieAnimatedObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-2DPieChart"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTwoDPieObject")
            AnimatedPieObj.AppendChild(buttonElement)

            'Insert Animated Doughnut
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ThreeDDoughnutAnimatedObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-3DDoughnutChart"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlThreeDDoughnutObject")
            AnimatedPieObj.AppendChild(buttonElement)

            'Animated Doughnut 2D
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "TwoDDoughnutAnimatedObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-2DDoughnutChart"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTwoDDoughnutObject")
            AnimatedPieObj.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            ' TwoDBarObject is the last chart type in the animated submenu, just before div17.
            buttonElement.SetAttribute("id", "TwoDBarObject")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-2DBarChart"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTwoDBarObject")
            AnimatedPieObj.AppendChild(buttonElement)

            ''View Sample Button
            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' div17 is numbered out of sequence with the separators around it. Only uniqueness
            ' matters, and its position comes from being appended to AnimatedPieObj.
            subDiv.SetAttribute("id", "div17")
            AnimatedPieObj.AppendChild(subDiv)

            buttonElement = ribbonXML.CreateElement("button")
            ' ViewSampleCharts sits below its own separator in the animated submenu, apart from
            ' the chart types above.
            buttonElement.SetAttribute("id", "ViewSampleCharts")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ViewSampleCharts"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlViewSampleCharts")
            AnimatedPieObj.AppendChild(buttonElement)

            ''COUNTDOWN Object
            subDiv = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div5")
            ' div5 is appended to InsCompObj and closes off the two chart submenus. The countdown
            ' and the later object menus appear below it.
            InsCompObj.AppendChild(subDiv)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Countdown")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-CDown"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlCountdown")
            InsCompObj.AppendChild(buttonElement)

            'Grid Responses
            Dim GridResponses As Xml.XmlElement
            GridResponses = ribbonXML.CreateElement("menu")
            ' The label key GridStyle has no TBar- prefix. DISPLAYTEXT is simply given whatever
            ' key is written here, so keys from several prefixes are mixed in this method.
            GridResponses.SetAttribute("id", "Grid")
            GridResponses.SetAttribute("label", DISPLAYTEXT("GridStyle"))
            InsCompObj.AppendChild(GridResponses)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ResponseGrid")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ResponseGrid"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlResponseGrid")
            GridResponses.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "NonResponseGrid")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-NonResponseGrid"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlNonResponseGrid")
            GridResponses.AppendChild(buttonElement)

            'ANSWER NOW Object
            Dim AnswerNowObject As Xml.XmlElement
            AnswerNowObject = ribbonXML.CreateElement("menu")
            ' The AnswerNow submenu receives twelve buttons: Bevel, LeftExplosion, RightExplosion,
            ' Scroll, Bolt, Prompt, Moon, Sun, Banner, Marquis, Smiley and Twilight.
            AnswerNowObject.SetAttribute("id", "AnswerNow")
            AnswerNowObject.SetAttribute("label", DISPLAYTEXT("TBar-AnsNow"))
            InsCompObj.AppendChild(AnswerNowObject)

            ' Bevel Answer Now
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Bevel")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Bevel"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlBevel")
            AnswerNowObject.AppendChild(buttonElement)

            'LeftExplosion
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "LeftExplosion")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-LExpl"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlLeftExplosion")
            AnswerNowObject.AppendChild(buttonElement)

            ' Right Explosion
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "RightExplosion")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-RExpl"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlRightExplosion")
            AnswerNowObject.AppendChild(buttonElement)

            'Scroll
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Scroll")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Scroll"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlScroll")
            AnswerNowObject.AppendChild(buttonElement)

            'Bolt
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Bolt")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Bolt"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlBolt")
            AnswerNowObject.AppendChild(buttonElement)

            'Prompt
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Prompt")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Prompt"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlPrompt")
            AnswerNowObject.AppendChild(buttonElement)

            'Moon
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Moon")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Moon"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlMoon")
            AnswerNowObject.AppendChild(buttonElement)

            'Sun
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Sun")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Sun"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlSun")
            AnswerNowObject.AppendChild(buttonElement)

            'Banner
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Banner")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Banner"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlBanner")
            AnswerNowObject.AppendChild(buttonElement)

            ' Marquis
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Marquis")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Marquis"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlMarquis")
            AnswerNowObject.AppendChild(buttonElement)

            'Smiley
            buttonElement = ribbonXML.CreateElement("button")
            ' Smiley here is separate from SmileyFace in the correct-answer indicator menu. The
            ' ids and the handlers, controlSmiley and controlSmileyFace, differ, so the two never
            ' collide.
            buttonElement.SetAttribute("id", "Smiley")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Smiley"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlSmiley")
            AnswerNowObject.AppendChild(buttonElement)

            'Twilight
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Twilight")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Twilight"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTwilight")
            AnswerNowObject.AppendChild(buttonElement)

            'RESPONSE COUNTER Objects
            Dim ResponseCounter As Xml.XmlElement
            ResponseCounter = ribbonXML.CreateElement("menu")
            ' ResponseCounter holds six buttons: FlagPole, Meter, Bubble, Gauge, Liquid and Tube,
            ' each with its own handler.
            ResponseCounter.SetAttribute("id", "ResponseCounter")
            ResponseCounter.SetAttribute("label", DISPLAYTEXT("TBar-RespCount"))
            InsCompObj.AppendChild(ResponseCounter)

            ' FlagPole Answer Now
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "FlagPole")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-FlagPole"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlFlagPole")
            ResponseCounter.AppendChild(buttonElement)

            ' Meter Object
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Meter")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Meter"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlMeter")
            ResponseCounter.AppendChild(buttonElement)

            ' Bubble Answer Now
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Bubble")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Bubble"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlBubble")
            ResponseCounter.AppendChild(buttonElement)

            ' Gauge Answer Now
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Gauge")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Gauge"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlGauge")
            ResponseCounter.AppendChild(buttonElement)

            ' Liquid Answer Now
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Liquid")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Liquid"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlLiquid")
            ResponseCounter.AppendChild(buttonElement)

            ' Tube Answer Now
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Tube")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Tube"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTube")
            ResponseCounter.AppendChild(buttonElement)

            'Correct Answer Indicator Objects
            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' div6 separates the animated counters above from the correct-answer indicators and
            ' statistics below.
            subDiv.SetAttribute("id", "div6")
            InsCompObj.AppendChild(subDiv)

            Dim CAIndObject As Xml.XmlElement
            CAIndObject = ribbonXML.CreateElement("menu")
            ' The CorrectAnswerIndicator submenu gets seven buttons, ending with CustomIndicator.
            CAIndObject.SetAttribute("id", "CorrectAnswerIndicator")
            CAIndObject.SetAttribute("label", DISPLAYTEXT("TBar-CAInd"))
            InsCompObj.AppendChild(CAIndObject)

            ' Rectangle
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Rectangle")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Rectangle"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlRectangle")
            CAIndObject.AppendChild(buttonElement)

            ' Checkmark
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Checkmark")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Checkmark"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlCheckmark")
            CAIndObject.AppendChild(buttonElement)

            'SmileyFace
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "SmileyFace")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-SmileyFace"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlSmileyFace")
            CAIndObject.AppendChild(buttonElement)

            'Star
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Star")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Star"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlStar")
            CAIndObject.AppendChild(buttonElement)

            'Arrow
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Arrow")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Arrow"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlArrow")
            CAIndObject.AppendChild(buttonElement)

            ' Blinking Rectangle
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "BlinkingRectangle")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-BlinkRec"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlBlinkingRectangle")
            CAIndObject.AppendChild(buttonElement)

            ' Custom Indicator
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "CustomIndicator")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Custom"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlCustomIndicator")
            CAIndObject.AppendChild(buttonElement)

            'STATISTICS Objects
            Dim StatsObject As Xml.XmlElement
            StatsObject = ribbonXML.CreateElement("menu")
            ' The Stats submenu has four buttons. Median and Variance take their labels from
            ' Stats- keys, while Mean and StandardDeviation use TBar- keys.
            StatsObject.SetAttribute("id", "Stats")
            StatsObject.SetAttribute("label", DISPLAYTEXT("TBar-Stats"))
            InsCompObj.AppendChild(StatsObject)

            ' Mean
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Mean")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Mean"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlMean")
            StatsObject.AppendChild(buttonElement)

            ' Median
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Median")
            buttonElement.SetAttribute("label", DISPLAYTEXT("Stats-Median"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlMedian")
            StatsObject.AppendChild(buttonElement)

            ' Variance
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Variance")
            buttonElement.SetAttribute("label", DISPLAYTEXT("Stats-Variance"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlVariance")
            StatsObject.AppendChild(buttonElement)

            ' Standard Deviation
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "StandardDeviation")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-StdDev"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlStandardDeviation")
            StatsObject.AppendChild(buttonElement)

            ' Divider 
            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' div7 is appended to InsCompObj, not to StatsObject. It separates the stats submenu
            ' from the text message button that closes the InsertObject menu.
            subDiv.SetAttribute("id", "div7")
            InsCompObj.AppendChild(subDiv)

            ' Insert Text Box Object
            buttonElement = ribbonXML.CreateElement("button")
            ' TextMessage is a direct child of InsertObject and the last entry in that menu.
            buttonElement.SetAttribute("id", "TextMessage")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-TxtMsg"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTextMessage")
            InsCompObj.AppendChild(buttonElement)

            Dim ToolsTab As Xml.XmlElement
            ' Tools is the third large menu. Its order is reports, session management, standards,
            ' the optional conditional branching, ranking wizard, then integration, update,
            ' activation, web, settings and device entries, with separators between groups.
            ToolsTab = ribbonXML.CreateElement("menu")
            ToolsTab.SetAttribute("id", "Tools")
            ToolsTab.SetAttribute("label", DISPLAYTEXT("TBar-Tools"))
            ToolsTab.SetAttribute("size", "large")
            ToolsTab.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(ToolsTab)

            'Reports
            buttonElement = ribbonXML.CreateElement("button")
            ' The id TurningReports reads its label from the key tabReports, not from a TBar- key.
            buttonElement.SetAttribute("id", "TurningReports")
            buttonElement.SetAttribute("label", DISPLAYTEXT("tabReports"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlTurningReports")
            ToolsTab.AppendChild(buttonElement)

            'Session Management Tools
            Dim SessionMgmtMenu As Xml.XmlElement
            SessionMgmtMenu = ribbonXML.CreateElement("menu")
            ' SessionManagement is a submenu of Tools holding nine buttons, from ExportSessionData
            ' down to EditSession. Each one leads to its own handler.
            SessionMgmtMenu.SetAttribute("id", "SessionManagement")
            SessionMgmtMenu.SetAttribute("label", DISPLAYTEXT("TBar-SessMgmt"))
            ToolsTab.AppendChild(SessionMgmtMenu)

            'ExportSessionData
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ExportSessionData")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ExportSess"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlExportSessionData")
            SessionMgmtMenu.AppendChild(buttonElement)

            'ExportCSV
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ExportCSV")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ExportCSV"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlExportCSV")
            SessionMgmtMenu.AppendChild(buttonElement)


            'Merge PList
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ParticipantMerge")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-PartMerge"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlParticipantMerge")
            SessionMgmtMenu.AppendChild(buttonElement)


            'MergeSessionFiles
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "MergeSessionFiles")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-MergeSess"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlMergeSessionFiles")
            SessionMgmtMenu.AppendChild(buttonElement)

            'Extract Participant List 
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ExPartList")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ExtractPList"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlExPartList")
            SessionMgmtMenu.AppendChild(buttonElement)

            'ExPPTPres
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ExPPTPres")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ExtractPPT"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlExPPTPres")
            SessionMgmtMenu.AppendChild(buttonElement)

            ' Extract session 
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ExSessionXML")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ExtractXML"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlExSessionXML")
            SessionMgmtMenu.AppendChild(buttonElement)


            'Send Session 
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "SendSession")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-SendSess"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlSendSession")
            SessionMgmtMenu.AppendChild(buttonElement)

            'Edit Session 
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "EditSession")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-EditSess"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlEditSession")
            SessionMgmtMenu.AppendChild(buttonElement)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' div8 closes the session management submenu and comes before the Standards button.
            subDiv.SetAttribute("id", "div8")
            ToolsTab.AppendChild(subDiv)

            'STANDARDS
            buttonElement = ribbonXML.CreateElement("button")
            ' Standards is a direct child of Tools, between div8 and div9.
            buttonElement.SetAttribute("id", "Standards")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Standards"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlStandards")
            ToolsTab.AppendChild(buttonElement)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div9")
            ToolsTab.AppendChild(subDiv)

            'Conditional Branching
            If Not m_bRightToLeft Then
                buttonElement = ribbonXML.CreateElement("button")
                buttonElement.SetAttribute("id", "ConditionalBranching")
                buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-CondBranch"))
                buttonElement.SetAttribute("getImage", "GetImage")
                buttonElement.SetAttribute("onAction", "controlConditionalBranching")
                ToolsTab.AppendChild(buttonElement)

                subDiv = ribbonXML.CreateElement("menuSeparator")
                subDiv.SetAttribute("id", "div10")
                ToolsTab.AppendChild(subDiv)
            End If

            'Ranking Wizard
            buttonElement = ribbonXML.CreateElement("button")
            ' RankingWizard is outside the condition and always present in Tools.
            buttonElement.SetAttribute("id", "RankingWizard")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-RankWiz"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlRankingWizard")
            ToolsTab.AppendChild(buttonElement)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' div12 follows the ranking wizard and comes before the integrations entry.
            subDiv.SetAttribute("id", "div12")
            ToolsTab.AppendChild(subDiv)

            'WebCT Wizards
            Dim WebCTWizardsMenu As Xml.XmlElement
            WebCTWizardsMenu = ribbonXML.CreateElement("menu")
            WebCTWizardsMenu.SetAttribute("id", "WebCTWizards")
            WebCTWizardsMenu.SetAttribute("label", DISPLAYTEXT("TBar-WCTWiz"))

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "CampusEdition")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-CampusEd"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlCampusEdition")

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Vista")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Vista"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlVista")

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "BlackboardWizard")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Blkbrd"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlBlackboardWizard")

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "SakaiWizard")
            buttonElement.SetAttribute("label", DISPLAYTEXT("SakaiExp-WCTWiz"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlSakaiWizard")

            buttonElement = ribbonXML.CreateElement("button")
            ' LMSWizard is appended directly to Tools and takes its label from the key
            ' Integrations.
            buttonElement.SetAttribute("id", "LMSWizard")
            buttonElement.SetAttribute("label", DISPLAYTEXT("Integrations"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlLMSWizard")
            ToolsTab.AppendChild(buttonElement)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' div14 separates the integrations entry from the update, activation, web and settings
            ' entries.
            subDiv.SetAttribute("id", "div14")
            ToolsTab.AppendChild(subDiv)


            'CHECK FOR UPDATE
            buttonElement = ribbonXML.CreateElement("button")
            ' CheckForUpdate uses the key CheckForUpdates, which has no TBar- prefix.
            buttonElement.SetAttribute("id", "CheckForUpdate")
            buttonElement.SetAttribute("label", DISPLAYTEXT("CheckForUpdates"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlCheckForUpdate")
            ToolsTab.AppendChild(buttonElement)

            ' Activate/Upgrade
            buttonElement = ribbonXML.CreateElement("button")
            ' ActivateUpgrade uses controlActivateUpgrade, a different handler from the Activate
            ' button at the start of the group, which uses controlInformation.
            buttonElement.SetAttribute("id", "ActivateUpgrade")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-Activate"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlActivateUpgrade")
            ToolsTab.AppendChild(buttonElement)

            'Load ResponseWareWeb
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ResponseWareWeb")
            ' The ResponseWare label is fixed text rather than a DISPLAYTEXT lookup, so it is the
            ' same whatever DISPLAYTEXT returns.
            buttonElement.SetAttribute("label", "ResponseWare")
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlResponseWareWeb")
            ToolsTab.AppendChild(buttonElement)

            'Load Settings Pane
            buttonElement = ribbonXML.CreateElement("button")
            ' EnableSettingsPane and Settings are two separate Tools entries, each reaching its
            ' own handler. They are the only Tools buttons that set a screentip.
            buttonElement.SetAttribute("id", "EnableSettingsPane")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-SettingsPane"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("TBar-SettingsPane"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlEnableSettingsPane")
            ToolsTab.AppendChild(buttonElement)

            'Settings 
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "Settings")
            ' The Settings key is passed to DISPLAYTEXT for both the label and the screentip, so
            ' both show the same text.
            buttonElement.SetAttribute("label", DISPLAYTEXT("Settings"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("Settings"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlSettings")
            ToolsTab.AppendChild(buttonElement)

            'Accept Device
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "AcceptDevice")
            buttonElement.SetAttribute("label", DISPLAYTEXT("AcceptPresenter"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("AcceptPresenter"))
            ' AcceptDevice is the only control here with getVisible. The button is always in the
            ' markup, and Office asks callbackGetVisible whether to show it. Office keeps the
            ' answer until that control or the whole ribbon is invalidated.
            buttonElement.SetAttribute("getVisible", "callbackGetVisible")
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlAcceptDevice")
            ToolsTab.AppendChild(buttonElement)

            ' The dropDown has no static item elements. Office builds its list by calling
            ' GetInputSourceItemCount once, then GetInputSourceItemLabel for each index from zero
            ' to count minus one.
            Dim inputSourceElement As Xml.XmlElement = ribbonXML.CreateElement("dropDown")
            inputSourceElement.SetAttribute("id", "InputSource")
            inputSourceElement.SetAttribute("screentip", DISPLAYTEXT("TBar-InputSrc"))
            inputSourceElement.SetAttribute("showLabel", "true")
            inputSourceElement.SetAttribute("getItemCount", "GetInputSourceItemCount")
            inputSourceElement.SetAttribute("getItemLabel", "GetInputSourceItemLabel")
            ' Office calls this method to learn which item to show as selected. The index it
            ' returns must fall within the count reported by GetInputSourceItemCount.
            inputSourceElement.SetAttribute("getSelectedItemIndex", "GetInputSourceSelectedItemIndex")
            ' For a dropDown, Office passes the chosen item id and its zero-based index to the
            ' onAction handler. The handler therefore differs in shape from the button handlers
            ' above.
            inputSourceElement.SetAttribute("onAction", "controlInputSource")
            ' Office sizes the dropdown to fit this text of fifteen wide characters instead of
            ' measuring the item labels. Changing the string changes the control width.
            inputSourceElement.SetAttribute("sizeString", "WWWWWWWWWWWWWWW")
            ' The dropdown is appended between the Tools and Participants menus, so it appears
            ' between them in the group.
            groupElement.AppendChild(inputSourceElement)

            'PARTICIPANT OBJECTS SETUP BEGIN
            '---------------------------------------------------//
            Dim PartObj As Xml.XmlElement
            ' Participants is the fourth large menu. Its layout is a monitor button, div16, four
            ' participant list buttons, div18, then registration and list display.
            PartObj = ribbonXML.CreateElement("menu")
            PartObj.SetAttribute("id", "Participants")
            PartObj.SetAttribute("label", DISPLAYTEXT("TBar-Parts"))
            PartObj.SetAttribute("size", "large")
            PartObj.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(PartObj)

            'Participant Monitor
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "PartMonitor")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-PartMon"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlPartMonitor")
            PartObj.AppendChild(buttonElement)

            ' Divider
            Dim separatorElement As Xml.XmlElement = ribbonXML.CreateElement("menuSeparator")
            ' separatorElement is a second reusable separator variable. It is used only in the
            ' Participants menu, with the same rule of appending before each reassignment.
            separatorElement.SetAttribute("id", "div16")
            PartObj.AppendChild(separatorElement)

            'Change List
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "PartListWizard")
            ' PartListWizard, ImportPartList, EditPartList and DeletePartList form the list
            ' management block between div16 and div18.
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-PlistWiz"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlPartListWizard")
            PartObj.AppendChild(buttonElement)

            'Import Participant list
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ImportPartList")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ImpPlist"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlImportPartList")
            PartObj.AppendChild(buttonElement)

            'Edit Participant list 
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "EditPartList")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-EditPlist"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlEditPartList")
            PartObj.AppendChild(buttonElement)

            'Delete Participant List 
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "DeletePartList")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-DelPlist"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlDeletePartList")
            PartObj.AppendChild(buttonElement)

            separatorElement = ribbonXML.CreateElement("menuSeparator")
            separatorElement.SetAttribute("id", "div18")
            PartObj.AppendChild(separatorElement)

            'Registration
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "RealTimeRegistration")
            ' RealTimeRegistration uses the key RegToolHeader and PListDisplay uses
            ' PartListDisplay. Neither key has the TBar- prefix.
            buttonElement.SetAttribute("label", DISPLAYTEXT("RegToolHeader"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlRealTimeRegistration")
            PartObj.AppendChild(buttonElement)

            'PartListDisplay
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "PListDisplay")
            buttonElement.SetAttribute("label", DISPLAYTEXT("PartListDisplay"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlPListDisplay")
            PartObj.AppendChild(buttonElement)

            '-------- Importing object Menu BEGIN
            Dim IMPORTObj As Xml.XmlElement
            ' Import is the last large menu. Its label key comes from a Parser- prefix, and its
            ' children are two fixed-label entries, a separator div11, then four document format
            ' buttons.
            IMPORTObj = ribbonXML.CreateElement("menu")
            IMPORTObj.SetAttribute("id", "Import")
            IMPORTObj.SetAttribute("label", DISPLAYTEXT("Parser-strPromptImport"))
            IMPORTObj.SetAttribute("size", "large")
            IMPORTObj.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(IMPORTObj)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "QuestionPoint")
            ' QuestionPoint and TestingPoint use fixed labels. QuestionPoint is the only child of
            ' the Import menu with a screentip.
            buttonElement.SetAttribute("label", "QuestionPoint")
            buttonElement.SetAttribute("screentip", "QuestionPoint")
            buttonElement.SetAttribute("onAction", "controlQuestionPoint")
            buttonElement.SetAttribute("getImage", "GetImage")
            IMPORTObj.AppendChild(buttonElement)

            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "ImportTest")
            buttonElement.SetAttribute("label", "TestingPoint")
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlImportTest")
            IMPORTObj.AppendChild(buttonElement)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' div11 splits the two named import sources from the Excel, QTI, Word and XML document
            ' imports below it.
            subDiv.SetAttribute("id", "div11")
            IMPORTObj.AppendChild(subDiv)

            'Import ExcelWorkBook
            buttonElement = ribbonXML.CreateElement("button")
            ' Each document import button maps to its own handler: controlExcelSpreadsheet,
            ' controlQTIDocument, controlWordDocument and controlXMLDocument.
            buttonElement.SetAttribute("id", "ExcelSpreadsheet")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-ExcelSpread"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlExcelSpreadsheet")
            IMPORTObj.AppendChild(buttonElement)

            'Import QTI Document
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "QTIDocument")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-QTIDoc"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlQTIDocument")
            IMPORTObj.AppendChild(buttonElement)

            'Import Word Document
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "WordDocument")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-WordDoc"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlWordDocument")
            IMPORTObj.AppendChild(buttonElement)

            'Import XML Document
            buttonElement = ribbonXML.CreateElement("button")
            buttonElement.SetAttribute("id", "XMLDocument")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-XMLDoc"))
            buttonElement.SetAttribute("getImage", "GetImage")
            buttonElement.SetAttribute("onAction", "controlXMLDocument")
            IMPORTObj.AppendChild(buttonElement)

            'Turning Talk
            buttonElement = ribbonXML.CreateElement("button")
            ' TurningTalk is appended to the group, not to the Import menu, so it shows as a large
            ' button after that menu.
            buttonElement.SetAttribute("id", "TurningTalk")
            buttonElement.SetAttribute("label", DISPLAYTEXT("TBar-TurningTalk"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("TBar-TurningTalk"))
            buttonElement.SetAttribute("onAction", "controlTurningTalk")
            buttonElement.SetAttribute("size", "large")
            buttonElement.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(buttonElement)

            'HELP CORE CONTROLS
            '-----------------------------------------------------//
            buttonElement = ribbonXML.CreateElement("button")
            ' Help is the last child of the group and so sits at the right end. Its label key Help
            ' differs from its screentip key TBar-TPHelp.
            buttonElement.SetAttribute("id", "Help")
            buttonElement.SetAttribute("label", DISPLAYTEXT("Help"))
            buttonElement.SetAttribute("screentip", DISPLAYTEXT("TBar-TPHelp"))
            buttonElement.SetAttribute("onAction", "controlHelp")
            buttonElement.SetAttribute("size", "large")
            buttonElement.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(buttonElement)

            ' Attaching the root makes the tree part of the document. Without this call WriteTo
            ' would write nothing. An XmlDocument holds only one root element, so appending a
            ' second one would throw.
            ribbonXML.AppendChild(NewElem)

            Dim stringWriter As New System.IO.StringWriter

            ' The XmlTextWriter keeps its default unindented formatting, and the document has no
            ' XML declaration node. The output is therefore the bare customUI element on a single
            ' line.
            Dim xmlWriter As New System.Xml.XmlTextWriter(stringWriter)

            'Writes the XML to the string writer
            ribbonXML.WriteTo(xmlWriter)

            ' The string is read from the StringWriter that the XmlTextWriter wrote into. That
            ' text is the return value.
            Return stringWriter.ToString()
        End Function
    End Class
End Namespace
