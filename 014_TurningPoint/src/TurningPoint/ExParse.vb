' Turns an XML question file into PowerPoint polling slides in two stages: a recursive parse fills
' parallel per-question arrays (text, type, answers, correct answer, points, pictures, tables,
' standards, narratives, fonts), and a build pass walks those arrays to create one slide per
' usable question, adding a narrative slide before it when needed. FirstHalf or ConvertFile must
' run first, since they reset every array and counter that ProcessNodes then grows with ReDim
' Preserve; SecondHalf only builds once FirstHalf has set fHalf. Text, type and answer arrays hold
' question j at index j, while ImageStor, tableList and sldStans keep slot 0 for narrative or
' pre-question content and hold question j at j + 1. BuildSlides ends by starting a one-shot timer
' whose Tick resizes text on the new slides and sets m_bDone, and the caller pumps messages until
' that flag is set. Pictures are decoded into bitmap files in a temporary folder, which is cleared
' when a parse starts and again when formatting runs.
Option Explicit On
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Namespace TurningPoint
''' <summary>
''' Each instance keeps all parse results in fields, so the parse and build methods share state and
''' a new parse discards the previous one; the constructor also makes sure the slide template file
''' exists.
''' </summary>
Public Class ExParse
#Region "declarations"
    ''' <summary>
    ''' One matching group: its name attribute and the option texts or picture file paths collected
    ''' from its choices, in document order; MA questions take their answer list from here.
    ''' </summary>
    Public Structure MG
        Public name As String
        Public options As ArrayList
    End Structure
    ''' <summary>
    ''' A named narrative and its filtered XML node; InsertNarrative looks it up by name and uses
    ''' the node's inner text as the slide text.
    ''' </summary>
    Public Structure Nar
        Public name As String
        Public node As XmlNode
    End Structure
    ''' <summary>
    ''' One font-entry from the file; only number and name are read back, when a &lt;font
    ''' number="n"&gt; tag in question or answer text is turned into a font name.
    ''' </summary>
    Public Structure FontType
        Public number As Integer
        Public charset As String
        Public name As String
        Public pitch As String
        Public family As String
    End Structure
    'Variable Declarations
    Dim APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
    Dim COMMONAPPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\TurningPoint"
    Dim MYDOCS As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    Dim APPPATH As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase.ToString)
    ''' <summary>
    ''' Path of the XML file being parsed, set by FirstHalf or ConvertFile just before loading.
    ''' </summary>
    Dim curFile As String = ""
    ''' <summary>
    ''' Question text as filtered inner XML, one entry per question in document order (index 0 is
    ''' the first question); BuildSlides turns the markup still in it into formatting.
    ''' </summary>
    Dim QuesText() As String
    ''' <summary>
    ''' Answer texts per question, same index as QuesText. TF, MTF and YN questions get their two
    ''' fixed answers from addQType, MA questions copy matching-group options, and other choice
    ''' questions append one entry per choice element.
    ''' </summary>
    Dim AnsText() As ArrayList
    ''' <summary>
    ''' Every distinct standard statement seen in the file, in first-seen order, regardless of which
    ''' question it belongs to.
    ''' </summary>
    Dim Stans As ArrayList
    ''' <summary>
    ''' Standards per question, indexed by the question counter after it is incremented, so question
    ''' j sits at j + 1 and slot 0 collects standards met before the first question; BuildSlides
    ''' writes them to a TPStandards tag.
    ''' </summary>
    Dim sldStans() As ArrayList
    ''' <summary>
    ''' Correct answer per question: a 1-based choice index for single-answer types, the packed
    ''' digit value for MR, and the answer text itself (later written as keywords) for NR, CO, SA,
    ''' PR, OT and ES.
    ''' </summary>
    Dim CorAns() As Object
    ''' <summary>
    ''' Points for a correct answer per question; a points element that does not parse as an integer
    ''' gives 1.
    ''' </summary>
    Dim CAPts() As Integer
    ''' <summary>
    ''' Whether a question gets a slide. addQType sets it from the type; it is cleared later for MA
    ''' questions whose group has fewer than two options and, in FirstHalf, for questions with fewer
    ''' than two answers.
    ''' </summary>
    Public use() As Boolean
    ''' <summary>
    ''' Upper-cased type attribute per question, such as MC, MR, TF or NR; it selects the slide kind
    ''' and how the answer element is read.
    ''' </summary>
    Public QuesType() As String
    ''' <summary>
    ''' Name of the narrative a question refers to, or Nothing; BuildSlides places that narrative's
    ''' slide ahead of the question.
    ''' </summary>
    Dim narLocs() As String
    ''' <summary>
    ''' Picture file paths as [slot][entry] lists. Slot 0 holds narratives by narrative count; slot
    ''' j + 1 holds question j, whose entry 0 lists stem pictures, entry n the pictures of choice n
    ''' (A is 1) and higher entries rationale pictures.
    ''' </summary>
    Dim ImageStor(0)() As ArrayList
    ''' <summary>
    ''' Narratives in document order; the same order indexes ImageStor(0) and tableList(0), because
    ''' all three are keyed by narCnt.
    ''' </summary>
    Dim narLst() As Nar
    ''' <summary>
    ''' For each inserted narrative slide, in insertion order, one plus the number of its pictures;
    ''' the format timer reads it to pick the text height limit.
    ''' </summary>
    Dim narItms() As Integer
    ''' <summary>
    ''' Matching groups in document order, filled by ProcessNodes and extended by ProcessPicture
    ''' with picture options.
    ''' </summary>
    Dim mtchGrps() As MG
    ''' <summary>
    ''' Matching-group name given by each question's group attribute, indexed like QuesType.
    ''' </summary>
    Dim grpLocs() As String
    ''' <summary>
    ''' Count of narratives parsed so far; until a narrative's text is stored it is also the slot
    ''' for that narrative's pictures and tables.
    ''' </summary>
    Dim narCnt As Integer = 0
    ''' <summary>
    ''' Count of matching groups parsed so far, and the index of the group currently being filled.
    ''' </summary>
    Dim mchCnt As Integer = 0
    ''' <summary>
    ''' Number of question elements met so far. Inside a question it is one more than that
    ''' question's 0-based index, which is why the parse writes QuesText and the other 0-based
    ''' arrays at curQues - 1.
    ''' </summary>
    Public curQues As Integer = 0
    ''' <summary>
    ''' Choice number being parsed (A is 1), or 0 while in the question stem; it picks the ImageStor
    ''' and tableList entry for pictures and tables.
    ''' </summary>
    Dim curAns As Integer = 0
    ''' <summary>
    ''' Name of the narrative last put on a slide; a repeated name is skipped so consecutive
    ''' questions share one narrative slide.
    ''' </summary>
    Dim curNar As String = ""
    ''' <summary>
    ''' True from the start of a parse until the first question element; while true, pictures are
    ''' filed as narrative pictures.
    ''' </summary>
    Dim narrative As Boolean = True
    ''' <summary>
    ''' Set while inside a rationale element so its pictures go to entry curAns + ratCount instead
    ''' of the choice's own entry; cleared at each new question.
    ''' </summary>
    Dim rationale As Boolean = False
    ''' <summary>
    ''' Offset of the rationale picture entry past the current choice; reset to 1 for each question.
    ''' </summary>
    Dim ratCount As Integer = 1
    ''' <summary>
    ''' Fonts declared in the file, one per font-entry, looked up by number when font tags are
    ''' applied.
    ''' </summary>
    Dim fileFonts() As FontType
    Dim numFonts As Integer = 0
    ''' <summary>
    ''' Number of questions counted as usable; it sets the build progress bar's maximum and the
    ''' total shown in its caption.
    ''' </summary>
    Public usable As Integer = 0
    Dim ofrmProg As frmProgress
    ''' <summary>
    ''' Presentation chosen for the build: the active one when the user agrees to append, otherwise
    ''' a new one.
    ''' </summary>
    Dim oPres As PowerPoint.Presentation
    ''' <summary>
    ''' Answer to the append prompt; it keeps its value between builds and stays No when no
    ''' presentation was open to ask about.
    ''' </summary>
    Public Button As DialogResult = DialogResult.No
    ''' <summary>
    ''' Set by the format timer when it has finished; SecondHalf and ConvertFile wait in a message
    ''' loop until it is true.
    ''' </summary>
    Private m_bDone As Boolean = False
    ''' <summary>
    ''' One-shot timer that starts formatting the new slides after BuildSlides returns; the
    ''' constructor sets its interval to 3000 ms.
    ''' </summary>
    Private WithEvents m_tmrFormat As New System.Windows.Forms.Timer
    ''' <summary>
    ''' m_iStart and m_iStop bound the slides BuildSlides produced, which the timer then formats.
    ''' </summary>
    Dim iTot, m_iStart, m_iStop As Integer
    ''' <summary>
    ''' Running number for decoded picture files, reset per parse, so files are named image1.bmp,
    ''' image2.bmp and so on.
    ''' </summary>
    Dim iIndex As Integer = 0
    ''' <summary>
    ''' Tables as [slot][entry] lists of jagged string arrays: slot 0 by narrative count, slot j + 1
    ''' by choice number for question j, with entry 0 used while curAns is 0.
    ''' </summary>
    Dim tableList(0)() As ArrayList
    Dim fail As Boolean = False
    ''' <summary>
    ''' Picks the position of the correct answer when an MA group has more than nine options.
    ''' </summary>
    Dim rnd As Random = New Random(Now.Second * Now.Minute * Now.Millisecond)
    ''' <summary>
    ''' Set when FirstHalf has parsed a file; SecondHalf does nothing until it is set and clears it
    ''' afterwards.
    ''' </summary>
    Dim fHalf As Boolean = False
#End Region

    ''' <summary>
    ''' Keeps the shared progress form for later builds and builds the slide template if it is
    ''' missing; any error from that is swallowed, so construction always succeeds.
    ''' </summary>
    Public Sub New(ByRef frmPrg As frmProgress)
        m_tmrFormat.Interval = 3000
        ofrmProg = frmPrg
        Try
            CreateTemplates(False)
        Catch
        End Try
    End Sub

#Region "Create Templates"
    ''' <summary>
    ''' Builds the hidden parser template presentation in the user data folder: nine general slides
    ''' made with the values 2 to 10, which BuildSlides copies from by answer count. With Update the
    ''' old file is deleted first so it is rebuilt; without it an existing file is left as it is.
    ''' The .pptx name is used when the PowerPoint version number is above 11, .ppt otherwise.
    ''' </summary>
    Public Sub CreateTemplates(Optional ByVal Update As Boolean = False)
        Dim bMinimize As Boolean = False
        ' The task pane flag is off while the template is made and set back at the end of the
        ' method.
        m_bCreateTaskPane = False
        ' Template slides are inserted outside slide sorter view; if that view was active it is
        ' switched to normal and remembered in bMinimize.
        If PPApp.Presentations.Count <> 0 AndAlso PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter Then
            PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
            bMinimize = True
        End If
        If Update Then
            If Val(PPApp.Version) > 11 Then
                If File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx")
            Else
                If File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt")
            End If
        End If
        If Val(PPApp.Version) > 11 Then
            If Not File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then
                ' A visible presentation is opened if none exists, so there is an active
                ' presentation whose tag is read again after SaveAs.
                If PPApp.Presentations.Count = 0 Then
                    PPApp.Presentations.Add(True)
                End If
                Dim oPres As PowerPoint.Presentation
                ' The template itself opens without a window and is tagged so it can be told apart
                ' from user presentations.
                oPres = PPApp.Presentations.Add(Microsoft.Office.Core.MsoTriState.msoFalse)
                oPres.Tags.Add("ParserTemplate", "True")
                Dim oProg As New frmProgress
                oProg.lblCaption.Text = DISPLAYTEXT.Item("frmProgCap")
                oProg.PBar.Maximum = 10
                oProg.Show()
                Application.DoEvents()
                oProg.PBar.Value = 1
                ' The nth call here passes n + 1, so template slide k was made with k + 1;
                ' BuildSlides copies slide AnsText.Count - 1, e.g. slide 3 (made with 4) for a
                ' four-answer question.
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 4
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 5
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 6
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 7
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 8
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 9
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 10
                ' The current key is set to the template's own key while saving, with activation
                ' handling suppressed, and then set back to the active presentation's key.
                m_sCurrentTPKey = oPres.Tags("taskpanekey")
                m_bIgnoreActivate = True
                oPres.SaveAs(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", PowerPoint.PpSaveAsFileType.ppSaveAsDefault, Microsoft.Office.Core.MsoTriState.msoTriStateMixed)
                m_sCurrentTPKey = PPApp.ActivePresentation.Tags("taskpanekey")
                m_bIgnoreActivate = False
                oPres.Close()
                ReleaseCOMObjects(oPres)
                ' The saved template file is marked hidden in the data folder.
                System.IO.File.SetAttributes(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", IO.FileAttributes.Hidden)
                oProg.Close()
                ' If the view was switched above, it is set to normal for version numbers above 11
                ' and to slide sorter otherwise.
                If bMinimize = True Then
                    If Val(PPApp.Version) > 11 Then
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                    Else
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter
                    End If
                End If
            End If
        Else
            ' Same steps as above for version numbers up to 11, writing parser.ppt instead.
            If Not File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then
                If PPApp.Presentations.Count = 0 Then
                    PPApp.Presentations.Add(True)
                End If
                Dim oPres As PowerPoint.Presentation
                oPres = PPApp.Presentations.Add(Microsoft.Office.Core.MsoTriState.msoFalse)
                oPres.Tags.Add("ParserTemplate", "True")
                Dim oProg As New frmProgress
                oProg.lblCaption.Text = DISPLAYTEXT.Item("frmProgCap")
                oProg.PBar.Maximum = 10
                oProg.Show()
                Application.DoEvents()
                oProg.PBar.Value = 1
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 4
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 5
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 6
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 7
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 8
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 9
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, oPres, True, True, Nothing, 0, False, False, Nothing)
                oProg.PBar.Value = 10
                m_sCurrentTPKey = oPres.Tags("taskpanekey")
                m_bIgnoreActivate = True
                oPres.SaveAs(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", PowerPoint.PpSaveAsFileType.ppSaveAsDefault, Microsoft.Office.Core.MsoTriState.msoTriStateMixed)
                m_sCurrentTPKey = PPApp.ActivePresentation.Tags("taskpanekey")
                m_bIgnoreActivate = False
                oPres.Close()
                ReleaseCOMObjects(oPres)
                System.IO.File.SetAttributes(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", IO.FileAttributes.Hidden)
                oProg.Close()
                If bMinimize = True Then
                    If Val(PPApp.Version) > 11 Then
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                    Else
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter
                    End If
                End If
            End If
        End If
        ' Task pane creation is allowed again once the template exists.
        m_bCreateTaskPane = True
    End Sub
#End Region

#Region "ConvertFile"
    'Initializes the Arrays and calls the loop to process the Nodes.
    Public Sub FirstHalf(ByVal filename As String)
        ' Deletes the temporary picture folder, retrying with a message pump until it is gone,
        ' then resets every per-parse array and counter, loads the file and parses it. XmlResolver
        ' is set to Nothing so loading fetches no external resources. Finally any question whose
        ' answer list has fewer than two entries is turned off; questions with no answer list at
        ' all, such as NR, are left alone.
        Dim done As Boolean = False
        ' done is set only when the folder is found absent, so after a successful delete the loop
        ' runs once more to confirm; a folder that keeps failing to delete keeps the loop
        ' spinning.
        While Not (done)
            Try
                'delete the old temp directory if it exists
                If Directory.Exists(APPDATA & "\ParserTemp") Then
                    Directory.Delete(APPDATA & "\ParserTemp", True)
                Else
                    done = True
                End If
            Catch exDir As Exception
                Application.DoEvents()
            End Try
        End While
        ' Every array is shrunk to one empty slot so the parse's ReDim Preserve calls grow them
        ' from scratch, and narrative is set True so pictures before the first question count as
        ' narrative pictures.
        iIndex = 0
        narrative = True
        ReDim QuesText(0)
        ReDim CorAns(0)
        ReDim CAPts(0)
        ReDim ImageStor(0)
        ReDim AnsText(0)
        ReDim fileFonts(0)
        ReDim QuesType(0)
        ReDim narLocs(0)
        ReDim use(0)
        ReDim narLst(0)
        ReDim mtchGrps(0)
        ReDim grpLocs(0)
        ReDim narItms(0)
        ReDim tableList(0)
        ReDim sldStans(0)
        Stans = New ArrayList
        curNar = ""
        narCnt = 0
        mchCnt = 0
        usable = 0
        numFonts = 0
        rationale = False
        curQues = 0
        curAns = 0
        curFile = filename
        Dim xDoc As New XmlDocument
        xDoc.XmlResolver = Nothing
        xDoc.Load(curFile)
        ProcessNodes(xDoc.DocumentElement)
        ' Count - 1 < 1 means fewer than two answers, e.g. a question with a single choice is
        ' dropped.
        For i As Integer = 0 To AnsText.Length - 1
            'see if there are any answers
            If Not AnsText(i) Is Nothing Then
                If AnsText(i).Count - 1 < 1 Then
                    use(i) = False
                End If
            End If
        Next i
        fHalf = True
    End Sub
    'Builds the slides from the arrays filled by FirstHalf
    Public Sub SecondHalf()
        ' Builds slides from the arrays FirstHalf filled: asks whether to append to the open
        ' presentation, shows progress sized by usable, runs BuildSlides, then pumps messages
        ' until the format timer sets m_bDone. The progress form is closed and released here, and
        ' fHalf is cleared so the same parse is not built twice.
        If fHalf Then
            If PPApp.Presentations.Count > 0 Then
                Button = TPMessageBox(DISPLAYTEXT.Item("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            End If
            ' With no open presentation there is no prompt and Button's current value decides; No
            ' opens a new presentation.
            If Button = DialogResult.Yes Then
                oPres = PPApp.ActivePresentation
            Else
                oPres = PPApp.Presentations.Add(True)
            End If
            ' Slide building starts from normal view.
            If PPApp.ActiveWindow.ViewType <> PowerPoint.PpViewType.ppViewNormal Then
                PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
            End If
            ofrmProg.lblCaption.Text = DISPLAYTEXT.Item("Parser-ProgressBuild")
            ofrmProg.PBar.Value = 0
            ofrmProg.PBar.Maximum = usable
            ofrmProg.Show()
            Application.DoEvents()
            BuildSlides()
            ofrmProg.PBar.Value = ofrmProg.PBar.Maximum
            ofrmProg.lblCaption.Text = DISPLAYTEXT.Item("Parser-ProgessDblChk")
            ' BuildSlides only starts the timer; this loop keeps the message pump running so its
            ' Tick can fire and format the slides before the form closes.
            While Not m_bDone
                Application.DoEvents()
            End While
            ofrmProg.Close()
            ofrmProg = Nothing
            m_bWSCExit = False
            fHalf = False
        End If
    End Sub




    'Initializes the Arrays and call the loop to process the Nodes.
    'Then build the slides from the arrays
    Public Sub ConvertFile(ByVal filename As String)
        ' Runs the parse and the build in one call, the same steps as FirstHalf followed by
        ' SecondHalf, except that questions with fewer than two answers are not turned off and
        ' fHalf is neither checked nor set.
        Dim done As Boolean = False
        While Not (done)
            Try
                'delete the old temp directory if it exists
                If Directory.Exists(APPDATA & "\ParserTemp") Then
                    Directory.Delete(APPDATA & "\ParserTemp", True)
                Else
                    done = True
                End If
            Catch exDir As Exception
                Application.DoEvents()
            End Try
        End While
        iIndex = 0
        narrative = True
        ReDim QuesText(0)
        ReDim CorAns(0)
        ReDim CAPts(0)
        ReDim ImageStor(0)
        ReDim AnsText(0)
        ReDim fileFonts(0)
        ReDim QuesType(0)
        ReDim narLocs(0)
        ReDim use(0)
        ReDim narLst(0)
        ReDim mtchGrps(0)
        ReDim grpLocs(0)
        ReDim narItms(0)
        ReDim tableList(0)
        ReDim sldStans(0)
        Stans = New ArrayList
        curNar = ""
        narCnt = 0
        mchCnt = 0
        usable = 0
        numFonts = 0
        rationale = False
        curQues = 0
        curAns = 0
        curFile = filename
        Dim xDoc As New XmlDocument
        xDoc.XmlResolver = Nothing
        xDoc.Load(curFile)
        ProcessNodes(xDoc.DocumentElement)
        If PPApp.Presentations.Count > 0 Then
            Button = TPMessageBox(DISPLAYTEXT.Item("Parser-MsgAddToEnd"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        End If
        If Button = DialogResult.Yes Then
            oPres = PPApp.ActivePresentation
        Else
            oPres = PPApp.Presentations.Add(True)
        End If
        If PPApp.ActiveWindow.ViewType <> PowerPoint.PpViewType.ppViewNormal Then
            PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
        End If
        ofrmProg.lblCaption.Text = DISPLAYTEXT.Item("Parser-ProgressBuild")
        ofrmProg.PBar.Value = 0
        ofrmProg.PBar.Maximum = usable
        ofrmProg.Show()
        Application.DoEvents()
        BuildSlides()
        ofrmProg.PBar.Value = ofrmProg.PBar.Maximum
        ofrmProg.lblCaption.Text = DISPLAYTEXT.Item("Parser-ProgessDblChk")
        While Not m_bDone
            Application.DoEvents()
        End While
        ofrmProg.Close()
        ofrmProg = Nothing
        m_bWSCExit = False
    End Sub
#End Region
#Region "BuildSlides"
    ''' <summary>
    ''' Walks the parsed arrays in question order and, for each question with use set, adds a
    ''' narrative slide if needed, creates the question slide, then fills its question shape,
    ''' pictures, table, answers, chart tags and standards. New slides go after the slides already
    ''' present; their range is stored in m_iStart and m_iStop and the format timer is started, so
    ''' the caller has to keep pumping messages for formatting to happen.
    ''' </summary>
    Public Sub BuildSlides()
        Dim saveX As Integer = 0
        Dim skipped As Integer = 0
        Dim sldCnt As Integer = 0
        Dim CrntView As Microsoft.Office.Interop.PowerPoint.PpViewType = PowerPoint.PpViewType.ppViewNormal
        CrntView = PPApp.ActiveWindow.ViewType
        ' First index a new slide can take; narrative slides are placed from here, shifted by the
        ' questions and narratives already inserted.
        Dim lSlideCount As Integer = PPApp.ActivePresentation.Slides.Count + 1
        'go through Arrays, make slides
        For j As Integer = 0 To QuesText.Length - 1
            Dim iFix As Integer
            If use(j) Then
                'insert Narrative if necessary
                If Not narLocs(j) Is Nothing Then
                    Application.DoEvents()
                    If InsertNarrative(narLocs(j), lSlideCount + sldCnt + skipped) = True Then
                        skipped = skipped + 1
                    End If
                    Application.DoEvents()
                Else : curNar = ""
                End If
                sldCnt += 1
                Dim strSeg As String = ""
                Dim inDex As Integer = 1
                Dim strRem As String = ControlChars.VerticalTab
                ' Vertical tabs in the question become paragraph breaks.
                QuesText(j) = QuesText(j).Replace(strRem, ControlChars.Cr)
                ' For choice-type questions each answer is flattened to one line: vertical tabs,
                ' tabs, line feeds and carriage returns are all dropped, which leaves the <br />
                ' separators added below as the only line breaks in the answer list.
                If Not QuesType(j) = "NR" And Not QuesType(j) = "PR" And Not QuesType(j) = "CO" And Not QuesType(j) = "SA" And Not QuesType(j) = "ES" Then
                    ' Remove Tab characters from answers
                    Dim intIndex As Integer = 0
                    For intIndex = 0 To AnsText(j).Count - 1
                        AnsText(j)(intIndex) = AnsText(j)(intIndex).Replace(strRem, ControlChars.Cr)
                        AnsText(j)(intIndex) = AnsText(j)(intIndex).Replace(ControlChars.Tab, "")
                        AnsText(j)(intIndex) = AnsText(j)(intIndex).Replace(ControlChars.Lf, "")
                        AnsText(j)(intIndex) = AnsText(j)(intIndex).Replace(ControlChars.Cr, "")
                    Next intIndex
                End If
                If PPApp.Presentations.Count > 0 Then
                    iFix = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight)
                    iFix = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth)
                End If
                Dim iTempSld As Integer = PPApp.ActivePresentation.Slides.Count
                Dim tAns As Integer = 0
                Dim tQues As Integer = usable
                Dim oCurTemp As PowerPoint.Slide
                Dim bInsert As Boolean
                Dim bPicCheck As Boolean
                ' NR, CO and PR get a fill-in slide and SA and ES an essay slide, both without an
                ' answers shape (bPicCheck False); every other type copies the template slide
                ' matching its answer count and has answers and a chart.
                If QuesType(j) = "NR" Or QuesType(j) = "CO" Or QuesType(j) = "PR" Then
                    'create the answer text/individual slides
                    iTempSld = m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, False, Nothing)
                    bInsert = True
                    bPicCheck = False
                ElseIf QuesType(j) = "SA" Or QuesType(j) = "ES" Then
                    bInsert = True
                    bPicCheck = False
                    iTempSld = m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, False, Nothing)
                Else
                    ' This is required to keep the Common file references (e.g. parser overlay file).
                    If Val(PPApp.Version) > 11 Then
                        ' The copy is inserted after the current last slide, so it becomes the
                        ' last slide and its index is Slides.Count.
                        iTempSld = PPApp.ActivePresentation.Slides.InsertFromFile(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", PPApp.ActivePresentation.Slides.Count, AnsText(j).Count - 1, AnsText(j).Count - 1)
                    Else
                        iTempSld = PPApp.ActivePresentation.Slides.InsertFromFile(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", PPApp.ActivePresentation.Slides.Count, AnsText(j).Count - 1, AnsText(j).Count - 1)
                    End If
                    iTempSld = PPApp.ActivePresentation.Slides.Count
                    bInsert = True
                    bPicCheck = True
                End If
                ' The caption shows the slide number and the usable total, or a fallback text when
                ' usable is zero.
                ofrmProg.lblCaption.Text = DISPLAYTEXT.Item("Parser-strPromptBuildQues1") & " " & sldCnt.ToString & " " & _
                DISPLAYTEXT.Item("Parser-strPromptBuildQues2") & " " + _
                IIf(tQues <> 0, tQues.ToString, DISPLAYTEXT.Item("Parser-strPromptBuildQues3")) + DISPLAYTEXT.Item("Parser-strPromptBuildQues4") & " "
                If PPApp.ActiveWindow.ViewType <> PowerPoint.PpViewType.ppViewSlideSorter Then
                    If Val(PPApp.Version) > 11 Then
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                    Else
                        PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter
                    End If
                End If
                oCurTemp = PPApp.ActivePresentation.Slides.Item(iTempSld)

                'put in the answer index, correct points, and incorrect points so the answer text shapes do not need to be renumbered
                'if an item nr question
                If QuesType(j) = "NR" Or QuesType(j) = "CO" Or QuesType(j) = "SA" Then
                    oCurTemp.Tags.Add("Values", "Correct")
                    oCurTemp.Tags.Add("CorrectPointValue", CAPts(j).ToString)
                    oCurTemp.Tags.Add("IncorrectPointValue", "0")
                End If

                'set references
                Dim oQSh As PowerPoint.Shape
                Dim oASh As PowerPoint.Shape
                If bInsert Then
                    oQSh = oCurTemp.Shapes.Item("TPQuestion")
                End If
                If bPicCheck Then
                    oASh = oCurTemp.Shapes.Item("TPAnswers")
                End If
                Dim bFoundPic As Boolean = False
                Dim sFrmts() As String = Nothing

                ' Each question slide gets a fresh GUID with its dashes removed.
                oCurTemp.Tags.Add("QuestionID", System.Guid.NewGuid().ToString.Replace("-", ""))
                ' ImageStor(j + 1)(0) holds the question's own stem pictures; at most the first
                ' two are placed.
                If ImageStor(j + 1) IsNot Nothing AndAlso ImageStor(j + 1)(0) IsNot Nothing AndAlso ImageStor(j + 1)(0).Count > 0 Then
                    bFoundPic = True

                    Dim oShpQuestionPic As PowerPoint.Shape
                    ' Pictures are embedded at the top left at natural size, then scaled with
                    ' aspect locked to 142 high and at most 250 wide.
                    oShpQuestionPic = oCurTemp.Shapes.AddPicture(ImageStor(j + 1)(0)(0), MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                    oShpQuestionPic.LockAspectRatio = MsoTriState.msoTrue
                    ' On choice slides the first picture stays at the left edge and the question
                    ' shape is narrowed by the picture width and moved to start 5 points right of
                    ' it; on other slides the picture is centered horizontally at top 150.
                    If QuesType(j) <> "NR" And QuesType(j) <> "CO" And Not QuesType(j) = "SA" And Not QuesType(j) = "ES" And QuesType(j) <> "PR" Then
                        oShpQuestionPic.Height = 142
                        If oShpQuestionPic.Width > 250 Then
                            oShpQuestionPic.Width = 250
                        End If

                        oQSh.Width = oQSh.Width - oShpQuestionPic.Width
                        oQSh.Left = oShpQuestionPic.Width + 5
                    Else
                        'if in an item nr adjust the width and the height
                        oShpQuestionPic.Height = 142
                        If (oShpQuestionPic.Width > 250) Then
                            oShpQuestionPic.Width = 250
                        End If
                        oShpQuestionPic.Left = ((CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - oShpQuestionPic.Width) / 2)
                        oShpQuestionPic.Top = 150
                    End If
                    ' A second picture on a choice slide goes to the right edge, and the question
                    ' box is narrowed again and placed just left of it. E.g. on a 720-wide slide
                    ' with a 600-wide box and pictures 200 and 150 wide, the box becomes 400 wide
                    ' at left 205, then 250 wide at left 720 - 150 - 250 = 320, with the second
                    ' picture at left 570.
                    If ImageStor(j + 1)(0).Count > 1 Then
                        ReleaseCOMObjects(oShpQuestionPic)
                        oShpQuestionPic = Nothing
                        oShpQuestionPic = oCurTemp.Shapes.AddPicture(ImageStor(j + 1)(0)(1), MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                        oShpQuestionPic.LockAspectRatio = MsoTriState.msoTrue
                        If QuesType(j) <> "NR" And QuesType(j) <> "CO" And Not QuesType(j) = "SA" Then
                            oShpQuestionPic.Height = 142
                            If oShpQuestionPic.Width > 250 Then
                                oShpQuestionPic.Width = 250
                            End If

                            oQSh.Width = oQSh.Width - oShpQuestionPic.Width
                            oQSh.Left = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - oShpQuestionPic.Width - oQSh.Width
                            oShpQuestionPic.Left = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - oShpQuestionPic.Width

                        Else
                            'if in an item nr adjust the width an the height
                            oShpQuestionPic.Height = 142
                            If (oShpQuestionPic.Width > 250) Then
                                oShpQuestionPic.Width = 250
                            End If
                            oShpQuestionPic.Left = ((CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - oShpQuestionPic.Width) / 2)
                            oShpQuestionPic.Top = 300
                        End If
                    Else 'if no text, center pic
                        ' With one picture and no question text, the picture is centered, or
                        ' shrunk to the slide width minus 10 and set at left 5 if it is wider than
                        ' the slide.
                        If QuesText(j) = "" Then
                            oShpQuestionPic.Height = 142
                            If oShpQuestionPic.Width > PPApp.ActivePresentation.PageSetup.SlideWidth Then
                                oShpQuestionPic.Width = PPApp.ActivePresentation.PageSetup.SlideWidth - 10
                                oShpQuestionPic.Left = 5
                            Else
                                oShpQuestionPic.Left = (PPApp.ActivePresentation.PageSetup.SlideWidth - oShpQuestionPic.Width) / 2
                            End If
                        End If
                    End If
                    ReleaseCOMObjects(oShpQuestionPic)
                    oShpQuestionPic = Nothing
                End If


                Dim sSldData As String
                ' The picture marker is removed; empty text, or text not starting with a <qu tag,
                ' is escaped by replaceChars and wrapped in a question element so it loads as XML.
                sSldData = QuesText(j).Replace(m_oSettings.DEL1, "")
                If bInsert Then

                    If sSldData = "" OrElse sSldData.Substring(0, 3).Equals("<qu") = False Then
                        sSldData = "<question>" & replaceChars(sSldData) & "</question>"
                    End If
                    Dim xQ As New XmlDocument
                    xQ.LoadXml(sSldData)
                    Dim iDo As Integer = 0
                    Dim xDoc As XmlNode = xQ.DocumentElement
                    ' When the markup equals the plain text (ignoring &amp;), there are no tags
                    ' and the text goes in as is. Otherwise the raw markup is written into the
                    ' shape and each tag is found there. Its formatting is applied to the found
                    ' characters and the tag text is deleted, so the formatting lands on the right
                    ' characters.
                    If Not xDoc.InnerXml.Replace("&amp;", "&").Equals(xDoc.InnerText) Then
                        oQSh.TextFrame.TextRange.Text = xDoc.InnerXml
                        Dim oRng As PowerPoint.TextRange = Nothing
                        ' Para and variable tags are removed from the shape text with their
                        ' contents kept: the opening tag is taken from the text up to its next >,
                        ' and each pass removes one opening and the first closing tag.
                        While oQSh.TextFrame.TextRange.Text.IndexOf("<para") >= 0
                            Try

                                Dim str As String
                                Dim e1, e2 As Integer
                                e1 = oQSh.TextFrame.TextRange.Text.IndexOf("<para")
                                e2 = oQSh.TextFrame.TextRange.Text.IndexOf(">", e1)
                                str = oQSh.TextFrame.TextRange.Text.Substring(e1, e2 - e1 + 1)
                                str.Replace("'", """")
                                oRng = oQSh.TextFrame.TextRange.Find(str, 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""

                                oRng = oQSh.TextFrame.TextRange.Find("</para>", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = Nothing
                            Catch
                            End Try
                        End While
                        While oQSh.TextFrame.TextRange.Text.IndexOf("<variable") >= 0
                            Try
                                Dim str As String
                                Dim e1, e2 As Integer
                                e1 = oQSh.TextFrame.TextRange.Text.IndexOf("<variable")
                                e2 = oQSh.TextFrame.TextRange.Text.IndexOf(">", e1)
                                str = oQSh.TextFrame.TextRange.Text.Substring(e1, e2 - e1 + 1)
                                str.Replace("'", """")
                                oRng = oQSh.TextFrame.TextRange.Find(str, 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = oQSh.TextFrame.TextRange.Find("</variable>", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = Nothing
                            Catch
                            End Try
                        End While

                        ' Graph elements are removed whole with their contents; the span runs from
                        ' <graph to the end of </graph>, whose 8 characters are added, so
                        ' "<graph>x</graph>" at 0 gives e2 = 8 and a length of 16.
                        While oQSh.TextFrame.TextRange.Text.IndexOf("<graph") >= 0
                            Try
                                Dim str As String
                                Dim e1, e2 As Integer
                                e1 = oQSh.TextFrame.TextRange.Text.IndexOf("<graph")
                                e2 = oQSh.TextFrame.TextRange.Text.IndexOf("</graph>", e1)
                                str = oQSh.TextFrame.TextRange.Text.Substring(e1, e2 - e1 + 8)
                                str.Replace("'", """")
                                oRng = oQSh.TextFrame.TextRange.Find(str, 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = Nothing
                            Catch
                            End Try
                        End While
                        ' Line breaks and tabs become spaces in the shape, and the result is
                        ' parsed again so the remaining tags are child elements of a fresh
                        ' question node.
                        oQSh.TextFrame.TextRange.Text = oQSh.TextFrame.TextRange.Text.Replace(strRem, " ").Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ").Replace(ControlChars.Tab, " ")
                        xQ.LoadXml("<question>" & oQSh.TextFrame.TextRange.Text.Replace(strRem, " ").Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ").Replace(ControlChars.Tab, " ") & "</question>")
                        xDoc = xQ.DocumentElement
                        ' Each pass handles the current child elements once, then reparses the
                        ' shape text; passes end when no markup is left or after 101 passes, so a
                        ' tag that no case removes cannot loop forever.
                        While xDoc.InnerXml.Equals(xDoc.InnerText) = False
                            If iDo > 100 Then
                                Exit While
                            End If
                            iDo += 1
                            Dim xList As System.Xml.XmlNodeList = xDoc.ChildNodes
                            Dim xNN As XmlNode
                            For Each xNN In xList
                                oRng = Nothing
                                Select Case xNN.Name
                                    ' The table tag is rebuilt from its attributes in
                                    ' double-quoted form to find the literal markup in the shape;
                                    ' a table holding picture data is removed, any other is
                                    ' replaced by a line break and its text. Table cells
                                    ' themselves are drawn later from tableList.
                                    Case "table"
                                        Try
                                            Dim str As String
                                            str = "<table"
                                            Dim atl As Xml.XmlAttributeCollection = xNN.Attributes
                                            Dim xTmpAtt As XmlAttribute
                                            For Each xTmpAtt In atl
                                                str &= " " & xTmpAtt.Name & "=""" & xTmpAtt.Value & """"
                                            Next
                                            str &= ">"
                                            oRng = oQSh.TextFrame.TextRange.Find(str & xNN.InnerXml & "</table>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                            If xNN.InnerXml.IndexOf("<pict-data>") > -1 Then
                                                oRng.Replace(str & xNN.InnerXml & "</table>", "", 0, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)
                                            Else
                                                oRng.Replace(str & xNN.InnerXml & "</table>", ControlChars.Cr & xNN.InnerText, 0, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)
                                            End If
                                            oRng = Nothing
                                        Catch
                                        End Try
                                    Case "br"
                                        oRng = oQSh.TextFrame.TextRange.Find("<br />", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Replace("<br />", ControlChars.Cr, 0, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)
                                        oRng = Nothing
                                    ' Find with match case on the exact markup, inner tags
                                    ' included, locates the element; formatting is applied to that
                                    ' whole range and its own tags are then stripped, so nested
                                    ' tags are handled on later passes once the outer one has
                                    ' become plain text.
                                    Case "i"
                                        oRng = oQSh.TextFrame.TextRange.Find("<i>" & xNN.InnerXml & "</i>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        If Not oRng Is Nothing Then
                                            oRng.Font.Italic = MsoTriState.msoTrue
                                            oRng.Replace("<i>", "")
                                            oRng.Replace("</i>", "")
                                            oRng = Nothing
                                        End If
                                    ' A number attribute is looked up in fileFonts (the last
                                    ' matching entry wins) and its name applied; without a known
                                    ' number, a size attribute sets the point size. The find text
                                    ' assumes the tag holds only that one attribute, written
                                    ' exactly as number="n" or size="n".
                                    Case "font"
                                        Dim iNumber As Integer = 0
                                        Dim iSize As Integer = 0
                                        Dim atl As Xml.XmlAttributeCollection = xNN.Attributes
                                        Dim xTmpAtt As XmlAttribute
                                        For Each xTmpAtt In atl
                                            If xTmpAtt.Name.Equals("number") Then
                                                iNumber = Convert.ToInt32(xTmpAtt.Value)
                                            ElseIf xTmpAtt.Name.Equals("size") Then
                                                iSize = Convert.ToInt32(xTmpAtt.Value)
                                            End If
                                        Next
                                        Dim sFont As String = ""
                                        For Each ft As FontType In fileFonts
                                            If iNumber = ft.number Then
                                                sFont = ft.name
                                            End If
                                        Next
                                        If Not sFont = "" Then
                                            oRng = oQSh.TextFrame.TextRange.Find("<font number=""" & iNumber & """>" & xNN.InnerXml & "</font>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                            If Not sFont.Equals("") Then
                                                oRng.Font.Name = sFont
                                            End If
                                            oRng.Replace("<font number=""" & iNumber & """>", "")
                                            oRng.Replace("</font>", "")
                                            oRng = Nothing
                                        ElseIf Not iSize = 0 Then
                                            oRng = oQSh.TextFrame.TextRange.Find("<font size=""" & iSize & """>" & xNN.InnerXml & "</font>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                            oRng.Font.Size = iSize
                                            oRng.Replace("<font size=""" & iSize & """>", "")
                                            oRng.Replace("</font>", "")
                                            oRng = Nothing
                                        End If
                                    Case "sup"
                                        oRng = oQSh.TextFrame.TextRange.Find("<sup>" & xNN.InnerXml & "</sup>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        If Not oRng Is Nothing Then
                                            oRng.Font.Superscript = MsoTriState.msoTrue
                                            oRng.Replace("<sup>", "")
                                            oRng.Replace("</sup>", "")
                                            oRng = Nothing
                                        End If
                                    Case "sub"
                                        oRng = oQSh.TextFrame.TextRange.Find("<sub>" & xNN.InnerXml & "</sub>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        If Not oRng Is Nothing Then
                                            oRng.Font.Subscript = MsoTriState.msoTrue
                                            oRng.Replace("<sub>", "")
                                            oRng.Replace("</sub>", "")
                                            oRng = Nothing
                                        End If
                                    Case "b"
                                        oRng = oQSh.TextFrame.TextRange.Find("<b>" & xNN.InnerXml & "</b>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        If Not oRng Is Nothing Then
                                            oRng.Font.Bold = MsoTriState.msoTrue
                                            oRng.Replace("<b>", "")
                                            oRng.Replace("</b>", "")
                                            oRng = Nothing
                                        End If
                                    Case "u"
                                        oRng = oQSh.TextFrame.TextRange.Find("<u>" & xNN.InnerXml & "</u>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        If Not oRng Is Nothing Then
                                            oRng.Font.Underline = MsoTriState.msoTrue
                                            oRng.Replace("<u>", "")
                                            oRng.Replace("</u>", "")
                                            oRng = Nothing
                                        End If
                                End Select
                            Next
                            ' Vertical tabs in the shape text become carriage returns before
                            ' reparsing.
                            xQ.LoadXml("<question>" & oQSh.TextFrame.TextRange.Text.Replace(strRem, ControlChars.Cr) & "</question>")
                            xDoc = xQ.DocumentElement
                            xList = Nothing
                            xNN = Nothing
                        End While

                    Else
                        ' Text without markup goes in as plain inner text.
                        oQSh.TextFrame.TextRange.Text = xDoc.InnerText
                    End If

                    ' XML entities left in the text are turned back into their characters.
                    oQSh.TextFrame.TextRange.Replace("&amp;", "&")
                    oQSh.TextFrame.TextRange.Replace("&lt;", "<")
                    oQSh.TextFrame.TextRange.Replace("&gt;", ">")
                    oQSh.TextFrame.TextRange.Replace("&quot;", """")
                    oQSh.TextFrame.TextRange.Replace("&apos;", "'")

                    ' AutoSize is set repeatedly, with the message pump running, until PowerPoint
                    ' reports the shape-to-fit setting.
                    While oQSh.TextFrame.AutoSize <> Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                        oQSh.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                        Application.DoEvents()
                    End While

                    'this makes an array of tables
                    Try
                        ' Only the first table in entry 0 of the question's tableList slot is
                        ' drawn, as wide as its longest row. Missing cells are Nothing, which
                        ' compares equal to an empty string, so empty and missing cells get a
                        ' single space. Any failure, including a question with no table slot, ends
                        ' in the outer Catch and the slide has no table.
                        If Not tableList(j + 1)(0) Is Nothing Then
                            Dim tbl1()() As String = DirectCast(tableList(j + 1)(0)(0), String()())
                            Dim matOfTbl As Integer = -1
                            For k As Integer = 0 To tbl1.Length - 1
                                If tbl1(k).Length > matOfTbl Then
                                    matOfTbl = tbl1(k).Length
                                End If
                            Next k
                            Dim obj As PowerPoint.Shape = oCurTemp.Shapes.AddTable(tbl1.Length, matOfTbl)
                            Dim MyTable As PowerPoint.Table = obj.Table
                            Dim isEmpty As Boolean = True
                            For x As Integer = 1 To tbl1.Length
                                For y As Integer = 1 To matOfTbl
                                    Try
                                        MyTable.Cell(x, y).Shape.TextFrame.TextRange.Text = tbl1(x - 1)(y - 1)
                                        MyTable.Cell(x, y).Shape.TextFrame.TextRange.Font.Size = 12
                                        If tbl1(x - 1)(y - 1) <> "" Then
                                            isEmpty = False
                                        Else
                                            MyTable.Cell(x, y).Shape.TextFrame.TextRange.Text = " "
                                            MyTable.Cell(x, y).Shape.TextFrame.TextRange.Font.Size = 12
                                        End If

                                    Catch ex As Exception
                                        MyTable.Cell(x, y).Shape.TextFrame.TextRange.Text = " "
                                        MyTable.Cell(x, y).Shape.TextFrame.TextRange.Font.Size = 12
                                    End Try
                                Next y
                            Next x
                            ' A table with any text is capped at 122 by 220 and set at the top; it
                            ' goes on the left with the question box moved right of it, or on the
                            ' right when a picture already took the left. A table that is all
                            ' blank is deleted.
                            If Not isEmpty Then
                                If obj.Height > 122 Then obj.Height = 122
                                If obj.Width > 220 Then obj.Width = 220
                                obj.Top = 0
                                If bFoundPic = False Then
                                    oQSh.Width = oQSh.Width - obj.Width
                                    oQSh.Left = obj.Width + 5
                                    obj.Left = 0
                                Else 'table on the right if a pic is present
                                    oQSh.Width = oQSh.Width - obj.Width
                                    oQSh.Left = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - obj.Width - oQSh.Width
                                    obj.Left = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - obj.Width
                                End If
                                obj.Name = "TPTable"
                            Else
                                obj.Delete()
                            End If
                            ReleaseCOMObjects(obj)
                            ReleaseCOMObjects(MyTable)
                            obj = Nothing
                            MyTable = Nothing
                            tbl1 = Nothing
                        End If
                    Catch ex As Exception
                    End Try
                    xQ = Nothing
                    xDoc = Nothing
                End If
                ' A picture-only question keeps a hidden question shape that still holds a
                ' placeholder text.
                If (oQSh.TextFrame.TextRange.Text = "" And bFoundPic = True) Then
                    oQSh.Visible = MsoTriState.msoFalse
                    oQSh.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Parser-Picture")
                End If

                Dim sAnswerList As String = ""
                Dim sChartLabels As String = ""
                Dim sValues As String = ""
                ' Slides without an answers shape only record keywords: NR, CO and SA get CorAns
                ' as the Keywords tag.
                If bPicCheck = False Then

                    If QuesType(j) = "NR" Or QuesType(j) = "CO" Or QuesType(j) = "SA" Then
                        oCurTemp.Tags.Add("Keywords", CorAns(j))
                    End If

                Else
                    'add to the chart label tag
                    For i As Integer = 0 To AnsText(j).Count - 1
                        ' For each answer a chart label and a <br />-separated answer list are
                        ' built. Empty answers (after removing the picture marker) are labelled
                        ' Picture n when the slide is a picture slide; labels longer than 25
                        ' characters are cut to 23 plus "...", e.g. a 30-character answer gives a
                        ' 26-character label.
                        If i > 0 Then sAnswerList &= "<br />"
                        If AnsText(j).Item(i).ToString.Replace(m_oSettings.DEL1, "").Length = 0 Then
                            If isPicSlide(j) Then
                                sAnswerList &= DISPLAYTEXT.Item("Parser-Picture") & " " & (i + 1).ToString
                                sChartLabels &= DISPLAYTEXT.Item("Parser-Picture") & " " & (i + 1).ToString & m_oSettings.DEL1
                            End If
                        ElseIf AnsText(j).Item(i).ToString.Length < 26 Then
                            sAnswerList &= AnsText(j).Item(i).ToString.Replace(m_oSettings.DEL1, "")
                            sChartLabels &= AnsText(j).Item(i).ToString.Replace(m_oSettings.DEL1, "") & m_oSettings.DEL1
                        Else
                            sAnswerList &= AnsText(j).Item(i).ToString.Replace(m_oSettings.DEL1, "")
                            sChartLabels &= AnsText(j).Item(i).ToString.Replace(m_oSettings.DEL1, "").Substring(0, 23).ToString & "..." & m_oSettings.DEL1
                        End If

                        ' For single-answer types the answer at index CorAns - 1 is Correct and
                        ' gets the point tags, e.g. CorAns 3 marks the third answer.
                        If Not QuesType(j) = "MR" Then
                            If i = CorAns(j) - 1 Then
                                oCurTemp.Tags.Add("CorrectPointValue", CAPts(j).ToString)
                                oCurTemp.Tags.Add("IncorrectPointValue", "0")
                                sValues &= "Correct" & m_oSettings.DEL1
                            Else
                                sValues &= "Incorrect" & m_oSettings.DEL1
                            End If
                        Else
                            ' MR: each digit of the packed value is a 0-based correct index, so 20
                            ' marks answers 0 and 2. Each correct answer's point value is the
                            ' question's points shared equally, rounded to two decimals: 1 point
                            ' over 3 correct answers gives 33.33, rounded to 33, tagged as 0.33.
                            Dim conStr As String = CorAns(j).ToString
                            Dim arrCor As New ArrayList
                            Dim inde As Integer = 0
                            For inde = 0 To conStr.Length - 1
                                arrCor.Add(Int32.Parse(conStr.Substring(inde, 1)))
                            Next
                            If arrCor.Contains(i) Then
                                Dim ptCor As Integer = CInt(Math.Round(CAPts(j) / arrCor.Count * 100, MidpointRounding.AwayFromZero))
                                oCurTemp.Tags.Add("CorrectPointValue", (ptCor / 100).ToString)
                                oCurTemp.Tags.Add("IncorrectPointValue", "0")
                                sValues &= "Correct" & m_oSettings.DEL1
                            Else
                                sValues &= "Incorrect" & m_oSettings.DEL1
                            End If
                            arrCor = Nothing
                        End If
                    Next
                    'clean up end chars
                    If sValues.Length > 1 Then sValues = sValues.Substring(0, sValues.Length - m_oSettings.DEL1.Length).ToString
                    ' The last DEL1 is cut off the value and label lists before they are tagged.
                    If sChartLabels.Length > 1 Then sChartLabels = sChartLabels.Substring(0, sChartLabels.Length - m_oSettings.DEL1.Length).ToString
                    oCurTemp.Tags.Add("ChartLabels", sChartLabels)
                    oCurTemp.Tags.Add("Values", sValues)

                    'get the number of responses
                    If QuesType(j) = "MR" Then
                        ' MR slides allow as many responses as there are answers; all other choice
                        ' slides allow one.
                        oCurTemp.Tags.Add("NumResponses", AnsText(j).Count.ToString)
                    Else
                        oCurTemp.Tags.Add("NumResponses", 1)
                    End If
                    'store the question in the chart title
                    oCurTemp.Tags.Add("Title", QuesText(j))

                    ' bAnsWerOK is True when at least one answer has text.
                    Dim iMissAns As Integer = 0
                    Dim bAnsWerOK As Boolean = False
                    For iMissAns = 0 To AnsText(j).Count - 1
                        If AnsText(j).Item(iMissAns) <> "" Then bAnsWerOK = True
                    Next
                    ' The answer list goes through the same markup pass as the question: written
                    ' raw into TPAnswers, tags stripped or turned into formatting. The <br />
                    ' separators become line breaks, so each answer ends up as one paragraph of
                    ' the answers shape.
                    If AnsText(j).Count > 0 And bPicCheck = True And bAnsWerOK = True Then
                        sAnswerList = replaceChars(sAnswerList)
                        Dim sAnswerData As String
                        sAnswerData = "<answers>" & sAnswerList & "</answers>"

                        Dim xQA As New XmlDocument
                        xQA.LoadXml(sAnswerData)
                        Dim xA As XmlNode = xQA.DocumentElement

                        oASh.TextFrame.TextRange.Text = xA.InnerXml
                        Dim blnNoLess As Boolean = False
                        Dim xQ As New XmlDocument
                        Dim oRng As PowerPoint.TextRange

                        While oASh.TextFrame.TextRange.Text.IndexOf("<para") >= 0
                            Try
                                Dim str1 As String
                                Dim re1, re2 As Integer
                                re1 = oASh.TextFrame.TextRange.Text.IndexOf("<para")
                                re2 = oASh.TextFrame.TextRange.Text.IndexOf(">", re1)
                                str1 = oASh.TextFrame.TextRange.Text.Substring(re1, re2 - re1 + 1)
                                str1.Replace("'", """")
                                oRng = oASh.TextFrame.TextRange.Find(str1, 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = oASh.TextFrame.TextRange.Find("</para>", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = Nothing
                            Catch
                            End Try
                        End While
                        'replace all the existing variables
                        While oASh.TextFrame.TextRange.Text.IndexOf("<variable") >= 0
                            Try
                                Dim str1 As String
                                Dim re1, re2 As Integer
                                re1 = oASh.TextFrame.TextRange.Text.IndexOf("<variable")
                                re2 = oASh.TextFrame.TextRange.Text.IndexOf(">", re1)
                                str1 = oASh.TextFrame.TextRange.Text.Substring(re1, re2 - re1 + 1)
                                str1.Replace("'", """")
                                oRng = oASh.TextFrame.TextRange.Find(str1, 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = oASh.TextFrame.TextRange.Find("</variable>", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = Nothing
                            Catch
                            End Try
                        End While

                        While oASh.TextFrame.TextRange.Text.IndexOf("<graph") >= 0
                            Try

                                Dim str As String
                                Dim e1, e2 As Integer
                                e1 = oASh.TextFrame.TextRange.Text.IndexOf("<graph")
                                e2 = oASh.TextFrame.TextRange.Text.IndexOf("</graph>", e1)
                                str = oASh.TextFrame.TextRange.Text.Substring(e1, e2 - e1 + 8)
                                str.Replace("'", """")
                                oRng = oASh.TextFrame.TextRange.Find(str, 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                oRng.Text = ""
                                oRng = Nothing
                            Catch
                            End Try
                        End While
                        xQ.LoadXml("<question>" & oASh.TextFrame.TextRange.Text.Replace(strRem, ControlChars.Cr) & "</question>")
                        xA = xQ.DocumentElement

                        ' As for the question, passes stop after 101, so an answer tag that no case
                        ' removes cannot loop forever.
                        Dim iDo As Integer = 0
                        While xA.InnerText.Equals(xA.InnerXml) = False
                            If iDo > 100 Then
                                Exit While
                            End If
                            iDo += 1
                            Dim xList As System.Xml.XmlNodeList = xA.ChildNodes
                            Dim xNN As XmlNode
                            For Each xNN In xList
                                oRng = Nothing
                                Select Case xNN.Name
                                    Case "table"
                                        Dim str As String
                                        str = "<table"
                                        Dim atl As Xml.XmlAttributeCollection = xNN.Attributes
                                        Dim xTmpAtt As XmlAttribute
                                        For Each xTmpAtt In atl
                                            str &= " " & xTmpAtt.Name & "=""" & xTmpAtt.Value & """"
                                        Next
                                        str &= ">"
                                        oRng = oASh.TextFrame.TextRange.Find(str & xNN.InnerXml & "</table>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Replace(str & xNN.InnerXml & "</table>", xNN.InnerText, 0, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)
                                        oRng = Nothing
                                        atl = Nothing
                                        xTmpAtt = Nothing
                                    Case "i"
                                        oRng = oASh.TextFrame.TextRange.Find("<i>" & xNN.InnerXml & "</i>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Font.Italic = MsoTriState.msoTrue
                                        oRng.Replace("<i>", "", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Replace("</i>", "", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng = Nothing
                                    Case "br"
                                        oRng = oASh.TextFrame.TextRange.Find("<br />", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Replace("<br />", ControlChars.CrLf, 0, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)
                                        oRng = Nothing
                                    Case "font"
                                        Dim iNumber As Integer = 0
                                        Dim iSize As Integer = 0
                                        Dim atl As Xml.XmlAttributeCollection = xNN.Attributes
                                        Dim xTmpAtt As XmlAttribute
                                        For Each xTmpAtt In atl
                                            If xTmpAtt.Name.Equals("number") Then
                                                iNumber = Convert.ToInt32(xTmpAtt.Value)
                                            ElseIf xTmpAtt.Name.Equals("size") Then
                                                iSize = Convert.ToInt32(xTmpAtt.Value)
                                            End If
                                        Next
                                        Dim sFont As String = ""
                                        For Each ft As FontType In fileFonts
                                            If iNumber = ft.number Then
                                                sFont = ft.name
                                            End If
                                        Next

                                        If Not sFont = "" Then
                                            oRng = oASh.TextFrame.TextRange.Find("<font number=""" & iNumber & """>" & xNN.InnerXml & "</font>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                            If Not sFont.Equals("") Then
                                                oRng.Font.Name = sFont
                                            End If
                                            oRng.Replace("<font number=""" & iNumber & """>", "")
                                            oRng.Replace("</font>", "")
                                            oRng = Nothing
                                        ElseIf Not iSize = 0 Then
                                            Try
                                                oRng = oASh.TextFrame.TextRange.Find("<font size=""" & iSize & """>" & xNN.InnerXml & "</font>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                                oRng.Font.Size = iSize
                                                oRng.Replace("<font size=""" & iSize & """>", "")
                                                oRng.Replace("</font>", "")
                                                oRng = Nothing
                                            Catch
                                            End Try
                                        End If
                                        atl = Nothing
                                        xTmpAtt = Nothing
                                    Case "sup"
                                        oRng = oASh.TextFrame.TextRange.Find("<sup>" & xNN.InnerXml & "</sup>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Font.Superscript = MsoTriState.msoTrue
                                        oRng.Replace("<sup>", "", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                        oRng.Replace("</sup>", "", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                        oRng = Nothing
                                    Case "sub"
                                        oRng = oASh.TextFrame.TextRange.Find("<sub>" & xNN.InnerXml & "</sub>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Font.Subscript = MsoTriState.msoTrue
                                        oRng.Replace("<sub>", "", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                        oRng.Replace("</sub>", "", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                        oRng = Nothing
                                    Case "b"
                                        oRng = oASh.TextFrame.TextRange.Find("<b>" & xNN.InnerXml & "</b>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Font.Bold = MsoTriState.msoTrue
                                        oRng.Replace("<b>", "", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                        oRng.Replace("</b>", "", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                        oRng = Nothing
                                    Case "u"
                                        oRng = oASh.TextFrame.TextRange.Find("<u>" & xNN.InnerXml & "</u>", 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
                                        oRng.Font.Underline = MsoTriState.msoTrue
                                        oRng.Replace("<u>", "", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)
                                        oRng.Replace("</u>", "", 0, MsoTriState.msoFalse, MsoTriState.msoFalse)

                                        oRng = Nothing
                                End Select

                                ' The answers document is reparsed from the shape after every
                                ' element, so the next find works on text with the earlier tags
                                ' already removed; the For Each still walks the child list taken
                                ' at the start of the pass.
                                xQA.LoadXml("<answers>" & oASh.TextFrame.TextRange.Text.Replace(strRem, ControlChars.Cr) & "</answers>")
                                xA = xQA.DocumentElement
                            Next
                            ' These edits change only xA, not the shape. Writing a literal < or >
                            ' as *lt; or *gt; removes the escaped form from InnerXml, which would
                            ' otherwise keep it different from InnerText and the pass loop
                            ' running.
                            If xA.InnerXml.IndexOf("&amp;") > -1 Then
                                xA.InnerXml = xA.InnerXml.Replace("&amp;", "&")
                            End If
                            If xA.InnerXml.IndexOf("&lt;") > -1 Then
                                xA.InnerText = xA.InnerText.Replace("<", "*lt;")
                            End If
                            If xA.InnerXml.IndexOf("&gt;") > -1 Then
                                xA.InnerText = xA.InnerText.Replace(">", "*gt;")
                            End If
                            xList = Nothing
                            xNN = Nothing
                        End While

                        ' Replace returns Nothing once the text is no longer found, so each loop
                        ' repeats until every occurrence is decoded.
                        While Not oASh.TextFrame.TextRange.Replace("&amp;", "&") Is Nothing
                            Application.DoEvents()
                        End While
                        While Not oASh.TextFrame.TextRange.Replace("&lt;", "<") Is Nothing
                            Application.DoEvents()
                        End While
                        While Not oASh.TextFrame.TextRange.Replace("&gt;", ">") Is Nothing
                            Application.DoEvents()
                        End While
                        ' Leading and trailing line breaks and tabs are trimmed, and the final
                        ' text, its length, font size and bullet style are stored as tags on the
                        ' answers shape.
                        oASh.TextFrame.TextRange.Text = oASh.TextFrame.TextRange.Text.Trim(ControlChars.Cr, ControlChars.Cr, ControlChars.Lf, ControlChars.VerticalTab, ControlChars.Tab)
                        oASh.Tags.Add("TextLength", oASh.TextFrame.TextRange.Text.Length.ToString)
                        oASh.Tags.Add("FontSize", oASh.TextFrame.TextRange.Font.Size.ToString)
                        oASh.Tags.Add("BulletType", oASh.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString)
                        oASh.Tags.Add("AnswerText", oASh.TextFrame.TextRange.Text)
                        oRng = Nothing
                        xQ = Nothing
                        xQA = Nothing
                        xA = Nothing
                    ElseIf bAnsWerOK = False And isPicSlide(j) Then
                        ' When no answer has text but the slide is a picture slide, the answers
                        ' shape lists Picture 1 to Picture n, one per line.
                        oASh.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Parser-Picture") & " 1"
                        For k As Integer = 1 To AnsText(j).Count - 1
                            oASh.TextFrame.TextRange.Text = oASh.TextFrame.TextRange.Text & ControlChars.CrLf & DISPLAYTEXT.Item("Parser-Picture") & " " & (k + 1).ToString()
                        Next
                    End If

                    ' The chart's OLE object; it is released and its application quit at the end
                    ' of this block.
                    Dim obj As Object = oCurTemp.Shapes.Item("TPChart").OLEFormat.Object
                    ' AnswersAlias stores the answer lines joined by DEL1; lines are split on CR
                    ' for version numbers above 11 and on CR LF otherwise.
                    If (Not oASh Is Nothing) And (oASh.TextFrame.TextRange.Text <> "") Then
                        If Val(PPApp.Version) > 11 Then
                            oCurTemp.Tags.Add("AnswersAlias", oASh.TextFrame.TextRange.Text.Replace(ControlChars.Cr, m_oSettings.DEL1))
                        Else
                            oCurTemp.Tags.Add("AnswersAlias", oASh.TextFrame.TextRange.Text.Replace(ControlChars.CrLf, m_oSettings.DEL1))
                        End If
                    End If
                    ' The ChartLabels tag becomes 0 when the presentation setting uses aliases and
                    ' 1 otherwise.
                    If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Aliases Then
                        oCurTemp.Tags.Add("ChartLabels", 0)
                    Else
                        oCurTemp.Tags.Add("ChartLabels", 1)
                    End If
                    ' Paragraphs(-1) returns all paragraphs, so the count passed is the number of
                    ' answer lines.
                    m_oCharts.SetBullets(oCurTemp, obj, oCurTemp.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count, False, False)

                    ' Set the chart colors 
                    Dim ChartColorIndices As String
                    ' A color list already tagged on the slide takes precedence over the settings
                    ' default.
                    If oCurTemp.Tags("ChartColorIndices") <> "" Then
                        ChartColorIndices = oCurTemp.Tags("ChartColorIndices")
                    Else
                        ChartColorIndices = m_oSettings.ChartColorIndices
                    End If

                    ' The ChartColors tag records the mode used: 1 for user colors, 0 for the
                    ' color scheme, 2 for correct/incorrect, which colors the bars from the Values
                    ' tag.
                    If m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.UserDefined Then
                        m_oCharts.SetChartColors(obj, CInt(Val(oCurTemp.Shapes.Item("TPChart").Tags("ChartType"))), ChartColorIndices, 0)
                        '  Record the chart colors
                        oCurTemp.Tags.Add("ChartColors", 1)
                    ElseIf m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.ColorScheme Then
                        m_oCharts.SetChartColors(obj, CInt(Val(oCurTemp.Shapes.Item("TPChart").Tags("ChartType"))), "", 0)
                        ' Record the chart colors
                        oCurTemp.Tags.Add("ChartColors", 0)
                    ElseIf m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                        m_oCharts.SetCorrectPoints(obj, oCurTemp.Tags("Values"), CInt(Val(oCurTemp.Shapes.Item("TPChart").Tags("ChartType"))), ChartColorIndices, 0)
                        ' Record the chart colors
                        oCurTemp.Tags.Add("ChartColors", 2)
                    End If

                    ' Zero-based slides number their bullets from the digit 0: paragraph n gets
                    ' character code 47 + n, so paragraph 1 gets 48 ('0') and paragraph 10 gets 57
                    ' ('9'); errors are ignored.
                    If oCurTemp.Tags("ZeroBased") = "True" Then
                        Try
                            For xind As Integer = 1 To oCurTemp.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
                                oCurTemp.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(xind).ParagraphFormat.Bullet.Character = 47 + xind
                            Next
                        Catch ex As Exception

                        End Try

                    End If

                    ' Picture slides get a grid of picture choices, the answers shape is hidden,
                    ' and its text becomes one Picture choice line per answer, numbered 1 to n, or
                    ' 0 to n - 1 when zero-based; three answers give 0, 1, 2 in that case.
                    If isPicSlide(j) Then
                        MakePicSlide(oCurTemp, m_oSlides.GetBullets(False, Nothing), j)
                        oASh.Visible = MsoTriState.msoFalse


                        oCurTemp.Tags.Add("PictureSlide", "True")

                        Dim ptxt As Integer = 0

                        'Add the answers to the answer shape
                        If oCurTemp.Tags("ZeroBased") = "True" Then
                            oASh.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Parser-PicChoice") & " 0"
                        Else
                            oASh.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Parser-PicChoice") & " 1"
                        End If

                        For ptxt = 2 To AnsText(j).Count
                            If oCurTemp.Tags("ZeroBased") = "True" Then
                                oASh.TextFrame.TextRange.Text = oASh.TextFrame.TextRange.Text & ControlChars.CrLf & DISPLAYTEXT.Item("Parser-PicChoice") & " " & ptxt - 1
                            Else
                                oASh.TextFrame.TextRange.Text = oASh.TextFrame.TextRange.Text & ControlChars.CrLf & DISPLAYTEXT.Item("Parser-PicChoice") & " " & ptxt
                            End If

                        Next
                        ' Bullets are set again now that the answers text has changed; the fourth
                        ' argument is True only when labels are not aliases.
                        If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Aliases Then
                            oCurTemp.Tags.Add("ChartLabels", 0)
                            m_oCharts.SetBullets(oCurTemp, obj, oCurTemp.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count, False, False)
                        Else
                            oCurTemp.Tags.Add("ChartLabels", 1)
                            m_oCharts.SetBullets(oCurTemp, obj, oCurTemp.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count, True, False)
                        End If
                    End If

                    ' The last slide is selected, the legend entries are formatted if there is a
                    ' legend, newer versions refresh the chart, and the chart application is then
                    ' updated and quit.
                    PPApp.ActivePresentation.Slides.Item(PPApp.ActivePresentation.Slides.Count).Select()
                    If obj.HasLegend = True Then
                        m_oCharts.FormatLegEntryLength(obj)
                    End If
                    If Val(PPApp.Version) > 11 Then
                        obj.Refresh()
                        Application.DoEvents()
                    End If
                    obj.application.update()
                    obj.application.quit()
                    ReleaseCOMObjects(obj)
                    obj = Nothing
                End If

                ' sldStans is grown if needed so reading slot j + 1 cannot go out of range. The
                ' standards are joined with DEL1 and the leading delimiter cut, e.g. A and B give
                ' A DEL1 B.
                If j + 1 > sldStans.Length - 1 Then
                    ReDim Preserve sldStans(j + 1)
                End If
                If Not sldStans(j + 1) Is Nothing AndAlso sldStans(j + 1).Count > 0 Then
                    Dim sAlts As String = ""
                    For i As Integer = 0 To sldStans(j + 1).Count - 1
                        sAlts &= m_oSettings.DEL1 & sldStans(j + 1)(i)
                    Next
                    sAlts = sAlts.Substring(m_oSettings.DEL1.Length)
                    oCurTemp.Tags.Add("TPStandards", sAlts)
                End If
                oCurTemp = Nothing
                sFrmts = Nothing
                oQSh = Nothing
                oASh = Nothing

                bInsert = False
                bPicCheck = False
                fail = False

                ' The progress bar advances once per built question.
                ofrmProg.PBar.Value += 1
            End If
        Next

        ' The format timer works from the first new index to the last slide of the presentation.
        m_iStart = lSlideCount
        m_iStop = PPApp.ActivePresentation.Slides.Count
        'format slides
        m_bDone = False
        ' The timer fires 3000 ms later on the UI thread, and only while the caller pumps
        ' messages.
        m_tmrFormat.Start()

        PPApp.ActiveWindow.ViewType = CrntView


    End Sub

#End Region


#Region "Narrative/question check/chg page"
    ''''''''''''''''''''''''''''''''''''''''''''
    'Insert Narrative slide
    ''''''''''''''''''''''''''''''''''''''''''''
    Private Function InsertNarrative(ByVal narName As String, Optional ByVal where As Integer = 0) As Boolean
        ' Adds a blank slide at position where for the named narrative, unless it is the narrative
        ' placed last, and returns whether it did. The slide gets a centered 44-point textbox
        ' named TextDesc, up to two pictures named Pic1 and Pic2 and the narrative's first table,
        ' all found through the narrative's index i. It writes one plus the picture count into the
        ' last slot of narItms and grows narItms by one for the next narrative.
        If curNar <> narName Then
            Dim Pic1, Pic2 As Boolean
            Pic1 = False
            Pic2 = False
            Dim oNSld As PowerPoint.Slide
            oNSld = PPApp.ActivePresentation.Slides.Add(where, PowerPoint.PpSlideLayout.ppLayoutBlank)
            Dim oNarSh As PowerPoint.Shape
            oNarSh = oNSld.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 25, 10, PPApp.ActivePresentation.SlideMaster.Width - 50, 200)
            Dim i As Integer = 0
            ' i ends at the first narrative with this name; because narLst, ImageStor(0) and
            ' tableList(0) are all filled by narCnt, the same i selects its pictures and table.
            For i = 0 To narLst.Length - 1
                If narLst(i).name = narName Then
                    Exit For
                End If
            Next
            oNSld.Tags.Add("Narrative", "True")
            oNarSh.TextFrame.TextRange.Text = narLst(i).node.InnerText.Replace(m_oSettings.DEL1, "")
            oNarSh.TextFrame.TextRange.Font.Size = 44
            oNarSh.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
            oNarSh.Name = "TextDesc"
            ' ct counts the text plus its pictures: 1 with none, 2 with one, 3 with two; the
            ' format timer uses it to size the text.
            Dim ct As Integer = 1
            If Not ImageStor(0) Is Nothing Then
                ' narItms is written only when ImageStor(0) has a slot for this narrative;
                ' otherwise the slot keeps 0, which the timer treats like 1.
                If ImageStor(0).Length > i Then
                    If Not ImageStor(0)(i) Is Nothing Then
                        ct = ct + ImageStor(0)(i).Count
                    End If
                    narItms(narItms.Length - 1) = ct
                    Dim oShp As PowerPoint.Shape
                    Dim oShp1 As PowerPoint.Shape
                    If Not ImageStor(0)(i) Is Nothing Then
                        ' The first picture is centered at top 150 and a second at top 300, each
                        ' 142 high and at most 250 wide; the names let the timer find Pic1 again.
                        oShp = oNSld.Shapes.AddPicture(ImageStor(0)(i)(0), MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                        Pic1 = True
                        oShp.LockAspectRatio = MsoTriState.msoTrue
                        oShp.Height = 142
                        If oShp.Width > 250 Then
                            oShp.Width = 250
                        End If
                        oShp.Left = ((CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - oShp.Width) / 2)
                        oShp.Top = 150
                        oShp.Name = "Pic1"
                        If ImageStor(0)(i).Count > 1 Then
                            oShp1 = oNSld.Shapes.AddPicture(ImageStor(0)(i)(1), MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                            Pic2 = True
                            oShp1.LockAspectRatio = MsoTriState.msoTrue
                            oShp1.Height = 142
                            If oShp1.Width > 250 Then
                                oShp1.Width = 250
                            End If
                            oShp1.Left = ((CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - oShp1.Width) / 2)
                            oShp1.Top = 300
                            oShp1.Name = "Pic2"
                        End If
                    End If
                    ReleaseCOMObjects(oShp)
                    ReleaseCOMObjects(oShp1)
                End If
            End If

            Dim MyTable As PowerPoint.Table
            Dim obj As PowerPoint.Shape
            Try
                If Not tableList(0)(i) Is Nothing Then
                    Dim tbl1()() As String = DirectCast(tableList(0)(i)(0), String()())
                    Dim matOfTbl As Integer = -1
                    For k As Integer = 0 To tbl1.Length - 1
                        If tbl1(k).Length > matOfTbl Then
                            matOfTbl = tbl1(k).Length
                        End If
                    Next k
                    obj = oNSld.Shapes.AddTable(tbl1.Length, matOfTbl)
                    MyTable = obj.Table
                    Dim isEmpty As Boolean = True
                    For x As Integer = 1 To tbl1.Length
                        For y As Integer = 1 To matOfTbl
                            Try
                                MyTable.Cell(x, y).Shape.TextFrame.TextRange.Text = tbl1(x - 1)(y - 1)
                                MyTable.Cell(x, y).Shape.TextFrame.TextRange.Font.Size = 12
                                If tbl1(x - 1)(y - 1) <> "" Then
                                    isEmpty = False
                                Else
                                    MyTable.Cell(x, y).Shape.TextFrame.TextRange.Text = " "
                                    MyTable.Cell(x, y).Shape.TextFrame.TextRange.Font.Size = 12
                                End If

                            Catch ex As Exception
                                MyTable.Cell(x, y).Shape.TextFrame.TextRange.Text = " "
                                MyTable.Cell(x, y).Shape.TextFrame.TextRange.Font.Size = 12
                            End Try
                        Next y
                    Next x
                    ' A non-empty table is capped at 122 by 220 and centered; it sits at top 150
                    ' with no pictures, at 300 below a single picture, and at 150 when there are
                    ' two.
                    If Not isEmpty Then
                        If obj.Height > 122 Then obj.Height = 122
                        If obj.Width > 220 Then obj.Width = 220
                        obj.Left = ((CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - obj.Width) / 2)
                        If Not Pic1 And Not Pic2 Then
                            obj.Top = 150
                        ElseIf Not Pic2 Then
                            obj.Top = 300
                        Else
                            obj.Top = 150
                        End If
                        obj.Name = "TPTable"
                    Else
                        obj.Delete()
                    End If
                    ReleaseCOMObjects(obj)
                    ReleaseCOMObjects(MyTable)
                    obj = Nothing
                    MyTable = Nothing
                End If
            Catch ex As Exception
            End Try

            ' Growing narItms here leaves its last slot free for the next narrative slide.
            ReDim Preserve narItms(narItms.Length)

            oNSld.Select()
            ReleaseCOMObjects(oNarSh)
            ReleaseCOMObjects(oNSld)
            ' curNar remembers the name so the next question naming it adds no second slide.
            curNar = narName
            Return True
        End If
        Return False
    End Function
#End Region

#Region "MatchingPics"
    ''' <summary>
    ''' Gives the layout grid for 2 to 10 picture choices: CurHeight and CurWidth return the maximum
    ''' size of each picture, and each row of the returned array holds (top, left) for one choice.
    ''' Four choices, for example, form a 2 by 2 grid at tops 162 and 324 and lefts 30 and 234, each
    ''' at most 155 wide and 120 high. Other counts return 50 by 50 and Nothing, and MakePicSlide
    ''' then staggers the shapes instead.
    ''' </summary>
    Private Function GetShapeSize(ByRef CurHeight As Single, ByRef CurWidth As Single, ByVal ansCount As Integer) As Single(,)
        Select Case ansCount
            Case 2
                CurHeight = 120
                CurWidth = 324
                Dim ShapeLocs(1, 1) As Single
                ShapeLocs(0, 0) = 168
                ShapeLocs(0, 1) = 36
                ShapeLocs(1, 0) = 322
                ShapeLocs(1, 1) = 36
                Return ShapeLocs

            Case 3
                CurHeight = 90
                CurWidth = 150
                Dim ShapeLocs(2, 1) As Single
                ShapeLocs(0, 0) = 162
                ShapeLocs(0, 1) = 42
                ShapeLocs(1, 0) = 258
                ShapeLocs(1, 1) = 246
                ShapeLocs(2, 0) = 354
                ShapeLocs(2, 1) = 42
                Return ShapeLocs

            Case 4
                CurHeight = 120
                CurWidth = 155
                Dim ShapeLocs(3, 1) As Single
                ShapeLocs(0, 0) = 162
                ShapeLocs(0, 1) = 30
                ShapeLocs(1, 0) = 162
                ShapeLocs(1, 1) = 234
                ShapeLocs(2, 0) = 324
                ShapeLocs(2, 1) = 30
                ShapeLocs(3, 0) = 324
                ShapeLocs(3, 1) = 234
                Return ShapeLocs
            Case 5
                CurHeight = 72
                CurWidth = 119
                Dim ShapeLocs(4, 1) As Single
                ShapeLocs(0, 0) = 168
                ShapeLocs(0, 1) = 30
                ShapeLocs(1, 0) = 168
                ShapeLocs(1, 1) = 270
                ShapeLocs(2, 0) = 270
                ShapeLocs(2, 1) = 150
                ShapeLocs(3, 0) = 366
                ShapeLocs(3, 1) = 30
                ShapeLocs(4, 0) = 366
                ShapeLocs(4, 1) = 270
                Return ShapeLocs
            Case 6
                CurHeight = 72
                CurWidth = 119
                Dim ShapeLocs(5, 1) As Single
                ShapeLocs(0, 0) = 168
                ShapeLocs(0, 1) = 54
                ShapeLocs(1, 0) = 168
                ShapeLocs(1, 1) = 258
                ShapeLocs(2, 0) = 270
                ShapeLocs(2, 1) = 54
                ShapeLocs(3, 0) = 270
                ShapeLocs(3, 1) = 258
                ShapeLocs(4, 0) = 372
                ShapeLocs(4, 1) = 54
                ShapeLocs(5, 0) = 372
                ShapeLocs(5, 1) = 258
                Return ShapeLocs
            Case 7
                CurHeight = 60
                CurWidth = 84
                Dim ShapeLocs(6, 1) As Single
                ShapeLocs(0, 0) = 168
                ShapeLocs(0, 1) = 42
                ShapeLocs(1, 0) = 168
                ShapeLocs(1, 1) = 162
                ShapeLocs(2, 0) = 168
                ShapeLocs(2, 1) = 282
                ShapeLocs(3, 0) = 264
                ShapeLocs(3, 1) = 42
                ShapeLocs(4, 0) = 264
                ShapeLocs(4, 1) = 162
                ShapeLocs(5, 0) = 264
                ShapeLocs(5, 1) = 282
                ShapeLocs(6, 0) = 360
                ShapeLocs(6, 1) = 42
                Return ShapeLocs
            Case 8
                CurHeight = 60
                CurWidth = 84
                Dim ShapeLocs(7, 1) As Single
                ShapeLocs(0, 0) = 168
                ShapeLocs(0, 1) = 42
                ShapeLocs(1, 0) = 168
                ShapeLocs(1, 1) = 162
                ShapeLocs(2, 0) = 168
                ShapeLocs(2, 1) = 282
                ShapeLocs(3, 0) = 264
                ShapeLocs(3, 1) = 42
                ShapeLocs(4, 0) = 264
                ShapeLocs(4, 1) = 162
                ShapeLocs(5, 0) = 264
                ShapeLocs(5, 1) = 282
                ShapeLocs(6, 0) = 360
                ShapeLocs(6, 1) = 42
                ShapeLocs(7, 0) = 360
                ShapeLocs(7, 1) = 162
                Return ShapeLocs
            Case 9
                CurHeight = 60
                CurWidth = 84
                Dim ShapeLocs(8, 1) As Single
                ShapeLocs(0, 0) = 168
                ShapeLocs(0, 1) = 42
                ShapeLocs(1, 0) = 168
                ShapeLocs(1, 1) = 162
                ShapeLocs(2, 0) = 168
                ShapeLocs(2, 1) = 282
                ShapeLocs(3, 0) = 264
                ShapeLocs(3, 1) = 42
                ShapeLocs(4, 0) = 264
                ShapeLocs(4, 1) = 162
                ShapeLocs(5, 0) = 264
                ShapeLocs(5, 1) = 282
                ShapeLocs(6, 0) = 360
                ShapeLocs(6, 1) = 42
                ShapeLocs(7, 0) = 360
                ShapeLocs(7, 1) = 162
                ShapeLocs(8, 0) = 360
                ShapeLocs(8, 1) = 282
                Return ShapeLocs
            Case 10
                CurHeight = 60
                CurWidth = 84
                Dim ShapeLocs(9, 1) As Single
                ShapeLocs(0, 0) = 150
                ShapeLocs(0, 1) = 42
                ShapeLocs(1, 0) = 150
                ShapeLocs(1, 1) = 162
                ShapeLocs(2, 0) = 150
                ShapeLocs(2, 1) = 282
                ShapeLocs(3, 0) = 234
                ShapeLocs(3, 1) = 42
                ShapeLocs(4, 0) = 234
                ShapeLocs(4, 1) = 162
                ShapeLocs(5, 0) = 234
                ShapeLocs(5, 1) = 282
                ShapeLocs(6, 0) = 318
                ShapeLocs(6, 1) = 42
                ShapeLocs(7, 0) = 318
                ShapeLocs(7, 1) = 162
                ShapeLocs(8, 0) = 318
                ShapeLocs(8, 1) = 282
                ShapeLocs(9, 0) = 402
                ShapeLocs(9, 1) = 42
                Return ShapeLocs
            Case Else
                CurHeight = 50
                CurWidth = 50
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Tells whether question iSldInd shows picture choices: True when any choice entry (index 1
    ''' and up) of ImageStor(iSldInd + 1) holds a picture. For MA questions it also moves any answer
    ''' containing .BMP, in any case, into the matching choice entry and blanks the answer, so later
    ''' calls return True from the first loop. Any error, such as a missing ImageStor slot, gives
    ''' False.
    ''' </summary>
    Public Function isPicSlide(ByVal iSldInd As Integer) As Boolean
        Try
            Dim iAnsLoop As Integer = 0
            For iAnsLoop = 1 To ImageStor(iSldInd + 1).Length - 1
                If Not ImageStor(iSldInd + 1)(iAnsLoop) Is Nothing AndAlso ImageStor(iSldInd + 1)(iAnsLoop).Count > 0 Then
                    Return True
                End If
            Next

            Dim bFoundPic As Boolean = False
            If QuesType(iSldInd) = "MA" Then
                For iAnsLoop = 0 To AnsText(iSldInd).Count - 1
                    Dim sTxt As String = String.Copy(AnsText(iSldInd)(iAnsLoop))
                    If sTxt.ToUpper.IndexOf(".BMP") >= 0 Then
                        ReDim Preserve ImageStor(iSldInd + 1)(iAnsLoop + 1)
                        If ImageStor(iSldInd + 1)(iAnsLoop + 1) Is Nothing Then ImageStor(iSldInd + 1)(iAnsLoop + 1) = New ArrayList()
                        ImageStor(iSldInd + 1)(iAnsLoop + 1).Add(sTxt)

                        AnsText(iSldInd)(iAnsLoop) = ""
                        bFoundPic = True
                    End If
                Next iAnsLoop
            End If
            Return bFoundPic
        Catch
            Return False
        End Try
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''
    'Make Pic Choice slide
    ''''''''''''''''''''''''''''''''''''''''''''
    Private Sub MakePicSlide(ByRef CurSlide As PowerPoint.Slide, ByRef BulletList() As String, ByVal iSldInd As Integer)
        ' Builds one grouped picture choice per answer on CurSlide: an image (the choice picture,
        ' possibly with its text drawn in, or the text drawn as a picture), a numbered label above
        ' it and an arrow, grouped and named Picture Choice n. Shapes are created off the slide at
        ' left -1000 and then moved to their grid cell. Zero-based slides replace BulletList with
        ' the digits 0 to 9.
        If CurSlide.Tags("ZeroBased") = "True" Then
            ReDim BulletList(9)
            BulletList(0) = "0"
            BulletList(1) = "1"
            BulletList(2) = "2"
            BulletList(3) = "3"
            BulletList(4) = "4"
            BulletList(5) = "5"
            BulletList(6) = "6"
            BulletList(7) = "7"
            BulletList(8) = "8"
            BulletList(9) = "9"
        End If
        Dim sTmp As String = ""
        ' Temporary folder for rendered jpg files; it is created on demand and deleted after each
        ' choice, which works because AddPicture embeds the image (LinkToFile False,
        ' SaveWithDocument True).
        Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint Parser\Temp\"

        Dim oCurPic, oCurText, oCurArrow, oGrpShp As PowerPoint.Shape
        oCurPic = Nothing
        Dim oShpArr As Object = Nothing
        Dim n As Integer
        Dim sCharts() As String
        Dim alShpLoc(,) As Single = Nothing
        Dim lCurHeight As Single = 0
        Dim lCurWidth As Single = 0
        Dim bMkTmp As Boolean = False
        For n = 1 To AnsText(iSldInd).Count
            alShpLoc = GetShapeSize(lCurHeight, lCurWidth, AnsText(iSldInd).Count)

            ' A choice with a picture entry: if the file exists and the answer also has text, that
            ' text is reduced to plain inner text and drawn together with the bitmap by Str2Pic
            ' into picN.jpg; without text the file is embedded as is. A picture entry whose file
            ' is missing gets a No-symbol placeholder.
            If Not ImageStor(iSldInd + 1)(n) Is Nothing AndAlso ImageStor(iSldInd + 1)(n).Count > 0 Then
                'make picture shape if the file path exists
                If File.Exists(ImageStor(iSldInd + 1)(n)(0)) Then
                    Dim sImg As String
                    If AnsText(iSldInd).Item(n - 1).ToString.Replace(m_oSettings.DEL1, "") <> "" Then
                        sImg = AnsText(iSldInd).Item(n - 1).ToString.Replace(m_oSettings.DEL1, "")
                        '   parse the ANSWER TEXT, but add in <temp></temp>
                        If (Not sImg = "") Then
                            sImg = "<temp>" & sImg & "</temp>"
                            Dim xI As New XmlDocument
                            xI.LoadXml(sImg)
                            sImg = xI.DocumentElement.InnerText
                        End If

                        If Directory.Exists(sPath) = False Then
                            Directory.CreateDirectory(sPath)
                            bMkTmp = True
                        End If
                        Dim obj As New Str2Pic
                        Dim oBmp As Bitmap = New Bitmap(ImageStor(iSldInd + 1)(n)(0).ToString)
                        Dim obmp1 As Bitmap = obj.createMixedPic(sImg, oBmp)
                        obmp1.Save(sPath & "pic" & n & ".jpg", Imaging.ImageFormat.Jpeg)
                        oCurPic = CurSlide.Shapes.AddPicture(sPath & "pic" & n & ".jpg", MsoTriState.msoFalse, MsoTriState.msoTrue, -1000, 100)

                    Else
                        oCurPic = CurSlide.Shapes.AddPicture(ImageStor(iSldInd + 1)(n)(0), MsoTriState.msoFalse, MsoTriState.msoTrue, -1000, 100)
                    End If
                Else
                    'make placeholder shape
                    oCurPic = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, lCurWidth, lCurWidth)
                End If
            ElseIf AnsText(iSldInd).Count >= n - 1 Then
                ' A choice without a picture has its plain text drawn into a picture instead.
                Dim sImg As String
                sImg = AnsText(iSldInd)(n - 1).ToString
                If sImg <> "" Then
                    sImg = "<temp>" & sImg & "</temp>"
                    Dim xI As New XmlDocument
                    xI.LoadXml(sImg)
                    sImg = xI.DocumentElement.InnerText
                End If
                If Directory.Exists(sPath) = False Then
                    Directory.CreateDirectory(sPath)
                    bMkTmp = True
                End If
                Dim obj As New Str2Pic
                Dim oBmp As Bitmap = obj.convertStr(sImg)
                oBmp.Save(sPath & "pic" & n & ".jpg", Imaging.ImageFormat.Jpeg)
                oCurPic = CurSlide.Shapes.AddPicture(sPath & "pic" & n & ".jpg", MsoTriState.msoFalse, MsoTriState.msoTrue, -1000, 100)

            Else
                'make placeholder shape
                oCurPic = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, lCurWidth, lCurWidth)
            End If
            If bMkTmp Then
                Try
                    Directory.Delete(sPath, True)
                Catch ex As Exception

                End Try

            End If
            ' Aspect is locked, so capping height and then width keeps proportions within the cell
            ' size from GetShapeSize.
            oCurPic.LockAspectRatio = MsoTriState.msoTrue
            If oCurPic.Height > lCurHeight Then
                oCurPic.Height = lCurHeight
            End If
            If oCurPic.Width > lCurWidth Then
                oCurPic.Width = lCurWidth
            End If
            If Not alShpLoc Is Nothing Then
                oCurPic.Top = alShpLoc(n - 1, 0)
                oCurPic.Left = alShpLoc(n - 1, 1)
            Else
                oCurPic.Top = n * 10
                oCurPic.Left = n * 10
            End If
            ' Names carry the choice number so the three shapes can be picked by name for
            ' grouping.
            oCurPic.Name = "PSPic" & n.ToString


            oCurText = CurSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, 100, 50, 30)
            oCurText.Name = "PSText" & n.ToString

            oCurText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
            oCurText.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
            ' The label is the choice's bullet, 24 point, placed directly above the picture; the
            ' arrow sits 20 below the label's top and 15 to its left.
            oCurText.TextFrame.TextRange.Text = BulletList(n - 1)
            oCurText.TextFrame.TextRange.Font.Size = 24
            oCurText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
            oCurText.Top = oCurPic.Top - oCurText.Height
            oCurText.Left = oCurPic.Left

            oCurArrow = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCurvedRightArrow, -1000, 100, 15, 40)
            oCurArrow.Name = "PSArrow" & n.ToString
            oCurArrow.Top = oCurText.Top + 20
            oCurArrow.Left = oCurText.Left - 15


            ReDim sCharts(2)
            sCharts(0) = "PSPic" & n.ToString
            sCharts(1) = "PSText" & n.ToString
            sCharts(2) = "PSArrow" & n.ToString
            oShpArr = sCharts

            ' Range takes the array of the three names; the group is tagged with its 1-based index
            ' and named from 0 on zero-based slides.
            oGrpShp = CurSlide.Shapes.Range(oShpArr).Group()
            oGrpShp.Tags.Add("PCIndex", n.ToString)


            If CurSlide.Tags("ZeroBased") = "True" Then
                oGrpShp.Name = "Picture Choice " & (n - 1).ToString
            Else
                oGrpShp.Name = "Picture Choice " & n.ToString
            End If


            ReleaseCOMObjects(oCurPic)
            ReleaseCOMObjects(oCurArrow)
            ReleaseCOMObjects(oCurText)
            ReleaseCOMObjects(oGrpShp)
            oCurPic = Nothing
            oCurArrow = Nothing
            oCurText = Nothing
            oGrpShp = Nothing
        Next

        oCurText = Nothing
        oCurPic = Nothing
        oCurArrow = Nothing
        oGrpShp = Nothing
    End Sub
#End Region

#Region "Format Slides"

    ''' <summary>
    ''' Runs once, 3000 ms after BuildSlides: deletes the temp picture folder (retrying until it
    ''' succeeds), then goes through the new slides. Question slides, recognised by a SlideGUID tag,
    ''' get their question and answers shapes refit and shrunk to their height limits; narrative
    ''' slides get their text sized by the narItms entry. m_bDone is set last, which releases the
    ''' waiting caller.
    ''' </summary>
    Private Sub m_tmrFormat_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_tmrFormat.Tick
        m_tmrFormat.Stop()
        Dim bok As Boolean = False
        While Not bok
            Try
                'delete the old temp directory if it exists
                If Directory.Exists(APPDATA & "\ParserTemp") Then
                    Directory.Delete(APPDATA & "\ParserTemp", True)
                End If
                bok = True
            Catch exDir As Exception
                Application.DoEvents()
            End Try
        End While
        ' xa counts narrative slides in slide order, matching the order InsertNarrative filled
        ' narItms.
        Dim xa As Integer = 0
        For sld As Integer = m_iStart To m_iStop
            PPApp.ActivePresentation.Slides(sld).Select()
            Application.DoEvents()
            If Not PPApp.ActivePresentation.Slides(sld).Tags("SlideGUID") = "" Then

                ' AutoSize is reset to none and then set until it reads shape-to-fit, so the shape
                ' is refit to its current text.
                PPApp.ActivePresentation.Slides(sld).Shapes("TPQuestion").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
                While PPApp.ActivePresentation.Slides(sld).Shapes("TPQuestion").TextFrame.AutoSize <> PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    PPApp.ActivePresentation.Slides(sld).Shapes("TPQuestion").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    Application.DoEvents()
                End While
                ' Question text is treated as a title: limit 132 and pinned to top 5 while
                ' shrinking.
                AdjustTextbox(PPApp.ActivePresentation.Slides(sld).Shapes("TPQuestion"), True)
                PPApp.ActivePresentation.Slides(sld).Shapes("TPQuestion").ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                ' Only the first shape named TPAnswers is handled; its limit is 307.
                For shn As Integer = 1 To PPApp.ActivePresentation.Slides(sld).Shapes.Count
                    If PPApp.ActivePresentation.Slides(sld).Shapes(shn).Name = "TPAnswers" Then
                        PPApp.ActivePresentation.Slides(sld).Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
                        While PPApp.ActivePresentation.Slides(sld).Shapes("TPAnswers").TextFrame.AutoSize <> PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                            PPApp.ActivePresentation.Slides(sld).Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                            Application.DoEvents()
                        End While
                        AdjustTextbox(PPApp.ActivePresentation.Slides(sld).Shapes("TPAnswers"), False)
                        PPApp.ActivePresentation.Slides(sld).Shapes("TPAnswers").ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                        Exit For
                    End If
                Next
            ElseIf PPApp.ActivePresentation.Slides(sld).Tags("Narrative") = "True" Then
                PPApp.ActivePresentation.Slides(sld).Shapes("TextDesc").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
                While PPApp.ActivePresentation.Slides(sld).Shapes("TextDesc").TextFrame.AutoSize <> PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    PPApp.ActivePresentation.Slides(sld).Shapes("TextDesc").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    Application.DoEvents()
                End While
                ' Text limits by narItms: 0 or 1 (no pictures) the slide height minus 50, 2 (one
                ' picture) half the height minus 20 with Pic1 moved into the lower half, 3 (two
                ' pictures) a third of the height minus 10. On a 540-high slide that is 490, 250
                ' or 170.
                If narItms(xa) = 1 Or narItms(xa) = 0 Then
                    AdjustTextbox(PPApp.ActivePresentation.Slides(sld).Shapes("TextDesc"), True, CInt(PPApp.ActivePresentation.PageSetup.SlideHeight - 50))
                ElseIf narItms(xa) = 2 Then
                    AdjustTextbox(PPApp.ActivePresentation.Slides(sld).Shapes("TextDesc"), True, CInt(PPApp.ActivePresentation.PageSetup.SlideHeight / 2 - 20))
                    Try
                        ' Pic1 fills the lower half: top and height are half the slide height,
                        ' width capped at the slide width minus 10, then centered.
                        PPApp.ActivePresentation.Slides(sld).Shapes("Pic1").Top = PPApp.ActivePresentation.PageSetup.SlideHeight / 2
                        PPApp.ActivePresentation.Slides(sld).Shapes("Pic1").Height = PPApp.ActivePresentation.PageSetup.SlideHeight / 2
                        If PPApp.ActivePresentation.Slides(sld).Shapes("Pic1").Width > PPApp.ActivePresentation.PageSetup.SlideWidth - 10 Then
                            PPApp.ActivePresentation.Slides(sld).Shapes("Pic1").Width = PPApp.ActivePresentation.PageSetup.SlideWidth - 10
                        End If
                        PPApp.ActivePresentation.Slides(sld).Shapes("Pic1").Left = (PPApp.ActivePresentation.PageSetup.SlideWidth - PPApp.ActivePresentation.Slides(sld).Shapes("Pic1").Width) / 2
                    Catch
                    End Try
                ElseIf narItms(xa) = 3 Then
                    AdjustTextbox(PPApp.ActivePresentation.Slides(sld).Shapes("TextDesc"), True, CInt(PPApp.ActivePresentation.PageSetup.SlideHeight / 3 - 10))
                End If
                xa = xa + 1
            End If
        Next
        m_bDone = True
    End Sub

    ''' <summary>
    ''' A &lt; or &gt; with no space beside it, as in a&lt;b, is left unescaped and must therefore
    ''' form valid markup when the result is loaded.
    ''' </summary>
    Private Function replaceChars(ByVal sStr As String) As String
        Dim rc As String = sStr
        ' & is escaped first so that the entities added below are not escaped twice. Only a < or >
        ' next to a space, and the pair <>, are escaped, so tags stay markup. For example, "x < 5
        ' & y" becomes "x &lt; 5 &amp; y".
        rc = rc.Replace("&", "&amp;")
        rc = rc.Replace(" >", " &gt;")
        rc = rc.Replace("< ", "&lt; ")
        rc = rc.Replace("<>", "&lt;&gt;")
        Return rc
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''
    'Format Textbox (shrinks or grows the font to fit the height)
    ''''''''''''''''''''''''''''''''''''''''''''
    Private Sub AdjustTextbox(ByVal CurShape As PowerPoint.Shape, ByVal IsTitle As Boolean, Optional ByVal MaxSize As Integer = 0, Optional ByVal Up As Boolean = False)
        ' Shrinks the font of CurShape step by step until its height is at most MaxSize, or with
        ' Up grows it until the height reaches MaxSize. MaxSize 0 means 132 for titles and 307
        ' otherwise. Shrinking stops at 8 point or less and growing at 44 or more; titles are
        ' moved to top 5 on each shrink step. A 28-point title 180 high goes to 24, then 20, and
        ' so on until it fits under 132.
        If IsTitle And MaxSize = 0 Then
            MaxSize = 132
        ElseIf MaxSize = 0 Then
            MaxSize = 307
        End If

        If Not Up Then
            Dim lNextSize As Integer
            While CurShape.Height > MaxSize
                If CurShape.TextFrame.TextRange.Font.Size <= 8 Then
                    Exit Sub
                End If
                lNextSize = GetNextSize(CInt(CurShape.TextFrame.TextRange.Font.Size))
                CurShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                CurShape.TextFrame.TextRange.Font.Size = lNextSize
                If IsTitle Then CurShape.Top = 5
                Application.DoEvents()
            End While
        Else
            Dim lNextSize As Integer
            While CurShape.Height < MaxSize
                If CurShape.TextFrame.TextRange.Font.Size >= 44 Then
                    Exit Sub
                End If
                lNextSize = GetNextSizeUp(CInt(CurShape.TextFrame.TextRange.Font.Size))
                CurShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                CurShape.TextFrame.TextRange.Font.Size = lNextSize
                Application.DoEvents()
            End While
        End If

    End Sub

#End Region

#Region "Parse"
    'Finds the first child node with the given name
    Public Function FindChild(ByVal parent As XmlNode, ByVal name As String) As XmlNode
        ' Returns the first direct child with this exact name, or Nothing; only one level is
        ' searched.
        For Each temp_node As XmlNode In parent.ChildNodes
            If temp_node.Name = name Then Return temp_node
        Next temp_node
        Return Nothing
    End Function

    'Parses Node(Recursive)
    Public Sub ProcessNodes(ByRef node As XmlNode)
        ' Walks node's children recursively and files what it finds into the per-question arrays,
        ' keyed by curQues, curAns, narCnt and the narrative and rationale flags, which this
        ' method changes as it goes. Question elements register type, narrative link and image
        ' slot before curQues is incremented, so everything inside a question writes at curQues -
        ' 1, or at curQues in the image, table and standards arrays. Picture and table children
        ' are decoded, then removed from node after the loop.
        Dim rNodes() As XmlNode
        Dim statement As String
        Dim stand As String
        Dim ln As Integer = 0
        Dim tn As XmlNode
        ' A matching group stores its name and the non-empty filtered text of each choice as
        ' options, after its children have been processed, which may already have added picture
        ' options. Children after the choices element are not visited.
        If node.Name = "matching-group" Then
            ReDim Preserve mtchGrps(mchCnt)
            mtchGrps(mchCnt) = New MG
            For Each cAttrib As XmlAttribute In node.Attributes
                If cAttrib.Name = "name" Then
                    mtchGrps(mchCnt).name = cAttrib.InnerText
                    Exit For
                End If
            Next cAttrib
            mtchGrps(mchCnt).options = New ArrayList
            For Each kid As XmlNode In node.ChildNodes
                ProcessNodes(kid)
                If kid.Name = "choices" Then
                    For Each opt As XmlNode In kid.ChildNodes
                        If opt.Name.StartsWith("choice") Then
                            Dim test As String = FilterNodes(opt).InnerText
                            If Not test = "" Then
                                mtchGrps(mchCnt).options.Add(FilterNodes(opt).InnerText)
                            End If
                        End If
                    Next opt
                    Exit For
                End If
            Next kid
            mchCnt = mchCnt + 1
        Else
            For Each kid As XmlNode In node.ChildNodes
                tn = kid
                If tn.Name = "picture" Or tn.Name = "eq-picture" Or tn.Name = "graph-picture" Then
                    ' For TF, MTF and YN questions curAns is 2 from addQType; it is set to 0
                    ' around the call so a stem picture is filed as a question picture, then put
                    ' back.
                    If curQues > 0 AndAlso (QuesType(curQues - 1) = "MTF" Or QuesType(curQues - 1) = "YN" Or QuesType(curQues - 1) = "TF") Then
                        curAns = 0
                        ProcessPicture(tn)
                        curAns = 2
                    Else
                        ProcessPicture(tn)
                    End If
                    ' An eq-picture or graph-picture clears the parent element completely; a plain
                    ' picture is kept in rNodes and removed after the loop, since the child
                    ' collection is being iterated.
                    If Not tn.Name = "picture" Then
                        node.RemoveAll()
                    Else
                        ReDim Preserve rNodes(ln)
                        rNodes(ln) = tn
                        ln = ln + 1
                    End If
                ElseIf tn.Name = "state-objective" Then
                    ' A state objective becomes "state - text" and, like the other standards, is
                    ' added once to Stans and once to the current slot of sldStans.
                    For Each nodeAttrib As Xml.XmlAttribute In tn.Attributes
                        If nodeAttrib.Name = "state" Then
                            statement = "" & nodeAttrib.Value & " - "
                        End If
                    Next
                    statement = statement & tn.InnerText
                    If Not Stans.Contains(statement) Then
                        Stans.Add(statement)
                    End If
                    ReDim Preserve sldStans(curQues)
                    If sldStans(curQues) Is Nothing Then sldStans(curQues) = New ArrayList
                    If Not sldStans(curQues).Contains(statement) Then sldStans(curQues).Add(statement)
                ElseIf tn.Name = "local-standard" Then
                    stand = tn.InnerText
                    If Not Stans.Contains(stand) Then
                        Stans.Add(stand)
                    End If
                    ReDim Preserve sldStans(curQues)
                    If sldStans(curQues) Is Nothing Then sldStans(curQues) = New ArrayList
                    If Not sldStans(curQues).Contains(stand) Then sldStans(curQues).Add(stand)
                ElseIf tn.Name = "national-standard" Then
                    stand = tn.InnerText
                    If Not Stans.Contains(stand) Then
                        Stans.Add(stand)
                    End If
                    ReDim Preserve sldStans(curQues)
                    If sldStans(curQues) Is Nothing Then sldStans(curQues) = New ArrayList
                    If Not sldStans(curQues).Contains(stand) Then sldStans(curQues).Add(stand)
                ElseIf tn.Name = "points" Then
                    ' Points belong to the current question, at curQues - 1.
                    ReDim Preserve CAPts(curQues - 1)
                    Try
                        CAPts(curQues - 1) = Int32.Parse(tn.InnerText)
                    Catch ex As Exception
                        CAPts(curQues - 1) = 1
                    End Try
                ElseIf tn.Name = "table" Then
                    ' Nested content is processed first; the table then goes into the current
                    ' choice entry of the question, or into the narrative entry when no question
                    ' has started, and the element is queued for removal.
                    ProcessNodes(tn)
                    If curQues <> 0 Then
                        ReDim Preserve tableList(curQues)
                        ReDim Preserve tableList(curQues)(curAns)
                        If tableList(curQues)(curAns) Is Nothing Then tableList(curQues)(curAns) = New ArrayList
                        tableList(curQues)(curAns).Add(ProcessTable(tn))
                        ReDim Preserve rNodes(ln)
                        rNodes(ln) = tn
                        ln = ln + 1
                    Else
                        ReDim Preserve tableList(curQues)
                        ReDim Preserve tableList(curQues)(narCnt)
                        If tableList(curQues)(narCnt) Is Nothing Then tableList(curQues)(narCnt) = New ArrayList
                        tableList(curQues)(narCnt).Add(ProcessTable(tn))
                        ReDim Preserve rNodes(ln)
                        rNodes(ln) = tn
                        ln = ln + 1
                    End If
                ElseIf tn.Name = "text" Then
                    ' Question text: after nested processing, if the last ? is past position 0 and
                    ' before the final DEL1.Length characters, that many characters are cut from
                    ' the end; the filtered inner XML is stored as the question text.
                    If Not node.Name = "narrative" And Not node.Name = "matching-group" Then
                        ProcessNodes(tn)
                        If tn.InnerText.LastIndexOf("?") < tn.InnerText.Length - m_oSettings.DEL1.Length And tn.InnerText.LastIndexOf("?") > 0 Then
                            tn.InnerText = tn.InnerText.Substring(0, tn.InnerText.Length - m_oSettings.DEL1.Length)
                        End If
                        ReDim Preserve QuesText(curQues - 1)
                        tn = FilterNodes(tn)
                        QuesText(curQues - 1) = tn.InnerXml
                    ElseIf node.Name = "narrative" Then
                        ' Text inside a narrative creates the narrative entry from the narrative
                        ' element's name attribute and its filtered node, then advances narCnt.
                        ProcessNodes(tn)
                        ReDim Preserve narLst(narCnt)
                        narLst(narCnt) = New Nar
                        For Each nodeAttrib As Xml.XmlAttribute In node.Attributes
                            If nodeAttrib.Name = "name" Then
                                narLst(narCnt).name = nodeAttrib.InnerText
                                Exit For
                            End If
                        Next nodeAttrib
                        narLst(narCnt).node = FilterNodes(node)
                        narCnt = narCnt + 1
                    End If
                ElseIf tn.Name = "answer" Then
                    ProcessNodes(tn)
                    Dim sETmp As String = tn.InnerText.ToUpper
                    ' Free-response types keep the filtered answer text as the correct answer.
                    If QuesType(curQues - 1) = "NR" Or QuesType(curQues - 1) = "CO" Or QuesType(curQues - 1) = "SA" Or QuesType(curQues - 1) = "PR" Or QuesType(curQues - 1) = "OT" Or QuesType(curQues - 1) = "ES" Then
                        sETmp = FilterNodes(tn).InnerText
                        ReDim Preserve CorAns(curQues - 1)
                        CorAns(curQues - 1) = sETmp
                    ElseIf QuesType(curQues - 1) = "MA" Then
                        ' MA: the answer letter gives a 0-based option index (A is 0) in the
                        ' question's group. With more than nine options nine answers are built:
                        ' the correct option goes to a random position rStr from 0 to 8, the
                        ' option at the correct index is swapped for one past the ninth, and the
                        ' rest keep their order. With 12 options, answer C (index 2) and rStr 5,
                        ' the answers are options 0, 1, 9, 3, 4, 2, 6, 7, 8 and CorAns is 6.
                        Dim icnt As Integer = 0
                        Dim iCorAns As Integer = Asc(sETmp) - Asc("A")
                        For icnt = 0 To mtchGrps.Length - 1
                            If mtchGrps(icnt).name = grpLocs(curQues - 1) Then
                                Exit For
                            End If
                        Next icnt
                        If mtchGrps(icnt).options.Count > 9 Then
                            Dim rStr As Integer = rnd.Next(0, 9)
                            ReDim Preserve AnsText(curQues - 1)
                            AnsText(curQues - 1) = New ArrayList
                            Dim icn1 As Integer = 0
                            Dim add As Integer = 0
                            For icn1 = 0 To 8
                                If icn1 = rStr Then
                                    AnsText(curQues - 1).Add(String.Copy(mtchGrps(icnt).options(iCorAns)))
                                ElseIf icn1 = iCorAns Then
                                    AnsText(curQues - 1).Add(String.Copy(mtchGrps(icnt).options(9 + add)))
                                    add = add + 1
                                Else
                                    AnsText(curQues - 1).Add(String.Copy(mtchGrps(icnt).options(icn1)))
                                End If
                            Next icn1
                            ReDim Preserve CorAns(curQues - 1)
                            CorAns(curQues - 1) = rStr + 1
                        ElseIf mtchGrps(icnt).options.Count = 0 Or mtchGrps(icnt).options.Count = 1 Then
                            ' A group with zero or one option turns the question off and takes it
                            ' out of usable.
                            usable = usable - 1
                            use(curQues - 1) = False
                        Else
                            ' Up to nine options keep the file's order, so the letter maps
                            ' straight to a 1-based index.
                            ReDim Preserve CorAns(curQues - 1)
                            CorAns(curQues - 1) = iCorAns + 1
                        End If
                    Else
                        Dim iAnsLet As Integer = 0
                        ' An answer longer than one character keeps only its first letter unless
                        ' the type is MR, whose comma list is packed below.
                        If sETmp.Length > 1 Or QuesType(curQues - 1) = "MR" Then
                            If QuesType(curQues - 1) = "MR" Then
                                sETmp = sETmp.Replace(" ", "")
                                Dim aryAns() As String = sETmp.Split(","c)
                                ' Sorted, A comes first, so its 0 digit is not lost as a leading zero.
                                Array.Sort(aryAns)
                                Dim nx As Integer = 0
                                iAnsLet = 0
                                For nx = 0 To aryAns.Length - 1
                                    ' MR answers such as "A,C" (or one letter) are packed as one
                                    ' digit per letter, 0-based, in rising powers of ten: A gives
                                    ' 0 × 1 and C gives 2 × 10, so the result is 20. BuildSlides
                                    ' reads the digits back to mark the correct answers.
                                    iAnsLet = CInt(iAnsLet + ((Asc(aryAns(nx)) - 65) * Math.Pow(10, nx)))
                                Next
                            Else
                                sETmp = sETmp.Substring(0, 1)
                            End If
                        End If
                        ' Single answers map a letter to a 1-based index (A gives 1, C gives 3). T
                        ' and Y become 1 and F and N become 2, matching the True/False and Yes/No
                        ' answers that addQType adds in that order. A packed MR value is kept as
                        ' is.
                        If QuesType(curQues - 1) <> "MR" Then
                            iAnsLet = Asc(sETmp) - 64
                            If sETmp = "T" Then
                                iAnsLet = 1
                            ElseIf sETmp = "F" Then
                                iAnsLet = 2
                            ElseIf sETmp = "Y" Then
                                iAnsLet = 1
                            ElseIf sETmp = "N" Then
                                iAnsLet = 2
                            End If
                        End If
                        ReDim Preserve CorAns(curQues - 1)
                        CorAns(curQues - 1) = iAnsLet
                    End If

                ElseIf tn.Name = "question" Then
                    'reset these everytime you do a new question
                    curAns = 0
                    ' A question resets the choice counters, extends ImageStor by one slot holding
                    ' one empty entry for stem pictures, ends the narrative phase, records type
                    ' and narrative link at the current index, and only then increments curQues
                    ' and processes its contents.
                    ratCount = 1
                    'reset the image information area
                    ReDim Preserve ImageStor(curQues + 1)
                    ReDim Preserve ImageStor(curQues + 1)(0)
                    narrative = False
                    addQType(tn)
                    checkNar(tn)
                    curQues = curQues + 1
                    rationale = False
                    ProcessNodes(tn)
                ElseIf tn.Name = "font-entry" Then
                    ' Font entries are processed and then stored in fileFonts.
                    ProcessNodes(tn)
                    BreakdownFonts(tn)
                ElseIf Not tn.Name = "choices" AndAlso tn.Name.IndexOf("choice") >= 0 AndAlso tn.Name.Length = 8 Then
                    If Not node.ParentNode.Name = "matching-group" Then
                        Dim sAnsLet As String = tn.Name.Substring(tn.Name.Length - 1).ToUpper
                        curAns = Asc(sAnsLet) - 64
                        ReDim Preserve ImageStor(curQues)(curAns)

                        ReDim Preserve AnsText(curQues - 1)
                        If AnsText(curQues - 1) Is Nothing Then AnsText(curQues - 1) = New ArrayList
                        ProcessNodes(tn)
                        tn = FilterNodes(tn)
                        AnsText(curQues - 1).Add(tn.InnerXml)

                    Else
                        ProcessNodes(tn)
                        tn = FilterNodes(tn)
                    End If
                ElseIf tn.Name = "rationale" Then
                    ' A rationale makes room for one more picture entry past the current choice
                    ' and routes its pictures there.
                    rationale = True
                    ReDim Preserve ImageStor(curQues)(curAns + ratCount)
                    ProcessNodes(tn)
                Else
                    'Use this to get children
                    ProcessNodes(tn)
                End If
            Next
        End If
        ' lpic is the position of the first picture tag before any removal; after a picture child
        ' is removed, DEL1 is inserted there as a marker that later code removes or tests for.
        Dim lpic As Integer = node.InnerXml.IndexOf("<picture")
        For x As Integer = 0 To ln - 1
            Try
                node.RemoveChild(rNodes(x))
                If rNodes(x).Name = "picture" Then
                    node.InnerXml = node.InnerXml.Insert(lpic, m_oSettings.DEL1)
                End If
            Catch exChild As Exception
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Records the question's narrative attribute at the current, not yet incremented, question
    ''' index; questions without one keep Nothing.
    ''' </summary>
    Public Sub checkNar(ByVal node As XmlNode)
        ReDim Preserve narLocs(curQues)
        For Each nodeAttrib As Xml.XmlAttribute In node.Attributes
            If nodeAttrib.Name = "narrative" Then
                narLocs(curQues) = nodeAttrib.Value
            End If
        Next
    End Sub
    'adds a question to the quesTypes array
    Public Sub addQType(ByVal node As XmlNode)
        ' Reads a question's type and group attributes at index curQues, before it is incremented.
        ' MC, BI, MR, NR, CO, SA, ES, PR and MA count as usable; TF and MTF also get True and
        ' False as answers and YN gets Yes and No, with curAns set to 2; any other type is not
        ' used. A group attribute copies the options of a matching group already parsed as answers
        ' when it has fewer than ten; larger groups are cut to nine when the answer element is
        ' read.
        For Each nodeAttrib As Xml.XmlAttribute In node.Attributes
            If nodeAttrib.Name = "type" Then
                ReDim Preserve QuesType(curQues)
                Dim qt As String = nodeAttrib.Value.ToUpper
                QuesType(curQues) = qt
                ReDim Preserve use(curQues)
                If qt = "MC" Or qt = "BI" Or qt = "MR" Then
                    usable = usable + 1
                    use(curQues) = True
                ElseIf qt = "TF" Or qt = "MTF" Then
                    curAns = 2
                    ReDim Preserve AnsText(curQues)
                    If AnsText(curQues) Is Nothing Then AnsText(curQues) = New ArrayList
                    AnsText(curQues).Add("True")
                    AnsText(curQues).Add("False")
                    usable = usable + 1
                    use(curQues) = True
                ElseIf qt = "YN" Then
                    curAns = 2
                    ReDim Preserve AnsText(curQues)
                    If AnsText(curQues) Is Nothing Then AnsText(curQues) = New ArrayList
                    AnsText(curQues).Add("Yes")
                    AnsText(curQues).Add("No")
                    usable = usable + 1
                    use(curQues) = True
                ElseIf qt = "NR" Or qt = "CO" Or qt = "SA" Or qt = "ES" Or qt = "PR" Then
                    usable = usable + 1
                    use(curQues) = True
                ElseIf qt = "MA" Then
                    usable = usable + 1
                    use(curQues) = True
                Else
                    use(curQues) = False
                End If
            ElseIf nodeAttrib.Name = "group" Then
                ReDim Preserve grpLocs(curQues)
                grpLocs(curQues) = nodeAttrib.Value

                For x As Integer = 0 To mchCnt - 1
                    If nodeAttrib.Value = mtchGrps(x).name Then
                        If mtchGrps(x).options.Count < 10 Then
                            ReDim Preserve AnsText(curQues)
                            AnsText(curQues) = New ArrayList
                            For y As Integer = 0 To mtchGrps(x).options.Count - 1
                                AnsText(curQues).Add(String.Copy(mtchGrps(x).options(y)))
                            Next y
                        End If
                    End If
                Next x

            End If
        Next
    End Sub
    'Add Font info to an array
    Public Sub BreakdownFonts(ByVal node As XmlNode)
        ' Adds one FontType at index numFonts from a font-entry: the number attribute, which must
        ' parse as an integer, and the charset, name, pitch and family children.
        ReDim Preserve fileFonts(numFonts)
        For Each nodeAttrib As Xml.XmlAttribute In node.Attributes
            If nodeAttrib.Name = "number" Then
                fileFonts(numFonts).number = Int32.Parse(nodeAttrib.Value)
            End If
        Next
        For Each kid As XmlNode In node.ChildNodes
            If kid.Name = "charset" Then
                fileFonts(numFonts).charset = kid.InnerText
            ElseIf kid.Name = "name" Then
                fileFonts(numFonts).name = kid.InnerText
            ElseIf kid.Name = "pitch" Then
                fileFonts(numFonts).pitch = kid.InnerText
            ElseIf kid.Name = "family" Then
                fileFonts(numFonts).family = kid.InnerText
            End If
        Next kid
        numFonts = numFonts + 1
    End Sub

    ''' <summary>
    ''' Cleans a text or answer node in place and returns it: wrapper tags of variable, para,
    ''' equation, color and number-less font elements are removed with their contents kept, while
    ''' graph and algorithm-group elements and empty elements are deleted. Whenever node.InnerXml is
    ''' rewritten the child list is replaced, so the scan restarts from the top until a pass makes
    ''' no rewrite.
    ''' </summary>
    Public Function FilterNodes(ByVal node As XmlNode) As XmlNode
RestartFilter:
        ''for deleting stuff from text and answers nodes
        Dim rest As Boolean = False
        For Each kid As XmlNode In node.ChildNodes
            If kid.Name = "variable" Then
                kid = FilterNodes(kid)
                ' All </variable> closers are dropped, then each opening <variable ...> tag is cut
                ' from its start to the next >, so a<variable x="1">b</variable> becomes ab.
                Dim lastNode As String = node.InnerXml.Replace("</variable>", "")
                Dim tindex As Integer = 10
                While tindex >= 0
                    tindex = lastNode.IndexOf("<variable")
                    Dim tend As Integer = lastNode.IndexOf(">", tindex)
                    lastNode = lastNode.Remove(tindex, tend - tindex + 1)
                    tindex = lastNode.IndexOf("<variable")
                End While
                rest = True
                node.InnerXml = lastNode
            ElseIf kid.Name = "font" Then
                Dim havNum As Boolean = False
                For Each att As Xml.XmlAttribute In kid.Attributes
                    If att.Name = "number" Then
                        havNum = True
                    End If
                Next
                ' Once one font without a number is seen, every <font ...> opener and </font>
                ' closer in this node is removed, numbered ones included.
                If Not havNum Then
                    Dim lastNode As String = node.InnerXml.Replace("</font>", "")
                    Dim tindex As Integer = 10
                    While tindex >= 0
                        tindex = lastNode.IndexOf("<font")
                        Dim tend As Integer = lastNode.IndexOf(">", tindex)
                        lastNode = lastNode.Remove(tindex, tend - tindex + 1)
                        tindex = lastNode.IndexOf("<font")
                    End While
                    rest = True
                    node.InnerXml = lastNode
                End If
            ElseIf kid.Name = "para" Then
                kid = FilterNodes(kid)
                Dim lastNode As String = node.InnerXml.Replace("</para>", "")
                Dim tindex As Integer = 10
                While tindex >= 0
                    tindex = lastNode.IndexOf("<para")
                    Dim tend As Integer = lastNode.IndexOf(">", tindex)
                    lastNode = lastNode.Remove(tindex, tend - tindex + 1)
                    tindex = lastNode.IndexOf("<para")
                End While
                rest = True
                node.InnerXml = lastNode
            ElseIf kid.Name = "graph" Then
                node.RemoveChild(kid)
            ElseIf kid.Name = "algorithm-group" Then
                node.RemoveChild(kid)
            ElseIf kid.Name = "equation" Then
                kid = FilterNodes(kid)
                ' Equation tags are removed only in their exact attribute-less form.
                Dim lastNode As String = node.InnerXml.Replace("<equation>", "")
                rest = True
                node.InnerXml = lastNode.Replace("</equation>", "")
            ElseIf kid.Name = "color" Then
                kid = FilterNodes(kid)
                ' Only the first <color ...> opener is cut, but every </color> closer is dropped.
                Dim lastNode As String = node.InnerXml.Remove(node.InnerXml.IndexOf("<color"), node.InnerXml.IndexOf(">", node.InnerXml.IndexOf("<color")) - node.InnerXml.IndexOf("<color") + 1)
                rest = True
                node.InnerXml = lastNode.Replace("</color>", "")
            ElseIf kid.InnerXml = "" And Not kid.Name = "#text" Then
                node.RemoveChild(kid)
            Else
                kid = FilterNodes(kid)
                If kid.InnerXml = "" And Not kid.Name = "#text" Then
                    node.RemoveChild(kid)
                End If
            End If
        Next
        If rest Then GoTo RestartFilter
        Return node
    End Function

    ''' <summary>
    ''' Decodes a picture element into a bitmap file and files its path. The header gives width,
    ''' height and bit depth, an optional palette adds its entries, and the pict-data text is
    ''' appended as pixel data before BMP builds the bytes. The file is written as
    ''' image&lt;iIndex&gt;.bmp in the temp folder; a picture three levels below a matching-group
    ''' element becomes an option of the last group, otherwise it goes to the current narrative,
    ''' rationale, choice or stem entry of ImageStor.
    ''' </summary>
    Public Sub ProcessPicture(ByVal node As XmlNode)
        'Used to get the Xml data and convert it to bitmap data
        Dim bPic As New BMP
        Dim imageData As Byte()

        Dim tn, ps, pn As XmlNode
        Dim ph As XmlNode = FindChild(node, "pict-header")
        Dim Xloc As XmlNode = FindChild(ph, "width")
        bPic.setWidth(Int32.Parse(Xloc.InnerText))
        Dim yloc As XmlNode = FindChild(ph, "height")
        bPic.setHeight(Int32.Parse(yloc.InnerText))
        tn = FindChild(ph, "bits-per-pixel")
        bPic.setBitDepth(Int32.Parse(tn.InnerText))
        ps = FindChild(ph, "palette")
        If Not ps Is Nothing Then
            For Each n As XmlNode In ps.ChildNodes
                bPic.addPaletteEntry(n.InnerText)
            Next n
        End If

        pn = FindChild(node, "pict-data")
        bPic.appendPixelData(pn.InnerText)
        imageData = bPic.ToBytes

        ' The bytes are opened as a Bitmap before being written, which throws if they are not a
        ' readable image.
        Dim str As MemoryStream = New MemoryStream(imageData)
        Dim bm As Bitmap = New Bitmap(str)
        ' check temp directory in appdata 
        If Not Directory.Exists(APPDATA & "\ParserTemp") Then
            Directory.CreateDirectory(APPDATA & "\ParserTemp")
        End If
        Dim fs As FileStream
        iIndex = iIndex + 1
        Dim imageFileName As String = APPDATA & "\ParserTemp\image" & iIndex & ".bmp"
        fs = New FileStream(imageFileName, FileMode.Create)
        fs.Write(imageData, 0, imageData.Length)
        fs.Close()
        Application.DoEvents()

        If node.ParentNode.ParentNode.ParentNode.Name = "matching-group" Then
            mtchGrps(mtchGrps.Length - 1).options.Add(APPDATA & "\ParserTemp\image" & iIndex & ".bmp")
        Else
            If narrative Then
                ' narCnt advances only when a narrative's text is stored, so pictures met before
                ' that point belong to the narrative being read.
                ReDim Preserve ImageStor(0)(narCnt)
                If ImageStor(0)(narCnt) Is Nothing Then ImageStor(0)(narCnt) = New ArrayList
                ImageStor(0)(narCnt).Add(APPDATA & "\ParserTemp\image" & iIndex & ".bmp")
            ElseIf Not curAns = 0 Then
                ' A non-zero curAns files the picture under the choice, or under the rationale
                ' entry past it; curAns 0 means the stem, entry 0.
                If rationale Then
                    If ImageStor(curQues)(curAns + ratCount) Is Nothing Then ImageStor(curQues)(curAns + ratCount) = New ArrayList
                    ImageStor(curQues)(curAns + ratCount).Add(APPDATA & "\ParserTemp\image" & iIndex & ".bmp")
                Else
                    If ImageStor(curQues)(curAns) Is Nothing Then ImageStor(curQues)(curAns) = New ArrayList
                    ImageStor(curQues)(curAns).Add(APPDATA & "\ParserTemp\image" & iIndex & ".bmp")
                End If

            Else
                If ImageStor(curQues)(0) Is Nothing Then ImageStor(curQues)(0) = New ArrayList
                ImageStor(curQues)(0).Add(APPDATA & "\ParserTemp\image" & iIndex & ".bmp")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Next smaller font size on a fixed ladder (8, 9, 10, 12, 14, 16, 18, 20, 24, 28, 32, 36, 40,
    ''' 44): 14 gives 12, 10 gives 9, anything under 10 gives 8, and 45 or more gives 44.
    ''' </summary>
    Private Function GetNextSize(ByVal CurSize As Integer) As Integer
        If CurSize < 10 Then Return 8
        If CurSize < 11 Then Return 9
        If CurSize < 13 Then Return 10
        If CurSize < 15 Then Return 12
        If CurSize < 17 Then Return 14
        If CurSize < 19 Then Return 16
        If CurSize < 21 Then Return 18
        If CurSize < 25 Then Return 20
        If CurSize < 29 Then Return 24
        If CurSize < 33 Then Return 28
        If CurSize < 37 Then Return 32
        If CurSize < 41 Then Return 36
        If CurSize < 45 Then Return 40
        Return 44
    End Function

    ''' <summary>
    ''' Next larger size on the same ladder from 10 up: 9 gives 10, 10 gives 12, 20 gives 24, 36
    ''' gives 40, and 37 or more gives 44.
    ''' </summary>
    Private Function GetNextSizeUp(ByVal CurSize As Integer) As Integer
        If CurSize < 10 Then Return 10
        If CurSize < 11 Then Return 12
        If CurSize < 13 Then Return 14
        If CurSize < 15 Then Return 16

        If CurSize < 17 Then Return 18
        If CurSize < 19 Then Return 20
        If CurSize < 21 Then Return 24
        If CurSize < 25 Then Return 28
        If CurSize < 29 Then Return 32
        If CurSize < 33 Then Return 36
        If CurSize < 37 Then Return 40
        Return 44
    End Function

    ''' <summary>
    ''' Encodes the input's UTF-8 bytes as Base64 and passes the result through FixBase64ForImage.
    ''' </summary>
    Private Function EncodeBase64(ByVal input As String) As String
        Dim newByte As Byte() = System.Text.Encoding.UTF8.GetBytes(input)
        Dim retVal As String = Convert.ToBase64String(newByte)
        Return FixBase64ForImage(retVal)
    End Function
    ''' <summary>
    ''' Removes spaces and the four-character text \r\n; VB string literals have no escape
    ''' sequences, so the pattern is a backslash, r, backslash, n rather than a line break.
    ''' </summary>
    Public Function FixBase64ForImage(ByVal Image As String) As String
        Dim sBuilder As New System.Text.StringBuilder(Image, Image.Length)
        sBuilder.Replace("\r\n", String.Empty)
        sBuilder.Replace(" ", String.Empty)
        Return sBuilder.ToString
    End Function

    'Processes tables
    Public Function ProcessTable(ByVal node As XmlNode) As String()()
        ' Turns a table element into a jagged array of row cell texts. A first pass counts row
        ' elements and the largest number of cell elements in any row; the second sizes every row
        ' to that width and fills cells in order, so shorter rows end in Nothing entries. Rows of
        ' 2 and 3 cells give two rows of length 3, the first ending in Nothing; a table without
        ' rows gives an empty array.
        Dim count As Integer = 0
        Dim i, j, maxOfMat As Integer
        i = 0
        maxOfMat = -1
        For Each r1 As XmlNode In node.ChildNodes
            If r1.Name = "row" Then
                i += 1
                For Each c1 As XmlNode In r1.ChildNodes
                    If c1.Name = "cell" Then
                        count += 1
                    End If
                Next c1
                If maxOfMat < count Then
                    maxOfMat = count
                End If
                count = 0
            End If
        Next r1
        Dim matrix(i - 1)() As String
        Dim k As Integer = 0
        j = 0
        For Each r2 As XmlNode In node.ChildNodes
            If r2.Name = "row" Then
                ReDim Preserve matrix(k)(maxOfMat - 1)
                For Each c2 As XmlNode In r2.ChildNodes
                    If c2.Name = "cell" Then
                        matrix(k)(j) = c2.InnerText
                        j += 1
                    End If
                Next c2
                j = 0
                k += 1
            End If
        Next r2
        Return matrix
    End Function

#End Region


End Class
End Namespace
