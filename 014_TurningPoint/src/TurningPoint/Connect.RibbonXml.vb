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
            ' The whole customUI document is built in memory and turned into text only at the end,
            ' so nothing reaches Office before the return. Under each parent, the order of
            ' AppendChild calls is the order on screen: moving a call moves the control. Labels
            ' are looked up through DISPLAYTEXT while the markup is built, so a change of language
            ' or of m_bRightToLeft shows only in markup built afterwards.
            Dim ribbonXML As New Xml.XmlDocument


            'Top Level
            '------------------------------------------------//
            Dim NewElem As Xml.XmlElement = ribbonXML.CreateElement("customUI")
            ' Office accepts ribbon markup only under this customUI namespace. It is set as a
            ' plain attribute, but the serialized text still carries it on the root element, and
            ' that text is what Office parses.
            NewElem.SetAttribute("xmlns", "http://schemas.microsoft.com/office/2006/01/customui")
            ' Office calls the public method with this exact name and passes the ribbon UI object.
            ' Every callback string in this markup is matched by name against members of this
            ' class, so renaming a handler means changing the string here as well.
            NewElem.SetAttribute("onLoad", "OnLoad")

            Dim ribbonEl As Xml.XmlElement = ribbonXML.CreateElement("ribbon")
            ' With false, the built-in PowerPoint tabs stay and this tab is added to them. With
            ' true, every built-in tab would be hidden.
            ribbonEl.SetAttribute("startFromScratch", "false")
            NewElem.AppendChild(ribbonEl)

            'Our top-level tab control
            Dim tabElement As Xml.XmlElement = ribbonXML.CreateElement("tabs")
            ribbonEl.AppendChild(tabElement)

            'Add the tab
            Dim tabTurningPoint As Xml.XmlElement = ribbonXML.CreateElement("tab")
            ' Control ids must be unique across the whole customUI document. A duplicate id
            ' anywhere in this method makes Office reject all of the markup, not just the one
            ' control.
            tabTurningPoint.SetAttribute("id", "TurningPoint.Tab")
            ' A fixed literal rather than a DISPLAYTEXT key, so the tab and group captions read
            ' the same in every language.
            tabTurningPoint.SetAttribute("label", "TurningPoint 2008")
            tabTurningPoint.SetAttribute("visible", "1")
            ' Places the tab to the left of the built-in Home tab instead of at the end of the tab
            ' row.
            tabTurningPoint.SetAttribute("insertBeforeMso", "TabHome")
            tabElement.AppendChild(tabTurningPoint)

            'Insert our first and only Group
            '------------------------------------------------//
            Dim groupElement As Xml.XmlElement = ribbonXML.CreateElement("group")
            ' Every top-level button, menu and the dropdown below are appended to this single
            ' group. Their order here is their left-to-right order on the tab.
            groupElement.SetAttribute("id", "VSTO.Group")
            groupElement.SetAttribute("label", "TurningPoint 2008")
            groupElement.SetAttribute("visible", "1")
            tabTurningPoint.AppendChild(groupElement)

            'Info Activate Core Controls
            '------------------------------------------------//
            Dim NewElem69b As Xml.XmlElement = ribbonXML.CreateElement("button")
            ' Office passes the control to each callback, and the control's Id is the id set here.
            ' Renaming an id therefore changes what GetImage and the other shared callbacks see.
            NewElem69b.SetAttribute("id", "Activate")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Information"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("TBar-Information"))
            ' onAction is resolved by name only when the control is used. A misspelled handler
            ' name does not stop the ribbon from loading; it fails at click time.
            NewElem69b.SetAttribute("onAction", "controlInformation")
            NewElem69b.SetAttribute("size", "large")
            ' One image callback serves every control in this ribbon. It can only tell controls
            ' apart by the id passed in the control argument.
            NewElem69b.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(NewElem69b)

            'Start of the Ribbon
            '------------------------------------------------//

            '-------- Streamlined Begin
            'Reset
            Dim resetElement As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' A menu shows only its children. It has no onAction of its own, so the reset actions
            ' live on the buttons appended to it.
            resetElement.SetAttribute("id", "Reset")
            resetElement.SetAttribute("label", DISPLAYTEXT("TBar-Reset"))
            ' Size is set only on controls placed directly in the group. Items inside a menu take
            ' their size from the menu, so none of the child buttons below set it.
            resetElement.SetAttribute("size", "large")
            resetElement.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(resetElement)

            ' NewElem69b is reused for every button in this method. Each element must be appended
            ' before the variable is reassigned, or the previous element is dropped without ever
            ' reaching the document.
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Session")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-RstSession"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlResetSession")
            resetElement.AppendChild(NewElem69b)

            ' Separator ids share the same uniqueness rule as buttons. They are not numbered in
            ' order, and div13 and div15 are unused, so a new separator must pick a number not
            ' already taken in this method.
            Dim divider1 As Xml.XmlElement = ribbonXML.CreateElement("menuSeparator")
            divider1.SetAttribute("id", "div1")
            resetElement.AppendChild(divider1)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "CurrentSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-RstCurSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlResetSlide")
            resetElement.AppendChild(NewElem69b)


            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "AllSlides")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-RstAllSlides"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlResetAllSlides")
            resetElement.AppendChild(NewElem69b)


            'Continue Session
            NewElem69b = ribbonXML.CreateElement("button")
            ' Continue, Save, the Insert Slide menu, Picture Slide, Insert Object, Tools, the
            ' input dropdown, Participants, Import, Talk and Help follow in this order along the
            ' group.
            NewElem69b.SetAttribute("id", "ContinueSession")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ContSess"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("TBar-ContSess"))
            NewElem69b.SetAttribute("onAction", "controlContinueSession")
            NewElem69b.SetAttribute("size", "large")
            NewElem69b.SetAttribute("getImage", "GetImage")

            groupElement.AppendChild(NewElem69b)

            'Save Session
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "SaveSession")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-SaveSess"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("TBar-SaveSess"))
            NewElem69b.SetAttribute("onAction", "controlSaveSession")
            NewElem69b.SetAttribute("size", "large")
            NewElem69b.SetAttribute("getImage", "GetImage")

            groupElement.AppendChild(NewElem69b)

            ' Slide templates are inserted from this menu. Its children run as chart slides, then
            ' game and scoring slides, then fixed-answer slides, then the generic and other
            ' question types, with separators between the sets.
            Dim InsSlide As Xml.XmlElement = ribbonXML.CreateElement("menu")
            InsSlide.SetAttribute("id", "InsertSlide")
            InsSlide.SetAttribute("label", DISPLAYTEXT("TBar-InsSlide"))
            InsSlide.SetAttribute("size", "large")
            InsSlide.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(InsSlide)

            'Insert Vertical Slide
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "VerticalSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-VertSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlVerticalSlide")
            InsSlide.AppendChild(NewElem69b)

            'Insert Horizontal Slide
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "HorizontalSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-HorizSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlHorizontalSlide")
            InsSlide.AppendChild(NewElem69b)

            '-------- Graph Slide Begin


            '3D Pie Graph
            NewElem69b = ribbonXML.CreateElement("button")
            ' The slide-insert ids end in Slide. The chart-object ids in the Insert Object menu
            ' end in Object. Keeping the two sets apart is what keeps ids unique, since several
            ' share the same chart names.
            NewElem69b.SetAttribute("id", "ThreeDPieSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-3DPieSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control3DPieSlide")
            InsSlide.AppendChild(NewElem69b)

            'Distributed Pie Graph
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "DistributedPieSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-DisPieSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlDistributedPieSlide")
            InsSlide.AppendChild(NewElem69b)

            'Offset Pie
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "OffsetSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-OffSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlOffsetSlide")
            InsSlide.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "DoughnutSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-DoughSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlDoughnutSlide")
            InsSlide.AppendChild(NewElem69b)

            'Responses Only
            NewElem69b = ribbonXML.CreateElement("button")
            ' Shares the label key with ResponsesOnlyChart under the Charts menu. Only the id and
            ' the handler differ.
            NewElem69b.SetAttribute("id", "ResponsesOnly")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-RespOnly"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlResponsesOnly")
            InsSlide.AppendChild(NewElem69b)

            ' subDiv is reused for every separator. The node created here is attached before the
            ' variable is pointed at a new element.
            Dim subDiv As Xml.XmlElement = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div2")
            InsSlide.AppendChild(subDiv)

            'TeamAssignmentSlide
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TeamAssignmentSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-TmAssignSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTeamSlide")
            InsSlide.AppendChild(NewElem69b)

            'ParticipantLeaderBoard
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ParticipantLeaderBoard")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-PartLeadBrd"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlPartLeaderBoard")
            InsSlide.AppendChild(NewElem69b)

            'TeamLeaderBoard
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TeamLeaderBoard")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-TmLeadBrd"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTeamLeaderBoard")
            InsSlide.AppendChild(NewElem69b)

            'TeamMVP
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TeamMVP")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-btnTeamMVP"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTeamMVP")
            InsSlide.AppendChild(NewElem69b)

            'FastestRespondersSlide()
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "FastestResponders")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-FastResp"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlFastestResponders")
            InsSlide.AppendChild(NewElem69b)

            'Balloon Race menu
            Dim balloonRaceSlide As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' A submenu nested in the Insert Slide menu. The variable name does not limit what it
            ' holds: both race buttons go into it.
            balloonRaceSlide.SetAttribute("id", "RacingGameSlides")
            balloonRaceSlide.SetAttribute("label", DISPLAYTEXT("TBar-RacingGameSlides"))
            InsSlide.AppendChild(balloonRaceSlide)

            'Insert balloon race 
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "BalloonRaceSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-BalloonRaceSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlBalloonRace")
            balloonRaceSlide.AppendChild(NewElem69b)

            'Horse Race
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "HorseRaceSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-HorseRaceSlide"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlHorseRace")
            balloonRaceSlide.AppendChild(NewElem69b)

            'Wager Slide
            NewElem69b = ribbonXML.CreateElement("button")
            ' Wager is appended to the Insert Slide menu, not to the race submenu, so it appears
            ' after that submenu at the same level.
            NewElem69b.SetAttribute("id", "WagerSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Wager"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlWagerSlide")
            InsSlide.AppendChild(NewElem69b)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div3")
            InsSlide.AppendChild(subDiv)

            'YesNo
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "YesNo")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-YesNo"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlYesNo")
            InsSlide.AppendChild(NewElem69b)

            'TrueFalse
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TrueFalse")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-TrueFalse"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTrueFalse")
            InsSlide.AppendChild(NewElem69b)

            'YesNoAbstain
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "YesNoAbstain")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-YesNoAbst"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlYesNoAbstain")
            InsSlide.AppendChild(NewElem69b)

            'FourScale
            Dim FourScale As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' The variable FourScale holds the Likert submenu, whose id is LikertSlides. The id
            ' FourScale belongs to the first button inside it.
            FourScale.SetAttribute("id", "LikertSlides")
            FourScale.SetAttribute("label", DISPLAYTEXT("TBar-LikertSlide"))
            InsSlide.AppendChild(FourScale)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "FourScale")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-4Scale"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlFourScale")
            FourScale.AppendChild(NewElem69b)

            'FiveScale
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "FiveScale")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-5Scale"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlFiveScale")
            FourScale.AppendChild(NewElem69b)

            'SevenScale
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "SevenScale")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-7Scale"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlSevenScale")
            FourScale.AppendChild(NewElem69b)


            Dim GenericSlides As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' Holds buttons for 2 through 10 answer choices. Each has its own id, label key and
            ' handler, following the pattern TwoAnswer, TBar-2Ans, control2Answer.
            GenericSlides.SetAttribute("id", "GenericSlides")
            GenericSlides.SetAttribute("label", DISPLAYTEXT("TBar-GenericSlide"))
            InsSlide.AppendChild(GenericSlides)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TwoAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-2Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control2Answer")
            GenericSlides.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ThreeAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-3Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control3Answer")
            GenericSlides.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "FourAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-4Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control4Answer")
            GenericSlides.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "FiveAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-5Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control5Answer")
            GenericSlides.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "SixAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-6Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control6Answer")
            GenericSlides.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "SevenAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-7Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control7Answer")
            GenericSlides.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "EightAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-8Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control8Answer")
            GenericSlides.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "NineAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-9Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control9Answer")
            GenericSlides.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TenAnswer")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-10Ans"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control10Answer")
            GenericSlides.AppendChild(NewElem69b)

            'IceBreaker
            If Not m_bRightToLeft Then
                Dim IceBreaker As Xml.XmlElement = ribbonXML.CreateElement("menu")
                IceBreaker.SetAttribute("id", "IceBreakerSlides")
                IceBreaker.SetAttribute("label", DISPLAYTEXT("TBar-IceBreaker"))
                InsSlide.AppendChild(IceBreaker)

                'Insert Analogy
                NewElem69b = ribbonXML.CreateElement("button")
                NewElem69b.SetAttribute("id", "Analogy")
                NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Analogy"))
                NewElem69b.SetAttribute("getImage", "GetImage")
                NewElem69b.SetAttribute("onAction", "controlAnalogy")
                IceBreaker.AppendChild(NewElem69b)

                'Word Scramble Slide
                NewElem69b = ribbonXML.CreateElement("button")
                NewElem69b.SetAttribute("id", "WordScramble")
                NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-WScramble"))
                NewElem69b.SetAttribute("getImage", "GetImage")
                NewElem69b.SetAttribute("onAction", "controlWordScramble")
                IceBreaker.AppendChild(NewElem69b)
            End If


            ' Unconditional. It always divides the preceding items from the channel and login
            ' items, whether or not the ice-breaker submenu was added.
            subDiv = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div4")
            InsSlide.AppendChild(subDiv)

            'RFChannelSlide
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "RFChannelSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-RFChannel"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlRFChannelSlide")
            InsSlide.AppendChild(NewElem69b)

            'vPadLogIn
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "vPadLogIn")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-VPLogin"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlvPadLogIn")
            InsSlide.AppendChild(NewElem69b)

            'Fill in the blank
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "FillInTheBlankSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-FillBlank"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlFillInTheBlankSlide")
            InsSlide.AppendChild(NewElem69b)

            'Numeric Response Slide
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "NumericResponse")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-NumericResponse"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlNumericResponse")
            InsSlide.AppendChild(NewElem69b)

            'Essay
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "EssaySlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Essay"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlEssaySlide")
            InsSlide.AppendChild(NewElem69b)

            'Priority Ranking
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "PriorityRanking")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-PriorityRank"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlPriorityRanking")
            InsSlide.AppendChild(NewElem69b)

            'Demographic Slide
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "DemographicComparison")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-DemoCompare"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlDemographicComparison")
            InsSlide.AppendChild(NewElem69b)

            'Comparative Link Slide
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ComparativeLinks")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-CompLinks"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlComparativeLinks")
            InsSlide.AppendChild(NewElem69b)

            'Moment to Moment
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "MomentToMoment")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-M2M"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlMomentToMoment")
            InsSlide.AppendChild(NewElem69b)

            'End Streamlined Response Ribbon Conundrum

            'Insert Picture Slide
            NewElem69b = ribbonXML.CreateElement("button")
            ' Placed in the group itself, not in a menu, so it shows as its own large button
            ' between the Insert Slide and Insert Object menus.
            NewElem69b.SetAttribute("id", "PictureSlide")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ConvPicSlide"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("TBar-ConvPicSlide"))
            NewElem69b.SetAttribute("onAction", "controlPictureSlide")
            NewElem69b.SetAttribute("size", "large")
            NewElem69b.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(NewElem69b)

            '----------------Begin Respoonses comparison slides ---------
            Dim InsCompObj As Xml.XmlElement
            InsCompObj = ribbonXML.CreateElement("menu")
            ' The id InsertObject holds on-slide objects such as charts, counters, indicators and
            ' statistics, unlike the Insert Slide menu, which adds whole slides.
            InsCompObj.SetAttribute("id", "InsertObject")
            InsCompObj.SetAttribute("label", DISPLAYTEXT("TBar-InsObj"))
            InsCompObj.SetAttribute("size", "large")
            InsCompObj.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(InsCompObj)

            ''Scope of Standards Project
            'Static Charts
            Dim ChartsObject As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ChartsObject.SetAttribute("id", "Charts")
            ChartsObject.SetAttribute("label", DISPLAYTEXT("TBar-Charts"))
            InsCompObj.AppendChild(ChartsObject)

            'Vertical Object
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "VerticalObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Vert"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlVerticalObject")
            ChartsObject.AppendChild(NewElem69b)

            'Horizontal Object
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "HorizontalObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Horiz"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlHorizontalObject")
            ChartsObject.AppendChild(NewElem69b)

            ''Three D Pie Object
            NewElem69b = ribbonXML.CreateElement("button")
            ' Uses the handler control3DPieObject. The animated 3D pie further down uses
            ' controlThreeDPieObject. The two names differ only in spelling, and each id must stay
            ' paired with its own handler.
            NewElem69b.SetAttribute("id", "ThreeDPieObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-3DPie"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "control3DPieObject")
            ChartsObject.AppendChild(NewElem69b)

            'Distributed Pie Object
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "DistributedPieObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-DisPie"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlDistributedPieObject")
            ChartsObject.AppendChild(NewElem69b)

            ' Offset Doughnut Object
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "OffsetObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Offset"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlOffsetObject")
            ChartsObject.AppendChild(NewElem69b)

            ' Doughnut Object
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "DoughnutObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Doughnut"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlDoughnutObject")
            ChartsObject.AppendChild(NewElem69b)

            ' Responses Only Object
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ResponsesOnlyChart")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-RespOnly"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlResponsesOnlyObject")
            ChartsObject.AppendChild(NewElem69b)

            'Animated Pie Objects
            Dim AnimatedPieObj As Xml.XmlElement = ribbonXML.CreateElement("menu")
            ' The variable name says pie, but this submenu holds every animated chart type,
            ' including the column and bar charts.
            AnimatedPieObj.SetAttribute("id", "AnimatedChartsObject")
            AnimatedPieObj.SetAttribute("label", DISPLAYTEXT("TBar-AnimatedCharts"))
            InsCompObj.AppendChild(AnimatedPieObj)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ThreeDColumnObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-3DColumnChart"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlThreeDColumnObject")
            AnimatedPieObj.AppendChild(NewElem69b)

            'TwoDColumnChart insertion
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TwoDColumnObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-2DColumnChart"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTwoDColumnObject")
            AnimatedPieObj.AppendChild(NewElem69b)

            'PieChart3DInsert
            NewElem69b = ribbonXML.CreateElement("button")
            ' The id carries the suffix AnimatedObject because ThreeDPieObject is already taken by
            ' the static chart above.
            NewElem69b.SetAttribute("id", "ThreeDPieAnimatedObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-3DPieChart"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlThreeDPieObject")
            AnimatedPieObj.AppendChild(NewElem69b)

            'TwoDPieChart
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TwoDPieAnimatedObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-2DPieChart"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTwoDPieObject")
            AnimatedPieObj.AppendChild(NewElem69b)

            'Insert Animated Doughnut
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ThreeDDoughnutAnimatedObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-3DDoughnutChart"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlThreeDDoughnutObject")
            AnimatedPieObj.AppendChild(NewElem69b)

            'Animated Doughnut 2D
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TwoDDoughnutAnimatedObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-2DDoughnutChart"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTwoDDoughnutObject")
            AnimatedPieObj.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TwoDBarObject")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-2DBarChart"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTwoDBarObject")
            AnimatedPieObj.AppendChild(NewElem69b)

            ''View Sample Button
            subDiv = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div17")
            AnimatedPieObj.AppendChild(subDiv)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ViewSampleCharts")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ViewSampleCharts"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlViewSampleCharts")
            AnimatedPieObj.AppendChild(NewElem69b)

            ''COUNTDOWN Object
            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' From here the items are appended to the Insert Object menu itself again, not to the
            ' animated-charts submenu.
            subDiv.SetAttribute("id", "div5")
            InsCompObj.AppendChild(subDiv)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Countdown")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-CDown"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlCountdown")
            InsCompObj.AppendChild(NewElem69b)

            'Grid Responses
            Dim GridResponses As Xml.XmlElement
            GridResponses = ribbonXML.CreateElement("menu")
            GridResponses.SetAttribute("id", "Grid")
            ' The label key has no TBar- prefix, unlike most keys in this method. It is looked up
            ' as written.
            GridResponses.SetAttribute("label", DISPLAYTEXT("GridStyle"))
            InsCompObj.AppendChild(GridResponses)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ResponseGrid")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ResponseGrid"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlResponseGrid")
            GridResponses.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "NonResponseGrid")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-NonResponseGrid"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlNonResponseGrid")
            GridResponses.AppendChild(NewElem69b)

            'ANSWER NOW Object
            Dim AnswerNowObject As Xml.XmlElement
            AnswerNowObject = ribbonXML.CreateElement("menu")
            AnswerNowObject.SetAttribute("id", "AnswerNow")
            AnswerNowObject.SetAttribute("label", DISPLAYTEXT("TBar-AnsNow"))
            InsCompObj.AppendChild(AnswerNowObject)

            ' Bevel Answer Now
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Bevel")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Bevel"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlBevel")
            AnswerNowObject.AppendChild(NewElem69b)

            'LeftExplosion
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "LeftExplosion")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-LExpl"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlLeftExplosion")
            AnswerNowObject.AppendChild(NewElem69b)

            ' Right Explosion
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "RightExplosion")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-RExpl"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlRightExplosion")
            AnswerNowObject.AppendChild(NewElem69b)

            'Scroll
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Scroll")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Scroll"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlScroll")
            AnswerNowObject.AppendChild(NewElem69b)

            'Bolt
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Bolt")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Bolt"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlBolt")
            AnswerNowObject.AppendChild(NewElem69b)

            'Prompt
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Prompt")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Prompt"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlPrompt")
            AnswerNowObject.AppendChild(NewElem69b)

            'Moon
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Moon")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Moon"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlMoon")
            AnswerNowObject.AppendChild(NewElem69b)

            'Sun
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Sun")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Sun"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlSun")
            AnswerNowObject.AppendChild(NewElem69b)

            'Banner
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Banner")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Banner"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlBanner")
            AnswerNowObject.AppendChild(NewElem69b)

            ' Marquis
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Marquis")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Marquis"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlMarquis")
            AnswerNowObject.AppendChild(NewElem69b)

            'Smiley
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Smiley")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Smiley"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlSmiley")
            AnswerNowObject.AppendChild(NewElem69b)

            'Twilight
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Twilight")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Twilight"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTwilight")
            AnswerNowObject.AppendChild(NewElem69b)

            'RESPONSE COUNTER Objects
            Dim ResponseCounter As Xml.XmlElement
            ResponseCounter = ribbonXML.CreateElement("menu")
            ResponseCounter.SetAttribute("id", "ResponseCounter")
            ResponseCounter.SetAttribute("label", DISPLAYTEXT("TBar-RespCount"))
            InsCompObj.AppendChild(ResponseCounter)

            ' FlagPole Answer Now
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "FlagPole")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-FlagPole"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlFlagPole")
            ResponseCounter.AppendChild(NewElem69b)

            ' Meter Object
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Meter")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Meter"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlMeter")
            ResponseCounter.AppendChild(NewElem69b)

            ' Bubble Answer Now
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Bubble")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Bubble"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlBubble")
            ResponseCounter.AppendChild(NewElem69b)

            ' Gauge Answer Now
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Gauge")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Gauge"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlGauge")
            ResponseCounter.AppendChild(NewElem69b)

            ' Liquid Answer Now
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Liquid")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Liquid"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlLiquid")
            ResponseCounter.AppendChild(NewElem69b)

            ' Tube Answer Now
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Tube")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Tube"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTube")
            ResponseCounter.AppendChild(NewElem69b)

            'Correct Answer Indicator Objects
            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' Splits the counter objects above from the correct-answer indicator objects below.
            subDiv.SetAttribute("id", "div6")
            InsCompObj.AppendChild(subDiv)

            Dim CAIndObject As Xml.XmlElement
            CAIndObject = ribbonXML.CreateElement("menu")
            CAIndObject.SetAttribute("id", "CorrectAnswerIndicator")
            CAIndObject.SetAttribute("label", DISPLAYTEXT("TBar-CAInd"))
            InsCompObj.AppendChild(CAIndObject)

            ' Rectangle
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Rectangle")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Rectangle"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlRectangle")
            CAIndObject.AppendChild(NewElem69b)

            ' Checkmark
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Checkmark")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Checkmark"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlCheckmark")
            CAIndObject.AppendChild(NewElem69b)

            'SmileyFace
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "SmileyFace")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-SmileyFace"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlSmileyFace")
            CAIndObject.AppendChild(NewElem69b)

            'Star
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Star")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Star"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlStar")
            CAIndObject.AppendChild(NewElem69b)

            'Arrow
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Arrow")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Arrow"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlArrow")
            CAIndObject.AppendChild(NewElem69b)

            ' Blinking Rectangle
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "BlinkingRectangle")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-BlinkRec"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlBlinkingRectangle")
            CAIndObject.AppendChild(NewElem69b)

            ' Custom Indicator
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "CustomIndicator")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Custom"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlCustomIndicator")
            CAIndObject.AppendChild(NewElem69b)

            'STATISTICS Objects
            Dim StatsObject As Xml.XmlElement
            StatsObject = ribbonXML.CreateElement("menu")
            StatsObject.SetAttribute("id", "Stats")
            StatsObject.SetAttribute("label", DISPLAYTEXT("TBar-Stats"))
            InsCompObj.AppendChild(StatsObject)

            ' Mean
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Mean")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Mean"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlMean")
            StatsObject.AppendChild(NewElem69b)

            ' Median
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Median")
            ' Median and Variance take their labels from Stats- keys. Mean and Standard Deviation
            ' use TBar- keys.
            NewElem69b.SetAttribute("label", DISPLAYTEXT("Stats-Median"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlMedian")
            StatsObject.AppendChild(NewElem69b)

            ' Variance
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Variance")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("Stats-Variance"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlVariance")
            StatsObject.AppendChild(NewElem69b)

            ' Standard Deviation
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "StandardDeviation")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-StdDev"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlStandardDeviation")
            StatsObject.AppendChild(NewElem69b)

            ' Divider 
            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' Appended to Insert Object, so the text box button sits apart from the statistics
            ' submenu above it.
            subDiv.SetAttribute("id", "div7")
            InsCompObj.AppendChild(subDiv)

            ' Insert Text Box Object
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TextMessage")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-TxtMsg"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTextMessage")
            InsCompObj.AppendChild(NewElem69b)

            Dim ToolsTab As Xml.XmlElement
            ' Despite the variable name, this is a large menu inside the single group, not a
            ' ribbon tab.
            ToolsTab = ribbonXML.CreateElement("menu")
            ToolsTab.SetAttribute("id", "Tools")
            ToolsTab.SetAttribute("label", DISPLAYTEXT("TBar-Tools"))
            ToolsTab.SetAttribute("size", "large")
            ToolsTab.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(ToolsTab)

            'Reports
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "TurningReports")
            ' The label key is tabReports, not a TBar- key.
            NewElem69b.SetAttribute("label", DISPLAYTEXT("tabReports"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlTurningReports")
            ToolsTab.AppendChild(NewElem69b)

            'Session Management Tools
            Dim SessionMgmtMenu As Xml.XmlElement
            SessionMgmtMenu = ribbonXML.CreateElement("menu")
            SessionMgmtMenu.SetAttribute("id", "SessionManagement")
            SessionMgmtMenu.SetAttribute("label", DISPLAYTEXT("TBar-SessMgmt"))
            ToolsTab.AppendChild(SessionMgmtMenu)

            'ExportSessionData
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ExportSessionData")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ExportSess"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlExportSessionData")
            SessionMgmtMenu.AppendChild(NewElem69b)

            'ExportCSV
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ExportCSV")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ExportCSV"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlExportCSV")
            SessionMgmtMenu.AppendChild(NewElem69b)


            'Merge PList
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ParticipantMerge")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-PartMerge"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlParticipantMerge")
            SessionMgmtMenu.AppendChild(NewElem69b)


            'MergeSessionFiles
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "MergeSessionFiles")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-MergeSess"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlMergeSessionFiles")
            SessionMgmtMenu.AppendChild(NewElem69b)

            'Extract Participant List 
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ExPartList")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ExtractPList"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlExPartList")
            SessionMgmtMenu.AppendChild(NewElem69b)

            'ExPPTPres
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ExPPTPres")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ExtractPPT"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlExPPTPres")
            SessionMgmtMenu.AppendChild(NewElem69b)

            ' Extract session 
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ExSessionXML")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ExtractXML"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlExSessionXML")
            SessionMgmtMenu.AppendChild(NewElem69b)


            'Send Session 
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "SendSession")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-SendSess"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlSendSession")
            SessionMgmtMenu.AppendChild(NewElem69b)

            'Edit Session 
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "EditSession")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-EditSess"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlEditSession")
            SessionMgmtMenu.AppendChild(NewElem69b)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' Separates the reports and session-management entries from the standards entry.
            subDiv.SetAttribute("id", "div8")
            ToolsTab.AppendChild(subDiv)

            'STANDARDS
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Standards")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Standards"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlStandards")
            ToolsTab.AppendChild(NewElem69b)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div9")
            ToolsTab.AppendChild(subDiv)

            'Conditional Branching
            If Not m_bRightToLeft Then
                NewElem69b = ribbonXML.CreateElement("button")
                NewElem69b.SetAttribute("id", "ConditionalBranching")
                NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-CondBranch"))
                NewElem69b.SetAttribute("getImage", "GetImage")
                NewElem69b.SetAttribute("onAction", "controlConditionalBranching")
                ToolsTab.AppendChild(NewElem69b)

                subDiv = ribbonXML.CreateElement("menuSeparator")
                subDiv.SetAttribute("id", "div10")
                ToolsTab.AppendChild(subDiv)
            End If

            'Ranking Wizard
            NewElem69b = ribbonXML.CreateElement("button")
            ' Always present. In right-to-left layouts it follows div9 directly.
            NewElem69b.SetAttribute("id", "RankingWizard")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-RankWiz"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlRankingWizard")
            ToolsTab.AppendChild(NewElem69b)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            subDiv.SetAttribute("id", "div12")
            ToolsTab.AppendChild(subDiv)

            'WebCT Wizards
            Dim WebCTWizardsMenu As Xml.XmlElement
            WebCTWizardsMenu = ribbonXML.CreateElement("menu")
            WebCTWizardsMenu.SetAttribute("id", "WebCTWizards")
            WebCTWizardsMenu.SetAttribute("label", DISPLAYTEXT("TBar-WCTWiz"))

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "CampusEdition")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-CampusEd"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlCampusEdition")

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Vista")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Vista"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlVista")

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "BlackboardWizard")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Blkbrd"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlBlackboardWizard")

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "SakaiWizard")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("SakaiExp-WCTWiz"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlSakaiWizard")

            NewElem69b = ribbonXML.CreateElement("button")
            ' Appended directly to the Tools menu, with its label taken from the Integrations key.
            NewElem69b.SetAttribute("id", "LMSWizard")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("Integrations"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlLMSWizard")
            ToolsTab.AppendChild(NewElem69b)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' Separates the integration entry from the update, activation and settings entries
            ' below.
            subDiv.SetAttribute("id", "div14")
            ToolsTab.AppendChild(subDiv)


            'CHECK FOR UPDATE
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "CheckForUpdate")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("CheckForUpdates"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlCheckForUpdate")
            ToolsTab.AppendChild(NewElem69b)

            ' Activate/Upgrade
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ActivateUpgrade")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-Activate"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlActivateUpgrade")
            ToolsTab.AppendChild(NewElem69b)

            'Load ResponseWareWeb
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ResponseWareWeb")
            ' A fixed literal, not a DISPLAYTEXT lookup, so this caption is not localized.
            NewElem69b.SetAttribute("label", "ResponseWare")
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlResponseWareWeb")
            ToolsTab.AppendChild(NewElem69b)

            'Load Settings Pane
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "EnableSettingsPane")
            ' The screentip repeats the label so hovering shows the same text.
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-SettingsPane"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("TBar-SettingsPane"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlEnableSettingsPane")
            ToolsTab.AppendChild(NewElem69b)

            'Settings 
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "Settings")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("Settings"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("Settings"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlSettings")
            ToolsTab.AppendChild(NewElem69b)

            'Accept Device
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "AcceptDevice")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("AcceptPresenter"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("AcceptPresenter"))
            ' Visibility is asked through callbackGetVisible instead of a fixed visible attribute.
            ' Office caches the answer until the control or ribbon is invalidated through the
            ' ribbon UI object passed to OnLoad.
            NewElem69b.SetAttribute("getVisible", "callbackGetVisible")
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlAcceptDevice")
            ToolsTab.AppendChild(NewElem69b)

            ' The only dropDown in the ribbon. Its items are not written into the markup. Office
            ' builds the list from the three callbacks below.
            Dim NewElem69d As Xml.XmlElement = ribbonXML.CreateElement("dropDown")
            NewElem69d.SetAttribute("id", "InputSource")
            NewElem69d.SetAttribute("screentip", DISPLAYTEXT("TBar-InputSrc"))
            NewElem69d.SetAttribute("showLabel", "true")
            ' Office first asks for the count, then calls the label callback once per index, for 0
            ' through count minus 1. A count of 3 gives label calls for 0, 1 and 2.
            NewElem69d.SetAttribute("getItemCount", "GetInputSourceItemCount")
            NewElem69d.SetAttribute("getItemLabel", "GetInputSourceItemLabel")
            ' The returned index must fall within the count just reported, or no valid item can be
            ' shown as selected.
            NewElem69d.SetAttribute("getSelectedItemIndex", "GetInputSourceSelectedItemIndex")
            ' A dropDown onAction handler receives the chosen item's id and index as well as the
            ' control. A button handler receives only the control, so the two signatures are not
            ' interchangeable.
            NewElem69d.SetAttribute("onAction", "controlInputSource")
            ' Sets the width to fit this string, not the current labels, so the dropdown keeps one
            ' width whatever the selected label is. Fifteen copies of W, a wide character, reserve
            ' room for about fifteen characters of text.
            NewElem69d.SetAttribute("sizeString", "WWWWWWWWWWWWWWW")
            groupElement.AppendChild(NewElem69d)

            'PARTICIPANT OBJECTS SETUP BEGIN
            '---------------------------------------------------//
            Dim PartObj As Xml.XmlElement
            ' The Participants menu. Monitor comes first, then the list wizard and list edits,
            ' then registration and the list display, separated by div16 and div18.
            PartObj = ribbonXML.CreateElement("menu")
            PartObj.SetAttribute("id", "Participants")
            PartObj.SetAttribute("label", DISPLAYTEXT("TBar-Parts"))
            PartObj.SetAttribute("size", "large")
            PartObj.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(PartObj)

            'Participant Monitor
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "PartMonitor")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-PartMon"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlPartMonitor")
            PartObj.AppendChild(NewElem69b)

            ' Divider
            Dim NewElem75 As Xml.XmlElement = ribbonXML.CreateElement("menuSeparator")
            NewElem75.SetAttribute("id", "div16")
            PartObj.AppendChild(NewElem75)

            'Change List
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "PartListWizard")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-PlistWiz"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlPartListWizard")
            PartObj.AppendChild(NewElem69b)

            'Import Participant list
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ImportPartList")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ImpPlist"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlImportPartList")
            PartObj.AppendChild(NewElem69b)

            'Edit Participant list 
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "EditPartList")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-EditPlist"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlEditPartList")
            PartObj.AppendChild(NewElem69b)

            'Delete Participant List 
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "DeletePartList")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-DelPlist"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlDeletePartList")
            PartObj.AppendChild(NewElem69b)

            NewElem75 = ribbonXML.CreateElement("menuSeparator")
            NewElem75.SetAttribute("id", "div18")
            PartObj.AppendChild(NewElem75)

            'Registration
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "RealTimeRegistration")
            ' The label comes from RegToolHeader, a key also usable as a heading, so editing that
            ' text changes this caption too.
            NewElem69b.SetAttribute("label", DISPLAYTEXT("RegToolHeader"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlRealTimeRegistration")
            PartObj.AppendChild(NewElem69b)

            'PartListDisplay
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "PListDisplay")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("PartListDisplay"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlPListDisplay")
            PartObj.AppendChild(NewElem69b)

            '-------- Importing object Menu BEGIN
            Dim IMPORTObj As Xml.XmlElement
            IMPORTObj = ribbonXML.CreateElement("menu")
            IMPORTObj.SetAttribute("id", "Import")
            ' The import menu takes its label from a Parser- key, not a TBar- key.
            IMPORTObj.SetAttribute("label", DISPLAYTEXT("Parser-strPromptImport"))
            IMPORTObj.SetAttribute("size", "large")
            IMPORTObj.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(IMPORTObj)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "QuestionPoint")
            ' The first two import entries use fixed literal captions, not DISPLAYTEXT keys, so
            ' they are not translated.
            NewElem69b.SetAttribute("label", "QuestionPoint")
            NewElem69b.SetAttribute("screentip", "QuestionPoint")
            NewElem69b.SetAttribute("onAction", "controlQuestionPoint")
            NewElem69b.SetAttribute("getImage", "GetImage")
            IMPORTObj.AppendChild(NewElem69b)

            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ImportTest")
            NewElem69b.SetAttribute("label", "TestingPoint")
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlImportTest")
            IMPORTObj.AppendChild(NewElem69b)

            subDiv = ribbonXML.CreateElement("menuSeparator")
            ' Splits the two named-source imports from the file-format imports below.
            subDiv.SetAttribute("id", "div11")
            IMPORTObj.AppendChild(subDiv)

            'Import ExcelWorkBook
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "ExcelSpreadsheet")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-ExcelSpread"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlExcelSpreadsheet")
            IMPORTObj.AppendChild(NewElem69b)

            'Import QTI Document
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "QTIDocument")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-QTIDoc"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlQTIDocument")
            IMPORTObj.AppendChild(NewElem69b)

            'Import Word Document
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "WordDocument")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-WordDoc"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlWordDocument")
            IMPORTObj.AppendChild(NewElem69b)

            'Import XML Document
            NewElem69b = ribbonXML.CreateElement("button")
            NewElem69b.SetAttribute("id", "XMLDocument")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-XMLDoc"))
            NewElem69b.SetAttribute("getImage", "GetImage")
            NewElem69b.SetAttribute("onAction", "controlXMLDocument")
            IMPORTObj.AppendChild(NewElem69b)

            'Turning Talk
            NewElem69b = ribbonXML.CreateElement("button")
            ' A large button in the group itself, placed after the Import menu and before Help.
            NewElem69b.SetAttribute("id", "TurningTalk")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("TBar-TurningTalk"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("TBar-TurningTalk"))
            NewElem69b.SetAttribute("onAction", "controlTurningTalk")
            NewElem69b.SetAttribute("size", "large")
            NewElem69b.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(NewElem69b)

            'HELP CORE CONTROLS
            '-----------------------------------------------------//
            NewElem69b = ribbonXML.CreateElement("button")
            ' Appended last to the group, so it is the rightmost control on the tab.
            NewElem69b.SetAttribute("id", "Help")
            NewElem69b.SetAttribute("label", DISPLAYTEXT("Help"))
            NewElem69b.SetAttribute("screentip", DISPLAYTEXT("TBar-TPHelp"))
            NewElem69b.SetAttribute("onAction", "controlHelp")
            NewElem69b.SetAttribute("size", "large")
            NewElem69b.SetAttribute("getImage", "GetImage")
            groupElement.AppendChild(NewElem69b)

            ' The root is attached only after the whole tree is built. An XmlDocument allows one
            ' root element, so a second AppendChild of an element at this level would throw.
            ribbonXML.AppendChild(NewElem)

            Dim stringWriter As New System.IO.StringWriter

            ' The document has no XML declaration node, so none is written. This avoids any clash
            ' between a declared encoding and the UTF-16 string that is returned. The default
            ' formatting writes the markup without indentation.
            Dim xmlWriter As New System.Xml.XmlTextWriter(stringWriter)

            'Writes the XML to the string writer
            ribbonXML.WriteTo(xmlWriter)

            ' The returned text is the complete customUI markup, from the root element with its
            ' namespace down to the last button.
            Return stringWriter.ToString()
        End Function
    End Class
End Namespace
