' Builds the hidden PowerPoint template file that the import parser works from, and gathers
' question data from parsed XML into CurSlideInfo. The constructor clears the current slide info
' and, unless told to skip, calls CreateTemplates. CreateTemplates writes parser.pptx (PowerPoint
' newer than version 11) or parser.ppt under the user app-data path, but only when that file is
' missing or Update forces a rebuild. GetNodeInfo walks an XML node and its descendants
' recursively, appending text, answers, aliases, values, file names and standards to the shared
' CurSlideInfo, where values accumulate until it is cleared. GetShapeSize turns the gathered
' AnswerCount into a fixed size and position table, and AdjustTextbox shrinks a shape's font until
' it fits a height limit.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class ZipParser

    Private exVOn As Boolean = False
    ''' <summary>
    ''' Shared accumulator that GetNodeInfo fills and GetShapeSize reads through AnswerCount; its
    ''' lists only grow here, so it has to be reset before another question is gathered.
    ''' </summary>
    Public CurSlideInfo As New TPSlide
    ''' <summary>
    ''' Localized prompt text, looked up once when the parser is constructed.
    ''' </summary>
    Public Prompt As String = DISPLAYTEXT("Parser-strPromptImport")
    Private CurPath As String = ""
    Public Button As DialogResult = DialogResult.No
    Private CurFontName As String = "Times New Roman"
    Private m_bDone As Boolean = False
    ''' <summary>
    ''' Timer whose events this class can handle; the constructor sets its interval to 3000 ms, but
    ''' nothing in this file starts it.
    ''' </summary>
    Private WithEvents m_tmrFormat As New Timer
    Private m_bLoadString As Boolean = False
    Private iSkipped As Integer = 0
    Private m_bFirstRow As Boolean = False
    Private m_iRow As Integer = 0
    Private m_iCol As Integer = 0
    Private inRespCond As Boolean = False
    Private oSlides As New ArrayList()
    Private iSlideCnt As Integer = 0
    Private bRespondus As Boolean = False
    Private bD2L As Boolean = False
    Private iMatching As Integer = 0
    Private iAlgorithmic As Integer = 0
    Private iMultipleChoice As Integer = 0
    Private iMultipleResponse As Integer = 0
    Private iTrueFalse As Integer = 0
    Private iFillInBlank As Integer = 0
    Private iEssay As Integer = 0
    Private iQuestionCount As Integer = 0
    ''' <summary>
    ''' Per-user roaming application data folder with a fixed subfolder appended, computed once at
    ''' construction.
    ''' </summary>
    Public ExtractPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\DraleZa\ZipParserTemp"
    Private bValidSlide As Boolean = False
    Private bMatching As Boolean = False
    Private bAlgorithmic As Boolean = False

    ''' <summary>
    ''' ClearCurInfo runs before any template work; passing True skips CreateTemplates, so no
    ''' PowerPoint presentation is opened or saved during construction.
    ''' </summary>
    Sub New(ByVal SkipTemplateCheck As Boolean)
        Me.m_tmrFormat.Interval = 3000  '3 seconds
        ClearCurInfo()
        If SkipTemplateCheck = False Then
            CreateTemplates()
        End If

    End Sub
    ''' <summary>
    ''' Ensures the parser template presentation exists on disk. With Update False an existing file
    ''' is left alone, and the only effect is toggling m_bCreateTaskPane. With Update True the file
    ''' for the current format is deleted first, so it is rebuilt.
    ''' </summary>
    Public Sub CreateTemplates(Optional ByVal Update As Boolean = False)
        ' Held False for the whole run and set back to True only at the last line, so an exception
        ' before then leaves it False.
        m_bCreateTaskPane = False
        Dim bCheck As Boolean = False
        'Need this to prevent an Application crash on some computers, keep normal view
        If PPApp.Presentations.Count <> 0 Then
            ' Only checked when a presentation is open, since ActiveWindow needs one; bCheck
            ' records the switch so the view can be put back after a template is built.
            If (PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter) Then
                PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                bCheck = True
            End If
        End If


        Dim oTempPres As PowerPoint.Presentation
        ' Update deletes only the file for the current PowerPoint format; a template in the other
        ' format stays on disk.
        If Update = True Then
            If (Val(PPApp.Version) > 11) Then
                If File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then
                    File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx")
                End If
            Else
                If File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then
                    File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt")
                End If
            End If
        End If

        ' Val reads the leading number of the version string, so "12.0" gives 12 and selects the
        ' .pptx template, while "11.0" gives 11 and selects .ppt.
        If (Val(PPApp.Version) > 11) Then
            If Not File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then
                ' A visible presentation is opened first when none exist, because after the save
                ' the key is read back from PPApp.ActivePresentation, which needs one.
                If PPApp.Presentations.Count = 0 Then
                    PPApp.Presentations.Add()
                End If
                ' Opened without a window so the user does not see it, and tagged so it can be
                ' told apart as the parser template.
                oTempPres = PPApp.Presentations.Add(False)
                oTempPres.Tags.Add("ParserTemplate", "True")
                Dim oProgressBar As New frmProgress
                oProgressBar.lblCaption.Text = DISPLAYTEXT("Parser-ProgressConfig")
                oProgressBar.PBar.Maximum = 10
                oProgressBar.Show()
                ' Lets the progress form paint before the slide inserts run on the same thread.
                Application.DoEvents()

                ' Slide1: Single MC
                oProgressBar.PBar.Value = 1
                ' The nine inserts differ only in the second argument, which steps from 2 to 10;
                ' the progress value is raised before each one and reaches the Maximum of 10 after
                ' the last.
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide2: Multiple MC
                oProgressBar.PBar.Value = 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide3: Single TF
                oProgressBar.PBar.Value = 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide4: Multiple TF
                oProgressBar.PBar.Value = 4
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide5: Short Answer
                oProgressBar.PBar.Value = 5
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide6: Statement
                oProgressBar.PBar.Value = 6
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide7: Poll
                oProgressBar.PBar.Value = 7
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide7: Algorithmic
                oProgressBar.PBar.Value = 8
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide8: Matching
                oProgressBar.PBar.Value = 9
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                oProgressBar.PBar.Value = 10
                ' The key is taken from the hidden presentation's tags while it is saved, with
                ' m_bIgnoreActivate raised around SaveAs, and is then restored from whichever
                ' presentation is active afterwards.
                m_sCurrentTPKey = oTempPres.Tags("taskpanekey")
                m_bIgnoreActivate = True
                oTempPres.SaveAs(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", Microsoft.Office.Interop.PowerPoint.PpSaveAsFileType.ppSaveAsDefault, Microsoft.Office.Core.MsoTriState.msoTriStateMixed)
                m_bIgnoreActivate = False
                m_sCurrentTPKey = PPApp.ActivePresentation.Tags.Item("taskpanekey")
                oTempPres.Close()
                ' The COM reference is released only after Close, because Close still goes through
                ' it.
                ReleaseCOMObjects(oTempPres)
                'Make the parser file hidden just to prevent accidental deletion
                File.SetAttributes(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", FileAttributes.Hidden)
                oProgressBar.Close()
                ' The view is restored only when a template was actually built; if the file
                ' already existed, the window stays in the normal view set above.
                If bCheck Then
                    If (Val(PPApp.Version) > 11) Then
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                    Else
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter
                    End If

                End If
            End If
        Else

            ' Same steps as the .pptx branch, for PowerPoint version 11 and older, saving
            ' parser.ppt instead.
            If Not File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then
                If PPApp.Presentations.Count = 0 Then
                    PPApp.Presentations.Add()
                End If
                oTempPres = PPApp.Presentations.Add(False)
                oTempPres.Tags.Add("ParserTemplate", "True")
                Dim oProgressBar As New frmProgress
                oProgressBar.lblCaption.Text = DISPLAYTEXT("Parser-ProgressConfig")
                oProgressBar.PBar.Maximum = 10
                oProgressBar.Show()
                Application.DoEvents()

                ' Slide1: Single MC
                oProgressBar.PBar.Value = 1
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide2: Multiple MC
                oProgressBar.PBar.Value = 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide3: Single TF
                oProgressBar.PBar.Value = 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide4: Multiple TF
                oProgressBar.PBar.Value = 4
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide5: Short Answer
                oProgressBar.PBar.Value = 5
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide6: Statement
                oProgressBar.PBar.Value = 6
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide7: Poll
                oProgressBar.PBar.Value = 7
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide7: Algorithmic
                oProgressBar.PBar.Value = 8
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                ' Slide8: Matching
                oProgressBar.PBar.Value = 9
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, oTempPres, True, True, Nothing, 0, False, False, Nothing)
                oProgressBar.PBar.Value = 10
                m_sCurrentTPKey = oTempPres.Tags("taskpanekey")
                m_bIgnoreActivate = True
                oTempPres.SaveAs(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", Microsoft.Office.Interop.PowerPoint.PpSaveAsFileType.ppSaveAsDefault, Microsoft.Office.Core.MsoTriState.msoTriStateMixed)
                m_bIgnoreActivate = False
                m_sCurrentTPKey = PPApp.ActivePresentation.Tags.Item("taskpanekey")
                oTempPres.Close()
                ReleaseCOMObjects(oTempPres)
                'Make the parser file hidden just to prevent accidental deletion
                File.SetAttributes(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", FileAttributes.Hidden)
                oProgressBar.Close()
                ' In this branch the version is 11 or lower, so the slide sorter view switched off
                ' at the start is put back.
                If bCheck Then
                    If (Val(PPApp.Version) > 11) Then
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                    Else
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter
                    End If
                End If
            End If
        End If

        m_bCreateTaskPane = True
    End Sub

    ''' <summary>
    ''' Recursively collects one question's data from NewNode and all its descendants into
    ''' CurSlideInfo in document order, since each node's own name and attributes are handled before
    ''' its children are visited. With UseAlias True, question and answer text come from the alias
    ''' attribute instead of the inner XML. Nothing is reset here, so repeated calls keep appending.
    ''' </summary>
    Private Sub GetNodeInfo(ByVal NewNode As XmlNode, Optional ByVal UseAlias As Boolean = False)
        'We are just going to load a string here so we do not
        'actually add the questions to the collection here,
        'just find out what question types we have and their
        'properties
        Dim ChildCol As XmlNodeList
        Dim ChildNode As XmlNode
        Dim Attr As XmlAttribute
        Dim attcol As XmlAttributeCollection
        Dim sStandardID As String
        Dim standardDesc As String
        Dim stateNum As String
        Select Case NewNode.Name
            Case "question"
                If UseAlias = True Then
                    ' Carriage returns become spaces and the text is wrapped in question tags
                    ' before it is stored.
                    CurSlideInfo.QuesText = "<question>" & NewNode.Attributes.Item("alias").Value.Replace(vbCr, " ") & "</question>"
                Else
                    ' InnerXml keeps any child markup in the stored text, and those child nodes
                    ' are still walked again by the recursive call below.
                    CurSlideInfo.QuesText = "<question>" & NewNode.InnerXml.Replace(vbCr, " ") & "</question>"
                End If
            Case "topic"
                CurSlideInfo.STopic = NewNode.InnerText

            Case "answer"
                'Need to identify the first answer for alias's
                If UseAlias = True Then
                    If CurSlideInfo.AnswerCount = 0 Then
                        CurSlideInfo.AnsText.Add(NewNode.Attributes.Item("alias").Value.Replace(vbCr, " "))
                    Else
                        CurSlideInfo.AnsText.Add(NewNode.Attributes.Item("alias").Value.Replace(vbCr, " "))
                    End If
                Else
                    ' Each answer node adds exactly one AnsText entry and one to AnswerCount, so
                    ' the two stay equal.
                    If CurSlideInfo.AnswerCount = 0 Then
                        CurSlideInfo.AnsText.Add(NewNode.InnerXml.Replace(vbCr, " "))

                    Else
                        CurSlideInfo.AnsText.Add(NewNode.InnerXml.Replace(vbCr, " "))
                    End If
                End If
                CurSlideInfo.AnswerCount += 1
            Case "standard"
                ' Any failure while reading a standard is swallowed, so one bad standard node does
                ' not stop the rest of the walk.
                Try

                    If Not NewNode.Attributes("id") Is Nothing Then
                        sStandardID = NewNode.Attributes("id").Value
                        ' Ids shorter than 8 characters are kept as they are. A
                        ' case-insensitive prefix is stripped, so "standard12" becomes "12".
                        If sStandardID.Length >= 8 AndAlso sStandardID.Substring(0, 8).ToUpper = "STANDARD" Then
                            sStandardID = sStandardID.Substring(8)
                        End If
                    Else
                        ' A standard without an id attribute is recorded with the id NA.
                        sStandardID = "NA"
                    End If

                    ' Entries are joined with DEL1, and each entry pairs text and id with DEL3.
                    ' Example: text Algebra with id standard12 gives Algebra + DEL3 + 12; a second
                    ' standard, Geometry with no id, then appends DEL1 + Geometry + DEL3 + NA.
                    If Not CurSlideInfo.StandardsString = "" Then
                        CurSlideInfo.StandardsString += m_oSettings.DEL1 & NewNode.InnerText & m_oSettings.DEL3 & sStandardID
                    Else
                        CurSlideInfo.StandardsString = NewNode.InnerText & m_oSettings.DEL3 & sStandardID
                    End If
                Catch ex As Exception

                End Try

        End Select
        standardDesc = ""
        stateNum = ""
        ' Attributes is Nothing for text and other non-element nodes, which the recursion also
        ' reaches, hence the check.
        attcol = NewNode.Attributes
        If Not attcol Is Nothing Then
            For Each Attr In attcol
                'Label the type properly
                Select Case Attr.Name
                    ' Any node other than question that carries alias adds to AnsAlias, not only
                    ' answer nodes.
                    Case "alias"
                        If NewNode.Name = "question" Then
                            CurSlideInfo.QuesAlias = Attr.Value
                        Else
                            CurSlideInfo.AnsAlias.Add(Attr.Value)
                        End If

                    Case "value"
                        If NewNode.Name = "answer" Then
                            CurSlideInfo.AnsValue.Add(Attr.Value)
                        End If
                    Case "filename"
                        'These can be one of two things - either a saved bmp filename or as inline
                        'question data (more common when pasted from word)
                        If NewNode.Name = "question" Then
                            CurSlideInfo.QuesFileName = Attr.Value
                        Else
                            CurSlideInfo.AnsFileName.Add(Attr.Value)
                        End If
                    ' imageposition and bmpdata are taken from whatever node carries them; a later
                    ' imageposition overwrites QuesImagePos, while bmpdata values are appended.
                    Case "imageposition"
                        CurSlideInfo.QuesImagePos = Attr.Value
                    Case "bmpdata"
                        CurSlideInfo.AnsInlineData.Add(Attr.Value)
                    ' The meaning of id depends on the node name: on slide it gives QID, on topic
                    ' it gives STopicID.
                    Case "id"
                        If NewNode.Name = "slide" Then
                            CurSlideInfo.QID = Attr.Value
                        ElseIf NewNode.Name = "topic" Then
                            CurSlideInfo.STopicID = Attr.Value
                        ElseIf NewNode.Name = "standard" Then
                            'This is the ID given in MC files
                            standardDesc = Attr.Value
                        End If
                    Case "type"
                        If NewNode.Name = "slide" Then
                            CurSlideInfo.SType = Attr.Value
                        End If
                    ' A value that is not an integer is ignored, and MultiResponse keeps its
                    ' previous value.
                    Case "multiresponse"
                        Try
                            CurSlideInfo.MultiResponse = Convert.ToInt32(Attr.Value)
                        Catch ex As Exception

                        End Try
                    Case "statenum"
                        'This is the ID given in MC files
                        stateNum = Attr.Value
                End Select
            Next
        End If

        ' Children are visited in order with the same UseAlias flag, so nested answers are
        ' collected in the order they appear.
        If NewNode.HasChildNodes Then
            ChildCol = NewNode.ChildNodes
            For Each ChildNode In ChildCol
                'cycle through each child node to get more info
                GetNodeInfo(ChildNode, UseAlias)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Shrinks the text of CurShape step by step until the shape's height is at most 132 points for
    ''' a title or 307 otherwise, stopping early once the font is 8 points or less. Each pass
    ''' switches the frame to shape-to-fit autosize, so Height follows the new text size before the
    ''' loop test runs again.
    ''' </summary>
    Private Sub AdjustTextbox(ByVal CurShape As PowerPoint.Shape, ByVal IsTitle As Boolean)

        Dim iMaxHeight As Integer
        If IsTitle Then
            iMaxHeight = 132
        Else
            iMaxHeight = 307
        End If
        Do While CurShape.Height > iMaxHeight

            If CurShape.TextFrame.TextRange.Font.Size <= 8 Then
                Exit Sub
            End If
            'This will decrease the font size in the text frame until it fits
            Dim CurFontSize As Integer = GetNextSize(CurShape.TextFrame.TextRange.Font.Size)
            CurShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
            CurShape.TextFrame.TextRange.Font.Size = CurFontSize
            If IsTitle Then
                ' Titles are pinned 5 points from the top on every pass, since resizing can move
                ' them.
                CurShape.Top = 5
            End If
            ' Lets pending messages run before Height is read again by the loop test.
            Application.DoEvents()
        Loop

    End Sub
    ''' <summary>
    ''' Chooses a layout for CurSlideInfo.AnswerCount answers. It writes the shape height and width
    ''' through the ByRef arguments and returns one row per answer holding two coordinates. Counts
    ''' from 2 to 10 have fixed tables; any other count, including 0, 1 and more than 10, returns
    ''' Nothing with a 50 by 50 size, so a caller must check for Nothing before indexing.
    ''' </summary>
    Private Function GetShapeSize(ByRef CurHeight As Single, ByRef CurWidth As Single) As Single(,)
        Select Case CurSlideInfo.AnswerCount
            Case 2
                'One answer on each half of the slide
                CurHeight = 120
                CurWidth = 324
                ' Array bounds are inclusive in Visual Basic, so PosArray(1, 1) holds two answers
                ' with two coordinates each.
                Dim PosArray(1, 1) As Single
                PosArray(0, 0) = 168
                PosArray(0, 1) = 36
                PosArray(1, 0) = 322
                PosArray(1, 1) = 36
                Return PosArray
            Case 3
                '1 and 2 on left, 3 on right
                CurHeight = 90
                CurWidth = 150
                ' Answers 1 and 3 share the second coordinate 42 and answer 2 takes 246, while the
                ' first coordinate steps by 96 from 162 to 354.
                Dim PosArray(2, 1) As Single
                PosArray(0, 0) = 162
                PosArray(0, 1) = 42
                PosArray(1, 0) = 258
                PosArray(1, 1) = 246
                PosArray(2, 0) = 354
                PosArray(2, 1) = 42
                Return PosArray
            Case 4
                'Two on each half
                CurHeight = 120
                CurWidth = 155
                ' Four answers form a 2 by 2 block from the first coordinates 162 and 324 and the
                ' second coordinates 30 and 234.
                Dim PosArray(3, 1) As Single
                PosArray(0, 0) = 162
                PosArray(0, 1) = 30
                PosArray(1, 0) = 162
                PosArray(1, 1) = 234
                PosArray(2, 0) = 324
                PosArray(2, 1) = 30
                PosArray(3, 0) = 324
                PosArray(3, 1) = 234
                Return PosArray
            Case 5
                CurHeight = 72
                CurWidth = 119
                ' Five answers use the outer positions 30 and 270 in the first and last rows, plus
                ' one position at 150, midway between them, in the middle row.
                Dim PosArray(4, 1) As Single
                PosArray(0, 0) = 168
                PosArray(0, 1) = 30
                PosArray(1, 0) = 168
                PosArray(1, 1) = 270
                PosArray(2, 0) = 270
                PosArray(2, 1) = 150
                PosArray(3, 0) = 366
                PosArray(3, 1) = 30
                PosArray(4, 0) = 366
                PosArray(4, 1) = 270
                Return PosArray
            Case 6
                'Two on each row
                CurHeight = 72
                CurWidth = 119
                ' Six answers form three rows at 168, 270 and 372 (steps of 102), each with second
                ' coordinates 54 and 258.
                Dim PosArray(5, 1) As Single
                PosArray(0, 0) = 168
                PosArray(0, 1) = 54
                PosArray(1, 0) = 168
                PosArray(1, 1) = 258
                PosArray(2, 0) = 270
                PosArray(2, 1) = 54
                PosArray(3, 0) = 270
                PosArray(3, 1) = 258
                PosArray(4, 0) = 372
                PosArray(4, 1) = 54
                PosArray(5, 0) = 372
                PosArray(5, 1) = 258
                Return PosArray
            Case 7
                CurHeight = 60
                CurWidth = 84
                ' Seven, eight and nine answers share one 3 by 3 grid whose first coordinate steps
                ' by 96 (168, 264, 360) and second by 120 (42, 162, 282). Fewer answers fill fewer
                ' cells in the same order, so the seventh answer sits alone at (360, 42).
                Dim PosArray(6, 1) As Single
                PosArray(0, 0) = 168
                PosArray(0, 1) = 42
                PosArray(1, 0) = 168
                PosArray(1, 1) = 162
                PosArray(2, 0) = 168
                PosArray(2, 1) = 282
                PosArray(3, 0) = 264
                PosArray(3, 1) = 42
                PosArray(4, 0) = 264
                PosArray(4, 1) = 162
                PosArray(5, 0) = 264
                PosArray(5, 1) = 282
                PosArray(6, 0) = 360
                PosArray(6, 1) = 42
                Return PosArray
            Case 8
                CurHeight = 60
                CurWidth = 84
                Dim PosArray(7, 1) As Single
                PosArray(0, 0) = 168
                PosArray(0, 1) = 42
                PosArray(1, 0) = 168
                PosArray(1, 1) = 162
                PosArray(2, 0) = 168
                PosArray(2, 1) = 282
                PosArray(3, 0) = 264
                PosArray(3, 1) = 42
                PosArray(4, 0) = 264
                PosArray(4, 1) = 162
                PosArray(5, 0) = 264
                PosArray(5, 1) = 282
                PosArray(6, 0) = 360
                PosArray(6, 1) = 42
                PosArray(7, 0) = 360
                PosArray(7, 1) = 162
                Return PosArray
            Case 9
                'Three on each row
                CurHeight = 60
                CurWidth = 84
                Dim PosArray(8, 1) As Single
                PosArray(0, 0) = 168
                PosArray(0, 1) = 42
                PosArray(1, 0) = 168
                PosArray(1, 1) = 162
                PosArray(2, 0) = 168
                PosArray(2, 1) = 282
                PosArray(3, 0) = 264
                PosArray(3, 1) = 42
                PosArray(4, 0) = 264
                PosArray(4, 1) = 162
                PosArray(5, 0) = 264
                PosArray(5, 1) = 282
                PosArray(6, 0) = 360
                PosArray(6, 1) = 42
                PosArray(7, 0) = 360
                PosArray(7, 1) = 162
                PosArray(8, 0) = 360
                PosArray(8, 1) = 282
                Return PosArray
            Case 10
                CurHeight = 60
                CurWidth = 84
                ' Ten answers tighten the first coordinate to steps of 84 starting at 150, which
                ' adds a fourth row at 402 holding only the tenth answer at (402, 42).
                Dim PosArray(9, 1) As Single
                PosArray(0, 0) = 150
                PosArray(0, 1) = 42
                PosArray(1, 0) = 150
                PosArray(1, 1) = 162
                PosArray(2, 0) = 150
                PosArray(2, 1) = 282
                PosArray(3, 0) = 234
                PosArray(3, 1) = 42
                PosArray(4, 0) = 234
                PosArray(4, 1) = 162
                PosArray(5, 0) = 234
                PosArray(5, 1) = 282
                PosArray(6, 0) = 318
                PosArray(6, 1) = 42
                PosArray(7, 0) = 318
                PosArray(7, 1) = 162
                PosArray(8, 0) = 318
                PosArray(8, 1) = 282
                PosArray(9, 0) = 402
                PosArray(9, 1) = 42
                Return PosArray

            Case Else
                'Too many answers to fit on template
                CurHeight = 50
                CurWidth = 50

                ' The 50 by 50 size is still written back to the caller even though no position
                ' table is returned.
                Return Nothing
        End Select
    End Function

End Class
End Namespace
