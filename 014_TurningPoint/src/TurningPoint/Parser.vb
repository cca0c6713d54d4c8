' Builds PowerPoint question slides from three sources: an XML question file or XmlDocument
' (parseXML), a Word document (parseDoc) and an Excel sheet (parseSheet). Each reader fills the
' shared CurSlideInfo record for one question, calls buildSlide to add the slide, and then clears
' the record with ClearCurInfo, so that record is the only hand-off between the readers and the
' builder. For most slide types buildSlide copies a slide from a hidden template file written by
' CreateTemplates, so each import rebuilds that file before its first buildSlide call. Question
' and answer text is written as markup into shapes and then cleaned in place by ReplaceHTMLTags
' and ReplaceSpecialCharacters. After building, a reader stores the slide range in m_iStart and
' m_iStop and starts m_tmrFormat; its Tick handler shrinks the text boxes and sets m_bDone, which
' the reader waits for in a DoEvents loop before closing its progress form.
Imports System.Xml
Imports Microsoft.Office.Interop.PowerPoint
Imports MsoTriState = Microsoft.Office.Core.MsoTriState
Imports MsoAutoShapeType = Microsoft.Office.Core.MsoAutoShapeType
Imports MsoTextOrientation = Microsoft.Office.Core.MsoTextOrientation
Imports MsoZOrderCmd = Microsoft.Office.Core.MsoZOrderCmd

Namespace TurningPoint
''' <summary>
''' Everything here runs on the thread that pumps form messages: the import methods wait in DoEvents
''' loops for the Tick of m_tmrFormat, a Windows Forms timer, which only fires while messages are
''' being pumped.
''' </summary>
Public Class Parser
    ''' <summary>
    ''' Only ever assigned False within this class; buildSlide reads it, so a question with an empty
    ''' slide type still gets a template slide instead of being counted in iSkipped.
    ''' </summary>
    Private exVOn As Boolean = False
    ''' <summary>
    ''' The one question record shared by every reader and by buildSlide. GetNodeInfo, parseDoc and
    ''' parseSheet fill it, buildSlide turns it into a slide, and ClearCurInfo resets it with fresh
    ''' lists; the answer lists inside it are parallel and indexed by answer position.
    ''' </summary>
    Private CurSlideInfo As New TPSlide
    ''' <summary>
    ''' Holds the document parseXML works on, either loaded from the file or the one passed in by
    ''' the caller.
    ''' </summary>
    Dim inXML As XmlDocument
    ''' <summary>
    ''' Created only in parseXML when it reads from a file; it receives the progress form and
    ''' converts files whose root element is named examview.
    ''' </summary>
    Private ExVParser As ExParse
    ''' <summary>
    ''' Read from the root element's id attribute and written to the target presentation as the
    ''' SessionID tag.
    ''' </summary>
    Private SessionID As String
    ''' <summary>
    ''' Set from the root count attribute in parseXML; buildSlide resets it to 0 before composing
    ''' Prompt, so the prompt uses the Parser-strPromptBuildQues3 text in place of a total.
    ''' </summary>
    Private iTot As Integer
    ''' <summary>
    ''' First and last 1-based slide numbers that m_tmrFormat_Tick formats; the readers set them
    ''' after building slides, with the last one taken from the presentation's slide count at that
    ''' moment.
    ''' </summary>
    Private m_iStart As Integer
    Private m_iStop As Integer
    Public Event ParserStatus()
    ''' <summary>
    ''' Status text; parseXML replaces it when the root element has no children, and buildSlide
    ''' rewrites it for each slide.
    ''' </summary>
    Public Prompt As String = DISPLAYTEXT("Parser-strPromptImport")
    Private oPres As Presentation
    Private CurPath As String = ""

    ''' <summary>
    ''' Holds the user's answer to the add-to-end question in parseXML; Yes appends to the active
    ''' presentation and any other answer creates a new one.
    ''' </summary>
    Public Button As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.No

    Public UBackColor As Color
    Public UQuesColor As Color
    Public UAnsColor As Color

    ''' <summary>
    ''' Replaced in parseXML by the font of the first level of the slide master's default text style
    ''' in the target presentation.
    ''' </summary>
    Private CurFontName As String = "Times New Roman"
    ''' <summary>
    ''' List of fontDscp entries that ReplaceHTMLTags searches by number to resolve font elements;
    ''' it is not filled in this class, so while it is Nothing every font element just has its tags
    ''' stripped.
    ''' </summary>
    Private fonts As ArrayList

    ''' <summary>
    ''' Pairs a font number, as written in the number attribute of a font element, with the font
    ''' name to apply to that text.
    ''' </summary>
    Public Structure fontDscp
        Dim name As String
        Dim number As Integer
    End Structure

    ''' <summary>
    ''' Completion flag shared by the readers and the timer handler. Readers set it True on their
    ''' early-exit and error paths, parseXML sets it False after starting the timer, and each reader
    ''' then pumps messages until it is True; m_tmrFormat_Tick sets it True once formatting is done.
    ''' </summary>
    Private m_bDone As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so m_tmrFormat_Tick handles its Tick; the constructor gives it a 3000 ms
    ''' interval, so formatting runs about three seconds after a reader starts it.
    ''' </summary>
    Private WithEvents m_tmrFormat As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Text of the file's lines with any DOCTYPE line left out; ReadLine drops line breaks, so the
    ''' lines are joined with no separator between them.
    ''' </summary>
    Private m_sDoc As String
    ''' <summary>
    ''' True once a DOCTYPE line was seen; the document is then loaded from m_sDoc with LoadXml
    ''' instead of directly from the file.
    ''' </summary>
    Private m_bLoadString As Boolean = False
    ''' <summary>
    ''' Number of questions buildSlide declined to build; reset at the start of the build loop in
    ''' parseXML and reported through the Parser-MsgSkipped text, where {1} is replaced by the
    ''' count.
    ''' </summary>
    Private iSkipped As Integer = 0
    ''' <summary>
    ''' Passed for every optional argument of Workbook.Open so Excel applies its own defaults.
    ''' </summary>
    Private Shared missing As Object = System.Reflection.Missing.Value

    ''' <summary>
    ''' Create an instance of the parser class
    ''' </summary>
    ''' <param name="SkipTemplateCheck">Whether to check if the parser files exist</param>
    Public Sub New(ByVal SkipTemplateCheck As Boolean)
        ' The formatting pass in m_tmrFormat_Tick runs 3000 ms after an import starts the timer.
        m_tmrFormat.Interval = 3000

        ' The answer lists of the record start as Nothing, so they must be created before any
        ' reader calls Add on them.
        ClearCurInfo()
        ' Passing True skips writing the template here; the CreateTemplates(True) call inside each
        ' import writes it anyway before slides are copied.
        If SkipTemplateCheck = False Then
            CreateTemplates()
        End If

    End Sub

    ''' <summary>
    ''' Writes the hidden template presentation, parser.pptx on PowerPoint versions above 11 and
    ''' parser.ppt on older ones, in the user application-data folder; buildSlide copies slides from
    ''' it. With Update True the existing file is deleted first, so the file is rebuilt; otherwise
    ''' it is only created when missing. The file is filled by nine InsertNewSlide calls whose
    ''' second argument runs from 2 to 10, and buildSlide copies slide AnswerCount - 1, so a
    ''' three-answer question copies slide 2.
    ''' </summary>
    Public Sub CreateTemplates(Optional ByVal Update As Boolean = False)
        m_bCreateTaskPane = False 'disable event firing with multiple presentations
        Dim bViewNormal As Boolean = False

        ' AndAlso keeps ActiveWindow from being read when no presentation is open. Slide sorter
        ' view is switched to normal while the template is built, and bViewNormal records that so
        ' the view can be set again at the end.
        If (PPApp.Presentations.Count <> 0 AndAlso PPApp.ActiveWindow.ViewType = PpViewType.ppViewSlideSorter) Then
            PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal
            bViewNormal = True
        End If

        If Update = True Then
            ' Val reads the leading number of the version string, so "12.0" gives 12 and takes the
            ' .pptx branch.
            If Val(PPApp.Version) > 11 Then
                If IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then
                    IO.File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx")
                End If
            Else
                If IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then
                    IO.File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt")
                End If
            End If
        End If

        If Val(PPApp.Version) > 11 Then
            If Not IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then

                Dim oTempPres As Presentation

                ' A windowed presentation is made first when none is open, since the steps after
                ' the save read PPApp.ActivePresentation and ActiveWindow, which the windowless
                ' template does not provide.
                If PPApp.Presentations.Count = 0 Then
                    PPApp.Presentations.Add(MsoTriState.msoTrue)
                End If

                ' msoFalse opens the template without a window; the ParserTemplate tag marks it as
                ' the template.
                oTempPres = PPApp.Presentations.Add(MsoTriState.msoFalse)
                oTempPres.Tags.Add("ParserTemplate", "True")

                Dim oProgress As New frmProgress

                oProgress.lblCaption.Text = DISPLAYTEXT("Parser-ProgressConfig")
                oProgress.PBar.Maximum = 10
                oProgress.Show()
                System.Windows.Forms.Application.DoEvents()

                ' The progress bar is stepped from 1 to 10 around the nine InsertNewSlide calls,
                ' all of which target oTempPres.
                oProgress.PBar.Value = 1
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 4
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 5
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 6
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 7
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 8
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 9
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 10
                ' m_sCurrentTPKey is pointed at the template's key for the save, and
                ' m_bIgnoreActivate is raised only around the SaveAs call.
                m_sCurrentTPKey = oTempPres.Tags("taskpanekey")

                m_bIgnoreActivate = True 'Temporarily ignore PresentationActivate events
                ' The file name is fixed because buildSlide reads the template back from exactly
                ' this path.
                oTempPres.SaveAs(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", PpSaveAsFileType.ppSaveAsDefault, MsoTriState.msoTriStateMixed)
                m_bIgnoreActivate = False

                m_sCurrentTPKey = PPApp.ActivePresentation.Tags("taskpanekey") 'Make sure that m_currentTPKEy isn't screwed up by the activates.
                oTempPres.Close()

                ' The template is closed and released before the Hidden attribute is set on the
                ' saved file.
                ReleaseCOMObjects(oTempPres)
                IO.File.SetAttributes(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", IO.FileAttributes.Hidden)
                oProgress.Close()

                ' Restores the view: versions above 11 get normal view, older ones go back to
                ' slide sorter.
                If bViewNormal Then
                    If Val(PPApp.Version) > 11 Then
                        PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal
                    Else
                        PPApp.ActiveWindow.ViewType = PpViewType.ppViewSlideSorter
                    End If
                End If
            End If
        Else
            ' Same steps as the branch above, using the .ppt name read by buildSlide on versions
            ' 11 and below.
            If Not IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then
                Dim oTempPres As Presentation

                If PPApp.Presentations.Count = 0 Then
                    PPApp.Presentations.Add(MsoTriState.msoTrue)
                End If

                oTempPres = PPApp.Presentations.Add(MsoTriState.msoFalse)
                oTempPres.Tags.Add("ParserTemplate", "True")

                Dim oProgress As New frmProgress

                oProgress.lblCaption.Text = DISPLAYTEXT("Parser-ProgressConfig")
                oProgress.PBar.Maximum = 10
                oProgress.Show()
                System.Windows.Forms.Application.DoEvents()

                oProgress.PBar.Value = 1
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 4
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 5
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 6
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 7
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 8
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 9
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, oTempPres, True, True)
                oProgress.PBar.Value = 10
                m_sCurrentTPKey = oTempPres.Tags("taskpanekey")
                m_bIgnoreActivate = True 'Temporarily ignore PresentationActivate events
                oTempPres.SaveAs(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", PpSaveAsFileType.ppSaveAsDefault, MsoTriState.msoTriStateMixed)
                m_bIgnoreActivate = False
                m_sCurrentTPKey = PPApp.ActivePresentation.Tags("taskpanekey") 'Make sure that m_currentTPKEy isn't screwed up by the activates.
                oTempPres.Close()

                ReleaseCOMObjects(oTempPres)
                IO.File.SetAttributes(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", IO.FileAttributes.Hidden)
                oProgress.Close()

                If bViewNormal Then
                    If Val(PPApp.Version) > 11 Then
                        PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal
                    Else
                        PPApp.ActiveWindow.ViewType = PpViewType.ppViewSlideSorter
                    End If
                End If
            End If
        End If
        m_bCreateTaskPane = True 'enable again after creating the files
    End Sub
    ''' <summary>
    ''' Copies one XML element and, recursively, all its descendants into CurSlideInfo. The element
    ''' name picks a text field, the attribute loop picks up aliases, values, file names and ids,
    ''' and every child is visited with the same UseAlias, so a slide element with question, answer
    ''' and topic children fills the whole record in one call. Text nodes and unknown elements match
    ''' no case and only pass through to their children. Answers are counted as they are met, so
    ''' AnswerCount equals the number of answer elements under the node.
    ''' </summary>
    Private Sub GetNodeInfo(ByVal NewNode As XmlNode, Optional ByVal UseAlias As Boolean = False)


        Dim strName As String

        strName = NewNode.Name
        Select Case strName
            Case "question"
                If UseAlias Then
                    ' Question text is kept as markup wrapped in a question element so buildSlide
                    ' can parse it again with LoadXml; carriage returns become spaces. With
                    ' UseAlias the alias attribute replaces the body, which requires that
                    ' attribute on every question and answer.
                    CurSlideInfo.QuesText = "<question>" & NewNode.Attributes("alias").Value.Replace(Chr(13), " ") & "</question>"
                Else
                    CurSlideInfo.QuesText = "<question>" & NewNode.InnerXml.Replace(Chr(13), " ") & "</question>"
                End If
            Case "topic"
                ' Topic keeps only the element's text, dropping any markup inside it.
                CurSlideInfo.STopic = NewNode.InnerText
            Case "answer"
                If UseAlias Then
                    If CurSlideInfo.AnswerCount = 0 Then
                        ' Both branches add the same text; answers are appended in document order,
                        ' so the list index matches the order of the answer elements.
                        CurSlideInfo.AnsText.Add(NewNode.Attributes("alias").Value.Replace(Chr(13), " "))
                    Else
                        CurSlideInfo.AnsText.Add(NewNode.Attributes("alias").Value.Replace(Chr(13), " "))
                    End If
                Else
                    If CurSlideInfo.AnswerCount = 0 Then
                        CurSlideInfo.AnsText.Add(NewNode.InnerXml.Replace(Chr(13), " "))
                    Else
                        CurSlideInfo.AnsText.Add(NewNode.InnerXml.Replace(Chr(13), " "))
                    End If
                End If

                ' AnswerCount later picks the template slide, the picture layout and the length of
                ' the answer loops in buildSlide.
                CurSlideInfo.AnswerCount = CurSlideInfo.AnswerCount + 1
            Case "standard"
                Dim strTemp As String
                ' Each standard element adds one entry of the form text, DEL3, id to
                ' StandardsString, with entries separated by DEL1. A leading "STANDARD" in any
                ' letter case is cut off, so id "Standard7.1" gives "7.1", and a missing id gives
                ' "NA". Any exception drops the entry without a message.
                Try
                    If Not NewNode.Attributes("id") Is Nothing Then
                        strTemp = NewNode.Attributes("id").Value
                        If strTemp.ToUpper.StartsWith("STANDARD") Then 'strip off the standard text
                            strTemp = strTemp.Substring(8)
                        End If
                    Else
                        strTemp = "NA"
                    End If

                    If CurSlideInfo.StandardsString <> "" Then
                        CurSlideInfo.StandardsString = CurSlideInfo.StandardsString & m_oSettings.DEL1 & NewNode.InnerText & m_oSettings.DEL3 & strTemp
                    Else
                        CurSlideInfo.StandardsString = NewNode.InnerText & m_oSettings.DEL3 & strTemp
                    End If
                Catch ex As Exception

                End Try

        End Select

        Dim sTempID As String = ""
        Dim sTempStateNum As String = ""

        ' The attribute pass runs for every node, including the question and answer elements
        ' handled above, so one element can set both its text and its alias, value or file name.
        Dim attColl As XmlAttributeCollection = NewNode.Attributes
        If Not attColl Is Nothing Then
            Dim attribute As XmlAttribute

            For Each attribute In attColl

                Select Case attribute.Name
                    ' An alias on the question element goes to QuesAlias; an alias on any other
                    ' element is appended to AnsAlias.
                    Case "alias"
                        If NewNode.Name = "question" Then
                            CurSlideInfo.QuesAlias = attribute.Value
                        Else
                            CurSlideInfo.AnsAlias.Add(attribute.Value)
                        End If
                    Case "value"
                        If NewNode.Name = "answer" Then
                            ' Numbers are kept as given, so "5" stays "5". Other text is put in
                            ' proper case and mapped: "c" or "CORRECT" give "Correct", "i" or
                            ' "incorrect" give "Incorrect", and anything else gives "No Value".
                            ' Only answer elements that carry this attribute add to AnsValue.
                            Dim dTest As Double
                            If Not Double.TryParse(attribute.Value, dTest) Then
                                Select Case StrConv(attribute.Value, vbProperCase)
                                    Case "C", "Correct"
                                        CurSlideInfo.AnsValue.Add("Correct")
                                    Case "I", "Incorrect"
                                        CurSlideInfo.AnsValue.Add("Incorrect")
                                    Case Else
                                        CurSlideInfo.AnsValue.Add("No Value")
                                End Select

                            Else
                                CurSlideInfo.AnsValue.Add(attribute.Value)
                            End If
                        End If
                    ' Question file names are later looked up in the Images folder beside the
                    ' source file by buildSlide; answer file names are used the same way by
                    ' MakePicSlide.
                    Case "filename"
                        If NewNode.Name = "question" Then
                            CurSlideInfo.QuesFileName = attribute.Value
                        Else
                            CurSlideInfo.AnsFileName.Add(attribute.Value)
                        End If
                    Case "imageposition"
                        CurSlideInfo.QuesImagePos = attribute.Value
                    ' Base64 image data that MakePicSlide decodes for an answer position that has
                    ' no file name.
                    Case "bmpdata" 'for now store in array
                        CurSlideInfo.AnsInlineData.Add(attribute.Value)
                    ' A slide element's id becomes QID, which buildSlide stores as the QuestionID
                    ' tag; a topic element's id becomes STopicID.
                    Case "id" 'slide id
                        If NewNode.Name = "slide" Then
                            CurSlideInfo.QID = attribute.Value
                        ElseIf NewNode.Name = "topic" Then
                            CurSlideInfo.STopicID = attribute.Value
                        ElseIf NewNode.Name = "standard" Then
                            sTempID = attribute.Value
                        End If
                    ' One-letter slide type read by buildSlide, for example "E" selects
                    ' TPSlideType.Essay and "P" adds picture choices.
                    Case "type" 'slidetype flag
                        If NewNode.Name = "slide" Then
                            CurSlideInfo.SType = attribute.Value
                        End If
                    ' A non-numeric value throws in Convert.ToInt32 and is ignored, leaving the
                    ' default of 1 set by ClearCurInfo.
                    Case "multiresponse" 'in case we want to treat question as multiresponse
                        Try
                            CurSlideInfo.MultiResponse = Convert.ToInt32(attribute.Value)
                        Catch ex As Exception

                        End Try
                    Case "statenum"
                        sTempStateNum = attribute.Value
                End Select
            Next
        End If

        ' This recursion is how the question, topic and answer elements under a slide element are
        ' reached.
        If NewNode.HasChildNodes Then
            Dim NodeList As XmlNodeList

            NodeList = NewNode.ChildNodes

            Dim TempNode As XmlNode
            For Each TempNode In NodeList
                GetNodeInfo(TempNode, UseAlias)
            Next TempNode
        End If

    End Sub
    ''' <summary>
    ''' Shrinks a text box's font one step at a time until the shape fits a height limit: 132 points
    ''' for the question title, 307 for the answers box. Each step sets shape-to-fit auto size so
    ''' PowerPoint recomputes Height for the new size, and DoEvents lets that layout run before
    ''' Height is read again. Example: a title at 32 points and 180 high goes to 28, then 24 and so
    ''' on until it is no taller than 132. The loop also ends once the font is 8 points or less, the
    ''' floor of GetNextSize.
    ''' </summary>
    Private Sub AdjustTextbox(ByVal CurShape As Shape, ByVal IsTitle As Boolean)
        Dim iNewSize As Integer
        Dim iMaxHeight As Integer

        If IsTitle = True Then
            iMaxHeight = 132
        Else
            iMaxHeight = 307
        End If

        Do While CurShape.Height > iMaxHeight
            If CurShape.TextFrame.TextRange.Font.Size <= 8 Then
                Exit Do
            End If

            iNewSize = GetNextSize(CInt(CurShape.TextFrame.TextRange.Font.Size))
            CurShape.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
            CurShape.TextFrame.TextRange.Font.Size = iNewSize
            If IsTitle = True Then
                ' The title is pinned 5 points from the top of the slide while it shrinks.
                CurShape.Top = 5
            End If

            System.Windows.Forms.Application.DoEvents()
        Loop

    End Sub

    ''' <summary>
    ''' Gives the picture layout for the current AnswerCount. The ByRef arguments receive the
    ''' largest height and width a picture may have, and the returned array has one row per answer,
    ''' with column 0 used by MakePicSlide as Top and column 1 as Left. Counts of 2 to 10 have fixed
    ''' layouts; any other count gets 50 by 50 and Nothing, and MakePicSlide then places pictures
    ''' diagonally at i * 10 points.
    ''' </summary>
    Private Function GetShapeSize(ByRef CurHeight As Single, ByRef CurWidth As Single) As Single(,)

        Select Case CurSlideInfo.AnswerCount
            ' Two answers sit side by side at the same top, each up to 120 high and 324 wide.
            Case 2
                CurHeight = 120
                CurWidth = 324
                Dim fCoord(1, 1) As Single
                fCoord(0, 0) = 168
                fCoord(0, 1) = 36
                fCoord(1, 0) = 322
                fCoord(1, 1) = 36
                Return fCoord
            ' Three answers step down by 96 points, with the middle one moved right to 246 and the
            ' outer two at 42.
            Case 3
                CurHeight = 90
                CurWidth = 150
                Dim fCoord(2, 1) As Single
                fCoord(0, 0) = 162
                fCoord(0, 1) = 42
                fCoord(1, 0) = 258
                fCoord(1, 1) = 246
                fCoord(2, 0) = 354
                fCoord(2, 1) = 42
                Return fCoord
            ' Four answers form a two-by-two grid with tops 162 and 324 and lefts 30 and 234.
            Case 4
                CurHeight = 120
                CurWidth = 155
                Dim fCoord(3, 1) As Single
                fCoord(0, 0) = 162
                fCoord(0, 1) = 30
                fCoord(1, 0) = 162
                fCoord(1, 1) = 234
                fCoord(2, 0) = 324
                fCoord(2, 1) = 30
                fCoord(3, 0) = 324
                fCoord(3, 1) = 234
                Return fCoord
            ' Five answers are laid out two, one, two, on tops 168, 270 and 366, with the middle
            ' picture at left 150.
            Case 5
                CurHeight = 72
                CurWidth = 119
                Dim fCoord(4, 1) As Single
                fCoord(0, 0) = 168
                fCoord(0, 1) = 30
                fCoord(1, 0) = 168
                fCoord(1, 1) = 270
                fCoord(2, 0) = 270
                fCoord(2, 1) = 150
                fCoord(3, 0) = 366
                fCoord(3, 1) = 30
                fCoord(4, 0) = 366
                fCoord(4, 1) = 270
                Return fCoord
            Case 6
                CurHeight = 72
                CurWidth = 119
                Dim fCoord(5, 1) As Single
                fCoord(0, 0) = 168
                fCoord(0, 1) = 54
                fCoord(1, 0) = 168
                fCoord(1, 1) = 258
                fCoord(2, 0) = 270
                fCoord(2, 1) = 54
                fCoord(3, 0) = 270
                fCoord(3, 1) = 258
                fCoord(4, 0) = 372
                fCoord(4, 1) = 54
                fCoord(5, 0) = 372
                fCoord(5, 1) = 258
                Return fCoord
            ' Seven to nine answers fill a three-by-three grid row by row, tops 168, 264 and 360
            ' and lefts 42, 162 and 282, so seven leaves one picture on the last row and eight
            ' leaves two.
            Case 7
                CurHeight = 60
                CurWidth = 84
                Dim fCoord(6, 1) As Single
                fCoord(0, 0) = 168
                fCoord(0, 1) = 42
                fCoord(1, 0) = 168
                fCoord(1, 1) = 162
                fCoord(2, 0) = 168
                fCoord(2, 1) = 282
                fCoord(3, 0) = 264
                fCoord(3, 1) = 42
                fCoord(4, 0) = 264
                fCoord(4, 1) = 162
                fCoord(5, 0) = 264
                fCoord(5, 1) = 282
                fCoord(6, 0) = 360
                fCoord(6, 1) = 42
                Return fCoord
            Case 8
                CurHeight = 60
                CurWidth = 84
                Dim fCoord(7, 1) As Single
                fCoord(0, 0) = 168
                fCoord(0, 1) = 42
                fCoord(1, 0) = 168
                fCoord(1, 1) = 162
                fCoord(2, 0) = 168
                fCoord(2, 1) = 282
                fCoord(3, 0) = 264
                fCoord(3, 1) = 42
                fCoord(4, 0) = 264
                fCoord(4, 1) = 162
                fCoord(5, 0) = 264
                fCoord(5, 1) = 282
                fCoord(6, 0) = 360
                fCoord(6, 1) = 42
                fCoord(7, 0) = 360
                fCoord(7, 1) = 162
                Return fCoord
            Case 9
                CurHeight = 60
                CurWidth = 84
                Dim fCoord(8, 1) As Single
                fCoord(0, 0) = 168
                fCoord(0, 1) = 42
                fCoord(1, 0) = 168
                fCoord(1, 1) = 162
                fCoord(2, 0) = 168
                fCoord(2, 1) = 282
                fCoord(3, 0) = 264
                fCoord(3, 1) = 42
                fCoord(4, 0) = 264
                fCoord(4, 1) = 162
                fCoord(5, 0) = 264
                fCoord(5, 1) = 282
                fCoord(6, 0) = 360
                fCoord(6, 1) = 42
                fCoord(7, 0) = 360
                fCoord(7, 1) = 162
                fCoord(8, 0) = 360
                fCoord(8, 1) = 282
                Return fCoord
            ' Ten answers start higher at top 150 and use four rows 84 points apart, the last row
            ' holding one picture.
            Case 10
                CurHeight = 60
                CurWidth = 84
                Dim fCoord(9, 1) As Single
                fCoord(0, 0) = 150
                fCoord(0, 1) = 42
                fCoord(1, 0) = 150
                fCoord(1, 1) = 162
                fCoord(2, 0) = 150
                fCoord(2, 1) = 282
                fCoord(3, 0) = 234
                fCoord(3, 1) = 42
                fCoord(4, 0) = 234
                fCoord(4, 1) = 162
                fCoord(5, 0) = 234
                fCoord(5, 1) = 282
                fCoord(6, 0) = 318
                fCoord(6, 1) = 42
                fCoord(7, 0) = 318
                fCoord(7, 1) = 162
                fCoord(8, 0) = 318
                fCoord(8, 1) = 282
                fCoord(9, 0) = 402
                fCoord(9, 1) = 42
                Return fCoord
            Case Else
                CurHeight = 50
                CurWidth = 50
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Adds one grouped picture choice per answer to a picture slide. For each answer it makes a
    ''' picture shape, a label and a curved arrow, groups them, tags the group with a 1-based
    ''' PCIndex and names it with the Parser-PicChoice text and the choice number. Shapes are
    ''' created at a Left of -1000, off the slide, and then moved to the place given by
    ''' GetShapeSize. The labels come from BulletList, which needs at least AnswerCount entries.
    ''' </summary>
    Private Sub MakePicSlide(ByRef CurSlide As Slide, ByRef BulletList() As String)
        Dim fCoord As Single(,)
        Dim sImageName As String
        ' Temporary folder for images decoded from inline data, under the user's roaming
        ' application-data folder.
        Dim sDirectory As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Sample Vendor\TurningPoint Parser\Temp\"
        Dim oPicArray As Object()
        Dim bDelete As Boolean = False

        Dim fHeight, fWidth As Single

        ' Zero-based slides replace the caller's labels, since BulletList is ByRef, with the
        ' digits 0 to 9, and the group names below are numbered from 0 as well, so the first
        ' choice is labelled "0".
        If CurSlide.Tags("ZeroBased") = "True" Then
            BulletList = New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        End If

        sImageName = ""
        Dim shapTxt As Shape = Nothing
        Dim shapPic As Shape = Nothing
        Dim shapGroup As Shape
        Dim shp As Shape
        oPicArray = Nothing
        fCoord = Nothing

        fHeight = 0
        fWidth = 0

        For i As Integer = 1 To CurSlideInfo.AnswerCount
            ' GetShapeSize depends only on AnswerCount, so the same size limits and coordinates
            ' come back on every pass.
            fCoord = GetShapeSize(fHeight, fWidth)

            ' The source of each picture is chosen by position: an AnsFileName entry wins, then
            ' inline data, then a no-symbol placeholder with both sides equal to fWidth. parseDoc
            ' and parseSheet add an empty file name for every answer, so for them the existence
            ' check names the Images folder itself, File.Exists reports a folder as absent, and a
            ' placeholder is used.
            If CurSlideInfo.AnsFileName.Count >= i Then
                sImageName = CurSlideInfo.AnsFileName.Item(i - 1).ToString
                If IO.File.Exists(CurPath & "\Images\" & sImageName) Then
                    shapPic = CurSlide.Shapes.AddPicture(CurPath & "Images\" & sImageName, MsoTriState.msoFalse, MsoTriState.msoTrue, -1000, 100, -1, -1)
                Else
                    shapPic = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, fWidth, fWidth)
                End If
            ElseIf CurSlideInfo.AnsInlineData.Count >= i Then
                Dim sBmpData As String = CurSlideInfo.AnsInlineData.Item(i - 1).ToString
                ' The base64 data is decoded into a Bitmap and saved as picN.jpg, N being the
                ' 1-based answer number, because AddPicture takes a file path.
                Dim memstm As New System.IO.MemoryStream(Convert.FromBase64String(sBmpData))

                ' bDelete records that this pass created the folder, and only then is the folder
                ' removed after the picture has been added.
                If Not IO.Directory.Exists(sDirectory) Then
                    IO.Directory.CreateDirectory(sDirectory)
                    bDelete = True
                End If

                Dim newImage As System.Drawing.Bitmap = New System.Drawing.Bitmap(memstm)
                newImage.Save(sDirectory & "pic" & i & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                newImage.Dispose()
                memstm.Dispose()
                shapPic = CurSlide.Shapes.AddPicture(sDirectory & "pic" & i & ".jpg", MsoTriState.msoFalse, MsoTriState.msoTrue, -1000, 100, -1, -1)
            Else
                shapPic = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, fWidth, fWidth)
            End If

            If bDelete = True Then
                IO.Directory.Delete(sDirectory, True)
                bDelete = False
            End If

            ' Aspect ratio is locked before the size checks, so capping the height also scales the
            ' width. Example: a picture 400 wide and 300 high in the two-answer layout is cut to
            ' 120 high and 160 wide, which already fits the 324 width.
            shapPic.LockAspectRatio = MsoTriState.msoTrue

            If shapPic.Height > fHeight Then
                shapPic.Height = fHeight
            End If
            If shapPic.Width > fWidth Then
                shapPic.Width = fWidth
            End If

            ' Coordinates come from this answer's row; without a layout the pictures step down and
            ' right by 10 points each.
            If Not fCoord Is Nothing Then
                shapPic.Top = fCoord(i - 1, 0)
                shapPic.Left = fCoord(i - 1, 1)
            Else
                shapPic.Top = i * 10
                shapPic.Left = i * 10
            End If

            shapPic.Name = "PSPic" & i.ToString

            shapTxt = CurSlide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, -1000, 100, 50, 30)
            shapTxt.Name = "PSText" & i.ToString
            shapTxt.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
            shapTxt.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
            shapTxt.TextFrame.TextRange.Text = BulletList(i - 1)
            shapTxt.TextFrame.TextRange.Font.Size = 24
            shapTxt.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignLeft
            ' The label sits directly above its picture with the left edges aligned; the arrow
            ' starts 20 points below the label top and 15 points to the left of it.
            shapTxt.Top = shapPic.Top - shapTxt.Height
            shapTxt.Left = shapPic.Left

            shapGroup = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeCurvedRightArrow, -1000, 100, 15, 40)
            shapGroup.Name = "PSArrow" & i.ToString
            shapGroup.Top = shapTxt.Top + 20
            shapGroup.Left = shapTxt.Left - 15

            ' Range takes the names of the three shapes just created; the names carry the answer
            ' number so they are distinct for each answer on the slide.
            oPicArray = New String() {"PSPic" & i.ToString, "PSText" & i.ToString, "PSArrow" & i.ToString}

            shp = CurSlide.Shapes.Range(oPicArray).Group
            shp.Tags.Add("PCIndex", i.ToString)
            If CurSlide.Tags("ZeroBased") = "True" Then
                shp.Name = DISPLAYTEXT("Parser-PicChoice") & " " & (i - 1).ToString
            Else
                shp.Name = DISPLAYTEXT("Parser-PicChoice") & " " & i.ToString
            End If

        Next i

        shapTxt = Nothing
        shapPic = Nothing
        shapGroup = Nothing
        shp = Nothing

    End Sub
    ''' <summary>
    ''' Returns the next smaller size on the fixed ladder 8, 9, 10, 12, 14, 16, 18, 20, 24, 28, 32,
    ''' 36, 40, 44. A size on the ladder steps down one rung, so 24 gives 20 and 12 gives 10; a size
    ''' between rungs drops to the rung below it, so 26 gives 24; 45 or more gives 44; anything
    ''' under 10 gives 8.
    ''' </summary>
    Private Function GetNextSize(ByVal CurSize As Integer) As Integer
        If CurSize < 10 Then
            Return 8
        ElseIf CurSize < 11 Then
            Return 9
        ElseIf CurSize < 13 Then
            Return 10
        ElseIf CurSize < 15 Then
            Return 12
        ElseIf CurSize < 17 Then
            Return 14
        ElseIf CurSize < 19 Then
            Return 16
        ElseIf CurSize < 21 Then
            Return 18
        ElseIf CurSize < 25 Then
            Return 20
        ElseIf CurSize < 29 Then
            Return 24
        ElseIf CurSize < 33 Then
            Return 28
        ElseIf CurSize < 37 Then
            Return 32
        ElseIf CurSize < 41 Then
            Return 36
        ElseIf CurSize < 45 Then
            Return 40
        Else
            Return 44
        End If
    End Function
    ''' <summary>
    ''' Resets the record between questions. New lists are created rather than cleared, and
    ''' MultiResponse goes back to 1, the value used when a question sets none.
    ''' </summary>
    Private Sub ClearCurInfo()
        CurSlideInfo.AnsText = New ArrayList
        CurSlideInfo.AnsAlias = New ArrayList
        CurSlideInfo.AnsValue = New ArrayList
        CurSlideInfo.AnsFileName = New ArrayList
        CurSlideInfo.AnsInlineData = New ArrayList
        CurSlideInfo.AnswerCount = 0
        CurSlideInfo.QuesText = ""
        CurSlideInfo.QuesAlias = ""
        CurSlideInfo.QuesFileName = ""
        CurSlideInfo.QuesImagePos = ""
        CurSlideInfo.QID = ""
        CurSlideInfo.SType = ""
        CurSlideInfo.STopic = ""
        CurSlideInfo.STopicID = ""
        CurSlideInfo.MultiResponse = 1
        CurSlideInfo.StandardsString = ""
    End Sub
    ''' <summary>
    ''' Parses the selected XML data file
    ''' </summary>
    ''' <param name="filename">The TurningPoint XML file</param>
    ''' <param name="oDoc">XmlDocument containing a TurningPoint XML file</param>
    Public Sub parseXML(ByVal filename As String, Optional ByVal oDoc As XmlDocument = Nothing, Optional ByVal UseAlias As Boolean = False)
        ' The UseAlias argument is overwritten, so GetNodeInfo always takes question and answer
        ' text from the element body.
        UseAlias = False
        Dim oProgress As frmProgress = New frmProgress

        Dim CurViewType As Microsoft.Office.Interop.PowerPoint.PpViewType

        ' The flow is: read or take the document, check the root element, read its count and id,
        ' choose the target presentation, rebuild the template, turn each child of the root into
        ' one slide and start the formatting timer. The Finally block then waits until m_bDone is
        ' True, which happens either on an early exit or in the timer handler.
        Try
            Dim CurLine As String = ""
            Dim i As Integer = 1
            Dim SlideHeight As Integer
            Dim SlideWidth As Integer

            If PPApp.Presentations.Count > 0 Then 'If there is at least one presentation
                SlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
                SlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth
            End If

            Dim CountStart As Integer = 0
            Dim CountCur As Integer = 0
            Dim StartSlide As Integer = 0
            iTot = 0 'set count back to zero so if the xml file is wrong, it uses the mincount to build the progress bar.
            CurViewType = PpViewType.ppViewNormal
            Dim nodeTemp As System.Xml.XmlNode = Nothing

            ' When reading from a file, lines are collected until it is clear whether a DOCTYPE is
            ' present. A DOCTYPE line is left out and sets m_bLoadString; if the second line is
            ' reached without one, the loop stops and the file is loaded directly. Example: a file
            ' with the XML declaration on line one and a DOCTYPE on line two is read to the end
            ' without the DOCTYPE and loaded with LoadXml; a file with no DOCTYPE in its first two
            ' lines is loaded with Load.
            If oDoc Is Nothing Then
                ' CurPath keeps its trailing backslash; question and answer images are looked up
                ' in the Images folder under it.
                CurPath = filename.Substring(0, filename.LastIndexOf("\") + 1)
                ExVParser = New ExParse(oProgress)
                SessionID = ""

                Dim fstream As IO.StreamReader = New IO.StreamReader(filename)
                m_sDoc = ""
                m_bLoadString = False
                Dim iLineCount As Integer = 1
                CurLine = fstream.ReadLine
                Do While Not CurLine Is Nothing
                    If CurLine.IndexOf("<!DOCTYPE") = -1 Then
                        m_sDoc &= CurLine
                        If iLineCount > 1 And m_bLoadString = False Then
                            m_bLoadString = False
                            Exit Do
                        Else
                            iLineCount += 1
                            CurLine = fstream.ReadLine
                        End If
                    Else
                        m_bLoadString = True
                        CurLine = fstream.ReadLine
                    End If
                Loop
                fstream.Close()
                fstream = Nothing

                inXML = New XmlDocument
                ' With XmlResolver cleared, Load and LoadXml do not fetch any external DTD or
                ' entity the document refers to.
                inXML.XmlResolver = Nothing

                If m_bLoadString = False Then
                    inXML.Load(filename)
                Else
                    inXML.LoadXml(m_sDoc)
                End If
            Else
                inXML = oDoc
            End If

            nodeTemp = inXML.DocumentElement
            ' A root named examview is handed to ExVParser.ConvertFile and nothing else here runs;
            ' m_bDone is set so the Finally block does not wait.
            If nodeTemp.Name.Equals("examview") Then 'Check to see if the xml file is exam view.
                ExVParser.ConvertFile(filename)
                m_bDone = True
                Exit Sub
            End If

            ' A root other than slides, in any letter case, needs the user's confirmation, and No
            ' ends the import. The document is loaded again from the same source before going on.
            If Not nodeTemp.Name.ToLower.Equals("slides") Then 'make sure the file is a tp or pp3 xml file.
                Select Case TPMessageBox(DISPLAYTEXT("Parser-MsgXMLWarning"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Case Windows.Forms.DialogResult.Yes
                        If m_bLoadString = False Then
                            inXML.Load(filename)
                        Else
                            inXML.LoadXml(m_sDoc)
                        End If
                        exVOn = False
                    Case Else
                        m_bDone = True
                        Exit Sub
                End Select
            Else
                If oDoc Is Nothing Then
                    If m_bLoadString = False Then
                        inXML.Load(filename)
                    Else
                        inXML.LoadXml(m_sDoc)
                    End If
                End If
                exVOn = False
            End If


            nodeTemp = inXML.DocumentElement
            Dim nodeAttrColl As XmlAttributeCollection = nodeTemp.Attributes

            ' count feeds iTot and id feeds SessionID; a non-numeric count makes Convert.ToInt32
            ' throw, and the Catch block shows the error message.
            If Not nodeAttrColl Is Nothing Then
                Dim attribute As XmlAttribute

                For Each attribute In nodeAttrColl
                    Select Case attribute.Name
                        Case "count"
                            iTot = Convert.ToInt32(attribute.Value)
                        Case "id"
                            SessionID = attribute.Value
                    End Select
                Next attribute
            End If

            ' A root without children builds nothing and only changes Prompt.
            If nodeTemp.HasChildNodes Then

                If PPApp.Presentations.Count > 0 Then
                    'Ask user if they want to add the file to this presentation or create a new presentation
                    Button = TPMessageBox(DISPLAYTEXT("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                    If Button = DialogResult.Yes Then
                        oPres = PPApp.ActivePresentation
                    Else
                        oPres = PPApp.Presentations.Add(MsoTriState.msoTrue)
                    End If
                Else
                    oPres = PPApp.Presentations.Add(MsoTriState.msoTrue)
                End If


                ' CreateTemplates(True) deletes and rewrites the template file before any slide is
                ' copied from it.
                CreateTemplates(True)

                If PPApp.ActiveWindow.ViewType <> PpViewType.ppViewNormal Then
                    PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal
                End If

                oPres.Tags.Add("SessionID", SessionID)
                ' Read after the target presentation is chosen, so CurFontName reflects that
                ' presentation's slide master.
                CurFontName = oPres.SlideMaster.TextStyles(PpTextStyleType.ppDefaultStyle).Levels(1).Font.Name
                CurViewType = PPApp.ActiveWindow.ViewType


                Dim NodeList As System.Xml.XmlNodeList = nodeTemp.ChildNodes

                oProgress.lblCaption.Text = DISPLAYTEXT("Parser-ProgressBuild")
                oProgress.PBar.Value = 0
                oProgress.PBar.Maximum = 10
                oProgress.Show()
                System.Windows.Forms.Application.DoEvents()

                ' The first new slide will be one past the current slide count of the active
                ' presentation; this number becomes m_iStart for the formatting pass.
                StartSlide = PPApp.ActivePresentation.Slides.Count + 1
                iSkipped = 0
                Dim TempNode As Xml.XmlNode
                For Each TempNode In NodeList


                    ' Each child of the root is one question: GetNodeInfo collects it, buildSlide
                    ' adds it and ClearCurInfo empties the record for the next child.
                    CountCur = CountCur + 1

                    GetNodeInfo(TempNode, UseAlias) 'Gets the info from each node and stores it in CurSlideInfo (Temporary)

                    buildSlide()

                    ClearCurInfo()

                    ' The progress bar grows by 25 each time it fills: a maximum of 10 becomes 35
                    ' at the tenth node, then 60 at the 35th.
                    If CountCur = oProgress.PBar.Maximum Then
                        oProgress.PBar.Maximum = oProgress.PBar.Maximum + 25
                    End If
                    oProgress.PBar.Value = CountCur
                    System.Windows.Forms.Application.DoEvents()
                Next TempNode
                If iSkipped > 0 Then
                    TPMessageBox(DISPLAYTEXT("Parser-MsgSkipped").ToString.Replace("{1}", iSkipped.ToString), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If

                ' The formatting range runs from the first new slide to the current last slide;
                ' m_bDone is cleared before the timer starts, so the wait in Finally lasts until
                ' m_tmrFormat_Tick has run.
                m_iStart = StartSlide
                m_iStop = PPApp.ActivePresentation.Slides.Count
                m_bDone = False

                m_tmrFormat.Start()
                ' Restores the view type read before the loop, since buildSlide switches to normal
                ' view for every slide.
                PPApp.ActiveWindow.ViewType = CurViewType
            Else
                Prompt = DISPLAYTEXT("Parser-strPromptInvalid")
                m_bDone = True
            End If

        Catch ex As Exception
            ' Any exception ends the import with a message; slides already built stay in the
            ' presentation, and m_bDone is set so the Finally block does not wait.
            m_bDone = True
            TPMessageBox(DISPLAYTEXT("Parser-MsgErrorOccured"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally

            oProgress.PBar.Value = oProgress.PBar.Maximum
            oProgress.lblCaption.Text = DISPLAYTEXT("Parser-ProgessDblChk")

            ' Pumping messages lets the Windows Forms timer fire on this thread; its handler sets
            ' m_bDone and ends this loop.
            Do While m_bDone = False
                System.Windows.Forms.Application.DoEvents()
            Loop
            oProgress.Close()
            oProgress = Nothing
            m_bWSCExit = False
        End Try
    End Sub
    ''' <summary>
    ''' Imports a Word document laid out like the sheet: a paragraph holds a question, the paragraphs
    ''' after it hold its answers, and an empty paragraph builds that slide. A question paragraph
    ''' may start with the same "&lt;T:x" slide-type directive as column A of a sheet.
    ''' </summary>
    Public Sub parseDoc(ByVal sFilename As String)
        ' Word runs as a separate COM application; it is closed in Finally and its objects are
        ' released afterwards.
        Dim obj As New Microsoft.Office.Interop.Word.Application
        Dim oDoc As Microsoft.Office.Interop.Word.Document = Nothing
        Dim iTotal, iStartSlide, iBuilt As Integer
        Dim oProgress As frmProgress = New frmProgress
        CurPath = sFilename.Substring(0, sFilename.LastIndexOf("\") + 1)

        Try
            oDoc = obj.Documents.Open(sFilename)
            Dim sLines As New List(Of String)
            ' Paragraph text is read with carriage returns, line feeds and Chr(7), the end-of-cell
            ' mark of Word tables, removed and then trimmed, so a paragraph of only spaces counts
            ' as empty.
            For i As Integer = 1 To oDoc.Paragraphs.Count
                sLines.Add(oDoc.Paragraphs(i).Range.Text.Replace(vbCr, "").Replace(vbLf, "").Replace(Chr(7), "").Trim)
            Next
            ' An empty entry is appended so the last question is built even when the document does
            ' not end with an empty paragraph.
            sLines.Add("")

            ' The first paragraph must hold text; otherwise the Slicing-NoQuesFnd message is shown
            ' and nothing is built.
            If sLines(0) <> "" Then
                ' AndAlso keeps the question from being asked when no presentation is open, and a
                ' new presentation is then always created.
                If PPApp.Presentations.Count > 0 AndAlso TPMessageBox(DISPLAYTEXT("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    oPres = PPApp.ActivePresentation
                Else
                    oPres = PPApp.Presentations.Add(MsoTriState.msoTrue)
                End If

                CreateTemplates(True)
                iTotal = oPres.Slides.Count
                iStartSlide = iTotal + 1

                oProgress.lblCaption.Text = DISPLAYTEXT("Parser-ProgressBuild")
                oProgress.PBar.Value = 0
                oProgress.PBar.Maximum = 10
                oProgress.Show()
                System.Windows.Forms.Application.DoEvents()

                For Each sLine As String In sLines
                    ' An empty line builds the pending question; further empty lines do nothing,
                    ' because buildSlide clears QuesText. A question without a directive becomes
                    ' type Q.
                    If sLine = "" Then
                        If CurSlideInfo.QuesText <> "" Then
                            If CurSlideInfo.SType = "" Then CurSlideInfo.SType = "Q"
                            buildSlide()
                            iBuilt += 1
                            ' The range and the timer are set after each slide, so m_iStop covers
                            ' the slides built so far.
                            m_iStart = iStartSlide
                            m_iStop = PPApp.ActivePresentation.Slides.Count
                            m_tmrFormat.Start()
                            If iBuilt = oProgress.PBar.Maximum Then oProgress.PBar.Maximum += 25
                            oProgress.PBar.Value = iBuilt
                        End If
                    ElseIf CurSlideInfo.QuesText = "" Then
                        Dim sQuestion As String = sLine
                        ' Example: "<T:E Describe the water cycle" gives type E and the question
                        ' "Describe the water cycle". Only the character after "<" and the fourth
                        ' character are read, so "<t-m Rate this" also gives M. A letter outside
                        ' QPDSFEMN falls back to Q.
                        If sQuestion.StartsWith("<") AndAlso sQuestion.Length > 3 AndAlso (sQuestion.Chars(1) = "T"c OrElse sQuestion.Chars(1) = "t"c) Then
                            CurSlideInfo.SType = UCase(sQuestion.Chars(3))
                            If "QPDSFEMN".Contains(CurSlideInfo.SType) = False Then CurSlideInfo.SType = "Q"
                            sQuestion = sQuestion.Substring(4).Trim
                        End If
                        CurSlideInfo.QuesText = sQuestion
                    Else
                        ' Each answer also gets empty alias, value and file name entries so the
                        ' parallel lists stay aligned with AnsText by index.
                        CurSlideInfo.AnsText.Add(sLine)
                        CurSlideInfo.AnsAlias.Add("")
                        CurSlideInfo.AnsValue.Add("")
                        CurSlideInfo.AnsFileName.Add("")
                        CurSlideInfo.AnswerCount = CurSlideInfo.AnswerCount + 1
                    End If
                Next
            Else
                TPMessageBox(DISPLAYTEXT("Slicing-NoQuesFnd"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                m_bDone = True
            End If
            ' With nothing built the timer was never started, so m_bDone is set here to skip the
            ' wait below.
            If iBuilt = 0 Then m_bDone = True
            If iSkipped > 0 Then
                TPMessageBox(DISPLAYTEXT("Parser-MsgSkipped").ToString.Replace("{1}", iSkipped.ToString), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            m_bDone = True
        Finally
            ' Errors while closing the document without saving or quitting Word are ignored.
            Try
                If Not oDoc Is Nothing Then oDoc.Close(False)
                obj.Quit()
            Catch ex As Exception
            End Try
        End Try

        ReleaseCOMObjects(oDoc)
        ReleaseCOMObjects(obj)

        oProgress.PBar.Value = oProgress.PBar.Maximum
        oProgress.lblCaption.Text = DISPLAYTEXT("Parser-ProgessDblChk")
        ' Same wait as in parseXML: the timer handler ends it once the new slides are formatted.
        Do While m_bDone = False
            System.Windows.Forms.Application.DoEvents()
        Loop
        oProgress.Close()
        oProgress = Nothing
        m_bWSCExit = False
    End Sub

    ''' <summary>
    ''' Parses the selected Excel file used for the Cyberslice tool
    ''' </summary>
    Public Sub parseSheet(ByVal sFilename As String)
        ' Reads the active worksheet row by row. Column A holds the question or its directives and
        ' columns B to K hold answers or answer directives; a blank row builds the pending
        ' question, and two blank rows in a row end the import. Cell A1 must not be empty.
        Dim obj As New Microsoft.Office.Interop.Excel.Application 'Create the excel application object
        Dim myActiveSpreadsheet As Microsoft.Office.Interop.Excel.Workbook 'Set new object as active excel Spreadsheet object
        Dim CurRange As Microsoft.Office.Interop.Excel.Range
        Dim CellRange As Microsoft.Office.Interop.Excel.Range
        Dim CurSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim CurChar As Char
        Dim iBlankQues, iBlankCount, iLoc, iTotal, iStartSlide, iAns As Integer
        Dim sCurVal As String
        ' sSplit is replaced by the result of each Split call, so its declared size does not limit
        ' the number of directives in a cell.
        Dim sSplit(10) As String
        Dim DialogResult As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.No
        iBlankCount = 0
        iLoc = 1
        iBlankQues = 0
        iTotal = 0
        iStartSlide = 0
        CurChar = "A" 'string variable with val 'A' for the first letter used to select first column of data sheet
        Dim oProgress As frmProgress = New frmProgress
        CurPath = sFilename.Substring(0, sFilename.LastIndexOf("\") + 1)

        Try 'open excel to retrieve the data sheet appropriate fields
            myActiveSpreadsheet = obj.Workbooks.Open(sFilename, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing) 'Set new object as active excel Spreadsheet object

            CurSheet = myActiveSpreadsheet.ActiveSheet 'id data sheet as the active sheet

            ' An empty A1 shows the Slicing-NoQuesFnd message and ends the import without building
            ' anything.
            If Not CurSheet.Rows.Range("A1").Value = "" Then 'If the first row isn't empty
                If PPApp.Presentations.Count > 0 Then 'If there is at least one presentation

                    'Ask user if they want to add the file to this presentation or create a new one
                    DialogResult = TPMessageBox(DISPLAYTEXT("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                    If DialogResult = Windows.Forms.DialogResult.Yes Then
                        oPres = PPApp.ActivePresentation
                    Else
                        oPres = PPApp.Presentations.Add(MsoTriState.msoTrue)
                    End If
                Else
                    oPres = PPApp.Presentations.Add(MsoTriState.msoTrue)
                End If

                ' The template is rebuilt before any row is read, since template slides may be
                ' copied from the first blank row on.
                CreateTemplates(True)

                iTotal = oPres.Slides.Count
                iStartSlide = iTotal + 1

                oProgress.lblCaption.Text = DISPLAYTEXT("Parser-ProgressBuild")
                oProgress.PBar.Value = 0
                oProgress.PBar.Maximum = 10
                oProgress.Show() 'Show the progress report
                System.Windows.Forms.Application.DoEvents()

                ' iBlankCount counts consecutive blank rows; a row with text in column A resets
                ' it, so the loop ends at the second blank row in a row.
                Do While iBlankCount < 2 'Check to see if we looped through twice without finding another question
                    CurChar = "A"
                    sCurVal = CurSheet.Range(CurChar & CType(iLoc, String)).Value 'grab the value from the "A" column, the 'iLoc' row, of open data sheet

                    ' An empty A cell starts a scan across columns A to K; the code treats a
                    ' running value of "0" after the scan as a blank row and stops the scan as
                    ' soon as the running value is anything else.
                    If sCurVal = "" Then 'If "A" cell is empty, check to see if there are other elements beside it
                        Do While CurChar < "L"
                            sCurVal = sCurVal + CurSheet.Range(CurChar & CType(iLoc, String)).Value
                            If Not sCurVal = "0" Then 'need to do this to permit a value of 0 in one of the columns
                                Exit Do
                            End If
                            CurChar = Chr(Asc(CurChar) + 1)
                        Loop
                        ' A blank row moves on to the next row and, if a question is pending,
                        ' builds it the same way parseDoc does, with type Q when no directive set
                        ' one; Continue Do then goes back to the row test without running the
                        ' column loop below.
                        If sCurVal = "0" Then
                            iBlankCount = iBlankCount + 1 ' add information to blank count
                            iLoc = iLoc + 1
                            If Not CurSlideInfo.QuesText = "" Then
                                If CurSlideInfo.SType = "" Then
                                    CurSlideInfo.SType = "Q"
                                End If
                                iBlankQues = iBlankQues + 1
                                buildSlide() 'add info gathered to the presentation as a slide
                                iTotal = PPApp.ActivePresentation.Slides.Count
                                m_iStart = iStartSlide
                                m_iStop = iTotal
                                m_tmrFormat.Start()
                                ' Same progress growth as parseXML: the maximum goes from 10 to 35
                                ' when the tenth slide is built.
                                If iBlankQues = oProgress.PBar.Maximum Then
                                    oProgress.PBar.Maximum = oProgress.PBar.Maximum + 25
                                End If
                                oProgress.PBar.Value = iBlankQues
                            End If
                            Continue Do
                        End If
                    Else
                        iBlankCount = 0
                    End If

                    ' Column loop for a row with content: CurChar starts at A, or at the column
                    ' where the blank scan stopped, and advances up to K. Empty cells are skipped.
                    Do While CurChar < "L"
                        sCurVal = CurSheet.Range(CurChar & CType(iLoc, String)).Value 'grab the contents of the current cell
                        If sCurVal Is Nothing Then
                            CurChar = Chr(Asc(CurChar) + 1) 'move to the next column
                        Else
                            ' A cell starting with "<" holds directives. Splitting on "<" leaves
                            ' the text before the first "<" in element 0, which is skipped; each
                            ' later piece is a key letter, one separator character and a value
                            ' read from index 2. Example: "<T:D<P:Math<A:Q1" gives type D, topic
                            ' "Math" and question alias "Q1".
                            If Not sCurVal = "" And sCurVal.StartsWith("<") Then 'check to see if val "sCurVal is not empty and contains a "<" symbol
                                sSplit = sCurVal.Split("<".ToCharArray()) 'split vals into an array
                                For i As Integer = 1 To sSplit.Length - 1
                                    ' Column A keys: T sets the slide type from the character
                                    ' after the separator, defaulting to Q; A, F and P set the
                                    ' question alias, file name and topic; N takes one character
                                    ' as the image position; M sets the number of responses; D
                                    ' sets the SessionID tag when it appears in row 1 and the
                                    ' topic id otherwise. An M value that is not a number throws
                                    ' and ends the import through Catch.
                                    If CurChar = "A" Then
                                        Select Case sSplit(i).Chars(0)
                                            Case "T", "t"
                                                Select Case sSplit(i).Chars(2)
                                                    Case "Q", "q" 'Default to Multiple Choice question
                                                        CurSlideInfo.SType = "Q"
                                                    Case "P", "p"
                                                        CurSlideInfo.SType = "P"
                                                    Case "D", "d"
                                                        CurSlideInfo.SType = "D"
                                                    Case "S", "s"
                                                        CurSlideInfo.SType = "S"
                                                    Case "F", "f"
                                                        CurSlideInfo.SType = "F"
                                                    Case "E", "e"
                                                        CurSlideInfo.SType = "E"
                                                    Case "M", "m"
                                                        CurSlideInfo.SType = "M"
                                                    Case "N", "n"
                                                        CurSlideInfo.SType = "N"
                                                    Case Else
                                                        CurSlideInfo.SType = "Q" 'Default to Multiple Choice question
                                                End Select
                                            Case "A", "a"
                                                CurSlideInfo.QuesAlias = sSplit(i).Substring(2)
                                            Case "F", "f"
                                                CurSlideInfo.QuesFileName = sSplit(i).Substring(2)
                                            Case "N", "n"
                                                CurSlideInfo.QuesImagePos = sSplit(i).Chars(2)
                                            Case "M", "m"
                                                CurSlideInfo.MultiResponse = Convert.ToInt32(sSplit(i).Substring(2))
                                            Case "P", "p"
                                                CurSlideInfo.STopic = sSplit(i).Substring(2)
                                            Case "D", "d"
                                                If iLoc = 1 Then
                                                    oPres.Tags.Add("SessionID", sSplit(i).Substring(2))
                                                Else
                                                    CurSlideInfo.STopicID = sSplit(i).Substring(2)
                                                End If
                                        End Select
                                    Else
                                        Select Case sSplit(i).Chars(0)
                                            Case "a", "A"
                                                ' Answer keys are matched to answers by column:
                                                ' Asc(CurChar) - 66 maps B to 0, C to 1 and so on up
                                                ' to K to 9. The ArrayList indexer only replaces
                                                ' existing entries, so the row that adds those
                                                ' answers must come before the directive row.
                                                iAns = Asc(CurChar) - 66
                                                CurSlideInfo.AnsAlias(Asc(CurChar) - 66) = sSplit(i).Substring(2)
                                            Case "f", "F"
                                                CurSlideInfo.AnsFileName(Asc(CurChar) - 66) = sSplit(i).Substring(2)
                                            Case "v", "V"
                                                Dim dTest As Double
                                                If Not Double.TryParse(sSplit(i).Substring(2), dTest) Then
                                                    Dim sVal As String = StrConv(sSplit(i).Substring(2), vbProperCase)
                                                    If sVal = "C" Then
                                                        CurSlideInfo.AnsValue(Asc(CurChar) - 66) = "Correct"
                                                    ElseIf sVal = "I" Then
                                                        CurSlideInfo.AnsValue(Asc(CurChar) - 66) = "Incorrect"
                                                    ElseIf sVal.ToUpper = "CORRECT" Then
                                                        CurSlideInfo.AnsValue(Asc(CurChar) - 66) = "Correct"
                                                    ElseIf sVal.ToUpper = "INCORRECT" Then
                                                        CurSlideInfo.AnsValue(Asc(CurChar) - 66) = "Incorrect"
                                                    Else
                                                        CurSlideInfo.AnsValue(Asc(CurChar) - 66) = "No Value"
                                                    End If
                                                Else
                                                    CurSlideInfo.AnsValue(Asc(CurChar) - 66) = sSplit(i).Substring(2)
                                                End If
                                        End Select
                                    End If
                                Next i
                            Else
                                ' A plain text cell switches to question mode for the rest of the
                                ' row: column A becomes QuesText, and each following cell up to K
                                ' is appended as an answer with empty alias, value and file name
                                ' entries. The first empty answer cell ends the row by setting
                                ' CurChar to L.
                                Do While CurChar < "L"
                                    If CurChar = "A" Then
                                        CurSlideInfo.QuesText = sCurVal 'grab the question
                                    Else
                                        sCurVal = CurSheet.Range(CurChar & CType(iLoc, String)).Value 'grab the contents of the answer cell
                                        If sCurVal Is Nothing Then 'Test for void
                                            CurChar = "L"
                                            Exit Do
                                        Else
                                            CurSlideInfo.AnsText.Add(sCurVal.ToString)
                                            CurSlideInfo.AnsAlias.Add("")
                                            CurSlideInfo.AnsValue.Add("")
                                            CurSlideInfo.AnsFileName.Add("")
                                            CurSlideInfo.AnswerCount = CurSlideInfo.AnswerCount + 1
                                        End If
                                    End If
                                    CurChar = Chr(Asc(CurChar) + 1)
                                Loop
                            End If

                            ' Moves past the cell just handled; after the question branch this
                            ' steps beyond L and the column loop ends.
                            CurChar = Chr(Asc(CurChar) + 1)
                        End If
                    Loop
                    iLoc = iLoc + 1
                Loop
            Else
                TPMessageBox(DISPLAYTEXT("Slicing-NoQuesFnd"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                m_bDone = True
            End If
            If iSkipped > 0 Then
                TPMessageBox(DISPLAYTEXT("Parser-MsgSkipped").ToString.Replace("{1}", iSkipped.ToString), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
            ' Puts the window back to normal view if it was in slide sorter.
            If PPApp.ActiveWindow.ViewType = PpViewType.ppViewSlideSorter Then
                PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal
            End If

        Catch ex As Exception
            m_bDone = True
            TPMessageBox(DISPLAYTEXT("Parser-MsgErrorOccured"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally
            ' Errors while closing the workbook without saving or quitting Excel are ignored; the
            ' COM objects are released afterwards.
            Try
                obj.ActiveWorkbook.Close(False)
                obj.Quit()
            Catch ex As Exception
            End Try
        End Try

        ReleaseCOMObjects(obj)
        ReleaseCOMObjects(myActiveSpreadsheet)
        ReleaseCOMObjects(CurSheet)
        ReleaseCOMObjects(CellRange)
        ReleaseCOMObjects(CurRange)

        oProgress.PBar.Value = oProgress.PBar.Maximum
        oProgress.lblCaption.Text = DISPLAYTEXT("Parser-ProgessDblChk")

        ' Same wait as in the other readers; m_tmrFormat_Tick ends it once the new slides are
        ' formatted.
        Do While m_bDone = False
            System.Windows.Forms.Application.DoEvents()
        Loop
        oProgress.Close()
        oProgress = Nothing
        m_bWSCExit = False
        obj = Nothing
        myActiveSpreadsheet = Nothing
        CurSheet = Nothing
        CellRange = Nothing
        CurRange = Nothing

    End Sub
    ''' <summary>
    ''' Turns CurSlideInfo into one slide at the end of the active presentation. It first inserts a
    ''' slide of the right kind, then writes tags for ids, topic, standards, values, labels and
    ''' number of responses, writes and cleans the question text, and for template slides writes the
    ''' answers into the TPAnswers shape and sets up the TPChart chart. It ends by calling
    ''' ClearCurInfo, so the record is empty afterwards whatever the caller does. m_bCreateTaskPane
    ''' is held False while the slide is built and set True again on both exits.
    ''' </summary>
    Private Sub buildSlide()
        Dim QuesShape, PicShape As Shape
        Dim IsEssay As Boolean
        Dim sTemp As String = ""
        Dim sCurLine As String
        Dim IsMultiResponse As Boolean
        Dim i As Integer = 1
        ' Chr(11) is the line-break character inside PowerPoint text; question and answers have it
        ' turned into paragraph breaks before being written.
        Dim sTempAns As String = Chr(11)
        Dim CIndex As String
        Dim CurSlide As Slide
        Dim mCount As Integer = 0


        CurSlideInfo.QuesText = CurSlideInfo.QuesText.Replace(sTempAns, Chr(13)) 'changes any manual breaks to returns

        For m As Integer = 0 To CurSlideInfo.AnsText.Count - 1
            CurSlideInfo.AnsText.Item(m) = CurSlideInfo.AnsText.Item(m).Replace(sTempAns, vbCr)
        Next

        Dim SlideHeight As Integer
        Dim SlideWidth As Integer

        If PPApp.Presentations.Count > 0 Then 'If there is at least one presentation
            SlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
            SlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth
        End If

        Dim CountStart As Integer = PPApp.ActivePresentation.Slides.Count
        Dim CountCur As Integer = 0
        iTot = 0

        m_bCreateTaskPane = False

        Select Case CurSlideInfo.SType

            ' The question is written between <u> and </u> markers, the marked span is found and
            ' underlined, and then only the markers are removed, so the underline covers the
            ' question and not the M2MScale text. Both flags stay False, so the question and
            ' answer markup steps below are skipped for this type.
            Case "M"
                CountStart = m_oSlides.InsertNewSlide(Slides.TPSlideType.M2M, 2, False)
                CurSlide = PPApp.ActivePresentation.Slides.Item(PPApp.ActivePresentation.Slides.Count)
                QuesShape = CurSlide.Shapes.Item(1)
                QuesShape.TextFrame.TextRange.Text = DISPLAYTEXT("M2MScale") & " <u>" & CurSlideInfo.QuesText & "</u>"
                Dim txtRange As TextRange = QuesShape.TextFrame.TextRange.Find("<u>" & CurSlideInfo.QuesText & "</u>", , MsoTriState.msoTrue)
                txtRange.Font.Underline = MsoTriState.msoTrue

                txtRange.Replace("<u>", "")
                txtRange.Replace("</u>", "")
                txtRange = Nothing

                IsMultiResponse = False
                IsEssay = False
            ' Essay slides get a question box but no answers box, since IsEssay stays False.
            Case "E"
                IsMultiResponse = True
                IsEssay = False
                CountStart = m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay, 2)
            ' For N the first answer, split on ";", is passed to InsertNewSlide, so an N question
            ' needs at least one answer line; F uses the plain fill-in-the-blank slide.
            Case "F", "N"
                If CurSlideInfo.SType = "N" Then
                    CountStart = m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, True, Split(CurSlideInfo.AnsText(0), ";"))
                Else
                    CountStart = m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2)
                End If
                IsMultiResponse = True
                IsEssay = False
            ' All other types, including Q, P, S and D, copy template slide AnswerCount - 1 after
            ' the last slide, so four answers copy slide 3, and CountStart becomes the new last
            ' slide. An empty type is built only while exVOn is False; otherwise the question is
            ' counted in iSkipped and the task-pane flag is restored before leaving.
            Case Else
                If Not CurSlideInfo.SType = "" Or (Not exVOn) Then
                    If Val(PPApp.Version) > 11 Then
                        CountStart = PPApp.ActivePresentation.Slides.InsertFromFile(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", PPApp.ActivePresentation.Slides.Count, CurSlideInfo.AnswerCount - 1, CurSlideInfo.AnswerCount - 1)
                    Else
                        CountStart = PPApp.ActivePresentation.Slides.InsertFromFile(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", PPApp.ActivePresentation.Slides.Count, CurSlideInfo.AnswerCount - 1, CurSlideInfo.AnswerCount - 1)
                    End If

                    CountStart = PPApp.ActivePresentation.Slides.Count
                    IsMultiResponse = True
                    IsEssay = True
                Else
                    iSkipped += 1
                    m_bCreateTaskPane = True
                    Exit Sub
                End If
        End Select
        ' CountCur is still 0 here and iTot was just cleared, so the prompt shows 0 together with
        ' the Parser-strPromptBuildQues3 text.
        Prompt = DISPLAYTEXT("Parser-strPromptBuildQues1") & " " + CountCur.ToString + " " & DISPLAYTEXT("Parser-strPromptBuildQues2") & " " + IIf((iTot <> 0), iTot.ToString, DISPLAYTEXT("Parser-strPromptBuildQues3")) + DISPLAYTEXT("Parser-strPromptBuildQues4") & " "

        ' Normal view is set before the shapes are fetched by name from the new slide.
        PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal
        CurSlide = PPApp.ActivePresentation.Slides.Item(CountStart)

        ' TPQuestion is fetched for the essay, fill-in and template types, and TPAnswers only for
        ' template types; the M type already took its question box as the first shape of the
        ' slide.
        If IsMultiResponse Then
            QuesShape = PPApp.ActivePresentation.Slides.Item(CountStart).Shapes.Item("TPQuestion")
        End If

        If IsEssay Then
            PicShape = PPApp.ActivePresentation.Slides.Item(CountStart).Shapes.Item("TPAnswers")
        End If

        ' S adds SpeedScoring, D adds Demographic, and E and F turn the answers into a Keywords
        ' tag joined by semicolons, so answers "cat" and "dog" give "cat;dog". P, N and Q add
        ' nothing here.
        Select Case CurSlideInfo.SType
            Case "P"
            Case "S"
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("SpeedScoring", "True")
            Case "D"
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("Demographic", "True")
            Case "E", "F"
                If CurSlideInfo.AnswerCount > 0 Then
                    Dim sKeywords As String = ""
                    Dim iNum As Integer

                    For iNum = 0 To CurSlideInfo.AnswerCount - 1
                        sKeywords = sKeywords & CurSlideInfo.AnsText(iNum) & ";" 'create keyword list
                    Next

                    sKeywords = sKeywords.Substring(0, sKeywords.Length - 1) 'remove the last semicolon
                    PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("Keywords", sKeywords)
                End If
            Case "N"

        End Select


        Dim sSplit2 As String() = Nothing

        ' Without an id from the source, a new GUID with its hyphens removed, 32 hex digits,
        ' becomes the QuestionID.
        If Not CurSlideInfo.QID = "" Then
            PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("QuestionID", CurSlideInfo.QID)
        Else
            PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("QuestionID", System.Guid.NewGuid.ToString.Replace("-", ""))
        End If


        If CurSlideInfo.StandardsString <> "" Then
            PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("TPStandards", CurSlideInfo.StandardsString) 'add standards
        End If

        ' Topic and TopicID are written even when they are empty.
        PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("Topic", CurSlideInfo.STopic) 'add topic
        PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("TopicID", CurSlideInfo.STopicID) 'add topic id

        ' Unless the position is F, the question picture is capped at 142 high and 250 wide with
        ' aspect locked, and R moves its right edge to 720 points. F places it at left 54 behind
        ' the other shapes and hides the question box. A missing file gives a 142 by 142
        ' placeholder. In every case the question box is narrowed by the picture width and moved
        ' to its right, so a 250 wide picture turns a 600 wide box into one 350 wide starting at
        ' 255.
        If Not CurSlideInfo.QuesFileName = "" Then
            Dim shapPic As Shape
            If IO.File.Exists(CurPath & "\Images\" & CurSlideInfo.QuesFileName) Then
                shapPic = PPApp.ActivePresentation.Slides.Item(CountStart).Shapes.AddPicture(CurPath & "\Images\" & CurSlideInfo.QuesFileName, MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                shapPic.LockAspectRatio = MsoTriState.msoTrue

                If Not CurSlideInfo.QuesImagePos = "F" Then
                    If shapPic.Height > 142 Then
                        shapPic.Height = 142
                    End If
                    If shapPic.Width > 250 Then
                        shapPic.Width = 250
                    End If
                    If CurSlideInfo.QuesImagePos = "R" Then
                        shapPic.Left = 720 - shapPic.Width
                    End If
                Else
                    shapPic.Left = 54
                    shapPic.ZOrder(MsoZOrderCmd.msoSendToBack)
                    QuesShape.Visible = MsoTriState.msoFalse
                End If
            Else
                shapPic = PPApp.ActivePresentation.Slides.Item(CountStart).Shapes.AddShape(MsoAutoShapeType.msoShapeNoSymbol, 0, 0, 142, 142)
            End If
            QuesShape.Width = QuesShape.Width - shapPic.Width
            QuesShape.Left = shapPic.Width + 5
            shapPic = Nothing
        End If

        ' Question text taken from InnerXml already has &amp; for a literal &, so this turns it
        ' into &amp;amp;. ReplaceSpecialCharacters repeats its &amp; replacement until none is
        ' left, which brings the text back to a single &.
        sCurLine = (CurSlideInfo.QuesText.Replace("&", "&amp;"))
        Dim nodeTemp As XmlNode
        ' Sheet and document text is escaped with replaceChars and wrapped in a question element;
        ' XML text already starts with that element. CDATA markers are removed so their contents
        ' parse as markup. When InnerXml and InnerText differ, the text holds markup or escapes:
        ' the raw InnerXml is written and cleaned in the shape so formatting lands on the right
        ' characters. Otherwise the plain text is written directly. Example: "Use <b>this</b>"
        ' takes the markup path, "Plain text" the direct one.
        If IsMultiResponse Then 'output or write question data
            If Not sCurLine.Substring(0, 1).Equals("<") Then 'for exam View File Support
                sCurLine = "<question>" & replaceChars(sCurLine) & "</question>"
            End If

            sCurLine = sCurLine.Replace("<![CDATA[", "")
            sCurLine = sCurLine.Replace("]]>", "")
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(sCurLine)
            Dim iNodeCount As Integer = 0
            nodeTemp = xmlDoc.DocumentElement
            If Not nodeTemp.InnerXml.Equals(nodeTemp.InnerText) Then
                QuesShape.TextFrame.TextRange.Text = nodeTemp.InnerXml
                Dim rngText As TextRange = Nothing
                Dim iStart As Integer
                Dim iStop As Integer
                Dim sTest As String

                ' Each pass removes one opening para tag, up to its next ">", and the first
                ' closing tag, keeping the paragraph text; exceptions inside a pass are ignored
                ' and the loop tests the text again.
                Do While QuesShape.TextFrame.TextRange.Text.IndexOf("<para") >= 0
                    Try

                        iStart = QuesShape.TextFrame.TextRange.Text.IndexOf("<para")
                        iStop = QuesShape.TextFrame.TextRange.Text.IndexOf(">", iStart)
                        sTest = QuesShape.TextFrame.TextRange.Text.Substring(iStart, iStop - iStart + 1)
                        sTest.Replace("'", Chr(34))
                        rngText = QuesShape.TextFrame.TextRange.Find(sTest)
                        rngText.Text = ""
                        rngText = QuesShape.TextFrame.TextRange.Find("</para>")
                        rngText.Text = ""
                        rngText = Nothing
                    Catch ex As Exception

                    End Try
                Loop

                ' Same removal for variable tags, keeping their text.
                Do While QuesShape.TextFrame.TextRange.Text.IndexOf("<variable") >= 0
                    Try

                        iStart = QuesShape.TextFrame.TextRange.Text.IndexOf("<variable")
                        iStop = QuesShape.TextFrame.TextRange.Text.IndexOf(">", iStart)
                        sTest = QuesShape.TextFrame.TextRange.Text.Substring(iStart, iStop - iStart + 1)
                        sTest.Replace("'", Chr(34))
                        rngText = QuesShape.TextFrame.TextRange.Find(sTest)
                        rngText.Text = ""
                        rngText = QuesShape.TextFrame.TextRange.Find("</variable>")
                        rngText.Text = ""
                        rngText = Nothing
                    Catch ex As Exception

                    End Try
                Loop

                ' graph elements are removed together with their content; the added 8 is the
                ' length of "</graph>". Example: in "x<graph a='1'>data</graph>y" the found piece
                ' starts at index 1 and runs for 25 characters, leaving "xy".
                Do While QuesShape.TextFrame.TextRange.Text.IndexOf("<graph") >= 0
                    Try
                        iStop = QuesShape.TextFrame.TextRange.Text.IndexOf("<graph")
                        iStart = QuesShape.TextFrame.TextRange.Text.IndexOf("</graph>", iStop)
                        sTest = QuesShape.TextFrame.TextRange.Text.Substring(iStop, iStart - iStop + 8)
                        sTest.Replace("'", Chr(34))
                        rngText = QuesShape.TextFrame.TextRange.Find(sTest)
                        rngText.Text = ""

                        rngText = Nothing
                    Catch ex As Exception

                    End Try
                Loop
                ReplaceHTMLTags(QuesShape, True)
            Else
                QuesShape.TextFrame.TextRange.Text = nodeTemp.InnerText
            End If
            ReplaceSpecialCharacters(QuesShape)

            ' The auto-size setting is repeated, pumping messages between tries, until PowerPoint
            ' reports shape-to-fit.
            Do While Not QuesShape.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                QuesShape.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                System.Windows.Forms.Application.DoEvents()
            Loop
            xmlDoc = Nothing
            nodeTemp = Nothing
        End If

        sTemp = "" 'used for multiresponse instances
        Dim sLabels As String = ""
        Dim sValues As String = ""
        Dim blnHasCorrect As Boolean = False
        CIndex = ""

        ' One pass over the answers builds four strings: sTemp, the answer texts joined by "<br
        ' />" for the answers box; sLabels, the chart labels; sValues, the raw values; and CIndex,
        ' Correct or Incorrect per answer. A label is the alias when there is one, otherwise the
        ' text, cut to 23 characters plus "..." when it has 26 or more, so a long label is 26
        ' characters.
        For i = 0 To CurSlideInfo.AnswerCount - 1 'output or write answers
            If CurSlideInfo.AnsAlias.Count > i AndAlso Not CurSlideInfo.AnsAlias.Item(i).ToString = "" Then
                If Not i = 0 Then
                    sTemp = sTemp & "<br />"
                End If
                sTemp = sTemp & CurSlideInfo.AnsText.Item(i).ToString
                sLabels = sLabels & CurSlideInfo.AnsAlias.Item(i).ToString & m_oSettings.DEL1
            Else
                If Not i = 0 Then
                    sTemp = sTemp & "<br />"
                End If

                If CurSlideInfo.AnsText.Item(i).ToString.Length < 26 Then
                    sTemp = sTemp & CurSlideInfo.AnsText.Item(i).ToString
                    sLabels = sLabels & CurSlideInfo.AnsText.Item(i).ToString & m_oSettings.DEL1
                Else
                    sTemp = sTemp & CurSlideInfo.AnsText.Item(i).ToString
                    sLabels = sLabels & CurSlideInfo.AnsText.Item(i).ToString.Substring(0, 23).ToString & "..." & m_oSettings.DEL1
                End If

            End If

            ' Writing DEL1 as |, answers valued Correct, nothing and 5 give sValues "Correct|No
            ' Value|5" and CIndex "Correct|Incorrect|Incorrect".
            If CurSlideInfo.AnsValue.Count > i Then
                sValues = sValues & CurSlideInfo.AnsValue.Item(i).ToString & m_oSettings.DEL1

                If CurSlideInfo.AnsValue.Item(i).ToString.ToLower = "correct" Then
                    blnHasCorrect = True
                    CIndex &= CurSlideInfo.AnsValue.Item(i).ToString & m_oSettings.DEL1
                Else
                    CIndex &= "Incorrect" & m_oSettings.DEL1
                End If
            Else
                sValues = sValues & "No Value" & m_oSettings.DEL1
                CIndex &= "Incorrect" & m_oSettings.DEL1
            End If
        Next i

        ' The trailing delimiter left by the loop is cut off; strings of one character or fewer
        ' are left as they are.
        If sValues.Length > 1 Then
            sValues = sValues.Substring(0, sValues.Length - m_oSettings.DEL1.Length).ToString
            If Not CIndex = "" Then
                CIndex = CIndex.Substring(0, CIndex.Length - m_oSettings.DEL1.Length).ToString
            End If
        End If

        If sLabels.Length > 1 Then
            sLabels = sLabels.Substring(0, sLabels.Length - m_oSettings.DEL1.Length).ToString
        End If

        ' Chart labels are stored here; for template slides the same tag name is written again
        ' further down with 0 or 1.
        PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartLabels", sLabels)

        ' Without any Correct answer, empty entries become "No Value" and the list is stored as
        ' Values.
        If Not blnHasCorrect Then 'If there are no correct answers specified, make all incorrect answers
            Dim sValList As String() = Split(sValues, m_oSettings.DEL1)
            sValues = ""
            For idx As Integer = 0 To sValList.Length - 1
                If sValList(idx).ToString.Equals("") Then
                    sValList(idx) = "No Value"
                End If

            Next
            sValues = sValList(0)

            For idx As Integer = 1 To sValList.Length - 1

                sValues = sValues & m_oSettings.DEL1 & sValList(idx)
            Next


            If sValues.Replace(m_oSettings.DEL1, "").Length <> 0 Then
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("Values", sValues)
            End If
        Else
            ' With a Correct answer, the length is compared with all delimiters plus one localized
            ' Correct text; for three answers, a one-character DEL1 and the text "Correct", the
            ' limit is 2 + 7 = 9. Anything longer means other entries hold text: if any entry is a
            ' number the raw values are kept, so point values survive; otherwise the
            ' Correct/Incorrect list CIndex is stored.
            If sValues.Length > m_oSettings.DEL1.Length * (CurSlideInfo.AnswerCount - 1) + DISPLAYTEXT("Correct").ToString.Length Then
                'if there are more than just correct or incorrect

                Dim bIsNum As Boolean = False
                Dim arTempVals As String() = Split(sValues, m_oSettings.DEL1)
                Dim sTextVal As String
                Dim iText As Double
                For Each sTextVal In arTempVals
                    If Double.TryParse(sTextVal, iText) Then
                        bIsNum = True
                        Exit For
                    End If
                Next
                If bIsNum Then
                    PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("Values", sValues)
                Else
                    PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("Values", CIndex)
                End If
            Else

                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("Values", CIndex)
            End If

        End If

        ' NumResponses is MultiResponse capped at the answer count, so 3 responses with 2 answers
        ' stores 2; the default is 1.
        If CurSlideInfo.MultiResponse <= CurSlideInfo.AnswerCount Then
            PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("NumResponses", CurSlideInfo.MultiResponse.ToString)
        Else
            PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("NumResponses", CurSlideInfo.AnswerCount.ToString)
        End If

        ' Without an alias, QuestionAlias gets QuesText as held in the record, which for XML input
        ' still carries the question element wrapper.
        If CurSlideInfo.QuesAlias = "" Then
            PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("QuestionAlias", CurSlideInfo.QuesText)
        Else
            PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("QuestionAlias", CurSlideInfo.QuesAlias)
        End If


        ' Answers box, for template slides with answers only: the answers are escaped, wrapped in
        ' an answers element and written as raw InnerXml, then the same para, variable and graph
        ' removal as for the question runs before ReplaceHTMLTags applies formatting.
        If CurSlideInfo.AnswerCount > 0 And IsEssay Then 'Replace spaces between answers with "|" specification
            sTemp = replaceChars(sTemp)
            sTemp = "<answers>" & sTemp & "</answers>"

            sTemp = sTemp.Replace("<![CDATA[", "")
            sTemp = sTemp.Replace("]]>", "")
            Dim xmlTemp As New XmlDocument
            xmlTemp.LoadXml(sTemp)
            nodeTemp = xmlTemp.DocumentElement
            PicShape.TextFrame.TextRange.Text = nodeTemp.InnerXml

            Dim blnTextBoxPresent As Boolean = False
            Dim xmlDoc As New XmlDocument
            Dim rngText As TextRange
            Dim iStart As Integer
            Dim iStop As Integer
            Dim sTest As String

            Do While PicShape.TextFrame.TextRange.Text.IndexOf("<para") >= 0
                Try

                    iStart = PicShape.TextFrame.TextRange.Text.IndexOf("<para")
                    iStop = PicShape.TextFrame.TextRange.Text.IndexOf(">", iStart)
                    sTest = PicShape.TextFrame.TextRange.Text.Substring(iStart, iStop - iStart + 1)
                    sTest.Replace("'", Chr(34))
                    rngText = PicShape.TextFrame.TextRange.Find(sTest)
                    rngText.Text = ""
                    rngText = PicShape.TextFrame.TextRange.Find("</para>")
                    rngText.Text = ""
                    rngText = Nothing
                Catch ex As Exception

                End Try
            Loop

            Do While PicShape.TextFrame.TextRange.Text.IndexOf("<variable") >= 0
                Try

                    iStart = PicShape.TextFrame.TextRange.Text.IndexOf("<variable")
                    iStop = PicShape.TextFrame.TextRange.Text.IndexOf(">", iStart)
                    sTest = PicShape.TextFrame.TextRange.Text.Substring(iStart, iStop - iStart + 1)
                    sTest.Replace("'", Chr(34))
                    rngText = PicShape.TextFrame.TextRange.Find(sTest)
                    rngText.Text = ""
                    rngText = PicShape.TextFrame.TextRange.Find("</variable>")
                    rngText.Text = ""
                    rngText = Nothing
                Catch ex As Exception

                End Try
            Loop

            Do While PicShape.TextFrame.TextRange.Text.IndexOf("<graph") >= 0
                Try
                    iStop = PicShape.TextFrame.TextRange.Text.IndexOf("<graph")
                    iStart = PicShape.TextFrame.TextRange.Text.IndexOf("</graph>", iStop)
                    sTest = PicShape.TextFrame.TextRange.Text.Substring(iStop, iStart - iStop + 8)
                    sTest.Replace("'", Chr(34))
                    rngText = PicShape.TextFrame.TextRange.Find(sTest)
                    rngText.Text = ""

                    rngText = Nothing
                Catch ex As Exception

                End Try
            Loop
            ReplaceHTMLTags(PicShape, False)

            ' Escaped angle brackets and ampersands left after the markup pass become characters
            ' again; each loop repeats until none is left.
            Do While PicShape.TextFrame.TextRange.Text.IndexOf("&lt;") > -1
                PicShape.TextFrame.TextRange.Replace("&lt;", "<")
            Loop

            Do While PicShape.TextFrame.TextRange.Text.IndexOf("&gt;") > -1
                PicShape.TextFrame.TextRange.Replace("&gt;", ">")
            Loop

            Do While PicShape.TextFrame.TextRange.Text.IndexOf("&amp;") > -1
                PicShape.TextFrame.TextRange.Replace("&amp;", "&")
            Loop

            ' Blank answer lines are squeezed out by collapsing double paragraph breaks; versions
            ' above 11 use a lone CR as the break and older ones CR LF.
            If Val(PPApp.Version) > 11 Then
                Do While PicShape.TextFrame.TextRange.Text.IndexOf(vbCr & vbCr) > -1
                    PicShape.TextFrame.TextRange.Replace(vbCr & vbCr, vbCr)
                Loop
            Else
                Do While PicShape.TextFrame.TextRange.Text.IndexOf(vbCrLf & vbCrLf) > -1
                    PicShape.TextFrame.TextRange.Replace(vbCrLf & vbCrLf, vbCrLf)
                Loop
            End If

            Do While PicShape.TextFrame.TextRange.Text.IndexOf(Chr(11)) > -1
                PicShape.TextFrame.TextRange.Replace(Chr(11), "")
            Loop

            ReplaceSpecialCharacters(PicShape)
            ' Leading and trailing CR, LF, vertical tab and tab are trimmed after entity
            ' replacement, and the final text, its length, font size and bullet style are then
            ' stored as tags on the shape.
            PicShape.TextFrame.TextRange.Text = PicShape.TextFrame.TextRange.Text.Trim(Chr(13), Chr(13), Chr(10), Chr(11), Chr(9))
            PicShape.Tags.Add("TextLength", PicShape.TextFrame.TextRange.Text.Length.ToString)
            PicShape.Tags.Add("FontSize", PicShape.TextFrame.TextRange.Font.Size.ToString)
            PicShape.Tags.Add("BulletType", PicShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString)
            PicShape.Tags.Add("AnswerText", PicShape.TextFrame.TextRange.Text)

            Dim iCurLoop As Integer
            Dim sLabelAlias As String = ""
            ' AnswersAlias lists each answer's alias, or its text when it has none, with DEL1
            ' between them; the two characters cut below are the final vbNewLine.
            For iCurLoop = 0 To CurSlideInfo.AnswerCount - 1 'Get answer aliases
                If CurSlideInfo.AnsAlias.Count > iCurLoop AndAlso Not CurSlideInfo.AnsAlias.Item(iCurLoop) = "" Then
                    sLabelAlias = sLabelAlias & CurSlideInfo.AnsAlias.Item(iCurLoop) & vbNewLine
                Else
                    sLabelAlias = sLabelAlias & CurSlideInfo.AnsText.Item(iCurLoop) & vbNewLine
                End If
            Next
            If Not sLabelAlias = "" And Not (CurSlideInfo.SType = "F" Or CurSlideInfo.SType = "E") Then
                sLabelAlias = sLabelAlias.Substring(0, sLabelAlias.Length - 2)
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("AnswersAlias", sLabelAlias.Replace(vbNewLine, m_oSettings.DEL1))
            Else
                If Not PicShape Is Nothing And Not PicShape.TextFrame.TextRange.Text = "" Then
                    PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("AnswersAlias", PicShape.TextFrame.TextRange.Text.Replace(vbNewLine, m_oSettings.DEL1))
                End If
            End If

            ' The ChartLabels tag written above is set again here, 0 for alias labels and 1
            ' otherwise.
            If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Aliases Then
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartLabels", 0)
            Else
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartLabels", 1)
            End If


            ' The chart object inside TPChart gets one bullet per paragraph of TPAnswers;
            ' Paragraphs(-1, -1) returns all paragraphs.
            Dim Chart As Microsoft.Office.Interop.Graph.Chart = PPApp.ActivePresentation.Slides.Item(CountStart).Shapes.Item("TPChart").OLEFormat.Object
            Dim sCIndex As String

            m_oCharts.SetBullets(CurSlide, Chart, PPApp.ActivePresentation.Slides.Item(CountStart).Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count, False, False)

            ' Colour indices come from the slide's own ChartColorIndices tag when set, else from
            ' the settings.
            If Not PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Item("ChartColorIndices") = "" Then
                sCIndex = PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Item("ChartColorIndices")
            Else
                sCIndex = m_oSettings.ChartColorIndices
            End If

            ' Chart colours follow the setting, and the ChartColors tag records the choice: 1 for
            ' user defined, 0 for colour scheme, 2 for correct/incorrect. The correct/incorrect
            ' mode reads the Values tag, which is why Values is written before this point.
            If m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.UserDefined Then
                m_oCharts.SetChartColors(Chart, Val(PPApp.ActivePresentation.Slides(CountStart).Shapes.Item("TPChart").Tags("ChartType")), sCIndex, 0)
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartColors", 1)
            ElseIf m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.ColorScheme Then
                m_oCharts.SetChartColors(Chart, Val(PPApp.ActivePresentation.Slides(CountStart).Shapes.Item("TPChart").Tags("ChartType")), "", 0)
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartColors", 0)
            ElseIf m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                m_oCharts.SetCorrectPoints(Chart, PPApp.ActivePresentation().Slides.Item(CountStart).Tags("Values"), Val(PPApp.ActivePresentation.Slides(CountStart).Shapes.Item("TPChart").Tags("ChartType")), sCIndex, 0)
                PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartColors", 2)
            End If


            ' When m_bQuestionPoint is set, m_sChartColors applies its own choice with the same
            ' tag numbers, replacing the one above, and a correct-answer indicator is added unless
            ' m_sCorrectAnsInd is the None text.
            If m_bQuestionPoint Then
                Select Case m_sChartColors
                    Case "Color Scheme"
                        m_oCharts.SetChartColors(Chart, Val(PPApp.ActivePresentation.Slides(CountStart).Shapes.Item("TPChart").Tags("ChartType")), "", 0)
                        PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartColors", 0)
                    Case "Correct Incorrect"
                        m_oCharts.SetCorrectPoints(Chart, PPApp.ActivePresentation().Slides.Item(CountStart).Tags("Values"), Val(PPApp.ActivePresentation.Slides(CountStart).Shapes.Item("TPChart").Tags("ChartType")), sCIndex, 0)
                        PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartColors", 2)
                    Case "User Defined"
                        m_oCharts.SetChartColors(Chart, Val(PPApp.ActivePresentation.Slides(CountStart).Shapes.Item("TPChart").Tags("ChartType")), sCIndex, 0)
                        PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("ChartColors", 1)
                End Select

                If Not m_sCorrectAnsInd = DISPLAYTEXT("None") Then
                    AddCorrectAnsInd(m_sCorrectAnsInd, CurSlide)
                End If
            End If

            ' Refresh and message pumping only on versions above 11; the chart's application is
            ' then updated, quit and released.
            If Val(PPApp.Version) > 11 Then
                Chart.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
            Chart.Application.Update()
            Chart.Application.Quit()

            ReleaseCOMObjects(Chart)

            ' Zero-based slides number their bullets with character codes from 48 upward:
            ' paragraph 1 gets 48, the digit 0, paragraph 2 gets the digit 1, and so on. Errors
            ' are ignored.
            If PPApp.ActivePresentation.Slides(CountStart).Tags("ZeroBased") = "True" Then
                Try
                    For ansCount As Integer = 1 To PPApp.ActivePresentation.Slides.Item(CountStart).Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                        PPApp.ActivePresentation.Slides.Item(CountStart).Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(ansCount, -1).ParagraphFormat.Bullet.Character = 47 + ansCount
                    Next
                Catch ex As Exception

                End Try
            End If

            xmlDoc = Nothing

            nodeTemp = Nothing
        End If

        ' Picture slides get the grouped choices from MakePicSlide and hide the text answers box;
        ' P goes through the template branch, so PicShape is set here.
        If CurSlideInfo.SType = "P" And CurSlideInfo.AnswerCount > 0 Then
            MakePicSlide(CurSlide, m_oSlides.GetBullets(False, Nothing))
            PicShape.Visible = MsoTriState.msoFalse
            PPApp.ActivePresentation.Slides.Item(CountStart).Tags.Add("PictureSlide", "True")
        End If
        ' Selects the last slide, then resets the record and re-enables the task-pane flag.
        PPApp.ActivePresentation.Slides.Item(PPApp.ActivePresentation.Slides.Count).Select()
        ClearCurInfo()
        m_bCreateTaskPane = True
        CurSlide = Nothing
        sSplit2 = Nothing
        QuesShape = Nothing
        PicShape = Nothing
        IsMultiResponse = False
        IsEssay = False
    End Sub

    ''' <summary>
    ''' Replaces HTML-style entities in a shape's text with characters directly in the text range,
    ''' which keeps the formatting ReplaceHTMLTags already set. Each loop repeats until its entity
    ''' no longer occurs. Named entities come first; the fractions and superscripts also set font
    ''' effects on the characters that replace them.
    ''' </summary>
    Private Sub ReplaceSpecialCharacters(ByVal oShape As Shape)
        Dim txtVar As TextRange

        oShape.TextFrame.TextRange.Replace("&lt;", "<")
        oShape.TextFrame.TextRange.Replace("&gt;", ">")

        ' Repeated so nested escapes collapse fully: "&amp;amp;" becomes "&amp;" and then "&".
        Do While oShape.TextFrame.TextRange.Text.IndexOf("&amp;") > -1
            oShape.TextFrame.TextRange.Replace("&amp;", "&")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&nbsp;") > -1
            oShape.TextFrame.TextRange.Replace("&nbsp;", " ")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&lt;") > -1
            oShape.TextFrame.TextRange.Replace("&lt;", "<")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&gt;") > -1
            oShape.TextFrame.TextRange.Replace("&gt;", ">")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&para;") > -1
            oShape.TextFrame.TextRange.Replace("&para;", ChrW(182))
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&deg;") > -1
            oShape.TextFrame.TextRange.Replace("&deg;", ChrW(176))
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&divide;") > -1
            oShape.TextFrame.TextRange.Replace("&divide;", ChrW(247))
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&pi;") > -1
            oShape.TextFrame.TextRange.Replace("&pi;", "π")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&radic;") > -1
            oShape.TextFrame.TextRange.Replace("&radic;", "√")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&#9553;") > -1
            oShape.TextFrame.TextRange.Replace("&#9553;", "৷")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&le;") > -1
            oShape.TextFrame.TextRange.Replace("&le;", "≤")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&ge;") > -1
            oShape.TextFrame.TextRange.Replace("&ge;", "≥")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&ne;") > -1
            oShape.TextFrame.TextRange.Replace("&ne;", "≠")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&cent;") > -1
            oShape.TextFrame.TextRange.Replace("&cent;", ChrW(162))
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&bull;") > -1
            oShape.TextFrame.TextRange.Replace("&bull;", "•")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&#8804;") > -1
            oShape.TextFrame.TextRange.Replace("&#8804;", "≤")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&asymp;") > -1
            oShape.TextFrame.TextRange.Replace("&asymp;", "≈")
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&#160;") > -1
            oShape.TextFrame.TextRange.Replace("&#160;", " ")
        Loop

        ' &frac12; becomes a superscript " 1", then "/", then a subscript "2". The steps are:
        ' "&fra" to " 1" gives " 1c12;", "c1" to "/" gives " 1/2;", and "2;" to "2" gives " 1/2".
        Do While oShape.TextFrame.TextRange.Text.IndexOf("&frac12;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&frac12;", , MsoTriState.msoTrue)
            txtVar = txtRange.Find("&fra", , MsoTriState.msoTrue)
            txtVar.Font.Superscript = MsoTriState.msoTrue
            txtVar.Replace("&fra", " 1")
            txtVar = Nothing
            txtVar = txtRange.Find("c1", , MsoTriState.msoTrue)
            txtVar.Replace("c1", "/")
            txtVar = Nothing
            txtVar = txtRange.Find("2;", , MsoTriState.msoTrue)
            txtVar.Font.Subscript = MsoTriState.msoTrue
            txtVar.Replace("2;", "2")
            txtVar = Nothing
            txtRange = Nothing
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&frac14;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&frac14;", , MsoTriState.msoTrue)
            txtVar = txtRange.Find("&fra", , MsoTriState.msoTrue)
            txtVar.Font.Superscript = MsoTriState.msoTrue
            txtVar.Replace("&fra", " 1")
            txtVar = Nothing
            txtVar = txtRange.Find("c1", , MsoTriState.msoTrue)
            txtVar.Replace("c1", "/")
            txtVar = Nothing
            txtVar = txtRange.Find("4;", , MsoTriState.msoTrue)
            txtVar.Font.Subscript = MsoTriState.msoTrue
            txtVar.Replace("4;", "4")
            txtVar = Nothing
            txtRange = Nothing
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&frac34;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&frac34;", , MsoTriState.msoTrue)
            txtVar = txtRange.Find("&fra", , MsoTriState.msoTrue)
            txtVar.Font.Superscript = MsoTriState.msoTrue
            txtVar.Replace("&fra", " 3")
            txtVar = Nothing
            txtVar = txtRange.Find("c3", , MsoTriState.msoTrue)
            txtVar.Replace("c3", "/")
            txtVar = Nothing
            txtVar = txtRange.Find("4;", , MsoTriState.msoTrue)
            txtVar.Font.Subscript = MsoTriState.msoTrue
            txtVar.Replace("4;", "4")
            txtVar = Nothing
            txtRange = Nothing
        Loop

        ' The found entity range is made superscript before the replacement, so the digit that
        ' replaces it keeps that setting; "m&sup2;" shows m with a raised 2.
        Do While oShape.TextFrame.TextRange.Text.IndexOf("&sup1;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&sup1;", , MsoTriState.msoTrue)
            txtRange.Font.Superscript = MsoTriState.msoTrue
            txtRange.Replace("&sup1;", "1")
            txtRange = Nothing
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&sup2;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&sup2;", , MsoTriState.msoTrue)
            txtRange.Font.Superscript = MsoTriState.msoTrue
            txtRange.Replace("&sup2;", "2")
            txtRange = Nothing
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&sup3;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&sup3;", , MsoTriState.msoTrue)
            txtRange.Font.Superscript = MsoTriState.msoTrue
            txtRange.Replace("&sup3;", "3")
            txtRange = Nothing
        Loop

        ' Curly quote entities become plain ones: both double quotes become a straight double
        ' quote, the left single one a backtick and the right single one an apostrophe.
        Do While oShape.TextFrame.TextRange.Text.IndexOf("&ldquo;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&ldquo;", , MsoTriState.msoTrue)
            txtRange.Replace("&ldquo;", Chr(34))
            txtRange = Nothing
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&rdquo;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&rdquo;", , MsoTriState.msoTrue)
            txtRange.Replace("&rdquo;", Chr(34))
            txtRange = Nothing
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&lsquo;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&lsquo;", , MsoTriState.msoTrue)
            txtRange.Replace("&lsquo;", "`")
            txtRange = Nothing
        Loop

        Do While oShape.TextFrame.TextRange.Text.IndexOf("&rsquo;") > -1
            Dim txtRange As TextRange = oShape.TextFrame.TextRange.Find("&rsquo;", , MsoTriState.msoTrue)
            txtRange.Replace("&rsquo;", "'")
            txtRange = Nothing
        Loop

        ' The numeric entities that have their own mapping above must stay ahead of this loop.
        ' Otherwise this loop turns them into ChrW of their decimal number instead. Example:
        ' &#233; becomes ChrW(233), an e with an acute accent.
        Dim iStart As Integer = oShape.TextFrame.TextRange.Text.IndexOf("&#")
        ' From each "&#" the text up to the next ";" is read. Digits only are turned into the
        ' character with that code and the search restarts at the start of the text; anything else
        ' is passed by searching from the next position. Example: "&#8211;" gives ChrW(8211),
        ' while "&#x41;" is not numeric and stays. A "&#" with no later ";" yields an empty string
        ' and is passed over.
        Do While iStart > -1
            Dim iLen As Integer = oShape.TextFrame.TextRange.Text.IndexOf(";", iStart) - iStart
            Dim sTemp As String = If(iLen > 0, oShape.TextFrame.TextRange.Text.Substring(iStart + 2, iLen - 2), "")
            If IsNumeric(sTemp) Then
                oShape.TextFrame.TextRange.Replace(oShape.TextFrame.TextRange.Text.Substring(iStart, iLen + 1), ChrW(CInt(sTemp)))
                iStart = oShape.TextFrame.TextRange.Text.IndexOf("&#")
            Else
                iStart = oShape.TextFrame.TextRange.Text.IndexOf("&#", iStart + 1)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Applies inline markup in a shape's text as real formatting. The text is parsed as XML inside
    ''' a question or answers wrapper; for each top-level element, the literal markup is found in
    ''' the shape, its formatting is set on the found range and its tags are removed, and after each
    ''' element the shape text is parsed again so later elements see the current text. The first
    ''' loop handles formatting elements and the second turns br tags into paragraph breaks; iIndex
    ''' counts passes across both loops.
    ''' </summary>
    Private Sub ReplaceHTMLTags(ByRef oShape As Shape, ByVal bTitle As Boolean)
        Dim txtRange As TextRange
        Dim NodeHTML As XmlNode
        Dim iIndex As Integer
        Dim NodeList As XmlNodeList

        Dim sTempPP As String = Chr(11)
        Dim xmlTemp As New XmlDocument

        If bTitle Then
            ' Vertical tabs are turned into paragraph breaks before parsing.
            xmlTemp.LoadXml("<question>" & oShape.TextFrame.TextRange.Text.Replace(sTempPP, Chr(13)) & "</question>")
            NodeHTML = xmlTemp.DocumentElement
        Else
            xmlTemp.LoadXml("<answers>" & oShape.TextFrame.TextRange.Text.Replace(sTempPP, Chr(13)) & "</answers>")
            NodeHTML = xmlTemp.DocumentElement
        End If

        'Also replace all brs with CrLf
        NodeList = NodeHTML.ChildNodes
        ' Only element markup keeps the loop going. It stops once InnerXml, with its br tags
        ' removed, equals InnerText with & re-escaped. Title and answer text both stop after 100
        ' passes.
        iIndex = 0
        While Not NodeHTML.InnerXml.Replace("<br />", "").Equals(NodeHTML.InnerText.Replace("&", "&amp;"))
            If iIndex > 100 Then
                Exit While
            End If

            iIndex += 1

            NodeList = NodeHTML.ChildNodes


            Dim nodeTemp As XmlNode
            For Each nodeTemp In NodeList
                txtRange = Nothing

                Dim sName As String = nodeTemp.Name
                Select Case sName
                    ' Picture markup is removed from titles only; the attributes are rebuilt with
                    ' double quotes, so the search matches markup written in that form.
                    Case "picture"
                        If bTitle Then
                            Dim attColl As XmlAttributeCollection = nodeTemp.Attributes
                            Dim attribute As XmlAttribute
                            Dim strAttributes As String = ""
                            For Each attribute In attColl
                                strAttributes = strAttributes & " " & attribute.Name & "=""" & attribute.Value & """"
                            Next attribute
                            strAttributes.Substring(0, strAttributes.Length - 1)
                            txtRange = oShape.TextFrame.TextRange.Find("<picture" & strAttributes & ">" & nodeTemp.InnerXml & "</picture>")
                            txtRange.Replace("<picture" & strAttributes & ">" & nodeTemp.InnerXml & "</picture>", "")
                            txtRange = Nothing

                        End If
                    ' A table is replaced by its text content, without cell structure; errors are
                    ' ignored.
                    Case "table"
                        Try
                            Dim strAttributes As String = "<table"
                            Dim attColl As XmlAttributeCollection = nodeTemp.Attributes
                            Dim attribute As XmlAttribute
                            For Each attribute In attColl
                                strAttributes = strAttributes & " " & attribute.Name & "=""" & attribute.Value & """"
                            Next

                            strAttributes = strAttributes & ">"
                            txtRange = oShape.TextFrame.TextRange.Find(strAttributes & nodeTemp.InnerXml & "</table>", , MsoTriState.msoTrue)
                            txtRange.Replace(strAttributes & nodeTemp.InnerXml & "</table>", nodeTemp.InnerText)
                            txtRange = Nothing

                        Catch ex As Exception

                        End Try
                    ' The found range, tags included, is made italic and the tags are then removed
                    ' from it.
                    Case "i"
                        txtRange = oShape.TextFrame.TextRange.Find("<i>" & nodeTemp.InnerXml & "</i>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            txtRange.Font.Italic = MsoTriState.msoTrue
                            txtRange.Replace("<i>", "", , MsoTriState.msoTrue)
                            txtRange.Replace("</i>", "", , MsoTriState.msoTrue)
                        End If
                        txtRange = Nothing
                    ' The number attribute selects a name from fonts. With a match, the range gets
                    ' that font and the opening tag, written with only number="n", and the closing
                    ' tag are removed. Without a match, all font tags inside the element's markup
                    ' are stripped and the text is kept.
                    Case "font"
                        'Look at attributes
                        Dim iNum As Integer = 0
                        Dim iSize As Integer = 0
                        Dim attColl As XmlAttributeCollection = nodeTemp.Attributes
                        Dim attribute As XmlAttribute
                        Dim fnt As Object

                        For Each attribute In attColl
                            If attribute.Name.Equals("number") Then
                                iNum = Convert.ToInt32(attribute.Value)
                            End If

                            If attribute.Name.Equals("size") Then
                                iSize = Convert.ToInt32(attribute.Value)
                            End If

                        Next attribute

                        Dim sFntName As String = ""
                        If Not fonts Is Nothing Then
                            For Each fnt In fonts
                                If iNum = fnt.number Then
                                    sFntName = fnt.name
                                End If
                            Next
                        End If

                        If Not sFntName = "" Then
                            txtRange = oShape.TextFrame.TextRange.Find("<font number=" & Chr(34) & iNum & Chr(34) & ">" & nodeTemp.InnerXml & "</font>", , MsoTriState.msoTrue)
                            If Not sFntName.Equals("") Then
                                txtRange.Font.Name = sFntName
                            End If
                            txtRange.Replace("<font number=" & Chr(34) & iNum & Chr(34) & ">", "", , MsoTriState.msoFalse)
                            txtRange.Replace("</font>", "", , MsoTriState.msoFalse)
                            txtRange = Nothing
                        Else
                            txtRange = oShape.TextFrame.TextRange.Find(nodeTemp.OuterXml, , MsoTriState.msoTrue)
                            If Not txtRange Is Nothing Then

                                Do While txtRange.Text.IndexOf("<font") >= 0
                                    Dim iLen As Integer = txtRange.Text.IndexOf(">", txtRange.Text.IndexOf("<font")) - txtRange.Text.IndexOf("<font")
                                    txtRange.Replace(txtRange.Text.Substring(txtRange.Text.IndexOf("<font"), iLen + 1), "")
                                Loop

                                Do While txtRange.Text.IndexOf("</font>") >= 0
                                    txtRange.Replace("</font>", "")
                                Loop


                            End If
                            txtRange = Nothing
                        End If

                    ' Equations are removed together with their content.
                    Case "equation"
                        txtRange = oShape.TextFrame.TextRange.Find("<equation>" & nodeTemp.InnerXml & "</equation>", , MsoTriState.msoTrue)
                        txtRange.Replace("<equation>" & nodeTemp.InnerXml & "</equation>", "")
                        txtRange = Nothing
                    Case "sup"
                        txtRange = oShape.TextFrame.TextRange.Find("<sup>" & nodeTemp.InnerXml & "</sup>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            txtRange.Font.Superscript = MsoTriState.msoTrue
                            txtRange.Replace("<sup>", "", , MsoTriState.msoFalse)
                            txtRange.Replace("</sup>", "", , MsoTriState.msoFalse)
                        End If
                        txtRange = Nothing
                    Case "sub"
                        txtRange = oShape.TextFrame.TextRange.Find("<sub>" & nodeTemp.InnerXml & "</sub>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            txtRange.Font.Subscript = MsoTriState.msoTrue
                            txtRange.Replace("<sub>", "")
                            txtRange.Replace("</sub>", "")
                        End If
                        txtRange = Nothing
                    ' Versions below 12 remove the bold tags within the found range; newer
                    ' versions replace on the whole shape text starting one character before the
                    ' range. When the exact "<b>inner</b>" is not found, the opening tag plus
                    ' inner text is found instead, made bold, and the next "</b>" in the text is
                    ' removed. Empty bold pairs around a paragraph break are removed at the end.
                    Case "b"
                        txtRange = oShape.TextFrame.TextRange.Find("<b>" & nodeTemp.InnerXml & "</b>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            If Val(PPApp.Version) < 12 Then
                                txtRange.Font.Bold = MsoTriState.msoTrue
                                txtRange.Replace("<b>", "")
                                txtRange.Replace("</b>", "")
                            Else
                                txtRange.Font.Bold = MsoTriState.msoTrue
                                oShape.TextFrame.TextRange.Replace("<b>", "", txtRange.Start - 1)
                                oShape.TextFrame.TextRange.Replace("</b>", "", txtRange.Start - 1)
                            End If
                        Else
                            txtRange = oShape.TextFrame.TextRange.Find("<b>" & nodeTemp.InnerXml, , MsoTriState.msoTrue)
                            If Not txtRange Is Nothing Then
                                txtRange.Font.Bold = MsoTriState.msoTrue
                                If Val(PPApp.Version) < 12 Then
                                    txtRange.Replace("<b>", "")
                                Else
                                    oShape.TextFrame.TextRange.Replace("<b>", "", txtRange.Start - 1)
                                End If
                                txtRange = oShape.TextFrame.TextRange.Find("</b>", , MsoTriState.msoTrue)

                                If Not txtRange Is Nothing Then
                                    If Val(PPApp.Version) < 12 Then
                                        txtRange.Replace("</b>", "")
                                    Else
                                        oShape.TextFrame.TextRange.Replace("</b>", "", txtRange.Start - 1)
                                    End If
                                End If
                            End If
                            txtRange = Nothing
                            'PowerPoint2007 Fix
                            If Val(PPApp.Version) < 12 Then
                                txtRange = oShape.TextFrame.TextRange.Find("<b>" & vbCrLf & "</b>", , MsoTriState.msoTrue)
                                If Not txtRange Is Nothing Then
                                    txtRange.Font.Bold = MsoTriState.msoTrue
                                    txtRange.Replace("<b>" & vbCrLf & "</b>", "")
                                End If
                            Else
                                txtRange = oShape.TextFrame.TextRange.Find("<b>" & vbCr & "</b>", , MsoTriState.msoTrue)
                                If Not txtRange Is Nothing Then
                                    txtRange.Font.Bold = MsoTriState.msoTrue
                                    oShape.TextFrame.TextRange.Replace("<b>" & vbCr & "</b>", "", txtRange.Start - 1)
                                End If
                            End If
                        End If
                        txtRange = Nothing
                    Case "u"
                        txtRange = oShape.TextFrame.TextRange.Find("<u>" & nodeTemp.InnerXml & "</u>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            txtRange.Font.Underline = MsoTriState.msoTrue
                            txtRange.Replace("<u>", "")
                            txtRange.Replace("</u>", "")
                        End If
                        txtRange = Nothing
                    ' ul tags are stripped from answers, keeping the list text; titles keep them.
                    Case "ul"
                        If Not bTitle Then
                            txtRange = oShape.TextFrame.TextRange.Find(nodeTemp.OuterXml, , MsoTriState.msoTrue)

                            If Not txtRange Is Nothing Then
                                Do While txtRange.Text.IndexOf("<ul") >= 0
                                    Dim iLen As Integer = txtRange.Text.IndexOf(">", txtRange.Text.IndexOf("<ul")) - txtRange.Text.IndexOf("<ul")
                                    txtRange.Replace(txtRange.Text.Substring(txtRange.Text.IndexOf("<ul"), iLen + 1), "")
                                Loop

                                Do While txtRange.Text.IndexOf("</ul>") >= 0
                                    txtRange.Replace("</ul>", "")
                                Loop
                            End If
                            txtRange = Nothing
                        End If
                End Select
                ' The shape text is parsed again after every element, inside an answers wrapper
                ' for titles and answers alike, with vertical tabs turned into CR LF or CR by
                ' version.
                If Val(PPApp.Version < 12) Then
                    xmlTemp.LoadXml("<answers>" & oShape.TextFrame.TextRange.Text.Replace(sTempPP, vbCrLf) & "</answers>")
                Else
                    xmlTemp.LoadXml("<answers>" & oShape.TextFrame.TextRange.Text.Replace(sTempPP, vbCr) & "</answers>")
                End If
                NodeHTML = xmlTemp.DocumentElement
            Next
            ' In answers holding escaped angle brackets, the node's children are replaced by its
            ' text with < and > swapped for *lt; and *gt;. This changes only the parsed node, not
            ' the shape, and leaves plain text, so the loop test that follows passes.
            If Not bTitle Then
                If NodeHTML.InnerXml.IndexOf("&lt;") > -1 Then
                    NodeHTML.InnerText = NodeHTML.InnerText.Replace("<", "*lt;")
                End If
                If NodeHTML.InnerXml.IndexOf("&gt;") > -1 Then
                    NodeHTML.InnerText = NodeHTML.InnerText.Replace(">", "*gt;")
                End If
            End If
        End While

        ' Each br element replaces one "<br />", one "<br>" and one "</br>" with a paragraph
        ' break, CR LF below version 12 and CR otherwise. Only titles are held to the 100-pass
        ' limit in this loop.
        Do While Not NodeHTML.InnerXml.Equals(NodeHTML.InnerText.Replace("&", "&amp;"))


            If bTitle = True Then
                If iIndex > 100 Then
                    Exit Do
                End If

                iIndex += 1
            End If

            NodeList = NodeHTML.ChildNodes


            For Each nodeTemp As XmlNode In NodeList
                txtRange = Nothing
                If nodeTemp.Name.Equals("br") Then
                    txtRange = oShape.TextFrame.TextRange.Find("<br />", , MsoTriState.msoTrue)
                    If Val(PPApp.Version) < 12 Then
                        If Not txtRange Is Nothing Then
                            txtRange.Replace("<br />", vbCrLf)
                        End If
                        txtRange = oShape.TextFrame.TextRange.Find("<br>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            txtRange.Replace("<br>", vbCrLf)
                        End If
                        txtRange = oShape.TextFrame.TextRange.Find("</br>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            txtRange.Replace("</br>", vbCrLf)
                        End If
                    Else
                        If Not txtRange Is Nothing Then
                            txtRange.Replace("<br />", vbCr)
                        End If
                        txtRange = oShape.TextFrame.TextRange.Find("<br>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            txtRange.Replace("<br>", vbCr)
                        End If
                        txtRange = oShape.TextFrame.TextRange.Find("</br>", , MsoTriState.msoTrue)
                        If Not txtRange Is Nothing Then
                            txtRange.Replace("</br>", vbCr)
                        End If
                    End If
                    txtRange = Nothing
                End If

                If Val(PPApp.Version) < 12 Then
                    xmlTemp.LoadXml("<answers>" & oShape.TextFrame.TextRange.Text.Replace(sTempPP, vbCrLf) & "</answers>")
                Else
                    xmlTemp.LoadXml("<answers>" & oShape.TextFrame.TextRange.Text.Replace(sTempPP, vbCr) & "</answers>")
                End If
                NodeHTML = xmlTemp.DocumentElement
            Next
            If Not bTitle Then
                If NodeHTML.InnerXml.IndexOf("&lt;") > -1 Then
                    NodeHTML.InnerText = NodeHTML.InnerText.Replace("<", "*lt;")
                End If
                If NodeHTML.InnerXml.IndexOf("&gt;") > -1 Then
                    NodeHTML.InnerText = NodeHTML.InnerText.Replace(">", "*gt;")
                End If
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Maps the localized indicator name to a CAIndicator value and adds that indicator through
    ''' m_oCAIndicators. It only acts on slides that have a SlideGUID tag, are not picture slides
    ''' and have a SlideType tag of Q, E or F; a name that matches no case leaves oCAID at the
    ''' enum's default value. Any error is ignored.
    ''' </summary>
    Private Sub AddCorrectAnsInd(ByVal CI As String, ByRef oSlide As Slide)
        Dim iNode As Integer
        Dim oCAID As CAnsIndicator.CAIndicator
        Try 'Adding Tpoint stuff
            iNode = 1
            Select Case CI
                Case DISPLAYTEXT("TBar-Rectangle")
                    oCAID = CAnsIndicator.CAIndicator.Rectangle
                Case DISPLAYTEXT("TBar-Checkmark")
                    oCAID = CAnsIndicator.CAIndicator.CheckMark
                Case DISPLAYTEXT("TBar-SmileyFace")
                    oCAID = CAnsIndicator.CAIndicator.Smiley
                Case DISPLAYTEXT("TBar-Star")
                    oCAID = CAnsIndicator.CAIndicator.Star
                Case DISPLAYTEXT("TBar-Arrow")
                    oCAID = CAnsIndicator.CAIndicator.Arrow
                Case DISPLAYTEXT("TBar-BlinkRec")
                    oCAID = CAnsIndicator.CAIndicator.RectBlink
            End Select
            If Not oSlide.Tags("SlideGUID") = "" And Not oSlide.Tags("PictureSlide") = "True" Then 'if it's the normal parser
                Select Case oSlide.Tags("SlideType")
                    Case "Q", "E", "F"
                        m_oCAIndicators.AddIndicator(oSlide, oCAID, "", False)
                End Select
            End If
        Catch ex As Exception
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Escapes text so it parses as XML while real tags still parse as markup. &amp; is escaped
    ''' first so the entities added after it are not escaped again; &lt; and &gt; are escaped only
    ''' next to a space or as "&lt;&gt;". Example: "x &lt; 5 &lt;&gt; y" becomes "x &amp;lt; 5
    ''' &amp;lt;&amp;gt; y", while "&lt;b&gt;y&lt;/b&gt;" is left alone.
    ''' </summary>
    Private Function replaceChars(ByVal sStr As String) As String
        sStr = sStr.Replace("&", "&amp;")
        sStr = sStr.Replace(" >", " &gt;")
        sStr = sStr.Replace("< ", "&lt; ")
        sStr = sStr.Replace("<>", "&lt;&gt;")
        Return sStr
    End Function

    Private Sub m_tmrFormat_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_tmrFormat.Tick

        ' Stopped first so the pass runs once for each Start.
        m_tmrFormat.Stop()

        Dim HasChart As Boolean = False
        Dim i, j As Integer
        ' Each slide in the range is selected and messages are pumped. Slides with a SlideGUID tag
        ' then have auto size on the question box turned off and back to shape-to-fit, waiting
        ' until PowerPoint reports it, before AdjustTextbox shrinks the title.
        For i = m_iStart To m_iStop
            PPApp.ActivePresentation.Slides.Item(i).Select() 'This is for PowerPoint2000
            System.Windows.Forms.Application.DoEvents()
            If Not PPApp.ActivePresentation.Slides.Item(i).Tags("SlideGUID") = "" Then
                PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPQuestion").TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
                Do While Not PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPQuestion").TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                    PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPQuestion").TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                    System.Windows.Forms.Application.DoEvents()
                Loop
                AdjustTextbox(PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPQuestion"), True)

                ' HasChart becomes True when any shape on the slide is named TPChart.
                For j = 1 To PPApp.ActivePresentation.Slides.Item(i).Shapes.Count
                    If PPApp.ActivePresentation.Slides.Item(i).Shapes.Item(j).Name = "TPChart" Then
                        HasChart = True
                        Exit For
                    End If
                Next
                'This is ridiculous, but if the user toggles the task pane from the normal view, the question shape fits, but gets cut off and the progress bar isn't moved to its new position because the question textbox hasn't finished resetting itself. This problem occured in a Qarrays native parser slide in a WMC presentation on a Win XP, 2007, 2003 computer.
                For j = 1 To PPApp.ActivePresentation.Slides.Item(i).Shapes.Count
                    If PPApp.ActivePresentation.Slides.Item(i).Shapes(j).Name = "TPAnswers" Then
                        PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPAnswers").TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
                        Do While Not PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPAnswers").TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                            PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPAnswers").TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                            System.Windows.Forms.Application.DoEvents()
                        Loop
                        ' The answers box gets the same auto-size reset and is shrunk by
                        ' AdjustTextbox, except when the chart's ChartType tag is 3 or 4.
                        If HasChart Then
                            If Not PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPChart").Tags("ChartType").ToString = "3" AndAlso Not PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPChart").Tags("ChartType").ToString = "4" Then
                                AdjustTextbox(PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPAnswers"), False)
                            End If
                        Else
                            AdjustTextbox(PPApp.ActivePresentation.Slides.Item(i).Shapes.Item("TPAnswers"), False)
                        End If
                        Exit For
                    End If
                Next
            End If

        Next i
        ' Ends the wait loop of the import that started the timer.
        m_bDone = True
    End Sub

    ''' <summary>
    ''' The question record filled by the readers. AnsText, AnsAlias, AnsValue and AnsFileName are
    ''' indexed by answer position and read in parallel by buildSlide; AnsInlineData holds base64
    ''' images by position. StandardsString holds entries of standard text and id joined by DEL3 and
    ''' separated by DEL1.
    ''' </summary>
    Public Structure TPSlide
        Dim QuesText As String 'Question Text
        Dim QuesAlias As String 'Question Alias
        Dim QuesFileName As String 'Question File Name
        Dim QuesImagePos As String 'Question Image Position
        ''' <summary>
        ''' Question id from the source; when empty, buildSlide stores a new GUID as the QuestionID
        ''' tag.
        ''' </summary>
        Dim QID As String
        ''' <summary>
        ''' One-letter slide type; empty is built as a template slide only while exVOn is False.
        ''' </summary>
        Dim SType As String
        Dim STopic As String
        Dim STopicID As String
        ''' <summary>
        ''' Number of responses allowed; 1 after ClearCurInfo, and capped at AnswerCount when
        ''' buildSlide stores it.
        ''' </summary>
        Dim MultiResponse As Integer
        ''' <summary>
        ''' Number of answers; it picks the template slide in buildSlide and the layout in
        ''' GetShapeSize.
        ''' </summary>
        Dim AnswerCount As Integer
        Dim AnsText As ArrayList
        Dim AnsAlias As ArrayList
        Dim AnsValue As ArrayList
        Dim AnsFileName As ArrayList
        Dim AnsInlineData As ArrayList
        Dim StandardsString As String

    End Structure
End Class
End Namespace
