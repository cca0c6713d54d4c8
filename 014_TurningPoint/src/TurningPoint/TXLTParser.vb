' Builds PowerPoint slides from an exported question archive. parseTestXML unzips the archive and
' loads export.xml. For each question it calls getNodeInfo to fill the shared CurSlideInfo
' structure, buildSlide to create and tag a slide from it, and ClearCurInfo to reset it before the
' next question. buildSlide copies slides from a hidden template presentation that createTemplates
' saves in the user data folder, and MakePicSlide places answer pictures taken from a Word
' document through Word automation. When the export holds embedded WordprocessingML tables,
' parseTestXML rewrites each slide's text run by run to keep its formatting, and a one-shot Forms
' timer then shrinks the text boxes.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.PowerPoint.PpViewType
Imports System.Xml
Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop
Imports System.Environment
Imports System.Timers
Imports System.Threading

Namespace TurningPoint
Public Class TXLTParser

    ''' <summary>
    ''' Holds the parsed data of one question. getNodeInfo fills the single shared instance
    ''' CurSlideInfo, buildSlide and MakePicSlide read it, and ClearCurInfo resets it. The three
    ''' must run in that order for each question, or lists and flags from the previous question
    ''' carry into the next one.
    ''' </summary>
    Structure TPSlide
        ''' <summary>
        ''' buildSlide turns vertical tabs (Chr 11) in this text into paragraph marks. The text also
        ''' becomes the QuestionAlias tag when QuesAlias is empty.
        ''' </summary>
        Dim QuesText As String
        ''' <summary>
        ''' Read from the question element's alias attribute without a presence check, so that
        ''' attribute must exist on every question element.
        ''' </summary>
        Dim QuesAlias As String
        Dim QuesFileName As String
        Dim QuesImagePos As String
        ''' <summary>
        ''' These values are written to the CorrectPointValue and IncorrectPointValue tags. Val
        ''' parses the cvalue and ivalue attributes, so text without leading digits gives 0, and a
        ''' missing attribute falls back to the presentation settings.
        ''' </summary>
        Dim QuesCorPointValue As Double
        Dim QuesIncorPointValue As Double
        ''' <summary>
        ''' Set only from the question's picture attribute. When it is true, buildSlide calls
        ''' MakePicSlide and hides the answer text, and parseTestXML leaves the slide's text as
        ''' buildSlide wrote it.
        ''' </summary>
        Dim bIsPictureSlide As Boolean
        ''' <summary>
        ''' True for source type N, which getNodeInfo maps to F. buildSlide then passes the
        ''' keywords, split on semicolons, to InsertNewSlide and does not write the Keywords tag.
        ''' </summary>
        Dim bIsNumericResponse As Boolean 'added for Version 4.1
        ''' <summary>
        ''' Written to the QuestionID tag. When it is empty, buildSlide substitutes a new GUID with
        ''' its dashes removed, which is 32 hexadecimal characters.
        ''' </summary>
        Dim QID As String
        ''' <summary>
        ''' Holds the type code after getNodeInfo's mapping: U and T become Q, S becomes E, N
        ''' becomes F, and a true demo attribute gives D. buildSlide chooses the slide kind from
        ''' this code, and H or an empty code makes it skip the question.
        ''' </summary>
        Dim SType As String
        Dim STopic As String
        Dim STopicID As String
        ''' <summary>
        ''' Copied into the NumResponses tag when it is above 0; otherwise AnswerCount is used.
        ''' ClearCurInfo starts it at 1.
        ''' </summary>
        Dim MultiResponse As Integer
        ''' <summary>
        ''' Taken from the answers element's count attribute, not from the number of answer
        ''' children. It is the loop bound over the answer lists and selects the template slide,
        ''' number AnswerCount - 1.
        ''' </summary>
        Dim AnswerCount As Integer
        ''' <summary>
        ''' AnsText, AnsAlias and AnsValue are parallel per-answer lists indexed 0 to AnswerCount -
        ''' 1. AnsAlias only gets an entry for answers that have an alias attribute, yet buildSlide
        ''' reads it by the same index as AnsText, so each answer needs that attribute, even if
        ''' empty.
        ''' </summary>
        Dim AnsText As ArrayList
        Dim AnsAlias As ArrayList
        Dim AnsValue As ArrayList
        ''' <summary>
        ''' Holds one entry per answer that carries a filename attribute. MakePicSlide looks up each
        ''' entry in the Word objects document and places its picture, so this count, not
        ''' AnswerCount, decides how many pictures are added.
        ''' </summary>
        Dim AnsFileName As ArrayList
        Dim AnsInlineData As ArrayList
        ''' <summary>
        ''' Keyword text, taken only for E and F slides. It is stored as the Keywords tag or, for
        ''' numeric response, split on semicolons and passed to InsertNewSlide.
        ''' </summary>
        Dim Keywords As String 'Added Keywords for FreeForm
        ''' <summary>
        ''' Gets one entry per keywords element. buildSlide writes the Values tag from it only when
        ''' it holds exactly one entry.
        ''' </summary>
        Dim KeywordValue As ArrayList
        ''' <summary>
        ''' Text of the last child of the standards element, with bell and carriage-return
        ''' characters removed and DEL2 separators replaced by DEL1.
        ''' </summary>
        Dim Standards As String
    End Structure


#Region "Class Variables"

    ''' <summary>
    ''' Fires 3000 ms after parseTestXML starts it; the interval is set in New. The tick handler
    ''' stops the timer first, so each parse formats its slide range once.
    ''' </summary>
    Dim WithEvents m_tmrFormat As New System.Windows.Forms.Timer()

    Dim iTot As Integer
    ''' <summary>
    ''' m_iStart and m_iStop give the inclusive, 1-based range of slides the timer tick formats. The
    ''' range runs from the slide count before the parse plus one to the slide count after it.
    ''' </summary>
    Dim m_iStart As Integer
    Dim m_iStop As Integer
    ''' <summary>
    ''' Handshake between parseTestXML and the timer tick. The parse loop pumps messages while this
    ''' is False, and the tick sets it True when formatting ends.
    ''' </summary>
    Dim m_bDone As Boolean = False


    ''' <summary>
    ''' The one TPSlide shared by getNodeInfo, buildSlide, MakePicSlide and ClearCurInfo. New calls
    ''' ClearCurInfo so its ArrayLists exist before the first getNodeInfo adds to them.
    ''' </summary>
    Dim CurSlideInfo As New TPSlide
    Dim CurPath As String = ""
    ''' <summary>
    ''' Tracks whether MakePicSlide has opened the hidden Word instance and document below. They
    ''' stay open across questions until parseTestXML's Finally block closes them and clears this
    ''' flag.
    ''' </summary>
    Dim bImageDocOpen As Boolean = False

    Dim WordApp As Microsoft.Office.Interop.Word.Application
    Dim oDoc As Microsoft.Office.Interop.Word.Document

    ''' <summary>
    ''' iSkipped counts questions that buildSlide declined (type H or an empty type) for the message
    ''' at the end of a parse. bSkipQuesBuild tells the table loop there is no new slide to restyle,
    ''' and the loop clears it again.
    ''' </summary>
    Dim iSkipped As Integer = 0
    Dim bSkipQuesBuild As Boolean = False

#End Region

#Region "Parser Code"

    ''' <summary>
    ''' Asks whether to append to the open presentation, forces a template rebuild, unzips the file
    ''' into the temp folder and loads export.xml. When xmlsupport is true it walks WordprocessingML
    ''' tables inside cdata elements, building one slide per xltable and then restyling that slide's
    ''' text run by run. Otherwise it builds one slide per slide element. Both paths call
    ''' getNodeInfo, buildSlide and ClearCurInfo in that order, then restore the window's view.
    ''' </summary>
    Public Sub parseTestXML(ByVal filename As String)

        Dim counter As Integer
        Dim CurSize As Integer = 0
        Dim StartNumber As Integer
        Dim CurPos As Integer = 0

        ' Pending run-format flags. A w:rPr element sets them, and the next w:t applies each one
        ' and clears it, so formatting is one-shot per run. A run with no properties falls back to
        ' the document default font and black.
        Dim TopLevel As Boolean = False
        Dim TextLevel As Boolean = False
        Dim Color As Boolean = False
        Dim Font As Boolean = False
        Dim Bold As Boolean = False
        Dim Italic As Boolean = False
        Dim Superscript As Boolean = False
        Dim Subscript As Boolean = False

        Dim sSessionID As String = ""
        Dim bCheckUnderline As Boolean = False
        Dim vertAlign As String = ""
        Dim ColorArr As String = ""
        Dim tmpRed As String = ""
        Dim tmpGreen As String = ""
        Dim tmpBlue As String = ""
        Dim DefaultFont As String = ""
        Dim FontName As String = ""
        Dim RealRed As Integer = 0
        Dim RealGreen As Integer = 0
        Dim RealBlue As Integer = 0

        Dim xmlDoc As New XmlDocument()
        Dim TPFrm As frmProgress
        Dim Curview As PpViewType
        Dim XMLNode As XmlElement
        Dim CurXMLNode As XmlElement
        Dim xmlCT As XmlElement
        Dim xmlText As XmlElement

        Dim xmlQue As XmlNodeList

        Dim PPTPSlide As Microsoft.Office.Interop.PowerPoint.Slide
        Dim PPTPShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim PPTPShape2 As Microsoft.Office.Interop.PowerPoint.Shape
        Dim clrBlack As String = ""

        'count
        Dim iCount As Integer

        ' res counts the question tables found and is incremented before use. The n-th table is
        ' therefore paired with child n of the root's ChildNodes, which is index 1 for the first
        ' table; the root's first child is never passed to getNodeInfo this way.
        Dim res As Integer

        'open timestamp progress bar
        TPFrm = New frmProgress()

        ' When any presentation is open, the user chooses between appending to the active
        ' presentation and creating a new one. With none open, a new windowed presentation is
        ' always created, which also makes it the active one.
        Dim NewPresentation As Microsoft.Office.Interop.PowerPoint.Presentation


        'determine if we should create a new presentation or add to existing
        If PPApp.Presentations.Count > 0 Then
            Dim Response As Windows.Forms.DialogResult
            Response = TPMessageBox(DISPLAYTEXT("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            If Response = Windows.Forms.DialogResult.Yes Then
                'add to existing
                NewPresentation = PPApp.ActivePresentation
            Else
                'create new presentation
                NewPresentation = PPApp.Presentations.Add(MsoTriState.msoTrue)
            End If
        Else
            'create new presentation
            NewPresentation = PPApp.Presentations.Add(MsoTriState.msoTrue)
        End If

        'create templates
        createTemplates(True)

        'get last view
        Curview = PpViewType.ppViewNormal
        ' Reset for each parse, because buildSlide only ever increments it.
        iSkipped = 0
        ' Number of the first slide this parse will add, taken before any slide is built. It
        ' becomes m_iStart for the timer's formatting pass.
        StartNumber = PPApp.ActivePresentation.Slides.Count + 1

        'double check to see if last parse was successful
        Call DeleteFiles(m_oSettings.GetPath(Settings.TurningPointPaths.Temp), False, False)

        'Unzip export file
        UnZipFile(filename, m_oSettings.GetPath(Settings.TurningPointPaths.Temp), True)

        ' Keeps the input file's folder including its trailing backslash, so folder\name.ext gives
        ' folder\. A name without a backslash gives an empty string, because LastIndexOf returns
        ' -1 and the substring length becomes 0.
        CurPath = filename.Substring(0, filename.LastIndexOf("\") + 1)

        ' With no resolver, DTDs and external entities referenced by export.xml are not fetched
        ' while the file loads.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\export.xml")

        res = 0

        'loop through all sessions in xml file
        XMLNode = xmlDoc.DocumentElement

        xmlQue = XMLNode.ChildNodes

        'get the attributes for the session
        If XMLNode.HasAttribute("id") Then
            ' The root's id attribute, or an empty string when it is absent, is stored as the
            ' presentation's SessionID tag.
            sSessionID = XMLNode.Attributes.GetNamedItem("id").Value.ToString()
        End If

        NewPresentation.Tags.Add("SessionID", sSessionID)
        ' Replaces the ppViewNormal default with the window's actual view, so the end of the Try
        ' block can restore it after slides were selected and built.
        Curview = PPApp.ActiveWindow.ViewType

        iCount = 0

        'update progress bar text and increment
        TPFrm.lblCaption.Text = DISPLAYTEXT("Parser-ProgressBuild")
        'set max
        TPFrm.PBar.Value = 0
        Dim iTotal As Integer
        If XMLNode.HasAttribute("count") Then
            ' The root's count attribute sets the progress bar maximum. Without that attribute the
            ' bar keeps the maximum it was designed with.
            iTotal = System.Int32.Parse(XMLNode.Attributes.GetNamedItem("count").Value)
            TPFrm.PBar.Maximum = iTotal
        End If

        'show the timestamp progress bar
        TPFrm.Show()
        ' Lets the progress form paint before the long synchronous work starts.
        System.Windows.Forms.Application.DoEvents()


        ' The xmlsupport attribute must exist, because GetNamedItem returns Nothing for a missing
        ' name. Its string value is converted by VB's Boolean rules, so True or a nonzero number
        ' selects the table path.
        Try
        If XMLNode.Attributes.GetNamedItem("xmlsupport").Value Then

            Dim rowCounter As Integer = 0
            Dim rCounter As Integer = 0
            ' One reusable document object. Each CDATA section's text replaces its content through
            ' LoadXml.
            Dim XMLDocX As New XmlDocument()
            XMLDocX.XmlResolver = Nothing
            Dim nsmgr As XmlNamespaceManager
            Dim data As XmlCDataSection
            Dim inner As String
            Dim xmlBody As XmlElement
            Dim Table As XmlElement
            Dim Row As XmlElement
            Dim Cell As XmlElement
            Dim Pgraph As XmlElement
            Dim CSection As XmlElement
            Dim CFeature As XmlElement
            Dim Feature As Object
            Dim TextEle As Object
            Dim CXMLFeaturesEle As XmlElement


            For Each CurXMLNode In XMLNode.ChildNodes
                If CurXMLNode.Name = "cdata" Then
                    ' The loop variable is typed as XmlCDataSection, so every child of a cdata
                    ' element is expected to be a CDATA section holding a complete
                    ' WordprocessingML document.
                    For Each data In CurXMLNode.ChildNodes

                        inner = data.InnerText

                        XMLDocX.LoadXml(inner)

                        nsmgr = New XmlNamespaceManager(XMLDocX.NameTable)
                        ' Binds the w and wx prefixes to the namespaces used by the embedded
                        ' documents, so the XPath queries below match their elements.
                        nsmgr.AddNamespace("w", "http://schemas.microsoft.com/office/word/2003/wordml")
                        nsmgr.AddNamespace("wx", "http://schemas.microsoft.com/office/word/2003/auxHint")

                        ' The root's office attribute picks where the tables live: 11 means the
                        ' body's wx:sect child, and 12 means the body itself. Any other value
                        ' leaves xmlBody as it was.
                        If Val(XMLNode.Attributes.GetNamedItem("office").Value) = 11 Then
                            xmlBody = XMLDocX.DocumentElement.SelectSingleNode("w:body/wx:sect", nsmgr)
                        ElseIf Val(XMLNode.Attributes.GetNamedItem("office").Value) = 12 Then
                            xmlBody = XMLDocX.DocumentElement.SelectSingleNode("w:body", nsmgr)
                        End If
                        ' Runs without a wx:font property get this default font, read from the
                        ' ascii attribute of w:defaultFonts, which must be present in every
                        ' embedded document.
                        DefaultFont = XMLDocX.SelectSingleNode("w:wordDocument/w:fonts/w:defaultFonts", nsmgr).Attributes.GetNamedItem("w:ascii").Value
                        For Each Table In xmlBody.ChildNodes
                            If Table.Name = "w:tbl" Then
                                If Table.HasAttribute("xltable") Then
                                    ' Only tables whose xltable attribute converts to True become
                                    ' questions. Each one consumes the next root child through
                                    ' getNodeInfo and builds at most one slide.
                                    If Table.Attributes.GetNamedItem("xltable").Value Then
                                        'process single question table
                                        iCount += 1
                                        TPFrm.PBar.Value = iCount
                                        res += 1
                                        getNodeInfo(xmlQue(res))
                                        ' buildSlide either appends a slide or sets
                                        ' bSkipQuesBuild. The styling below assumes the newly
                                        ' built slide is the presentation's last slide.
                                        buildSlide(CurSlideInfo.bIsNumericResponse)
                                        If Not bSkipQuesBuild Then

                                            'goto new slide
                                            counter = NewPresentation.Slides.Count
                                            PPTPSlide = NewPresentation.Slides(counter)
                                            ' Picture slides keep the text buildSlide wrote. For
                                            ' other slides, the TPAnswers and TPQuestion shapes
                                            ' are found by name and emptied, so the runs below can
                                            ' rebuild their text with the source formatting.
                                            If Not CurSlideInfo.bIsPictureSlide Then
                                                For na As Integer = 1 To PPTPSlide.Shapes.Count
                                                    If PPTPSlide.Shapes(na).Name = "TPAnswers" Then
                                                        PPTPShape = PPTPSlide.Shapes(na)
                                                        PPTPShape.TextFrame.TextRange.Text = ""
                                                    ElseIf PPTPSlide.Shapes(na).Name = "TPQuestion" Then
                                                        PPTPShape2 = PPTPSlide.Shapes(na)
                                                        PPTPShape2.TextFrame.TextRange.Text = ""

                                                    End If
                                                Next
                                                rowCounter = 0
                                                ' rowCounter numbers the table's w:tr rows from 1.
                                                ' rCounter numbers the cells within a row from 1,
                                                ' and only even cells are read.
                                                For Each Row In Table.ChildNodes
                                                    If Row.Name = "w:tr" Then
                                                        rowCounter += 1
                                                        rCounter = 1
                                                        For Each Cell In Row.ChildNodes
                                                            If Cell.Name = "w:tc" Then
                                                                ' With cells A, B, C and D in a row, only B and D
                                                                ' are read; the odd cells are never inserted.
                                                                If rCounter Mod 2 = 0 Then
                                                                    For Each Pgraph In Cell.ChildNodes
                                                                        If Pgraph.Name = "w:p" Then
                                                                            ' Each child of a w:p is treated as a run. The run's
                                                                            ' own children are properties (w:rPr), text (w:t),
                                                                            ' pictures (w:pict), or wrappers that are searched
                                                                            ' one level deeper.
                                                                            For Each CSection In Pgraph.ChildNodes()
                                                                                For Each CFeature In CSection.ChildNodes
                                                                                    ' Properties only set the pending flags. Nothing is
                                                                                    ' applied until the run's text arrives.
                                                                                    If CFeature.Name = "w:rPr" Then
                                                                                        For Each Feature In CFeature.ChildNodes
                                                                                            If Feature.Name = "w:color" Then
                                                                                                Color = True
                                                                                                ColorArr = Feature.Attributes.GetNamedItem("w:val").Value
                                                                                            ElseIf Feature.Name = "wx:font" Then
                                                                                                Font = True
                                                                                                FontName = Feature.Attributes.GetNamedItem("wx:val").Value
                                                                                            ElseIf Feature.Name = "w:b" Then
                                                                                                Bold = True
                                                                                            ElseIf Feature.Name = "w:i" Then
                                                                                                Italic = True
                                                                                            ElseIf Feature.Name = "w:u" Then
                                                                                                bCheckUnderline = True
                                                                                            ElseIf Feature.Name = "w:vertAlign" Then
                                                                                                'Get superscript and subscript...
                                                                                                vertAlign = Feature.Attributes.GetNamedItem("w:val").Value
                                                                                                If vertAlign = "superscript" Then
                                                                                                    Superscript = True
                                                                                                ElseIf vertAlign = "subscript" Then
                                                                                                    Subscript = True
                                                                                                End If
                                                                                            End If
                                                                                        Next


                                                                                    ElseIf CFeature.Name = "w:t" Then
                                                                                        ' The cell's xlquestion or xlanswer attribute
                                                                                        ' decides which shape receives the text; a cell with
                                                                                        ' neither attribute inserts nothing.
                                                                                        If Cell.HasAttribute("xlquestion") AndAlso Cell.Attributes.GetNamedItem("xlquestion").Value Then
                                                                                            If PPTPShape2.TextFrame.TextRange.Text = "" Then
                                                                                                ' CurPos is the current text length with paragraph
                                                                                                ' marks (Chr 13) counted, since they are characters,
                                                                                                ' and the new run is
                                                                                                ' selected from CurPos + 1 for CurSize characters.
                                                                                                ' For example, "Ab", a paragraph mark, then "c"
                                                                                                ' gives CurPos 4, so the next inserted run starts at
                                                                                                ' character 5.
                                                                                                CurPos = 0
                                                                                            Else
                                                                                                CurPos = PPTPShape2.TextFrame.TextRange.Text.Length
                                                                                            End If
                                                                                            ' InsertAfter appends at the end of the frame. Then
                                                                                            ' the slide, the shape, the whole text and finally
                                                                                            ' the new characters are selected in turn, because
                                                                                            ' all the formatting below acts on the window
                                                                                            ' selection. Characters is 1-based, hence CurPos +
                                                                                            ' 1.
                                                                                            PPTPShape2.TextFrame.TextRange.InsertAfter(CFeature.InnerText)
                                                                                            CurSize = CFeature.InnerText.Length
                                                                                            PPTPSlide.Select()
                                                                                            PPTPShape2.Select(MsoTriState.msoTrue)
                                                                                            PPApp.ActiveWindow.Selection.ShapeRange.TextFrame.TextRange.Select()
                                                                                            PPApp.ActiveWindow.Selection.ShapeRange.TextFrame.TextRange.Characters((CurPos + 1), CurSize).Select()
                                                                                        ElseIf Cell.HasAttribute("xlanswer") AndAlso Cell.Attributes.GetNamedItem("xlanswer").Value Then
                                                                                            If PPTPShape.TextFrame.TextRange.Text = "" Then
                                                                                                CurPos = 0
                                                                                            Else
                                                                                                CurPos = PPTPShape.TextFrame.TextRange.Text.Length
                                                                                            End If
                                                                                            PPTPShape.TextFrame.TextRange.InsertAfter(CFeature.InnerText)
                                                                                            CurSize = CFeature.InnerText.Length
                                                                                            PPTPSlide.Select()
                                                                                            PPTPShape.Select(MsoTriState.msoTrue)
                                                                                            PPApp.ActiveWindow.Selection.ShapeRange.TextFrame.TextRange.Select()
                                                                                            PPApp.ActiveWindow.Selection.ShapeRange.TextFrame.TextRange.Characters((CurPos + 1), CurSize).Select()
                                                                                        End If
                                                                                        ' Clears attributes the new run may inherit from the
                                                                                        ' text before it. Any error from these resets is
                                                                                        ' ignored, and formatting continues.
                                                                                        Try
                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Bold = MsoTriState.msoFalse
                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Italic = MsoTriState.msoFalse
                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Underline = MsoTriState.msoFalse
                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Superscript = MsoTriState.msoFalse
                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Subscript = MsoTriState.msoFalse
                                                                                        Catch ex As Exception
                                                                                        End Try
                                                                                        If (TopLevel = True) Then
                                                                                            TopLevel = False
                                                                                        Else
                                                                                            ' A font from the run's wx:font is applied once and
                                                                                            ' then cleared; otherwise the document default font
                                                                                            ' is used. In both cases the same name also goes
                                                                                            ' into the ASCII and other-script name slots.
                                                                                            If Font = True Then
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Name = FontName
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.NameAscii = FontName
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.NameOther = FontName
                                                                                                Font = False
                                                                                            Else
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Name = DefaultFont
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.NameAscii = DefaultFont
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.NameOther = DefaultFont

                                                                                            End If
                                                                                            If Color = True Then
                                                                                                ' w:val holds six hex digits in red, green, blue
                                                                                                ' order, and each pair is read through &H. For
                                                                                                ' example, FF8000 gives 255, 128 and 0 for RGB.
                                                                                                tmpRed = ColorArr(0) & ColorArr(1)
                                                                                                tmpGreen = ColorArr(2) & ColorArr(3)
                                                                                                tmpBlue = ColorArr(4) & ColorArr(5)
                                                                                                RealRed = CLng("&H" & tmpRed)
                                                                                                RealGreen = CLng("&H" & tmpGreen)
                                                                                                RealBlue = CLng("&H" & tmpBlue)
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Color.RGB = RGB(RealRed, RealGreen, RealBlue)
                                                                                                Color = False
                                                                                            Else
                                                                                                ' Runs without a color are set to black, since every
                                                                                                ' pair of 000000 reads as 0.
                                                                                                clrBlack = "000000"
                                                                                                tmpRed = clrBlack(0) & clrBlack(1)
                                                                                                tmpGreen = clrBlack(2) & clrBlack(3)
                                                                                                tmpBlue = clrBlack(4) & clrBlack(4)
                                                                                                RealRed = CLng("&H" & tmpRed)
                                                                                                RealGreen = CLng("&H" & tmpGreen)
                                                                                                RealBlue = CLng("&H" & tmpBlue)
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Color.RGB = RGB(RealRed, RealGreen, RealBlue)
                                                                                            End If

                                                                                            ' Bold, italic and underline are each switched on
                                                                                            ' only when their flag was set. Each flag is then
                                                                                            ' cleared for the next run.
                                                                                            If Bold = True Then
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Bold = MsoTriState.msoTrue
                                                                                                Bold = False
                                                                                            End If

                                                                                            If Italic = True Then
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Italic = MsoTriState.msoTrue
                                                                                                Italic = False
                                                                                            End If

                                                                                            If bCheckUnderline = True Then
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Underline = MsoTriState.msoTrue
                                                                                                bCheckUnderline = False
                                                                                            End If

                                                                                            ' When both script flags are pending, only
                                                                                            ' superscript is applied, and the subscript flag
                                                                                            ' stays set for the next run. With neither pending,
                                                                                            ' both attributes are turned off.
                                                                                            If Superscript = True Then
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Superscript = MsoTriState.msoTrue
                                                                                                Superscript = False
                                                                                            ElseIf Subscript = True Then
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Subscript = MsoTriState.msoTrue
                                                                                                Subscript = False
                                                                                            Else
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Superscript = MsoTriState.msoFalse
                                                                                                PPApp.ActiveWindow.Selection.TextRange.Font.Subscript = MsoTriState.msoFalse
                                                                                            End If
                                                                                            PPApp.ActiveWindow.Selection.Unselect()

                                                                                        End If
                                                                                    ElseIf CFeature.Name = "w:pict" Then
                                                                                        'word in a pict
                                                                                        Try
                                                                                            For Each Feature In CFeature.ChildNodes
                                                                                                If Feature.Name = "v:shape" Then
                                                                                                    For Each TextEle In Feature.ChildNodes
                                                                                                        If TextEle.Name = "v:textbox" Then
                                                                                                            TextLevel = True
                                                                                                        End If
                                                                                                    Next
                                                                                                End If
                                                                                            Next
                                                                                        Catch ex As Exception
                                                                                            TextLevel = False
                                                                                        End Try
                                                                                    Else
                                                                                        ' Other elements are searched one level deeper for
                                                                                        ' w:t and w:rPr, so text wrapped in another element
                                                                                        ' still reaches the slide. The text of each w:t
                                                                                        ' found is inserted on its own.
                                                                                        For Each Feature In CFeature.ChildNodes
                                                                                            For Each TextEle In Feature.ChildNodes
                                                                                                If TextEle.Name = "w:t" Then
                                                                                                    If Cell.HasAttribute("xlquestion") AndAlso Cell.Attributes.GetNamedItem("xlquestion").Value Then
                                                                                                        If PPTPShape2.TextFrame.TextRange.Text = "" Then
                                                                                                            CurPos = 0
                                                                                                        Else
                                                                                                            CurPos = PPTPShape2.TextFrame.TextRange.Text.Length
                                                                                                        End If
                                                                                                        PPTPShape2.TextFrame.TextRange.InsertAfter(TextEle.InnerText)
                                                                                                        CurSize = TextEle.InnerText.Length
                                                                                                        PPTPSlide.Select()
                                                                                                        PPTPShape2.Select(MsoTriState.msoTrue)
                                                                                                        PPApp.ActiveWindow.Selection.ShapeRange.TextFrame.TextRange.Select()
                                                                                                        PPApp.ActiveWindow.Selection.ShapeRange.TextFrame.TextRange.Characters((CurPos + 1), CurSize).Select()
                                                                                                    ElseIf Cell.HasAttribute("xlanswer") AndAlso Cell.Attributes.GetNamedItem("xlanswer").Value Then
                                                                                                        If PPTPShape.TextFrame.TextRange.Text = "" Then
                                                                                                            CurPos = 0
                                                                                                        Else
                                                                                                            CurPos = PPTPShape.TextFrame.TextRange.Text.Length
                                                                                                        End If
                                                                                                        PPTPShape.TextFrame.TextRange.InsertAfter(TextEle.InnerText)
                                                                                                        CurSize = TextEle.InnerText.Length
                                                                                                        PPTPSlide.Select()
                                                                                                        PPTPShape.Select(MsoTriState.msoTrue)
                                                                                                        PPApp.ActiveWindow.Selection.ShapeRange.TextFrame.TextRange.Select()
                                                                                                        PPApp.ActiveWindow.Selection.ShapeRange.TextFrame.TextRange.Characters((CurPos + 1), CurSize).Select()
                                                                                                    End If

                                                                                                    If TopLevel = True Then
                                                                                                        'do not format
                                                                                                    Else
                                                                                                        If Font = True Then
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Name = FontName
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.NameAscii = FontName
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.NameOther = FontName
                                                                                                            Font = False
                                                                                                        Else
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Name = DefaultFont
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.NameAscii = DefaultFont
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.NameOther = DefaultFont

                                                                                                        End If
                                                                                                        If Color = True Then
                                                                                                            tmpRed = ColorArr(0) & ColorArr(1)
                                                                                                            tmpGreen = ColorArr(2) & ColorArr(3)
                                                                                                            tmpBlue = ColorArr(4) & ColorArr(5)
                                                                                                            RealRed = CLng("&H" & tmpRed)
                                                                                                            RealGreen = CLng("&H" & tmpGreen)
                                                                                                            RealBlue = CLng("&H" & tmpBlue)
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Color.RGB = RGB(RealRed, RealGreen, RealBlue)
                                                                                                            Color = False
                                                                                                        Else
                                                                                                            clrBlack = "000000"
                                                                                                            tmpRed = clrBlack(0) & clrBlack(1)
                                                                                                            tmpGreen = clrBlack(2) & clrBlack(3)
                                                                                                            tmpBlue = clrBlack(4) & clrBlack(4)
                                                                                                            RealRed = CLng("&H" & tmpRed)
                                                                                                            RealGreen = CLng("&H" & tmpGreen)
                                                                                                            RealBlue = CLng("&H" & tmpBlue)
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Color.RGB = RGB(RealRed, RealGreen, RealBlue)
                                                                                                        End If
                                                                                                        If Bold = True Then
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Bold = MsoTriState.msoTrue
                                                                                                            Bold = False
                                                                                                        End If

                                                                                                        If Italic = True Then
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Italic = MsoTriState.msoTrue
                                                                                                            Italic = False
                                                                                                        End If

                                                                                                        If bCheckUnderline = True Then
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Underline = MsoTriState.msoTrue
                                                                                                            bCheckUnderline = False
                                                                                                        End If
                                                                                                        If Superscript = True Then
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Superscript = MsoTriState.msoTrue
                                                                                                            Superscript = False
                                                                                                        ElseIf Subscript = True Then
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Subscript = MsoTriState.msoTrue
                                                                                                            Subscript = False
                                                                                                        Else
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Superscript = MsoTriState.msoFalse
                                                                                                            PPApp.ActiveWindow.Selection.TextRange.Font.Subscript = MsoTriState.msoFalse
                                                                                                        End If
                                                                                                        PPApp.ActiveWindow.Selection.Unselect()
                                                                                                    End If
                                                                                                ElseIf TextEle.Name = "#significant-whitespace" Then
                                                                                                    ' Whitespace-only nodes add the wrapper's whole text
                                                                                                    ' to the answer shape, but only once that shape
                                                                                                    ' already has text, so leading blanks are dropped.
                                                                                                    If PPTPShape.TextFrame.TextRange.Text <> "" Then
                                                                                                        PPTPShape.TextFrame.TextRange.InsertAfter(CFeature.InnerText)
                                                                                                    End If
                                                                                                ElseIf TextEle.name = "w:rPr" Then
                                                                                                    ' A nested w:rPr sets the same pending flags as a
                                                                                                    ' direct one. The flags are used by the next w:t
                                                                                                    ' found.
                                                                                                    For Each CXMLFeaturesEle In TextEle.ChildNodes
                                                                                                        If CXMLFeaturesEle.Name = "w:color" Then
                                                                                                            Color = True
                                                                                                            ColorArr = CXMLFeaturesEle.Attributes.GetNamedItem("w:val").Value
                                                                                                        ElseIf CXMLFeaturesEle.Name = "wx:font" Then
                                                                                                            Font = True
                                                                                                            FontName = CXMLFeaturesEle.Attributes.GetNamedItem("wx:val").Value
                                                                                                        ElseIf CXMLFeaturesEle.Name = "w:b" Then
                                                                                                            Bold = True
                                                                                                        ElseIf CXMLFeaturesEle.Name = "w:i" Then
                                                                                                            Italic = True
                                                                                                        ElseIf CXMLFeaturesEle.Name = "w:u" Then
                                                                                                            bCheckUnderline = True
                                                                                                        ElseIf CXMLFeaturesEle.Name = "w:vertAlign" Then
                                                                                                            'Get superscript and subscript...
                                                                                                            vertAlign = CXMLFeaturesEle.Attributes.GetNamedItem("w:val").Value
                                                                                                            If vertAlign = "superscript" Then
                                                                                                                Superscript = True
                                                                                                            ElseIf vertAlign = "subscript" Then
                                                                                                                Subscript = True
                                                                                                            End If
                                                                                                        End If
                                                                                                    Next
                                                                                                End If
                                                                                            Next
                                                                                        Next

                                                                                    End If
                                                                                Next
                                                                            Next
                                                                        End If
                                                                    Next

                                                                    ' After each read cell in the second and later rows,
                                                                    ' a paragraph mark is appended to the answer shape,
                                                                    ' so each answer row ends its own paragraph. The
                                                                    ' first row adds none, so three rows add two marks.
                                                                    If rowCounter > 1 Then
                                                                        'Insert a paragraph Return-AKA: Character(13)
                                                                        PPTPShape.TextFrame.TextRange.InsertAfter(Chr(13))
                                                                    End If
                                                                End If
                                                                rCounter += 1
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            End If
                                        Else
                                            ' Clears the flag buildSlide set for a skipped
                                            ' question, so the next table is styled normally.
                                            bSkipQuesBuild = False
                                        End If

                                        ' Resets the shared question data before the next table's
                                        ' getNodeInfo call.
                                        ClearCurInfo()
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If

            Next

            ' The skipped count replaces the {1} placeholder in the display text before the
            ' message is shown.
            If iSkipped > 0 Then
                ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT.Item("Parser-MsgSkipped").ToString.Replace("{1}", iSkipped.ToString), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

            m_iStart = StartNumber
            m_iStop = PPApp.ActivePresentation.Slides.Count
            ' m_bDone is cleared before the timer starts. The loop that follows pumps messages,
            ' which is what lets the Forms timer tick run on this thread, and it ends only when
            ' the tick sets m_bDone to True.
            m_bDone = False
            'update progress text
            TPFrm.lblCaption.Text = DISPLAYTEXT("Parser-ProgessDblChk")

            'start timer
            m_tmrFormat.Start()

            'wait until done
            While m_bDone = False
                'give this thread a chance to process the timer
                System.Windows.Forms.Application.DoEvents()
            End While

            nsmgr = Nothing
            data = Nothing
            inner = Nothing
            XMLDocX = Nothing
            xmlBody = Nothing
            Table = Nothing
            Row = Nothing
            Cell = Nothing
            Pgraph = Nothing
            CSection = Nothing
            CFeature = Nothing
            Feature = Nothing
            TextEle = Nothing
            CXMLFeaturesEle = Nothing

        Else
            ' Without xmlsupport, each slide element becomes one slide through the same three
            ' calls, and other root children are ignored. No text restyling or timer pass follows
            ' on this path.
            For Each tmp As XmlElement In XMLNode.ChildNodes
                If tmp.Name = "slide" Then
                    res += 1
                    getNodeInfo(tmp)
                    buildSlide(CurSlideInfo.bIsNumericResponse)
                    ClearCurInfo()
                End If
            Next
        End If

        'Restore Original Current View
        PPApp.ActiveWindow.ViewType = Curview

        'set bWSCExit = false
        ControlModule.m_bWSCExit = False

        Finally
        ' Runs even when parsing throws. It closes the objects document without saving, quits the
        ' hidden Word instance that MakePicSlide started, and clears the flag so the next parse
        ' opens a new one.
        If bImageDocOpen = True Then
            oDoc.Close(False)
            WordApp.Quit(False)

            oDoc = Nothing
            WordApp = Nothing
            bImageDocOpen = False
        End If
        End Try

        xmlDoc = Nothing
        XMLNode = Nothing
        CurXMLNode = Nothing
        xmlCT = Nothing
        xmlText = Nothing

        'end progress bar
        TPFrm.Close()
    End Sub

    ''' <summary>
    ''' Makes sure the hidden template presentation exists in the user data folder: parser.pptx when
    ''' PowerPoint's version number is above 11, parser.ppt otherwise. With Update true, the
    ''' matching file is deleted first, which forces a rebuild. m_bCreateTaskPane is False during
    ''' the work and is set True at the end.
    ''' </summary>
    Public Sub createTemplates(Optional ByVal Update As Boolean = False)
        m_bCreateTaskPane = False

        ' A window in view type 7 is switched to 9, and bSwitch records this. The view is set back
        ' only inside the branch that builds a template.
        Dim bSwitch As Boolean = False

        'double check to make sure view is Not normal view
        If PPApp.Presentations.Count <> 0 Then
            'switch view
            If PPApp.ActiveWindow.ViewType = 7 Then
                PPApp.ActiveWindow.ViewType = 9
                bSwitch = True
            End If
        End If

        'DetermineWhether or Not the parser template is available
        'if it's going to be updated, delete the file in the system temp.
        If Update Then
            'Is version 12 or later--delete parser.pptx
            If Val(PPApp.Version) > 11 Then
                ' Only the file for the running version is deleted. Val reads the leading number
                ' of the version string, so 12.0 gives 12.
                If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") = True Then
                    IO.File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx")
                End If
            Else
                'For earlier versions of office, delete the .ppt version
                If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") = True Then
                    IO.File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt")
                End If
            End If


        End If

        If Val(PPApp.Version) > 11 Then
            If Not System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then
                Dim frmCreate As TurningPoint.frmProgress
                Dim NewPres As Microsoft.Office.Interop.PowerPoint.Presentation

                ' A visible presentation is opened when none exists, because ActivePresentation is
                ' read right after the template is saved.
                If PPApp.Presentations.Count = 0 Then
                    PPApp.Presentations.Add(MsoTriState.msoTrue)
                End If

                ' The template itself is created without a window and tagged ParserTemplate.
                NewPres = PPApp.Presentations.Add(MsoTriState.msoFalse)
                NewPres.Tags.Add("ParserTemplate", "True")
                frmCreate = New frmProgress()

                frmCreate.lblCaption.Text = DISPLAYTEXT("frmProgCap")
                frmCreate.PBar.Maximum = 10

                frmCreate.Show()
                System.Windows.Forms.Application.DoEvents()

                frmCreate.PBar.Value = 1
                ' Nine slides are added, with second arguments 2 to 10. buildSlide later copies
                ' slide number AnswerCount - 1 from this file. If each call appends one slide in
                ' order, answer counts 2 to 10 pair with these calls in sequence.
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, , , , , NewPres, , , )
                frmCreate.PBar.Value = 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, , , , , NewPres, , , )
                frmCreate.PBar.Value = 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, , , , , NewPres, , , )
                frmCreate.PBar.Value = 4
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, , , , , NewPres, , , )
                frmCreate.PBar.Value = 5
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, , , , , NewPres, , , )
                frmCreate.PBar.Value = 6
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, , , , , NewPres, , , )
                frmCreate.PBar.Value = 7
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, , , , , NewPres, , , )
                frmCreate.PBar.Value = 8
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, , , , , NewPres, , , )
                frmCreate.PBar.Value = 9
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, , , , , NewPres, , , )

                frmCreate.PBar.Value = 10

                ' The current key is set to the template's taskpanekey tag, and m_bIgnoreActivate
                ' is raised, while the template is saved. Both then go back to the state of the
                ' active presentation.
                m_sCurrentTPKey = NewPres.Tags.Item("taskpanekey")

                'handle abort on save (confirmed xl2003 still works)
                m_bIgnoreActivate = True
                NewPres.SaveAs(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", PpSaveAsFileType.ppSaveAsDefault)
                m_bIgnoreActivate = False

                m_sCurrentTPKey = PPApp.ActivePresentation.Tags.Item("taskpanekey")

                ' The template is closed and its COM reference released before the saved file is
                ' marked hidden.
                NewPres.Close()
                ReleaseCOMObjects(NewPres)

                System.IO.File.SetAttributes(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", IO.FileAttributes.Hidden)


                frmCreate.Close()

                ' Restores view 9 for versions above 11 and view 7 otherwise, only when the view
                ' was switched at the start.
                If bSwitch = True Then
                    If Val(PPApp.Version) > 11 Then
                        'reset the view to turningpoint view 
                        PPApp.ActiveWindow.ViewType = 9
                    Else
                        PPApp.ActiveWindow.ViewType = 7
                    End If
                End If
            End If
        Else
            ' Repeats the steps above for versions 11 and below, saving and hiding parser.ppt
            ' instead.
            If Not System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then
                Dim frmCreate As TurningPoint.frmProgress
                Dim NewPres As Microsoft.Office.Interop.PowerPoint.Presentation

                If PPApp.Presentations.Count = 0 Then
                    PPApp.Presentations.Add(MsoTriState.msoTrue)
                End If

                NewPres = PPApp.Presentations.Add(MsoTriState.msoFalse)
                NewPres.Tags.Add("ParserTemplate", "True")
                frmCreate = New frmProgress()

                frmCreate.lblCaption.Text = DISPLAYTEXT("frmProgCap")
                frmCreate.PBar.Maximum = 10

                frmCreate.Show()
                System.Windows.Forms.Application.DoEvents()

                frmCreate.PBar.Value = 1
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, , , , , NewPres, , , )
                frmCreate.PBar.Value = 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, , , , , NewPres, , , )
                frmCreate.PBar.Value = 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, , , , , NewPres, , , )
                frmCreate.PBar.Value = 4
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, , , , , NewPres, , , )
                frmCreate.PBar.Value = 5
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, , , , , NewPres, , , )
                frmCreate.PBar.Value = 6
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, , , , , NewPres, , , )
                frmCreate.PBar.Value = 7
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, , , , , NewPres, , , )
                frmCreate.PBar.Value = 8
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, , , , , NewPres, , , )
                frmCreate.PBar.Value = 9
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, , , , , NewPres, , , )

                frmCreate.PBar.Value = 10

                m_sCurrentTPKey = NewPres.Tags.Item("taskpanekey")

                'handle abort on save (confirmed xl2003 still works)
                m_bIgnoreActivate = True
                NewPres.SaveAs(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", PpSaveAsFileType.ppSaveAsDefault)
                m_bIgnoreActivate = False

                m_sCurrentTPKey = PPApp.ActivePresentation.Tags.Item("taskpanekey")

                NewPres.Close()
                ReleaseCOMObjects(NewPres)

                System.IO.File.SetAttributes(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", IO.FileAttributes.Hidden)

                frmCreate.Close()


                If bSwitch = True Then
                    If Val(PPApp.Version) > 11 Then
                        'reset the view to turningpoint view 
                        PPApp.ActiveWindow.ViewType = 9
                    Else
                        PPApp.ActiveWindow.ViewType = 7
                    End If
                End If
            End If
        End If

        ' Set True only after the template work finishes, so an exception above leaves it False.
        m_bCreateTaskPane = True

    End Sub

    ''' <summary>
    ''' Adds one slide for CurSlideInfo to the active presentation and tags it. M, E and F use slide
    ''' kinds created by m_oSlides, and other non-empty types copy the template slide for their
    ''' answer count. H and empty types are skipped through bSkipQuesBuild and iSkipped. For kept
    ''' slides, it writes the question and answer tags, fills the answer shape, formats the chart
    ''' and places any pictures.
    ''' </summary>
    Public Sub buildSlide(Optional ByVal IsNumericResponse As Boolean = False)
        Dim i As Integer
        Dim SLide As Microsoft.Office.Interop.PowerPoint.Slide
        Dim QShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim AShape As Microsoft.Office.Interop.PowerPoint.Shape

        Dim AText As String
        Dim ALabels As String
        Dim AValues As String

        Dim tmpStringArray As String()
        Dim HasAnswer As Boolean

        Dim oUnderlineRange As Microsoft.Office.Interop.PowerPoint.TextRange
        Dim bCorrect As Boolean
        Dim sCorrect As Boolean
        Dim sincorrect As String
        Dim SlideHeight As Integer
        Dim SlideWidth As Integer

        'convert vertical tabs to carriage returns
        Dim sHold As String = Chr(11) 'VerticalTab
        ' Vertical tabs (Chr 11) become paragraph marks in the question and in every answer before
        ' anything is written to the slide.
        CurSlideInfo.QuesText = CurSlideInfo.QuesText.Replace(sHold, Chr(13))

        For i = 0 To CurSlideInfo.AnsText.Count - 1
            CurSlideInfo.AnsText(i) = CurSlideInfo.AnsText(i).Replace(sHold, vbCr)
        Next

        'get slide height/width
        If PPApp.Presentations.Count > 0 Then
            SlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
            SlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth
        End If

        ' iCurSlide starts at the last slide, and each case below replaces it with the slide that
        ' case creates.
        Dim iCurSlide As Integer = PPApp.ActivePresentation.Slides.Count

        Select Case CurSlideInfo.SType
            Case "M"
                iCurSlide = m_oSlides.InsertNewSlide(Slides.TPSlideType.M2M)   '2 cor 1 incor
                SLide = PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count)
                QShape = SLide.Shapes(1)    'text
                ' The question is wrapped in <u> markers after the scale text. Find locates the
                ' marked span, which is underlined before the markers are stripped, so only the
                ' question ends up underlined. For question Q, the shape shows the scale text, a
                ' space, and Q underlined.
                QShape.TextFrame.TextRange.Text = DISPLAYTEXT("M2MScale") & " <u>" & CurSlideInfo.QuesText & "</u>"
                'underline question text
                oUnderlineRange = QShape.TextFrame.TextRange.Find("<u>" & CurSlideInfo.QuesText & "</u>", , MsoTriState.msoTrue, MsoTriState.msoFalse)
                oUnderlineRange.Font.Underline = MsoTriState.msoTrue
                oUnderlineRange.Replace("<u>", "")
                oUnderlineRange.Replace("</u>", "")
                oUnderlineRange = Nothing
                ' M slides get neither TPQuestion text nor answer handling below.
                HasAnswer = False
                bCorrect = False
            Case "E"
                HasAnswer = True
                bCorrect = False
                iCurSlide = m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay)
            Case "F"
                ' For numeric response, the keywords split on semicolons are passed to
                ' InsertNewSlide; otherwise that argument is Nothing.
                iCurSlide = m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, , , , , , , , , , , , IsNumericResponse, IIf(IsNumericResponse, Split(CurSlideInfo.Keywords, ";"), Nothing))
                HasAnswer = True
                bCorrect = False

            Case "H"
                ' H types are counted and skipped. bSkipQuesBuild tells parseTestXML that there is
                ' no slide to restyle.
                bSkipQuesBuild = True
                iSkipped += 1
                Exit Sub
            Case Else
                If CurSlideInfo.SType <> "" Then
                    If Val(PPApp.Version) > 11 Then
                        ' Copies a single slide, number AnswerCount - 1, from the template and
                        ' inserts it after the current last slide. For 4 answers, slide 3 of the
                        ' template is copied.
                        iCurSlide = PPApp.ActivePresentation.Slides.InsertFromFile(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", PPApp.ActivePresentation.Slides.Count(), CurSlideInfo.AnswerCount - 1, CurSlideInfo.AnswerCount - 1)
                    Else
                        iCurSlide = PPApp.ActivePresentation.Slides.InsertFromFile(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", PPApp.ActivePresentation.Slides.Count(), CurSlideInfo.AnswerCount - 1, CurSlideInfo.AnswerCount - 1)
                    End If

                    ' The copied slide is now the last slide, so iCurSlide is set to the slide
                    ' count.
                    iCurSlide = PPApp.ActivePresentation.Slides.Count
                    HasAnswer = True
                    bCorrect = True
                Else
                    ' An empty type is skipped and counted the same way as H.
                    bSkipQuesBuild = True
                    iSkipped += 1
                    Exit Sub
                End If
        End Select

        'set current slide in PPTP
        SLide = PPApp.ActivePresentation.Slides(iCurSlide)
        ' Only E, F and template slides get their TPQuestion text here, and only template slides
        ' (bCorrect True) get an answer shape.
        If HasAnswer = True Then
            QShape = SLide.Shapes.Item("TPQuestion")
            QShape.TextFrame.TextRange.Text = CurSlideInfo.QuesText
        End If
        If bCorrect = True Then
            AShape = SLide.Shapes.Item("TPAnswers")
        End If

        Select Case CurSlideInfo.SType
            ' Writes the type-specific tags. S and D mark speed scoring and demographic slides. E
            ' and F store their keywords unless the answer is numeric, plus a single keyword value
            ' as Values.
            Case "P"
            Case "S"
                SLide.Tags.Add("SpeedScoring", "True")
            Case "D"
                SLide.Tags.Add("Demographic", "True")
            Case "E", "F"
                If CurSlideInfo.bIsNumericResponse = False Then
                    SLide.Tags.Add("Keywords", CurSlideInfo.Keywords)
                End If

                If CurSlideInfo.KeywordValue.Count = 1 Then
                    SLide.Tags.Add("Values", CurSlideInfo.KeywordValue(0).ToString)
                End If

        End Select

        AText = ""
        ALabels = ""
        AValues = ""


        tmpStringArray = Nothing
        If CurSlideInfo.QID <> "" Then
            SLide.Tags.Add("QuestionID", CurSlideInfo.QID)
        Else
            ' A question without an id gets a fresh GUID with its dashes removed.
            SLide.Tags.Add("QuestionID", System.Guid.NewGuid.ToString.Replace("-", ""))
        End If
        SLide.Tags.Add("Topic", CurSlideInfo.STopic)
        SLide.Tags.Add("TopicID", CurSlideInfo.STopicID)
        ' Point values are stored as given by getNodeInfo, or the defaults from ClearCurInfo (100
        ' and 0) when the question element was missing.
        SLide.Tags.Add("CorrectPointValue", CurSlideInfo.QuesCorPointValue)
        SLide.Tags.Add("IncorrectPointValue", CurSlideInfo.QuesIncorPointValue)

        SLide.Tags.Add("TPStandards", CurSlideInfo.Standards)

        sCorrect = False
        sincorrect = ""
        ' Builds the answer text joined by paragraph marks, plus three lists joined with DEL1.
        ' ALabels holds chart labels, AValues keeps every raw value, and sincorrect keeps correct
        ' values and puts Incorrect for the rest.
        For i = 0 To CurSlideInfo.AnswerCount - 1
            If CurSlideInfo.AnsAlias.Item(i).ToString <> "" Then
                If i > 0 Then AText = AText & Chr(13)
                AText = AText & CurSlideInfo.AnsText.Item(i).ToString
                'if the answer has an alias, use it for the chart label
                ALabels = ALabels & CurSlideInfo.AnsAlias.Item(i).ToString & m_oSettings.DEL1

            Else
                If i > 0 Then AText = AText & Chr(13)
                'if the length of the answer is less than 26 (the max chart label length) use use the answer text as the chart label
                If CurSlideInfo.AnsText.Item(i).ToString.Length < 26 Then
                    ' Without an alias, answers under 26 characters are used as labels as they
                    ' are. Longer ones keep their first 23 characters plus an ellipsis, so a label
                    ' never exceeds 26 characters; a 30-character answer loses its last 7.
                    AText = AText & CurSlideInfo.AnsText.Item(i).ToString
                    ALabels = ALabels & CurSlideInfo.AnsText.Item(i).ToString & m_oSettings.DEL1
                Else
                    'if the answer is longer than the max chart label length cut it off and add an elipsis "..." 
                    AText = AText & CurSlideInfo.AnsText.Item(i).ToString
                    ALabels = ALabels & CurSlideInfo.AnsText.Item(i).ToString.Substring(0, 23).ToString & "..." & m_oSettings.DEL1
                End If

            End If

            'always use the answer value for the score
            AValues = AValues & CurSlideInfo.AnsValue.Item(i).ToString & m_oSettings.DEL1
            ' Only the value correct, in any letter case, counts as correct. Values Correct, 5 and
            ' No Value give sincorrect Correct, Incorrect, Incorrect.
            If CurSlideInfo.AnsValue.Item(i).ToString.ToLower = "correct" Then
                sCorrect = True
                sincorrect = sincorrect & CurSlideInfo.AnsValue.Item(i).ToString & m_oSettings.DEL1
            Else
                sincorrect = sincorrect & "Incorrect" & m_oSettings.DEL1
            End If

        Next

        ' Removes the trailing DEL1 from both value lists. The length test checks AValues only,
        ' because both lists grow one entry per answer.
        If AValues.Length > 1 Then
            AValues = (AValues.Substring(0, AValues.Length - m_oSettings.DEL1.Length).ToString)
            sincorrect = (sincorrect.Substring(0, sincorrect.Length - m_oSettings.DEL1.Length).ToString)
        End If

        If ALabels.Length > 1 Then
            ALabels = (ALabels.Substring(0, ALabels.Length - m_oSettings.DEL1.Length).ToString)
        End If

        SLide.Tags.Add("ChartLabels", ALabels)

        If sCorrect = False Then
            'no answer is correct load particiapant resp into value
            If AValues.Replace(m_oSettings.DEL1, "").Length <> 0 Then
                SLide.Tags.Add("Values", AValues)
            End If
        Else
            ' The raw values are kept only when they hold more text than the separators plus the
            ' display text for Correct, and at least one value parses as a number. Otherwise
            ' sincorrect is stored, giving plain right/wrong questions one entry per answer.
            If AValues.Length > (m_oSettings.DEL1.Length * (CurSlideInfo.AnswerCount - 1)) + DISPLAYTEXT("Correct").ToString.Length Then
                Dim bNumeric As Boolean = False
                Dim number As Double
                For Each element As String In Split(AValues, m_oSettings.DEL1)
                    'Determine if there is a numeric answer
                    If Double.TryParse(element, number) Then
                        bNumeric = True
                        Exit For
                    End If
                Next

                If bNumeric Then
                    'load relative score
                    SLide.Tags.Add("Values", AValues)
                Else
                    'no answer is correct load particiapant resp into value
                    SLide.Tags.Add("Values", sincorrect)
                End If
            Else
                'no answer is correct load particiapant resp into value
                SLide.Tags.Add("Values", sincorrect)
            End If
        End If



        'add the number of responses available
        If CurSlideInfo.MultiResponse > 0 Then
            ' MultiResponse above 0 sets the response count; otherwise it falls back to the number
            ' of answers.
            SLide.Tags.Add("NumResponses", CurSlideInfo.MultiResponse.ToString)
        Else
            SLide.Tags.Add("NumResponses", CurSlideInfo.AnswerCount.ToString)
        End If

        ' An empty question alias falls back to the question text.
        If CurSlideInfo.QuesAlias = "" Then
            'add the question alias
            SLide.Tags.Add("QuestionAlias", CurSlideInfo.QuesText)
        Else
            'add the question alias
            SLide.Tags.Add("QuestionAlias", CurSlideInfo.QuesAlias)
        End If

        'if there were answers add the rest of the tags annd load into polling question 
        '"Demographic" is how the product determines a slide is demographic
        If CurSlideInfo.AnswerCount > 0 And bCorrect = True Then
            ' Only template slides with answers reach this point. The joined answer text is
            ' trimmed of carriage returns, line feeds, vertical tabs and tabs at both ends. Its
            ' length, font size, bullet style and text are then stored as tags on the answer
            ' shape.
            AShape.TextFrame.TextRange.Text = AText
            AShape.TextFrame.TextRange.Text = AShape.TextFrame.TextRange.Text.Trim(Chr(13), Chr(13), Chr(10), Chr(11), Chr(9))
            AShape.Tags.Add("TextLength", AShape.TextFrame.TextRange.Text.Length.ToString)
            AShape.Tags.Add("FontSize", AShape.TextFrame.TextRange.Font.Size.ToString)
            AShape.Tags.Add("BulletType", AShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString)
            AShape.Tags.Add("AnswerText", AShape.TextFrame.TextRange.Text)

            ' AnswersAlias lists each answer's alias, or its text when the alias is empty, joined
            ' with DEL1; Length - 2 cuts the final vbNewLine. When that list is empty, or the type
            ' is E or F, the answer shape's own text is used instead.
            Dim sAlias As String
            sAlias = ""
            For i = 0 To CurSlideInfo.AnswerCount - 1
                If CurSlideInfo.AnsAlias.Item(i) <> "" Then
                    sAlias = sAlias & CurSlideInfo.AnsAlias.Item(i) & vbNewLine
                Else
                    sAlias = sAlias & CurSlideInfo.AnsText.Item(i) & vbNewLine
                End If
            Next

            If sAlias <> "" And Not (CurSlideInfo.SType = "F" Or CurSlideInfo.SType = "E") Then
                sAlias = sAlias.Substring(0, sAlias.Length - 2)
                SLide.Tags.Add("AnswersAlias", sAlias.Replace(vbNewLine, m_oSettings.DEL1))
            Else
                If AShape IsNot Nothing And AShape.TextFrame.TextRange.Text <> "" Then
                    SLide.Tags.Add("AnswersAlias", AShape.TextFrame.TextRange.Text.Replace(vbNewLine, m_oSettings.DEL1))
                End If
            End If

            'determine how the labels should be added to the powerpoint chart
            If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Aliases Then
                ' The chart label mode tag is 0 when the settings choose aliases and 1 otherwise.
                ' It uses the same tag name as the label list written earlier.
                SLide.Tags.Add("ChartLabels", 0)
            Else
                SLide.Tags.Add("ChartLabels", 1)
            End If


            ' The TPChart shape's OLE object is used as a Graph chart. The bullet count comes from
            ' the answer shape's paragraphs, where -1 is the default start argument, so all
            ' paragraphs are counted.
            Dim oChart As Microsoft.Office.Interop.Graph.Chart = CType(SLide.Shapes.Item("TPChart").OLEFormat.Object, Microsoft.Office.Interop.Graph.Chart)

            'formats the powerpoint charts bullets
            m_oCharts.SetBullets(SLide, oChart, SLide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count)

            Dim ChartColorIndices As String
            ' A color index list already stored on the slide takes priority over the global
            ' setting.
            If SLide.Tags.Item("ChartColorIndices") <> "" Then
                ChartColorIndices = SLide.Tags.Item("ChartColorIndices")
            Else
                ChartColorIndices = m_oSettings.ChartColorIndices
            End If
            'begin formatting powerpoint charts
            If oChart.HasLegend = True Then
                m_oCharts.FormatLegEntryLength(oChart)
            End If

            'set charts colors to user setting (won't be loaded here unless user chart colors global setting is updated)
            If m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.UserDefined Then
                ' Chart colors follow the presentation setting, and the ChartColors tag records
                ' the choice: 1 for user colors, 0 for the color scheme, and 2 for
                ' correct/incorrect coloring. The correct/incorrect case reads the Values tag
                ' written above, so it depends on that order.
                m_oCharts.SetChartColors(oChart, CType(Val(SLide.Shapes.Item("TPChart").Tags.Item("ChartType")), Charts.TPChartType), ChartColorIndices)
                SLide.Tags.Add("ChartColors", 1)
                'set charts colors to color scheme (will be loaded here when the color scheme is changed)
            ElseIf m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.ColorScheme Then
                m_oCharts.SetChartColors(oChart, CType(Val(SLide.Shapes.Item("TPChart").Tags.Item("ChartType")), Charts.TPChartType), "")
                SLide.Tags.Add("ChartColors", 0)
            ElseIf m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                m_oCharts.SetCorrectPoints(oChart, SLide.Tags.Item("Values"), CType(Val(SLide.Shapes.Item("TPChart").Tags.Item("ChartType")), Charts.TPChartType), ChartColorIndices)
                SLide.Tags.Add("ChartColors", 2)
            End If
            ' For versions above 11, the chart is refreshed and messages are pumped before its
            ' application is updated.
            If Val(PPApp.Version) > 11 Then
                oChart.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If


            ' Updating and quitting the chart's application ends the embedded edit, and the COM
            ' reference is released afterwards.
            oChart.Application.Update()
            oChart.Application.Quit()
            ReleaseCOMObjects(oChart)
            oChart = Nothing


        End If

        'if the question is a picture slide add a slide for each picture
        If CurSlideInfo.bIsPictureSlide AndAlso CurSlideInfo.AnswerCount > 0 Then
            ' Picture questions get their answer pictures as grouped shapes, the answer text shape
            ' is hidden, and the slide is tagged PictureSlide. AShape is set only for template
            ' slides, where bCorrect is True.
            MakePicSlide(SLide, m_oSlides.GetBullets(False))
            AShape.Visible = MsoTriState.msoFalse
            SLide.Tags.Add("PictureSlide", "True")
        End If

        'select slide
        'need to reset to actual last slide in case some were skipped
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Select()

        SLide = Nothing
        QShape = Nothing
        AShape = Nothing
        tmpStringArray = Nothing

    End Sub

    ''' <summary>
    ''' Fills CurSlideInfo from one slide element; other node names leave it unchanged. The type,
    ''' multiresponse and id attributes are required, as are the question's alias and demo
    ''' attributes, because their values are read without presence checks. Type H returns right
    ''' after the mapping and leaves SType as H, so buildSlide skips and counts it.
    ''' </summary>
    Public Sub getNodeInfo(ByVal oRootNode As System.Xml.XmlNode)
        Dim CurSlide As XmlElement
        Dim xmlCT As XmlCDataSection
        Dim xmlText As XmlElement
        Dim xmlAnswer As XmlElement
        CurSlide = oRootNode

        Dim TempString As String = ""
        Dim TempAlias As String = ""

        If CurSlide.Name = "slide" Then

            CurSlideInfo.bIsNumericResponse = False

            ' Source types are mapped to the codes buildSlide knows: U and T become Q, S becomes
            ' E, and N becomes F with numeric response. Any other code passes through unchanged.
            CurSlideInfo.SType = CurSlide.Attributes.GetNamedItem("type").Value.ToString
            If CurSlideInfo.SType = "U" Then
                CurSlideInfo.SType = "Q"
            ElseIf CurSlideInfo.SType = "S" Then
                CurSlideInfo.SType = "E"
            ElseIf CurSlideInfo.SType = "N" Then
                CurSlideInfo.SType = "F"
                CurSlideInfo.bIsNumericResponse = True
            ElseIf CurSlideInfo.SType = "T" Then
                CurSlideInfo.SType = "Q"
            ElseIf CurSlideInfo.SType = "H" Then
                'skip don't need html slide types
                Exit Sub

            End If

            ' The multiresponse string is converted to Integer on assignment.
            CurSlideInfo.MultiResponse = CurSlide.Attributes.GetNamedItem("multiresponse").Value.ToString
            CurSlideInfo.QID = CurSlide.Attributes.GetNamedItem("id").Value.ToString

            ' Children are read in document order. A true demo attribute changes the type to D, so
            ' a keywords element that follows such a question is ignored.
            For Each xmlText In CurSlide.ChildNodes
                If xmlText.Name = "question" Then
                    CurSlideInfo.QuesText = xmlText.InnerText
                    CurSlideInfo.QuesAlias = xmlText.Attributes.GetNamedItem("alias").Value.ToString


                    If xmlText.HasAttribute("cvalue") Then
                        ' Val reads a leading number, so 10 points gives 10 and text without
                        ' digits gives 0.
                        CurSlideInfo.QuesCorPointValue = Val(xmlText.Attributes.GetNamedItem("cvalue").Value)
                    Else
                        CurSlideInfo.QuesCorPointValue = m_oSettings.PresentationSettings.CorrectPointValue
                    End If

                    If xmlText.HasAttribute("ivalue") Then
                        CurSlideInfo.QuesIncorPointValue = Val(xmlText.Attributes.GetNamedItem("ivalue").Value)
                    Else
                        CurSlideInfo.QuesIncorPointValue = m_oSettings.PresentationSettings.IncorrectPointValue
                    End If

                    ' The picture attribute can only switch the flag on; ClearCurInfo switches it
                    ' off between questions.
                    If xmlText.HasAttribute("picture") AndAlso xmlText.Attributes.GetNamedItem("picture").Value Then
                        CurSlideInfo.bIsPictureSlide = True
                    End If



                    If xmlText.Attributes.GetNamedItem("demo").Value Then
                        CurSlideInfo.SType = "D"
                    End If

                ElseIf xmlText.Name = "topic" Then
                    CurSlideInfo.STopicID = xmlText.Attributes.GetNamedItem("id").Value
                    CurSlideInfo.STopic = xmlText.InnerText
                ElseIf xmlText.Name = "keywords" Then
                    If CurSlideInfo.SType = "E" Or CurSlideInfo.SType = "F" Then
                        ' Keyword values accumulate in a list, one per keywords element, while the
                        ' keyword text keeps only the last element's text.
                        CurSlideInfo.KeywordValue.Add(xmlText.Attributes.GetNamedItem("value").Value)
                        CurSlideInfo.Keywords = xmlText.InnerText
                    End If
                ElseIf xmlText.Name = "standards" Then
                    Dim TempStandards As String = ""
                    ' Each child's text is cleaned of bell and carriage-return characters, but
                    ' TempStandards is reassigned for each child, so only the last child's text
                    ' remains.
                    For Each xmlCT In xmlText.ChildNodes
                        TempStandards = xmlCT.InnerText
                        'strip out beeps
                        TempStandards = Replace(TempStandards, Chr(7), "")
                        'strip out carriage returns
                        TempStandards = Replace(TempStandards, Chr(13), "")
                    Next
                    ' DEL2 separators become DEL1, the separator used by the other list tags.
                    TempStandards = Replace(TempStandards, m_oSettings.DEL2, m_oSettings.DEL1)
                    CurSlideInfo.Standards = TempStandards
                ElseIf xmlText.Name = "answers" Then
                    ' The count attribute sets AnswerCount regardless of how many answer children
                    ' follow.
                    CurSlideInfo.AnswerCount = Integer.Parse(xmlText.Attributes.GetNamedItem("count").Value)
                    For Each xmlAnswer In xmlText.ChildNodes
                        If xmlAnswer.Name = "answer" Then
                            TempString = xmlAnswer.InnerText
                            'strip out carriage returns
                            TempString = Replace(TempString, Chr(13), "")
                            TempString = Replace(TempString, vbCrLf, "")
                            ' VB's Replace function returns Nothing for an empty input, so empty
                            ' answer text is turned back into an empty string before it is stored.
                            If TempString Is Nothing Then TempString = ""
                            CurSlideInfo.AnsText.Add(TempString)

                            If xmlAnswer.HasAttribute("alias") Then
                                TempAlias = xmlAnswer.Attributes.GetNamedItem("alias").Value.ToString
                                'strip out carriage returns
                                TempAlias = Replace(TempAlias, Chr(13), "")
                                TempAlias = Replace(TempAlias, vbCrLf, "")
                                If TempAlias Is Nothing Then TempAlias = ""
                                CurSlideInfo.AnsAlias.Add(TempAlias)
                            End If

                            If xmlAnswer.HasAttribute("value") Then
                                ' An answer without a value attribute gets the value No Value,
                                ' which buildSlide treats as not correct.
                                CurSlideInfo.AnsValue.Add(xmlAnswer.Attributes.GetNamedItem("value").Value)
                            Else
                                CurSlideInfo.AnsValue.Add("No Value")
                            End If

                            If xmlAnswer.HasAttribute("filename") Then
                                ' Only answers with a filename attribute add an entry, so picture
                                ' lookup follows these entries, not the answer order.
                                CurSlideInfo.AnsFileName.Add(xmlAnswer.Attributes.GetNamedItem("filename").Value)
                            End If

                        End If
                    Next

                End If
            Next
        End If
        CurSlide = Nothing
        xmlText = Nothing
        xmlAnswer = Nothing
        xmlCT = Nothing
    End Sub

    ''' <summary>
    ''' Resets CurSlideInfo between questions: fresh answer and keyword lists, empty strings,
    ''' MultiResponse 1, 100 and 0 points, and no picture. bIsNumericResponse is left alone, because
    ''' getNodeInfo resets it at the start of each slide element.
    ''' </summary>
    Private Sub ClearCurInfo()
        CurSlideInfo.AnsText = New ArrayList
        CurSlideInfo.AnsAlias = New ArrayList
        CurSlideInfo.AnsValue = New ArrayList
        CurSlideInfo.AnsFileName = New ArrayList
        CurSlideInfo.AnsInlineData = New ArrayList
        CurSlideInfo.AnswerCount = 0

        CurSlideInfo.Keywords = ""
        CurSlideInfo.KeywordValue = New ArrayList
        CurSlideInfo.Standards = ""

        CurSlideInfo.QuesText = ""
        CurSlideInfo.QuesAlias = ""
        CurSlideInfo.QuesFileName = ""
        CurSlideInfo.QuesImagePos = ""
        CurSlideInfo.QID = ""
        CurSlideInfo.SType = ""
        CurSlideInfo.STopic = ""
        CurSlideInfo.STopicID = ""
        CurSlideInfo.MultiResponse = 1

        CurSlideInfo.QuesCorPointValue = 100.0
        CurSlideInfo.QuesIncorPointValue = 0.0
        CurSlideInfo.bIsPictureSlide = False
    End Sub

    ''' <summary>
    ''' Shrinks a text box's font step by step until the shape is no taller than 132 points for the
    ''' question box or 307 for the answer box, or until the font reaches 8 points. Each step turns
    ''' on shape-to-fit so the height follows the new size. The question box is also moved to top 5.
    ''' For example, a 28 point question 160 high goes to 24, then 20, until it fits.
    ''' </summary>
    Private Sub AdjustTextbox(ByVal CurShape As Microsoft.Office.Interop.PowerPoint.Shape, ByVal IsTitle As Boolean)
        Dim NewHeight As Integer
        Dim NewSize As Integer

        If IsTitle Then
            NewHeight = 132
        Else
            NewHeight = 307
        End If

        'do not allow text box to exceed a certain height
        Do While CurShape.Height() > NewHeight
            ' Stops at 8 points or below, so a box with much text can stay taller than its limit.
            If CurShape.TextFrame.TextRange.Font.Size <= 8 Then
                Exit Sub
            Else
                NewSize = GetNextSize(CType(CurShape.TextFrame.TextRange.Font.Size, Integer))
                CurShape.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                CurShape.TextFrame.TextRange.Font.Size = NewSize
                If IsTitle Then
                    CurShape.Top = 5
                End If
                ' Pumps messages so PowerPoint applies the new size before the height is read
                ' again.
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Returns the next size below CurSize on the ladder 8, 9, 10, 12, 14, 16, 18, 20, 24, 28, 32,
    ''' 36, 40, 44. For example, 24 gives 20, 22 also gives 20, 9 gives 8, and anything from 45 up
    ''' gives 44. Every input of 9 or less gives 8, which AdjustTextbox's 8-point stop relies on.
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
    ''' For AnswerCount 2 to 10, returns one slot per picture as (top, left) in points. Through the
    ''' ByRef arguments it also returns the largest height and width a picture may have. Other
    ''' counts give 50 by 50 and Nothing, which makes MakePicSlide cascade the pictures instead. For
    ''' 4 answers, the slots form a 2 by 2 grid at tops 162 and 324 and lefts 30 and 234, each at
    ''' most 120 by 155.
    ''' </summary>
    Private Function GetShapeSize(ByRef CurHeight As Single, ByRef CurWidth As Single) As Single(,)
        Select Case CurSlideInfo.AnswerCount
            Case 2
                CurHeight = 120
                CurWidth = 324
                Dim NewPosition(1, 1) As Single

                NewPosition(0, 0) = 168
                NewPosition(0, 1) = 36
                NewPosition(1, 0) = 322
                NewPosition(1, 1) = 36
                Return NewPosition
            ' Three pictures form a V: two at left 42 with tops 162 and 354, and one at left 246
            ' with top 258.
            Case 3
                CurHeight = 90
                CurWidth = 150
                Dim NewPosition(2, 1) As Single

                NewPosition(0, 0) = 162
                NewPosition(0, 1) = 42
                NewPosition(1, 0) = 258
                NewPosition(1, 1) = 246
                NewPosition(2, 0) = 354
                NewPosition(2, 1) = 42

                Return NewPosition
            Case 4
                CurHeight = 120
                CurWidth = 155
                Dim NewPosition(3, 1) As Single

                NewPosition(0, 0) = 162
                NewPosition(0, 1) = 30
                NewPosition(1, 0) = 162
                NewPosition(1, 1) = 234
                NewPosition(2, 0) = 324
                NewPosition(2, 1) = 30
                NewPosition(3, 0) = 324
                NewPosition(3, 1) = 234

                Return NewPosition
            ' Five pictures use the corners of a 2 by 2 grid plus a middle slot at top 270 and
            ' left 150.
            Case 5
                CurHeight = 72
                CurWidth = 119
                Dim NewPosition(4, 1) As Single

                NewPosition(0, 0) = 168
                NewPosition(0, 1) = 30
                NewPosition(1, 0) = 168
                NewPosition(1, 1) = 270
                NewPosition(2, 0) = 270
                NewPosition(2, 1) = 150
                NewPosition(3, 0) = 366
                NewPosition(3, 1) = 30
                NewPosition(4, 0) = 366
                NewPosition(4, 1) = 270

                Return NewPosition
            Case 6
                CurHeight = 72
                CurWidth = 119
                Dim NewPosition(5, 1) As Single

                NewPosition(0, 0) = 168
                NewPosition(0, 1) = 54
                NewPosition(1, 0) = 168
                NewPosition(1, 1) = 258
                NewPosition(2, 0) = 270
                NewPosition(2, 1) = 54
                NewPosition(3, 0) = 270
                NewPosition(3, 1) = 258
                NewPosition(4, 0) = 372
                NewPosition(4, 1) = 54
                NewPosition(5, 0) = 372
                NewPosition(5, 1) = 258

                Return NewPosition
            ' Seven to nine pictures fill one 3 by 3 grid row by row, with lefts 42, 162 and 282.
            ' Ten pictures use a grid starting higher, at top 150, with the tenth slot on a fourth
            ' row.
            Case 7
                CurHeight = 60
                CurWidth = 84
                Dim NewPosition(6, 1) As Single

                NewPosition(0, 0) = 168
                NewPosition(0, 1) = 42
                NewPosition(1, 0) = 168
                NewPosition(1, 1) = 162
                NewPosition(2, 0) = 168
                NewPosition(2, 1) = 282
                NewPosition(3, 0) = 264
                NewPosition(3, 1) = 42
                NewPosition(4, 0) = 264
                NewPosition(4, 1) = 162
                NewPosition(5, 0) = 264
                NewPosition(5, 1) = 282
                NewPosition(6, 0) = 360
                NewPosition(6, 1) = 42

                Return NewPosition
            Case 8
                CurHeight = 60
                CurWidth = 84
                Dim NewPosition(7, 1) As Single

                NewPosition(0, 0) = 168
                NewPosition(0, 1) = 42
                NewPosition(1, 0) = 168
                NewPosition(1, 1) = 162
                NewPosition(2, 0) = 168
                NewPosition(2, 1) = 282
                NewPosition(3, 0) = 264
                NewPosition(3, 1) = 42
                NewPosition(4, 0) = 264
                NewPosition(4, 1) = 162
                NewPosition(5, 0) = 264
                NewPosition(5, 1) = 282
                NewPosition(6, 0) = 360
                NewPosition(6, 1) = 42
                NewPosition(7, 0) = 360
                NewPosition(7, 1) = 162

                Return NewPosition
            Case 9
                CurHeight = 60
                CurWidth = 84
                Dim NewPosition(8, 1) As Single

                NewPosition(0, 0) = 168
                NewPosition(0, 1) = 42
                NewPosition(1, 0) = 168
                NewPosition(1, 1) = 162
                NewPosition(2, 0) = 168
                NewPosition(2, 1) = 282
                NewPosition(3, 0) = 264
                NewPosition(3, 1) = 42
                NewPosition(4, 0) = 264
                NewPosition(4, 1) = 162
                NewPosition(5, 0) = 264
                NewPosition(5, 1) = 282
                NewPosition(6, 0) = 360
                NewPosition(6, 1) = 42
                NewPosition(7, 0) = 360
                NewPosition(7, 1) = 162
                NewPosition(8, 0) = 360
                NewPosition(8, 1) = 282

                Return NewPosition
            Case 10
                CurHeight = 60
                CurWidth = 84
                Dim NewPosition(9, 1) As Single

                NewPosition(0, 0) = 150
                NewPosition(0, 1) = 42
                NewPosition(1, 0) = 150
                NewPosition(1, 1) = 162
                NewPosition(2, 0) = 150
                NewPosition(2, 1) = 282
                NewPosition(3, 0) = 234
                NewPosition(3, 1) = 42
                NewPosition(4, 0) = 234
                NewPosition(4, 1) = 162
                NewPosition(5, 0) = 234
                NewPosition(5, 1) = 282
                NewPosition(6, 0) = 318
                NewPosition(6, 1) = 42
                NewPosition(7, 0) = 318
                NewPosition(7, 1) = 162
                NewPosition(8, 0) = 318
                NewPosition(8, 1) = 282
                NewPosition(9, 0) = 402
                NewPosition(9, 1) = 42

                Return NewPosition
            Case Else
                CurHeight = 50
                CurWidth = 50
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Runs once after parseTestXML starts the timer, and stops the timer first. For each slide
    ''' from m_iStart to m_iStop with a non-empty SlideGUID tag, it re-fits the question box and
    ''' shrinks it through AdjustTextbox, then does the same for an answer box if the slide has one.
    ''' Setting m_bDone at the end releases parseTestXML's wait loop.
    ''' </summary>
    Private Sub m_tmrFormat_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_tmrFormat.Tick

        m_tmrFormat.Stop()

        For m As Integer = m_iStart To m_iStop
            If PPApp.Presentations.Count > 0 Then

                ' Selecting the slide and pumping messages lets PowerPoint lay it out before any
                ' height is read.
                PPApp.ActivePresentation.Slides(m).Select()
                System.Windows.Forms.Application.DoEvents()

                'only adjust text box size for Turningpoint slides
                If PPApp.ActivePresentation.Slides(m).Tags.Item("SlideGUID") <> "" Then
                    ' Autosize is set to none and then set back to shape-to-fit until it reads
                    ' back that way, so the box is re-measured from its current text. DoEvents
                    ' gives PowerPoint time between attempts.
                    PPApp.ActivePresentation.Slides(m).Shapes.Item("TPQuestion").TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
                    'TPQuestion is windows internationalized
                    While PPApp.ActivePresentation.Slides(m).Shapes.Item("TPQuestion").TextFrame.AutoSize <> PpAutoSize.ppAutoSizeShapeToFitText
                        PPApp.ActivePresentation.Slides(m).Shapes.Item("TPQuestion").TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                        System.Windows.Forms.Application.DoEvents()
                    End While

                    AdjustTextbox(PPApp.ActivePresentation.Slides(m).Shapes.Item("TPQuestion"), True)

                    ' The answer box is found by scanning shape names first, because Shapes.Item
                    ' throws for a missing name.
                    For n As Integer = 1 To PPApp.ActivePresentation.Slides(m).Shapes.Count
                        If PPApp.ActivePresentation.Slides(m).Shapes(n).Name = "TPAnswers" Then
                            PPApp.ActivePresentation.Slides(m).Shapes.Item("TPAnswers").TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
                            'TPAnswers is windows internationalized
                            While PPApp.ActivePresentation.Slides(m).Shapes.Item("TPAnswers").TextFrame.AutoSize <> PpAutoSize.ppAutoSizeShapeToFitText
                                PPApp.ActivePresentation.Slides(m).Shapes.Item("TPAnswers").TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                                System.Windows.Forms.Application.DoEvents()
                            End While

                            AdjustTextbox(PPApp.ActivePresentation.Slides(m).Shapes.Item("TPAnswers"), False)
                            Exit For
                        End If
                    Next
                End If
            End If
        Next m


        m_bDone = True
    End Sub

    ''' <summary>
    ''' Sets the 3000 ms interval for the formatting pass and gives CurSlideInfo its empty lists.
    ''' Unless SkipTemplateCheck is True, it also builds the template when its file is missing,
    ''' without forcing a rebuild.
    ''' </summary>
    Public Sub New(ByVal SkipTemplateCheck As Boolean)
        'set timer
        m_tmrFormat.Interval = 3000


        ClearCurInfo()
        If SkipTemplateCheck = False Then
            createTemplates()
        End If
    End Sub

    ''' <summary>
    ''' Adds one grouped picture choice to CurSlide per answer filename. Each group holds the
    ''' picture copied from the Word objects document, a label from BulletList above it, and a
    ''' curved arrow. BulletList is replaced by the labels 0 to 9 when the slide's ZeroBased tag is
    ''' True. Pictures are sized and placed using GetShapeSize's slots.
    ''' </summary>
    Private Sub MakePicSlide(ByRef CurSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByRef BulletList As String())
        Dim ImagePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint Parser\Temp\"
        Dim NewImage As Microsoft.Office.Interop.PowerPoint.Shape
        Dim NewText As Microsoft.Office.Interop.PowerPoint.Shape
        Dim ArrowShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim GroupShape As Microsoft.Office.Interop.PowerPoint.Shape

        Dim ObjectArray As Object()

        'end image
        Dim ImageSize(,) As Single
        Dim MaxHeight As Single
        Dim MaxWidth As Single
        Dim bIsWider As Boolean

        Dim ImageCount As Integer
        Dim CurImage As String


        If CurSlide.Tags.Item("ZeroBased") = "True" Then
            BulletList = {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        End If

        'word objects
        Dim vertAlign As String = ""
        Dim CurCell As Microsoft.Office.Interop.Word.Cell
        Dim CurCellText As String = ""
        Dim CurCellIndex As Integer

        'set defaults
        NewImage = Nothing
        ObjectArray = Nothing
        ImageSize = Nothing
        MaxHeight = 0
        MaxWidth = 0
        bIsWider = False
        ImageCount = 0
        CurImage = ""

        For P As Integer = 0 To CurSlideInfo.AnsFileName.Count - 1
            ImageCount = ImageCount + 1
            CurImage = CurSlideInfo.AnsFileName(P)

            ' Word is started hidden, and XLObjects.doc in the temp folder is opened without a
            ' visible window, once per parse. Later calls reuse both through bImageDocOpen.
            If Not bImageDocOpen Then
                WordApp = New Microsoft.Office.Interop.Word.Application
                WordApp.Visible = False

                oDoc = WordApp.Documents.Open(m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\XLObjects.doc", , False, , , , , , , , , False)
                bImageDocOpen = True
            End If

            ' The picture's row is found by matching column 2 of the first table against the
            ' filename, after stripping the cell-end bell and carriage-return characters. With no
            ' match the index stays 0, the Cell call below throws, and the file is skipped.
            CurCellIndex = 0
            With oDoc.Tables.Item(1)
                For Each CurCell In .Columns(2).Cells
                    CurCellText = Replace(CurCell.Range.Text, Chr(7), "")
                    CurCellText = Replace(CurCellText, Chr(13), "")

                    If CurCellText = CurImage Then
                        CurCellIndex = CurCell.RowIndex
                        Exit For
                    End If
                Next
            End With
            Try
                ' Copies the first inline shape in column 1 of that row as a picture and pastes
                ' it; the pasted shape is taken as the slide's last shape. ImageCount has already
                ' advanced, so a skipped file leaves its slot empty and later pictures keep their
                ' numbers.
                oDoc.Tables(1).Cell(CurCellIndex, 1).Range.InlineShapes(1).Range.CopyAsPicture()
                CurSlide.Shapes.Paste()
                NewImage = CurSlide.Shapes.Item(CurSlide.Shapes.Count)
            Catch ex As Exception
                Continue For
            End Try


            ' GetShapeSize depends only on AnswerCount, so every picture on the slide gets the
            ' same limits and layout.
            ImageSize = GetShapeSize(MaxHeight, MaxWidth)

            ' With the aspect ratio locked, capping the height and then the width keeps the
            ' proportions, so the picture ends within both limits.
            NewImage.LockAspectRatio = MsoTriState.msoTrue
            If NewImage.Height > MaxHeight Then
                NewImage.Height = MaxHeight
            End If
            If NewImage.Width > MaxWidth Then
                NewImage.Width = MaxWidth
            End If

            ' Slot ImageCount - 1 gives the top and left. Without slots, pictures cascade at 10,
            ' 20 and 30 points for the first three.
            If Not ImageSize Is Nothing Then
                NewImage.Top = ImageSize(ImageCount - 1, 0)
                NewImage.Left = ImageSize(ImageCount - 1, 1)
            Else
                NewImage.Top = ImageCount * 10
                NewImage.Left = ImageCount * 10
            End If

            NewImage.Name = "PSPic" & ImageCount.ToString

            ' The label is created off the slide at left -1000 and then moved above the picture.
            NewText = CurSlide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, -1000, 100, 50, 30)
            NewText.Name = "PSText" & ImageCount.ToString

            NewText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
            NewText.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
            ' The label text is BulletList(ImageCount - 1), the bullet for this answer's position.
            NewText.TextFrame.TextRange.Text = BulletList(ImageCount - 1)
            NewText.TextFrame.TextRange.Font.Size = 24
            NewText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignLeft

            ' The label sits directly above the picture. The arrow goes 20 points below the
            ' label's top and 15 points to its left.
            NewText.Top = NewImage.Top - NewText.Height
            NewText.Left = NewImage.Left

            ArrowShape = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeCurvedRightArrow, -1000, 100, 15, 40)
            ArrowShape.Name = "PSArrow" & ImageCount.ToString

            ArrowShape.Top = NewText.Top + 20
            ArrowShape.Left = NewText.Left - 15

            ' The three shapes are grouped by their unique names. The group gets a 1-based PCIndex
            ' tag and a display name numbered from 0 when ZeroBased is True, or from 1 otherwise.
            ObjectArray = {"PSPic" & ImageCount.ToString, "PSText" & ImageCount.ToString, "PSArrow" & ImageCount.ToString}
            GroupShape = CurSlide.Shapes.Range(ObjectArray).Group
            GroupShape.Tags.Add("PCIndex", ImageCount.ToString)
            If CurSlide.Tags.Item("ZeroBased") = "True" Then
                GroupShape.Name = DISPLAYTEXT("Parser-PicChoice") & " " & (ImageCount - 1).ToString
            Else
                GroupShape.Name = DISPLAYTEXT("Parser-PicChoice") & " " & ImageCount.ToString
            End If
        Next


        NewText = Nothing
        NewImage = Nothing
        ArrowShape = Nothing
        GroupShape = Nothing

    End Sub

#End Region


End Class
End Namespace
