' Imports a zipped question archive and turns its questions into PowerPoint slides. Parse unzips
' the archive into ExtractPath and then takes one of two paths. If the archive has a QIZ_0_M
' folder, it reads QIZ_0_M\data\questionDB.xml. Otherwise it reads the master file that
' GetMasterFile identifies. Both paths fill oSlides with TPSlide entries, pick or create the
' target presentation, and build one slide per entry through the shared CurSlideInfo field. They
' then record the new slide range and start m_tmrFormat. The Finally block keeps pumping messages
' until m_bDone is True again, so the import does not return while the timer-driven formatting is
' still pending.
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports Microsoft.Win32
Imports System.IO
Imports TurningPoint.TPExam
Imports TurningPoint.PresentationConstants
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Core
Imports System.Math
Imports System.Security.Permissions
Imports System.ComponentModel.Design
Imports System.Resources
Imports System.Threading

Namespace TurningPoint
Partial Public Class ZipParser


    Private inXML As System.Xml.XmlDocument
    Private ExVParser As ExParse
    Private SessionID As String
    ''' <summary>
    ''' Running total reset to 0 at the start of every Parse.
    ''' </summary>
    Private iTot As Integer
    ''' <summary>
    ''' First and last index of the slides added by the last successful Parse, taken before and
    ''' after the build loop.
    ''' </summary>
    Private m_iStart, m_iStop As Integer

    Public Event ParserStatus As ParserStatusEventHandler

    ''' <summary>
    ''' Presentation that receives the imported slides. It is either the active presentation, when
    ''' the user chooses to append, or a newly added one.
    ''' </summary>
    Private oPres As Presentation


    Public UBackColor As System.Drawing.Color
    Public UQuesColor As System.Drawing.Color
    Public UAnsColor As System.Drawing.Color

    Private fonts As ArrayList


    Private m_sDoc As String

    ''' <summary>
    ''' File name inside the extracted folder; the non-QIZ path joins it to ExtractPath to check for
    ''' and load the master XML.
    ''' </summary>
    Private m_sFilename As String

    Private m_oCurrentTable As Table




    ''' <summary>
    ''' The seven strings below collect the original numbers of skipped questions per type. Parse
    ''' empties them before each master-file parse and passes each one, minus its last two
    ''' characters, to the skipped-questions dialog.
    ''' </summary>
    Private sMatching As String
    Private sAlgorithmic As String
    Private sMultipleChoice As String
    Private sMultipleResponse As String
    Private sTrueFalse As String
    Private sFillInBlank As String
    Private sEssay As String
    '7.9.08 TK733
    Private m_oCurrentEVTable As TPExamViewTable


    ''' <summary>
    ''' Missing.Value, the placeholder for optional COM parameters that are left out.
    ''' </summary>
    Private Shared missing As Object = System.Reflection.Missing.Value

    ''' <summary>
    ''' Every exit path, including early returns and exceptions, goes through the Finally block,
    ''' which closes the progress form.
    ''' </summary>
    Public Sub Parse(ByVal ZipFilePath As String)
        Dim oZip As New Chilkat.Zip
        Dim frmProg As New frmProgress

        Try
            ' Set True first so that any return before the build finishes does not leave the
            ' Finally loop waiting.
            m_bDone = True
            oZip.UnlockComponent("CHILKAT-UNLOCK-CODE")
            oZip.OpenZip(ZipFilePath)
            ' Deletes any earlier extraction recursively so files from a previous archive cannot
            ' mix with this one.
            If System.IO.Directory.Exists(ExtractPath) Then
                System.IO.Directory.Delete(ExtractPath, True)
            End If
            oZip.Unzip(ExtractPath)

            oZip.CloseZip()

            Dim i As Integer
            Dim iCount As Integer = 0
            Dim iSlideStart As Integer = 0
            Dim iStartCount As Integer = 0
            iTot = 0
            Dim inodes As System.Xml.XmlNode = Nothing
            Dim oView As PpViewType = PpViewType.ppViewNormal
            Dim ExVidx As Integer = 0

            ' A QIZ_0_M folder selects the questionDB.xml path; any other archive falls to the
            ' master-file path in the Else branch.
            If System.IO.Directory.Exists(ExtractPath & "\QIZ_0_M") Then

                If System.IO.Directory.Exists(ExtractPath & "\QIZ_0_M\data") Then
                    'now check for questionDB.xml
                    If System.IO.File.Exists(ExtractPath & "\QIZ_0_M\data\questionDB.xml") Then

                        'need to move images to data folder
                        If System.IO.Directory.Exists(ExtractPath & "\QIZ_0_M\my_files\org0") AndAlso System.IO.Directory.Exists(ExtractPath & "\QIZ_0_M\my_files\org0\images") Then
                            ' Moves the images folder next to questionDB.xml under data.
                            ' Directory.Move throws if data\images already exists, and the Catch
                            ' block below then reports the exception.
                            System.IO.Directory.Move(ExtractPath & "\QIZ_0_M\my_files\org0\images", ExtractPath & "\QIZ_0_M\data\images")
                        End If

                        'we have exam view
                        Dim ZipDoc As New System.Xml.XmlDocument
                        ZipDoc.Load(ExtractPath & "\QIZ_0_M\data\questionDB.xml")
                        ' Resets the slide list and count so entries from an earlier import are
                        ' not rebuilt.
                        Me.iSlideCnt = 0
                        Me.oSlides = New ArrayList

                        'now go thru the tags 
                        inRespCond = False
                        ' After this call the loop below reads oSlides, expecting it to hold the
                        ' TPSlide entries parsed from the document.
                        ParseEVQTI(ZipDoc.DocumentElement, False)

                        Dim CurSlide As TPSlide
                        ' For each answer ID, derives its points from the slide's
                        ' AnswerConditions. A condition listing the ID gives its points; a
                        ' condition listing "other" gives the fallback. Example: IDs A, B, C with
                        ' conditions {A: 1} and {other: 0.5} give AnsValue 1, 0.5, 0.5. With no
                        ' conditions, every answer gets 0. When several conditions match, the last
                        ' one wins.
                        For ExVidx = 0 To Me.oSlides.Count - 1
                            CurSlide = DirectCast(Me.oSlides.Item(ExVidx), TPSlide)
                            CurSlide.AnsValue = New ArrayList
                            Dim tidx As Integer
                            Dim AnswerIDX As Integer
                            Dim dblCorrect As Double
                            Dim dblOther As Double
                            For AnswerIDX = 0 To CurSlide.AnsIDs.Count - 1
                                ' NegativeInfinity marks "no condition names this answer", so a
                                ' real score of 0 can still override the "other" value.
                                dblCorrect = Double.NegativeInfinity
                                dblOther = 0
                                If Not CurSlide.AnswerConditions Is Nothing Then
                                    For tidx = 0 To CurSlide.AnswerConditions.Length - 1
                                        For ans As Integer = 0 To CurSlide.AnswerConditions(tidx).TPAnswers.Length - 1
                                            If CurSlide.AnswerConditions(tidx).TPAnswers(ans) = "other" Then
                                                dblOther = CurSlide.AnswerConditions(tidx).TPPoints
                                            Else
                                                If CurSlide.AnswerConditions(tidx).TPAnswers(ans) = CurSlide.AnsIDs(AnswerIDX) Then
                                                    dblCorrect = CurSlide.AnswerConditions(tidx).TPPoints
                                                End If
                                            End If
                                        Next
                                    Next
                                End If

                                If dblCorrect = Double.NegativeInfinity Then
                                    CurSlide.AnsValue.Add(dblOther)
                                Else
                                    CurSlide.AnsValue.Add(dblCorrect)
                                End If
                            Next
                            ' Writing the item back keeps the new AnsValue even if TPSlide is a
                            ' value type, since DirectCast would then return a copy.
                            oSlides.Item(ExVidx) = CurSlide
                        Next

                        'v5.0.1.5 display a message giving user the option to add questions to end of current deck of slides
                        If PPApp.Presentations.Count > 0 Then
                            Button = TPMessageBox(DISPLAYTEXT("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            If Button = Windows.Forms.DialogResult.Yes Then
                                oPres = PPApp.ActivePresentation
                            Else
                                oPres = PPApp.Presentations.Add()
                            End If
                        Else
                            oPres = PPApp.Presentations.Add()
                        End If
                        CreateTemplates(True)
                        'need to check on current view

                        If PPApp.ActiveWindow.ViewType <> PpViewType.ppViewNormal Then
                            PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal
                        End If

                        ' Tags the target presentation with this parser's SessionID.
                        oPres.Tags.Add("SessionID", SessionID)
                        ' Takes the default text style's first-level font from the slide master as
                        ' the current font for the slides about to be built.
                        CurFontName = oPres.SlideMaster.TextStyles(PpTextStyleType.ppDefaultStyle).Levels(1).Font.Name

                        ' Read after the switch above, so the view restored at the end of the
                        ' build is the normal view.
                        oView = PPApp.ActiveWindow.ViewType

                        ' The progress bar starts at a maximum of 10 and grows by 25 each time the
                        ' count reaches it (10, 35, 60, ...). Because the check runs before Value
                        ' is set, Value never exceeds Maximum for any number of slides.
                        frmProg.lblCaption.Text = DISPLAYTEXT("Parser-ProgressBuild")
                        frmProg.PBar.Value = 0
                        frmProg.PBar.Maximum = 10
                        frmProg.Show()
                        System.Windows.Forms.Application.DoEvents()
                        'end progress bar
                        iStartCount = PPApp.ActivePresentation.Slides.Count + 1
                        'v5.0.0.4 non-skipped question slides start at 1 and
                        'we are displaying X out of X based on the skipped questions
                        iSkipped = 0

                        For ExVidx = 0 To Me.oSlides.Count - 1

                            iCount += 1
                            ' buildSlide works from CurSlideInfo, so this must be set before each
                            ' call, and ClearCurInfo must run after it so nothing carries over to
                            ' the next slide.
                            Me.CurSlideInfo = oSlides.Item(ExVidx)

                            buildSlide()

                            ClearCurInfo()

                            If iCount = frmProg.PBar.Maximum Then
                                frmProg.PBar.Maximum = frmProg.PBar.Maximum + 25
                            End If
                            frmProg.PBar.Value = iCount
                            System.Windows.Forms.Application.DoEvents()
                        Next

                        ' Replaces {1} in the localized text with the number of questions not
                        ' built.
                        If iSkipped > 0 Then
                            TPMessageBox(DISPLAYTEXT("Parser-MsgSkipped").ToString.Replace("{1}", iSkipped.ToString), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        ' The new slides run from iStartCount to the current last slide.
                        Me.m_iStart = iStartCount
                        Me.m_iStop = PPApp.ActivePresentation.Slides.Count

                        ' Cleared only here, just before the format timer starts. This method
                        ' never sets it back, so the Finally loop waits until that is done
                        ' elsewhere.
                        m_bDone = False

                        m_tmrFormat.Start()

                        PPApp.ActiveWindow.ViewType = oView

                        Exit Sub

                    End If
                    ' The data folder exists but has no questionDB.xml.
                    TPMessageBox(DISPLAYTEXT("Parser-strPromptInvalid"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' QIZ_0_M exists without a data folder.
                TPMessageBox(DISPLAYTEXT("Parser-strPromptInvalid"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' The master file counts as present only if the name in m_sFilename exists
                ' directly under ExtractPath.
                Dim bMaster As Boolean = False
                Dim eFileType As ParserFileType = GetMasterFile()
                If System.IO.File.Exists(ExtractPath & "\" & m_sFilename) Then
                    bMaster = True
                End If
                If bMaster Then
                    ' At most one of bRespondus and bD2L is True; any other file type clears both.
                    If eFileType = ParserFileType.RespondusFile Then
                        bRespondus = True
                        bD2L = False
                    ElseIf eFileType = ParserFileType.D2LFile Then
                        bD2L = True
                        bRespondus = False
                    Else
                        bD2L = False
                        bRespondus = False
                    End If

                    Dim ZipDoc As New System.Xml.XmlDocument
                    ZipDoc.Load(ExtractPath & "\" & m_sFilename)
                    Me.iSlideCnt = 0
                    Me.oSlides = New ArrayList

                    'now go thru the tags 
                    inRespCond = False
                    ' Zeroes the per-type skip counters, their number lists, and the question
                    ' totals so the dialog below reports only this archive.
                    iMatching = 0
                    iAlgorithmic = 0
                    iMultipleChoice = 0
                    iMultipleResponse = 0
                    iTrueFalse = 0
                    iFillInBlank = 0
                    iEssay = 0
                    iQuestionCount = 0
                    iSkipped = 0
                    sMatching = ""
                    sAlgorithmic = ""
                    sMultipleChoice = ""
                    sMultipleResponse = ""
                    sTrueFalse = ""
                    sFillInBlank = ""
                    sEssay = ""
                    ParseRecursiveQTI(ZipDoc.DocumentElement)
                    ' Also true when the archive held no questions at all (0 skipped of 0), so
                    ' nothing is built in that case.
                    If iSkipped = iQuestionCount Then
                        'no questions added
                        TPMessageBox(DISPLAYTEXT("Parser-NoQuestions"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    ElseIf iSkipped > 0 Then
                        Dim sType As String = ""
                        Dim sMessage As String = ""
                        Dim mesdlg As New frmParserMsg
                        mesdlg.lblQuestCount.Text = DISPLAYTEXT("Parser-TotalQuestions").ToString.Replace("{1}", iQuestionCount.ToString)
                        mesdlg.lblSkipped.Text = DISPLAYTEXT("Parser-MsgSkipped-2").ToString.Replace("{1}", iSkipped.ToString)
                        mesdlg.lblContinue.Text = DISPLAYTEXT("Parser-Continue").ToString.Replace("{1}", (iQuestionCount - iSkipped).ToString)
                        sMessage = ""
                        sMessage &= DISPLAYTEXT("Parser-NumSkipped").ToString
                        ' PadRight puts the column headers at fixed positions 20 and 40; it does
                        ' not cut text that is already longer.
                        sMessage = sMessage.PadRight(20)
                        sMessage &= DISPLAYTEXT("Parser-QuestionType").ToString
                        sMessage = sMessage.PadRight(40)

                        sMessage &= DISPLAYTEXT("Parser-OrigNum").ToString
                        mesdlg.lblHeaders.Text = sMessage

                        If iMatching > 0 Then
                            ' Drops the final two characters of the accumulated list, so the list
                            ' must be at least two characters long whenever its counter is
                            ' positive. The same holds for each type below.
                            mesdlg.SetType(frmParserMsg.RespondusQType.Matching, iMatching, sMatching.Substring(0, sMatching.Length - 2))
                        End If
                        If iAlgorithmic > 0 Then
                            mesdlg.SetType(frmParserMsg.RespondusQType.Algorithmic, iAlgorithmic, sAlgorithmic.Substring(0, sAlgorithmic.Length - 2))
                        End If
                        If iMultipleChoice > 0 Then
                            mesdlg.SetType(frmParserMsg.RespondusQType.MultipleChoice, iMultipleChoice, sMultipleChoice.Substring(0, sMultipleChoice.Length - 2))
                        End If
                        If iMultipleResponse > 0 Then
                            mesdlg.SetType(frmParserMsg.RespondusQType.MultipleResponse, iMultipleResponse, sMultipleResponse.Substring(0, sMultipleResponse.Length - 2))
                        End If
                        If iTrueFalse > 0 Then
                            mesdlg.SetType(frmParserMsg.RespondusQType.TrueFalse, iTrueFalse, sTrueFalse.Substring(0, sTrueFalse.Length - 2))
                        End If
                        If iFillInBlank > 0 Then
                            mesdlg.SetType(frmParserMsg.RespondusQType.FillInBlank, iFillInBlank, sFillInBlank.Substring(0, sFillInBlank.Length - 2))
                        End If
                        If iEssay > 0 Then
                            mesdlg.SetType(frmParserMsg.RespondusQType.Essay, iEssay, sEssay.Substring(0, sEssay.Length - 2))
                        End If

                        sType = sType & vbCrLf & DISPLAYTEXT("Parser-Continue")
                        ' Cancel returns before any presentation is chosen or changed.
                        If mesdlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If

                    End If

                    ' m_bDone is still True here, so the Finally loop does not wait.
                    If oSlides.Count = 0 Then Exit Sub
                    Dim tslide As TPSlide
                    For ExVidx = 0 To Me.oSlides.Count - 1
                        tslide = DirectCast(Me.oSlides.Item(ExVidx), TPSlide)
                        'v4.4.0.8 TK729 remove question text number (ID.QuestionNumber)
                        If Not tslide.SType Is Nothing Then
                            'remove the span tags from the text but leave the text between the tags
                            If tslide.QuesText.Contains("<span") Then
                                Dim istart As Integer = tslide.QuesText.IndexOf("<span")
                                Dim iend As Integer = tslide.QuesText.IndexOf(">", istart)
                                Dim iTagLength As Integer = iend - istart + 1
                                tslide.QuesText = tslide.QuesText.Remove(istart, iTagLength)
                                istart = tslide.QuesText.IndexOf("</span>")
                                If istart >= 0 Then tslide.QuesText = tslide.QuesText.Remove(istart, 7)
                            End If
                            If Not tslide.AnsText Is Nothing Then
                                For i = 0 To tslide.AnsText.Count - 1
                                    If tslide.AnsText.Item(i).Contains("<span") Then
                                        Dim istart As Integer = tslide.AnsText.Item(i).IndexOf("<span")
                                        Dim iend As Integer = tslide.AnsText.Item(i).IndexOf(">", istart)
                                        Dim iTagLength As Integer = iend - istart + 1
                                        tslide.AnsText.Item(i) = tslide.AnsText.Item(i).Remove(istart, iTagLength)
                                        istart = tslide.AnsText.Item(i).IndexOf("</span>")
                                        If istart >= 0 Then tslide.AnsText.Item(i) = tslide.AnsText.Item(i).Remove(istart, 7)
                                    ElseIf tslide.AnsText.Item(i).contains("</span>") Then
                                        Dim istart As Integer = tslide.AnsText.Item(i).IndexOf("</span>")
                                        tslide.AnsText.Item(i) = tslide.AnsText.Item(i).Remove(istart, 7)
                                    End If
                                Next
                            End If
                        End If

                        ' Written back for the same value-type reason as in the QIZ path.
                        oSlides.Item(ExVidx) = tslide
                    Next
                    ' From here the build follows the same steps as the QIZ path, without the
                    ' skipped-count message after the loop.
                    If PPApp.Presentations.Count > 0 Then
                        Button = TPMessageBox(DISPLAYTEXT("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        If Button = Windows.Forms.DialogResult.Yes Then
                            oPres = PPApp.ActivePresentation
                        Else
                            oPres = PPApp.Presentations.Add()
                        End If
                    Else
                        oPres = PPApp.Presentations.Add()
                    End If
                    CreateTemplates(True)



                    'need to check on current view
                    If PPApp.ActiveWindow.ViewType <> PpViewType.ppViewNormal Then
                        PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal
                    End If
                    oPres.Tags.Add("SessionID", SessionID)
                    CurFontName = oPres.SlideMaster.TextStyles(PpTextStyleType.ppDefaultStyle).Levels(1).Font.Name

                    oView = PPApp.ActiveWindow.ViewType

                    frmProg.lblCaption.Text = DISPLAYTEXT("Parser-ProgressBuild")
                    frmProg.PBar.Value = 0
                    frmProg.PBar.Maximum = 10
                    frmProg.Show()
                    System.Windows.Forms.Application.DoEvents()
                    'end progress bar
                    iStartCount = PPApp.ActivePresentation.Slides.Count + 1

                    For ExVidx = 0 To Me.oSlides.Count - 1

                        iCount += 1
                        Me.CurSlideInfo = oSlides.Item(ExVidx)

                        buildSlide()

                        ClearCurInfo()

                        If iCount = frmProg.PBar.Maximum Then
                            frmProg.PBar.Maximum = frmProg.PBar.Maximum + 25
                        End If
                        frmProg.PBar.Value = iCount
                        System.Windows.Forms.Application.DoEvents()
                    Next

                    ' Records the range of the added slides before the formatting timer starts.
                    Me.m_iStart = iStartCount
                    Me.m_iStop = PPApp.ActivePresentation.Slides.Count

                    m_bDone = False

                    ' Starts the timer-driven formatting pass; m_bDone was cleared just above, so
                    ' the Finally loop now waits for it.
                    m_tmrFormat.Start()

                    PPApp.ActiveWindow.ViewType = oView

                    Exit Sub
                Else
                    TPMessageBox(DISPLAYTEXT("Parser-strPromptInvalid"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If


            End If

        Catch ex As Exception
            ' Shows the full exception text, including the stack trace, in the message box.
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs on every path. Fills the bar and changes the caption while the loop below waits
            ' for the formatting pass.
            frmProg.PBar.Value = frmProg.PBar.Maximum
            frmProg.lblCaption.Text = DISPLAYTEXT("Parser-ProgessDblChk")
            ' Pump messages until m_bDone is True again. It is set True at the start of the Try and
            ' cleared only just before the format timer starts, so a path that returns earlier
            ' falls straight through this loop.
            While m_bDone = False
                System.Windows.Forms.Application.DoEvents()
            End While

            ' Closes the progress form only after the wait, so it stays visible while formatting
            ' runs.
            frmProg.Close()
            frmProg = Nothing
            m_bWSCExit = False
        End Try
    End Sub

End Class

End Namespace
