' Maps ribbon control ids to icon images. GetImage reads the Id of the control passed to it and
' picks a resource file name with one Select Case. It loads that file through GetResourceBitmap
' and passes the bitmap to ImageConverter.convert, and that result is returned as an
' stdole.IPictureDisp. No state is kept between calls, so every call repeats the lookup and the
' conversion. Option Strict Off covers the whole file, so the value from convert is assigned to
' objImage without an explicit cast, and any narrowing is checked only at run time.
Option Strict Off

Imports Microsoft.Office.Core

Imports Extensibility
Imports System.Runtime.InteropServices
Imports System.Text
Imports ZaltaRo.TT_LicenseActivate
Imports System.Timers
Imports System.Threading
Imports System.Security.Permissions
Imports Microsoft.Office.Interop
Imports System.Xml
Imports TurningPoint.QTI
Imports TurningPoint.TPWebViewer
Imports TurningPoint.CSV
Imports My.Resources
Imports System.Drawing
Imports PriteRo
Imports System.Drawing.Imaging
Imports TurningPoint.UpdateModule
Imports System.Windows.Forms

Namespace TurningPoint
Partial Public Class Connect


    'This class allows you to handle specific Ribbon events in code.
#Region "Specific Ribbon Event Handlers"

    'Callback for Activate Control's getImage attribute.
    'This routine will get called whenever your control's image attribute is loaded or told to refresh.
    Public Function GetImage(ByVal control As IRibbonControl) As stdole.IPictureDisp
        ' Starts as Nothing and is changed only by a matching Case. Because the Select has no Case
        ' Else, any Id not listed below leaves this as Nothing, and Nothing is what the method
        ' returns for that control.
        Dim objImage As stdole.IPictureDisp = Nothing

        ' The Id is compared against each Case in order, and only the first matching branch runs.
        ' Every branch does the same three things: it names a resource file, loads it with
        ' GetResourceBitmap, and converts it with ImageConverter.convert. Only the file name
        ' differs from branch to branch. To add an icon, add a Case with the control's Id and its
        ' file name. The rest of the method needs no change.
        Select Case control.Id
            ' Worked example: a control with Id "Countdown" matches here, so "countdown_timer.png"
            ' is loaded, converted, stored in objImage and returned at the end. The file name does
            ' not have to match the Id. The two are linked only by this table.
            Case "Countdown"
                objImage = ImageConverter.convert(GetResourceBitmap("countdown_timer.png"))
            Case "NonResponseGrid"
                objImage = ImageConverter.convert(GetResourceBitmap("nonrespgrid.png"))
            Case "ResponseGrid"
                objImage = ImageConverter.convert(GetResourceBitmap("respgrid.png"))
            Case "TeamMVP"
                objImage = ImageConverter.convert(GetResourceBitmap("MVPSlide.png"))
            ' A comma list in one Case makes several Ids share a branch. Here both "ResponsesOnly"
            ' and "ResponsesOnlyChart" get ResponsesOnlySlide.png from one branch instead of two
            ' copies of the same lines.
            Case "ResponsesOnly", "ResponsesOnlyChart"
                objImage = ImageConverter.convert(GetResourceBitmap("ResponsesOnlySlide.png"))
            Case "WagerSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("WagerSlide.png"))
            Case "HorseRaceSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("HorseRaceSlide.png"))
            Case "BalloonRaceSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("BalloonRaceSlide.png"))
            Case "Activate"
                objImage = ImageConverter.convert(GetResourceBitmap("TP.png"))
            Case "Reset"
                objImage = ImageConverter.convert(GetResourceBitmap("reset_session.png"))
            Case "Session"
                objImage = ImageConverter.convert(GetResourceBitmap("Session.png"))
            ' Slide.png is reused by many later Ids: the answer-count, scale, yes/no, true/false,
            ' Analogy, WordScramble and PriorityRanking branches all load it too. Changing the
            ' file name here affects only "CurrentSlide". To change the shared image itself,
            ' replace the resource, not the strings.
            Case "CurrentSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "AllSlides"
                objImage = ImageConverter.convert(GetResourceBitmap("AllSlides.png"))
            Case "ContinueSession"
                objImage = ImageConverter.convert(GetResourceBitmap("continue_session.png"))
            Case "SaveSession"
                objImage = ImageConverter.convert(GetResourceBitmap("save_session.png"))
            Case "InsertSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("insert_slide.png"))
            ' The chart-style images named in this run (VerticalSlide.png through
            ' DoughnutSlide.png) are loaded again by the matching "...Object" Ids further down. A
            ' renamed resource must therefore be updated in both places.
            Case "VerticalSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("VerticalSlide.png"))
            Case "HorizontalSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("HorizontalSlide.png"))
            Case "ThreeDPieSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("3DPieSlide.png"))
            Case "DistributedPieSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("DistributedPieSlide.png"))
            Case "OffsetSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("OffsetSlide.png"))
            Case "DoughnutSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("DoughnutSlide.png"))
            Case "TeamAssignmentSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("TeamAssignment.png"))
            Case "ParticipantLeaderBoard"
                objImage = ImageConverter.convert(GetResourceBitmap("ParticipantLeaderBoard.png"))
            Case "TeamLeaderBoard"
                objImage = ImageConverter.convert(GetResourceBitmap("TeamLeaderBoard.png"))
            Case "FastestResponders"
                objImage = ImageConverter.convert(GetResourceBitmap("FastestResponders.png"))
            ' Worked example: Id "FiveScale" skips every earlier Case, matches its own branch
            ' below, and still loads Slide.png. Its icon looks the same as "CurrentSlide" even
            ' though the two Ids are separate. To give one of these Ids its own image, change only
            ' that branch's file name.
            Case "YesNo"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "TrueFalse"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "YesNoAbstain"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "FourScale"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "FiveScale"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "SevenScale"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "TwoAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "ThreeAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "FourAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "FiveAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "SixAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "SevenAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "EightAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "NineAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            ' "TenAnswer" closes the run of answer-count Ids, from "TwoAnswer" up, that all share
            ' Slide.png. A control Id outside this run, such as an eleven-answer variant, would
            ' fall through to Nothing.
            Case "TenAnswer"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "Analogy"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "WordScramble"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            ' Here the Id and the file name differ ("RFChannelSlide" loads ChannelSlide.png).
            ' Always look up the Id in this table rather than deriving the file name from it.
            Case "RFChannelSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("ChannelSlide.png"))
            Case "vPadLogIn"
                objImage = ImageConverter.convert(GetResourceBitmap("vPadLogIn.png"))
            Case "FillInTheBlankSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("FIBSlide.png"))
            Case "EssaySlide"
                objImage = ImageConverter.convert(GetResourceBitmap("EssaySlide.png"))
            Case "PriorityRanking"
                objImage = ImageConverter.convert(GetResourceBitmap("Slide.png"))
            Case "DemographicComparison"
                objImage = ImageConverter.convert(GetResourceBitmap("DemoCompare.png"))
            Case "MomentToMoment"
                objImage = ImageConverter.convert(GetResourceBitmap("M2MSlide.png"))
            ' "CampusEdition" and the "Vista" branch below both load WebCT.png through separate
            ' branches. They could be merged into one comma-listed Case without changing the
            ' result.
            Case "CampusEdition"
                objImage = ImageConverter.convert(GetResourceBitmap("WebCT.png"))
            Case "Vista"
                objImage = ImageConverter.convert(GetResourceBitmap("WebCT.png"))
            Case "BlackboardWizard"
                objImage = ImageConverter.convert(GetResourceBitmap("Blackboard.png"))
            Case "SakaiWizard"
                objImage = ImageConverter.convert(GetResourceBitmap("sakai.png"))
            ' Id and file name are used exactly as written here. Nothing in this method builds or
            ' alters either string.
            Case "ZalveFen"
                objImage = ImageConverter.convert(GetResourceBitmap("ZalveFen.png"))
            Case "QuestionPoint"
                objImage = ImageConverter.convert(GetResourceBitmap("QuestionPoint.png"))
            Case "EnterpriseManager"
                objImage = ImageConverter.convert(GetResourceBitmap("TurningPointSmall.png"))
            Case "Settings"
                objImage = ImageConverter.convert(GetResourceBitmap("Settings.png"))
            Case "ActivateUpgrade"
                objImage = ImageConverter.convert(GetResourceBitmap("UpgradeReceiver.png"))
            ' "PictureSlide" loads convert_to_picture.png. File names in this table mix lower-case
            ' underscore style and mixed-case style, so each string must be copied exactly as the
            ' resource is named.
            Case "PictureSlide"
                objImage = ImageConverter.convert(GetResourceBitmap("convert_to_picture.png"))
            Case "InsertObject"
                objImage = ImageConverter.convert(GetResourceBitmap("insert_object.png"))
            ' This run reuses the slide images from the earlier chart branches. For example,
            ' "VerticalObject" and "VerticalSlide" both resolve to VerticalSlide.png, so their
            ' icons match.
            Case "VerticalObject"
                objImage = ImageConverter.convert(GetResourceBitmap("VerticalSlide.png"))
            Case "HorizontalObject"
                objImage = ImageConverter.convert(GetResourceBitmap("HorizontalSlide.png"))
            Case "ThreeDPieObject"
                objImage = ImageConverter.convert(GetResourceBitmap("3DPieSlide.png"))
            Case "DistributedPieObject"
                objImage = ImageConverter.convert(GetResourceBitmap("DistributedPieSlide.png"))
            Case "OffsetObject"
                objImage = ImageConverter.convert(GetResourceBitmap("OffsetSlide.png"))
            Case "DoughnutObject"
                objImage = ImageConverter.convert(GetResourceBitmap("DoughnutSlide.png"))
            ' From here the file names mostly follow the Id plus ".png". Worked example: "Bevel"
            ' loads Bevel.png. The pattern is not universal in this method, though ("Reset" loads
            ' reset_session.png), so it must not be relied on when adding entries.
            Case "Bevel"
                objImage = ImageConverter.convert(GetResourceBitmap("Bevel.png"))
            Case "LeftExplosion"
                objImage = ImageConverter.convert(GetResourceBitmap("LeftExplosion.png"))
            Case "RightExplosion"
                objImage = ImageConverter.convert(GetResourceBitmap("RightExplosion.png"))
            Case "Scroll"
                objImage = ImageConverter.convert(GetResourceBitmap("Scroll.png"))
            Case "Bolt"
                objImage = ImageConverter.convert(GetResourceBitmap("Bolt.png"))
            Case "Prompt"
                objImage = ImageConverter.convert(GetResourceBitmap("Prompt.png"))
            Case "Moon"
                objImage = ImageConverter.convert(GetResourceBitmap("Moon.png"))
            Case "Sun"
                objImage = ImageConverter.convert(GetResourceBitmap("Sun.png"))
            Case "Banner"
                objImage = ImageConverter.convert(GetResourceBitmap("Banner.png"))
            Case "Marquis"
                objImage = ImageConverter.convert(GetResourceBitmap("Marquis.png"))
            Case "Smiley"
                objImage = ImageConverter.convert(GetResourceBitmap("Smiley.png"))
            Case "Twilight"
                objImage = ImageConverter.convert(GetResourceBitmap("Twilight.png"))
            Case "BallDrop"
                objImage = ImageConverter.convert(GetResourceBitmap("BallDrop.png"))
            Case "Letter"
                objImage = ImageConverter.convert(GetResourceBitmap("Letter.png"))
            Case "Clock"
                objImage = ImageConverter.convert(GetResourceBitmap("Clock.png"))
            Case "Hourglass"
                objImage = ImageConverter.convert(GetResourceBitmap("Hourglass.png"))
            Case "Timer"
                objImage = ImageConverter.convert(GetResourceBitmap("Timer.png"))
            Case "Candle"
                objImage = ImageConverter.convert(GetResourceBitmap("Candle.png"))
            Case "Sunset"
                objImage = ImageConverter.convert(GetResourceBitmap("Sunset.png"))
            ' Each of these branches loads a different file, so every call for any of them does
            ' its own resource load and conversion. Nothing is cached, and a refresh of many
            ' controls repeats this work once per control.
            Case "NoVote"
                objImage = ImageConverter.convert(GetResourceBitmap("NoVote.png"))
            Case "Logo"
                objImage = ImageConverter.convert(GetResourceBitmap("Logo.png"))
            Case "SecondHand"
                objImage = ImageConverter.convert(GetResourceBitmap("SecondHand.png"))
            Case "Gemstone"
                objImage = ImageConverter.convert(GetResourceBitmap("Gemstone.png"))
            Case "FlagPole"
                objImage = ImageConverter.convert(GetResourceBitmap("FlagPole.png"))
            Case "Meter"
                objImage = ImageConverter.convert(GetResourceBitmap("Meter.png"))
            Case "Bubble"
                objImage = ImageConverter.convert(GetResourceBitmap("Bubble.png"))
            Case "Gauge"
                objImage = ImageConverter.convert(GetResourceBitmap("Gauge.png"))
            Case "Liquid"
                objImage = ImageConverter.convert(GetResourceBitmap("Liquid.png"))
            Case "Tube"
                objImage = ImageConverter.convert(GetResourceBitmap("Tube.png"))
            Case "FixedTable"
                objImage = ImageConverter.convert(GetResourceBitmap("FixedTable.png"))
            Case "RotatingTable"
                objImage = ImageConverter.convert(GetResourceBitmap("RotatingTable.png"))
            Case "Rectangle"
                objImage = ImageConverter.convert(GetResourceBitmap("Rectangle.png"))
            Case "Checkmark"
                objImage = ImageConverter.convert(GetResourceBitmap("Checkmark.png"))
            Case "SmileyFace"
                objImage = ImageConverter.convert(GetResourceBitmap("SmileyFace.png"))
            Case "Star"
                objImage = ImageConverter.convert(GetResourceBitmap("Star.png"))
            Case "Arrow"
                objImage = ImageConverter.convert(GetResourceBitmap("Arrow.png"))
            Case "BlinkingRectangle"
                objImage = ImageConverter.convert(GetResourceBitmap("BlinkingRectangle.png"))
            Case "CustomIndicator"
                objImage = ImageConverter.convert(GetResourceBitmap("CustomIndicator.png"))
            ' Four Ids share one branch and one image. Worked example: "Variance" and "Median"
            ' both return the converted StatObject.png.
            Case "Mean", "Median", "Variance", "StandardDeviation"
                objImage = ImageConverter.convert(GetResourceBitmap("StatObject.png"))
            Case "TextMessage"
                objImage = ImageConverter.convert(GetResourceBitmap("TextMessage.png"))
            Case "Tools"
                objImage = ImageConverter.convert(GetResourceBitmap("tools.png"))
            Case "TurningReports"
                objImage = ImageConverter.convert(GetResourceBitmap("TurningReports.png"))
            Case "ExportSessionData"
                objImage = ImageConverter.convert(GetResourceBitmap("ExportSessionData.png"))
            Case "ParticipantMerge"
                objImage = ImageConverter.convert(GetResourceBitmap("ParticipantMerge.png"))
            Case "MergeSessionFiles"
                objImage = ImageConverter.convert(GetResourceBitmap("MergeSessions.png"))
            ' The shortened Ids map to longer file names. For example, "ExPartList" loads
            ' ExtractParticipantList.png, so the Id alone does not tell you which resource is
            ' used.
            Case "ExPartList"
                objImage = ImageConverter.convert(GetResourceBitmap("ExtractParticipantList.png"))
            Case "ExPPTPres"
                objImage = ImageConverter.convert(GetResourceBitmap("ExtractPresentation.png"))
            Case "ExSessionXML"
                objImage = ImageConverter.convert(GetResourceBitmap("ExtractSessionXML.png"))
            Case "SendSession"
                objImage = ImageConverter.convert(GetResourceBitmap("SendSession.png"))
            Case "EditSession"
                objImage = ImageConverter.convert(GetResourceBitmap("EditSession.png"))
            Case "Standards"
                objImage = ImageConverter.convert(GetResourceBitmap("Standards.png"))
            Case "ComparativeLinks"
                objImage = ImageConverter.convert(GetResourceBitmap("ComparativeLinks.png"))
            Case "ConditionalBranching"
                objImage = ImageConverter.convert(GetResourceBitmap("ConditionalBranching.png"))
            Case "ImportTest"
                objImage = ImageConverter.convert(GetResourceBitmap("TestingPointImport.png"))
            Case "TurningPointParser"
                objImage = ImageConverter.convert(GetResourceBitmap("TurningPointParser.png"))
            ' These four Ids select icons by kind of file (Word_doc.png, Qti.png, Xls.png,
            ' Xml.png), each through its own branch.
            Case "WordDocument"
                objImage = ImageConverter.convert(GetResourceBitmap("Word_doc.png"))
            Case "QTIDocument"
                objImage = ImageConverter.convert(GetResourceBitmap("Qti.png"))
            Case "ExcelSpreadsheet"
                objImage = ImageConverter.convert(GetResourceBitmap("Xls.png"))
            Case "XMLDocument"
                objImage = ImageConverter.convert(GetResourceBitmap("Xml.png"))
            Case "EnableSettingsPane"
                objImage = ImageConverter.convert(GetResourceBitmap("SettingsPane.png"))
            Case "UpdateParserSlides"
                objImage = ImageConverter.convert(GetResourceBitmap("UpdateParserTemplate.png"))
            Case "RankingWizard"
                objImage = ImageConverter.convert(GetResourceBitmap("RankingWizard.png"))
            ' From here the participant-related Ids use file names that differ from their Ids. For
            ' example, "PartMonitor" loads DisplayParticipantMonitor.png and "ParticipantList"
            ' loads select_participant_list.png.
            Case "InputSource"
                objImage = ImageConverter.convert(GetResourceBitmap("select_input_source.png"))
            Case "Participants"
                objImage = ImageConverter.convert(GetResourceBitmap("participants.png"))
            Case "PartMonitor"
                objImage = ImageConverter.convert(GetResourceBitmap("DisplayParticipantMonitor.png"))
            Case "PartListWizard"
                objImage = ImageConverter.convert(GetResourceBitmap("ParticipantListWizard.png"))
            Case "ImportPartList"
                objImage = ImageConverter.convert(GetResourceBitmap("ImportParticipantList.png"))
            Case "EditPartList"
                objImage = ImageConverter.convert(GetResourceBitmap("EditParticipant.png"))
            Case "DeletePartList"
                objImage = ImageConverter.convert(GetResourceBitmap("DeleteParticipantList.png"))
            Case "ParticipantList"
                objImage = ImageConverter.convert(GetResourceBitmap("select_participant_list.png"))
            ' "Help" loads question_mark_blue.png. This is another case where only this table
            ' links the Id to its file.
            Case "Help"
                objImage = ImageConverter.convert(GetResourceBitmap("question_mark_blue.png"))
            ' The animated chart Ids map to lower-case files prefixed 2d_ or 3d_. These are
            ' different files from the VerticalSlide.png-style images used by the earlier chart
            ' branches.
            Case "ThreeDColumnObject"
                objImage = ImageConverter.convert(GetResourceBitmap("3d_column.png"))
            Case "TwoDColumnObject"
                objImage = ImageConverter.convert(GetResourceBitmap("2d_column.png"))
            Case "ThreeDPieAnimatedObject"
                objImage = ImageConverter.convert(GetResourceBitmap("3d_pie.png"))
            Case "TwoDPieAnimatedObject"
                objImage = ImageConverter.convert(GetResourceBitmap("2d_pie.png"))
            Case "ThreeDDoughnutAnimatedObject"
                objImage = ImageConverter.convert(GetResourceBitmap("3d_doughnut.png"))
            Case "TwoDDoughnutAnimatedObject"
                objImage = ImageConverter.convert(GetResourceBitmap("2d_doughnut.png"))
            Case "TwoDBarObject"
                objImage = ImageConverter.convert(GetResourceBitmap("2d_bar.png"))
            Case "TurningTalk"
                objImage = ImageConverter.convert(GetResourceBitmap("TurningTalk.png"))
            Case "NumericResponse"
                objImage = ImageConverter.convert(GetResourceBitmap("NumericResponse.png"))
            Case "RealTimeRegistration"
                objImage = ImageConverter.convert(GetResourceBitmap("RealTimeRegistration.png"))
            Case "PListDisplay"
                objImage = ImageConverter.convert(GetResourceBitmap("PListDisplay.png"))
            Case "ExportCSV"
                objImage = ImageConverter.convert(GetResourceBitmap("ExportCSV.png"))
            ' Last entry. Any new control Id must get a Case before End Select, or it falls
            ' through and receives Nothing.
            Case "Import"
                objImage = ImageConverter.convert(GetResourceBitmap("import_button.png"))
        End Select

        ' Returns either the converted image from the one matching branch or Nothing when no Case
        ' matched the Id.
        Return objImage

    End Function

#End Region

End Class
End Namespace
