' Imports an XML assessment file into PowerPoint as question slides with answer charts. Parse
' reads and loads the file, asks whether to append to the active presentation, then walks the
' tree: each assessmentItem becomes a TPSlide record, filled from its choices, correct-response
' values and item body, and stored in SlideList. Each record is then copied into CurSlideInfo and
' turned into a slide by buildSlide, which for choice items copies a slide from a template file
' that CreateTemplates must already have saved. A timer then shrinks question and answer text to
' fit, and Parse waits on m_bDone until that pass ends.
Imports System.Xml
Imports System.IO
Imports System.Drawing.Imaging
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Namespace TurningPoint
''' <summary>
''' Keeps per-import state in fields, so one instance handles one import at a time: the loaded
''' document, the slide records, the record being built and the slide range the timer later formats.
''' Parse drives the import; CreateTemplates runs from the constructor unless skipped, or can be
''' called directly with Update to rebuild the template file.
''' </summary>
Public Class QTIParser

    ''' <summary>
    ''' A Windows Forms timer, so its Tick runs on the UI thread and only while messages are pumped,
    ''' which the wait loop at the end of Parse does. The constructor sets a 3000 ms interval; Parse
    ''' starts it once after building, and Tick stops it before formatting, so each start gives one
    ''' pass.
    ''' </summary>
    Private WithEvents m_tmrFormat As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Completion flag for an import. Parse blocks in its Finally block until this is True; it is
    ''' set by the timer pass, by the error handler, when the user declines a root not named slides,
    ''' and when the root has no children.
    ''' </summary>
    Private m_bDone As Boolean = False
    ''' <summary>
    ''' Reset to zero by Parse and again at the start of every buildSlide, which then reads it for
    ''' its progress prompt, so that prompt takes the Parser-strPromptBuildQues3 text.
    ''' </summary>
    Private iTot As Integer     'Total number of questions in import file.
    ''' <summary>
    ''' Inclusive, one-based slide indices of the slides this import added: the slide count before
    ''' building plus one, and the slide count after building. Tick walks this range; if nothing was
    ''' added, the start is past the stop and the pass does nothing.
    ''' </summary>
    Private m_iStart As Integer
    Private m_iStop As Integer

    ''' <summary>
    ''' Folder of the import file including its trailing backslash; question image names are
    ''' resolved against its Images subfolder, and so are picture-answer file names.
    ''' </summary>
    Private CurPath As String
    Private SessionID As String
    ''' <summary>
    ''' File text with every DOCTYPE line dropped and the remaining lines joined without line
    ''' breaks; it is loaded through LoadXml only when m_bLoadString is set.
    ''' </summary>
    Private m_sDoc As String
    ''' <summary>
    ''' Set once a DOCTYPE line is read; it decides whether the document is loaded from m_sDoc or
    ''' straight from the file.
    ''' </summary>
    Private m_bLoadString As Boolean = False
    ''' <summary>
    ''' The loaded import document. Parsing edits this tree in place: choice interactions, inline
    ''' choices, blockquotes and inline feedback are removed or replaced while the question text is
    ''' gathered.
    ''' </summary>
    Private inXML As XmlDocument
    ''' <summary>
    ''' Answer to the append-to-end question. It starts as No and is only asked when a presentation
    ''' is open, so with none open a new presentation is created; the field keeps its value between
    ''' Parse calls on one instance.
    ''' </summary>
    Public Button As DialogResult = Windows.Forms.DialogResult.No
    ''' <summary>
    ''' Target presentation chosen by Parse and tagged with the session ID; the slide-building code
    ''' itself addresses PPApp.ActivePresentation.
    ''' </summary>
    Private oPres As PowerPoint.Presentation
    ''' <summary>
    ''' Status text for callers: it starts as the import prompt, becomes the invalid-file prompt
    ''' when the root is empty, and a question-building prompt in buildSlide.
    ''' </summary>
    Public Prompt As String = ControlModule.DISPLAYTEXT("Parser-strPromptImport")

    ''' <summary>
    ''' Count of records buildSlide did not build; Parse reports it after the build loop when it is
    ''' above zero.
    ''' </summary>
    Private iSkipped As Integer = 0

    ''' <summary>
    ''' The record buildSlide works on. Parse copies each SlideList entry here before calling
    ''' buildSlide, and buildSlide resets it through ClearCurInfo when done. TPSlide is a structure,
    ''' so the copy gets its own scalar fields but shares the ArrayLists with the stored entry; the
    ''' vertical-tab rewrite of answer texts in buildSlide therefore also changes that entry.
    ''' </summary>
    Private CurSlideInfo As New TPSlide
    ''' <summary>
    ''' One TPSlide per assessmentItem found, in document order, including items of unrecognised
    ''' type. ParseItem creates it on first use and only appends; nothing in this class empties it.
    ''' It stays Nothing when the document has no assessmentItem.
    ''' </summary>
    Private SlideList As ArrayList

    ''' <summary>
    ''' Flat description of one question slide, filled by ParseItem and consumed by buildSlide and
    ''' MakePicSlide. The answer lists are parallel: index i of AnsText, AnsAlias and AnsValue all
    ''' describe the same choice, in the order the choices appear in the document.
    ''' </summary>
    Public Structure TPSlide

        Public QuesText As String
        Public QuesAlias As String
        Public QuesFileName As String
        Public QuesImagePos As String
        Public QID As String
        ''' <summary>
        ''' Type code. ParseItem sets Q for choice and order items, F for text entry and slider, E
        ''' for extended text and nested objects, and leaves it Nothing otherwise; buildSlide also
        ''' acts on M, P, S and D.
        ''' </summary>
        Public SType As String
        Public STopic As String
        Public STopicID As String
        ''' <summary>
        ''' Number of responses allowed. ParseItem sets it to the count of correct values for
        ''' multiple-answer and order items and to 1 for the other choice items; buildSlide writes
        ''' the smaller of it and AnswerCount to the NumResponses tag.
        ''' </summary>
        Public MultiResponse As Integer

        ''' <summary>
        ''' Number of choices, taken from AnsText.Count, or 0 when no choice element was found;
        ''' buildSlide uses it to pick the template slide and to bound its answer loops.
        ''' </summary>
        Public AnswerCount As Integer
        Public AnsText As ArrayList
        Public AnsAlias As ArrayList
        ''' <summary>
        ''' Holds Correct or Incorrect per choice for Q items; for F items it holds the single
        ''' correct value instead.
        ''' </summary>
        Public AnsValue As ArrayList
        ''' <summary>
        ''' Read by MakePicSlide: a file name under the Images folder is used first, then a base64
        ''' image string, and a placeholder shape if neither list has an entry for that position.
        ''' </summary>
        Public AnsFileName As ArrayList
        Public AnsInlineData As ArrayList

    End Structure

    ''' <summary>
    ''' Creates the parser. Unless SkipTemplateCheck is set it calls CreateTemplates, which builds
    ''' the template file that buildSlide copies choice slides from, so instances that skip it
    ''' depend on that file already existing.
    ''' </summary>
    Public Sub New(Optional ByVal SkipTemplateCheck As Boolean = False)
        m_tmrFormat.Interval = 3000
        ClearCurInfo()
        If Not SkipTemplateCheck Then
            CreateTemplates()
        End If
    End Sub

    ''' <summary>
    ''' Runs a whole import from one file: read and load the XML, choose or create the target
    ''' presentation, collect slide records, build a slide for each, then start the timer pass and
    ''' wait for it. Errors anywhere are caught here, shown as one message, and end the wait by
    ''' setting m_bDone.
    ''' </summary>
    Public Sub Parse(ByVal filename As String)
        Dim oProgress As New frmProgress
        Dim oldView As PowerPoint.PpViewType
        Dim loopcounter, lFormatDone As Integer
        Dim XMLAttribs As XmlAttributeCollection
        Dim filestream As StreamReader
        Dim rootnode As XmlNode
        Dim li, la As Integer
        Dim lSlideHeight, lSlideWidth As Integer

        Try
            ' Cuts the path after its last backslash; a name with no backslash gives an empty
            ' folder because LastIndexOf returns -1. Example: a\b\quiz.xml gives a\b\.
            CurPath = filename.Substring(0, filename.LastIndexOf("\") + 1)       'The directory where the selected file is located
            Dim sLine As String = ""
            Dim CurLineCount As Integer = 1

            If ControlModule.PPApp.Presentations.Count > 0 Then
                lSlideHeight = ControlModule.PPApp.ActivePresentation.PageSetup.SlideHeight
                lSlideWidth = ControlModule.PPApp.ActivePresentation.PageSetup.SlideWidth
            End If

            li = 0
            loopcounter = 0
            lFormatDone = 0
            iTot = 0
            oldView = PowerPoint.PpViewType.ppViewNormal
            rootnode = Nothing
            Me.SessionID = ""

            filestream = New StreamReader(filename)
            m_sDoc = ""
            m_bLoadString = False
            Dim i As Integer = 1
            sLine = filestream.ReadLine()
            ' Reads line by line. Lines holding <!DOCTYPE are dropped and raise m_bLoadString;
            ' other lines are appended to m_sDoc. If the second kept line arrives before any
            ' DOCTYPE line, reading stops and the file is later loaded from disk. Example: a
            ' declaration, a DOCTYPE, then the root gives the whole file minus the DOCTYPE; a
            ' declaration followed directly by the root stops at the root line.
            Do While Not sLine Is Nothing
                If sLine.IndexOf("<!DOCTYPE") = -1 Then
                    m_sDoc &= sLine
                    If i > 1 And Not m_bLoadString Then
                        m_bLoadString = False
                        Exit Do
                    End If
                    i += 1
                Else
                    m_bLoadString = True
                End If
                sLine = filestream.ReadLine()
            Loop
            filestream.Close()
            filestream = Nothing

            inXML = New XmlDocument
            ' With the resolver set to Nothing, no external DTD or entity is fetched during Load
            ' or LoadXml.
            inXML.XmlResolver = Nothing
            ' Files with a DOCTYPE line are loaded from the stripped text, all others straight
            ' from disk.
            If Not m_bLoadString Then
                inXML.Load(filename)
            Else
                inXML.LoadXml(m_sDoc)
            End If
            rootnode = inXML.DocumentElement

            ' The root is expected to be named slides, compared case-insensitively. For any other
            ' root the user is asked whether to continue; Yes reloads the same source and goes on,
            ' No ends the import.
            If Not rootnode.Name.ToLower.Equals("slides") Then
                If ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Parser-MsgXMLWarning"), "DraleZa", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    If Not m_bLoadString Then
                        inXML.Load(filename)
                    Else
                        inXML.LoadXml(m_sDoc)
                    End If
                Else
                    'Exit the Import Process.
                    Me.m_bDone = True
                    ' Cancel path. m_bDone is already set, and oProgress is closed and cleared
                    ' here, so the Finally block that still runs on Return skips its wait loop.
                    oProgress.PBar.Value = oProgress.PBar.Maximum
                    oProgress.Close()
                    oProgress = Nothing
                    ControlModule.m_bWSCExit = False
                    Return
                End If
            Else
                ' The same source is loaded a second time, as in the Yes branch above, and
                ' rootnode is read again from the new load afterwards.
                If Not m_bLoadString Then
                    inXML.Load(filename)
                Else
                    inXML.LoadXml(m_sDoc)
                End If
            End If
            rootnode = inXML.DocumentElement

            XMLAttribs = rootnode.Attributes

            If Not rootnode.HasChildNodes Then
                ' An empty root ends the import with the invalid-file prompt; m_bDone is set so
                ' the Finally block does not wait.
                Me.Prompt = ControlModule.DISPLAYTEXT("Parser-strPromptInvalid")
                Me.m_bDone = True
                Exit Sub
            End If

            ' The user is only asked when a presentation is open; Yes appends to the active
            ' presentation.
            If ControlModule.PPApp.Presentations.Count > 0 Then
                Me.Button = ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Parser-MsgAddToEnd"), "DraleZa", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            End If

            If Me.Button = Windows.Forms.DialogResult.Yes Then
                Me.oPres = ControlModule.PPApp.ActivePresentation
            Else
                ' Any other answer, including the default No when nothing was asked, creates a new
                ' presentation.
                Me.oPres = ControlModule.PPApp.Presentations.Add()
            End If

            If ControlModule.PPApp.ActiveWindow.ViewType <> PowerPoint.PpViewType.ppViewNormal Then
                ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
            End If

            ' Session tag: a new GUID, upper-cased with its dashes removed, which leaves 32
            ' hexadecimal characters.
            Me.oPres.Tags.Add("SessionID", System.Guid.NewGuid().ToString().ToUpper().Replace("-", ""))
            ' Read after the switch to normal view, so the view restored after building is normal
            ' view.
            oldView = ControlModule.PPApp.ActiveWindow.ViewType
            ' Fills SlideList with one record per assessmentItem before any question slide is
            ' added.
            ParseQTINodes(rootnode)  'Now look for each slide.

            oProgress.lblCaption.Text = ControlModule.DISPLAYTEXT("Parser-ProgressBuild")
            oProgress.PBar.Value = 0
            oProgress.PBar.Maximum = 10
            oProgress.Show()
            System.Windows.Forms.Application.DoEvents()

            ' Index of the first slide this import adds; with 5 slides already present the first
            ' new slide is 6. It later becomes the start of the timer's formatting range.
            lFormatDone = ControlModule.PPApp.ActivePresentation.Slides.Count + 1      'First slide that is built and formatted afterwards.

            Me.iSkipped = 0
            ' SlideList is Nothing when no assessmentItem was found; reading its Count then throws
            ' and the import ends in the Catch block with the error message.
            For la = 0 To SlideList.Count - 1
                loopcounter = loopcounter + 1
                ' Unboxing copies the structure into CurSlideInfo, the only record buildSlide
                ' reads.
                Me.CurSlideInfo = SlideList.Item(la)
                buildSlide()
                ' The bar grows instead of being sized from SlideList: when the count reaches the
                ' maximum, 25 more steps are added. Example: after slide 10 the maximum becomes
                ' 35, after slide 35 it becomes 60.
                If loopcounter = oProgress.PBar.Maximum Then
                    oProgress.PBar.Maximum += 25
                End If
                oProgress.PBar.Value = loopcounter
                System.Windows.Forms.Application.DoEvents()
            Next

            If Me.iSkipped > 0 Then
                ' The localized message carries a {1} placeholder that receives the skipped count.
                ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Parser-MsgSkipped").ToString.Replace("{1}", Me.iSkipped.ToString), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

            Me.m_iStart = lFormatDone
            Me.m_iStop = ControlModule.PPApp.ActivePresentation.Slides.Count
            ' m_bDone is cleared before the timer starts so that the Finally block waits for the
            ' formatting pass.
            Me.m_bDone = False

            ' The first tick comes 3000 ms later, during the DoEvents loop of the Finally block.
            Me.m_tmrFormat.Start()
            ControlModule.PPApp.ActiveWindow.ViewType = oldView

        Catch ex As Exception
            ' Any failure while loading, parsing or building lands here; setting m_bDone keeps the
            ' Finally wait from blocking.
            Me.m_bDone = True
            ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Parser-MsgErrorOccured"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        Finally
            ' Runs on success, error and early exit. The progress form shows the double-check
            ' caption while DoEvents pumps messages until m_bDone is True, which on success
            ' happens at the end of the timer pass.
            If Not oProgress Is Nothing Then
                oProgress.PBar.Value = oProgress.PBar.Maximum
                oProgress.lblCaption.Text = ControlModule.DISPLAYTEXT("Parser-ProgessDblChk")
                Do While Not Me.m_bDone
                    System.Windows.Forms.Application.DoEvents()
                Loop
                oProgress.Close()
                oProgress = Nothing
            End If
            ' Cleared on every exit path, including the cancel path that has already cleared it.
            ControlModule.m_bWSCExit = False
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first search for assessmentItem elements, compared case-insensitively. A matching
    ''' element is handed to ParseItem and its descendants are not searched further, so items nested
    ''' inside an item are not collected separately.
    ''' </summary>
    Private Sub ParseQTINodes(ByVal node As XmlNode)
        'Will loop through the nodes selected from an XML document and parse them out to
        'build question slides.
        Dim item As XmlNode

        If node.Name.ToUpper = "ASSESSMENTITEM" Then
            ParseItem(node)
        ElseIf node.HasChildNodes Then
            For Each item In node.ChildNodes     'If we do not have an assessment item, keep looking through the node children.
                ParseQTINodes(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds one TPSlide from an assessmentItem and appends it to SlideList. The lower-cased
    ''' identifier attribute picks the kind; an item without that attribute throws, which ends the
    ''' import in Parse. Items with any other identifier are still appended with an empty type, so
    ''' buildSlide counts them as skipped.
    ''' </summary>
    Private Sub ParseItem(ByVal node As XmlNode)
        Dim tempslide As New TPSlide
        Dim Answer As String

        Select Case node.Attributes("identifier").Value.ToLower
            Case "choice", _
                 "feedback", _
                 "hint", _
                 "questionnaire", _
                 "choicemultiple", _
                 "order", _
                 "orderpartialscoring", _
                 "inlinechoice"
                tempslide.SType = "Q"
                Answer = FindAnswer(node)
                ' Choices are read before ParseQuestionText runs, because that call removes the
                ' choice interaction from the item body and the choices with it.
                ParseResponses(node, tempslide)
                Try
                    ' AnsText stays Nothing when no simpleChoice or inlineChoice was found; the
                    ' Catch turns that into zero choices.
                    tempslide.AnswerCount = tempslide.AnsText.Count
                Catch ex As Exception
                    tempslide.AnswerCount = 0
                End Try
                ParseQuestionText(node, tempslide)

                ' Multiple-answer items: every correct value is collected, their count becomes
                ' MultiResponse, and each choice is marked by looking its identifier up in that
                ' list. Example: choices A to D with correct values A and C give Correct,
                ' Incorrect, Correct, Incorrect and MultiResponse 2.
                If node.Attributes("identifier").Value.ToLower = "choicemultiple" Then
                    Dim strAllAnswers As String = FindCorrectAnswer(node)
                    ' Split of an empty string gives one empty element, so an item with no correct
                    ' value still gets MultiResponse 1.
                    Dim straryAnswers() As String = Split(strAllAnswers, ControlModule.m_oSettings.DEL1)
                    Dim i, j As Integer
                    Dim foundMatch As Boolean

                    tempslide.MultiResponse = straryAnswers.Length
                    tempslide.AnsValue = New ArrayList
                    ' AnsAlias is created together with AnsText, so it is Nothing when no choices
                    ' were found; its Count then throws and ends the import.
                    For i = 0 To tempslide.AnsAlias.Count - 1
                        j = 0
                        foundMatch = False
                        For j = 0 To straryAnswers.Length - 1
                            If tempslide.AnsAlias.Item(i) = straryAnswers(j) Then
                                tempslide.AnsValue.Add("Correct")
                                foundMatch = True
                                Exit For
                            End If
                        Next

                        If Not foundMatch Then
                            tempslide.AnsValue.Add("Incorrect")
                        End If
                    Next

                ElseIf node.Attributes("identifier").Value.ToLower = "order" Or node.Attributes("identifier").Value.ToLower = "orderpartialscoring" Then
                    ' Order items get the same treatment: every identifier listed in the correct
                    ' response counts as Correct, and the listed order itself is not recorded.
                    Dim strAllAnswers As String = FindCorrectAnswer(node)
                    Dim straryAnswers() As String = Split(strAllAnswers, ControlModule.m_oSettings.DEL1)
                    Dim i, j As Integer
                    Dim foundMatch As Boolean

                    tempslide.MultiResponse = straryAnswers.Length
                    tempslide.AnsValue = New ArrayList
                    For i = 0 To tempslide.AnsAlias.Count - 1
                        j = 0
                        foundMatch = False
                        For j = 0 To straryAnswers.Length - 1
                            If tempslide.AnsAlias.Item(i) = straryAnswers(j) Then
                                tempslide.AnsValue.Add("Correct")
                                foundMatch = True
                                Exit For
                            End If
                        Next

                        If Not foundMatch Then
                            tempslide.AnsValue.Add("Incorrect")
                        End If
                    Next
                Else
                    ' Single-answer items compare each identifier with the whole joined
                    ' correct-response text, so if the item lists more than one value no choice
                    ' matches and all are marked Incorrect.
                    tempslide.MultiResponse = 1
                    Dim strAllAnswers As String = FindCorrectAnswer(node)
                    Dim i As Integer

                    tempslide.AnsValue = New ArrayList
                    For i = 0 To tempslide.AnsAlias.Count - 1
                        If tempslide.AnsAlias.Item(i) = strAllAnswers Then
                            tempslide.AnsValue.Add("Correct")
                        Else
                            tempslide.AnsValue.Add("Incorrect")
                        End If
                    Next
                End If

            Case "textentry", "slider"
                ' Text entry and slider items: the first correct value becomes the only entry in
                ' AnsValue, AnsText is an empty list and AnsAlias stays Nothing, so AnswerCount is
                ' 0 and no answer text is built.
                tempslide.SType = "F"
                If tempslide.AnsValue Is Nothing Then
                    tempslide.AnsValue = New ArrayList
                End If
                tempslide.AnsValue.Add(FindAnswer(node))

                If tempslide.AnsText Is Nothing Then
                    tempslide.AnsText = New ArrayList
                End If

                ParseQuestionText(node, tempslide)

            Case "extendedtext", "nestedobject"
                ' Extended text and nested objects carry no answers; only the question text is
                ' kept, with empty value and text lists.
                tempslide.SType = "E"
                If tempslide.AnsValue Is Nothing Then
                    tempslide.AnsValue = New ArrayList
                End If
                If tempslide.AnsText Is Nothing Then
                    tempslide.AnsText = New ArrayList
                End If
                ParseQuestionText(node, tempslide)

            ' SType stays Nothing, which buildSlide compares equal to an empty string and counts
            ' as skipped.
            Case Else
        End Select

        If SlideList Is Nothing Then
            SlideList = New ArrayList
        End If
        SlideList.Add(tempslide)
    End Sub

    ''' <summary>
    ''' Collects the text of every value element whose parent is correctResponse anywhere under the
    ''' node, in document order, joined with DEL1. Example: values A then C give A, DEL1, C. Returns
    ''' an empty string when there is none.
    ''' </summary>
    Private Function FindCorrectAnswer(ByVal node As XmlNode) As String
        If node.Name.ToLower = "value" AndAlso node.ParentNode.Name.ToLower = "correctresponse" Then
            Return node.InnerText
        Else
            If node.HasChildNodes Then
                Dim tempnode As XmlNode
                Dim strCurVal As String
                Dim strReturnVal As String = ""

                For Each tempnode In node.ChildNodes
                    strCurVal = Me.FindCorrectAnswer(tempnode)
                    ' Empty results are not joined, so no leading or doubled delimiter appears.
                    If strReturnVal <> "" And strCurVal <> "" Then
                        strReturnVal &= ControlModule.m_oSettings.DEL1 & strCurVal
                    ElseIf strCurVal <> "" Then
                        strReturnVal = strCurVal
                    End If
                Next

                If strReturnVal <> "" Then
                    Return strReturnVal
                End If
            Else
                Return ""
            End If
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the text of every blockquote under the node with its tags stripped, and removes from
    ''' the tree each child that yielded text so that the caller's InnerText no longer repeats it. A
    ''' blockquote is matched by its exact lower-case name.
    ''' </summary>
    Private Function extractBlockQuote(ByVal node As XmlNode) As String
        Dim strValue As String
        Dim tmpNode As XmlNode

        If node.Name = "blockquote" Then
            ' Inline choice interactions inside the quote are swapped for blanks first, so their
            ' option text does not enter the quote.
            If node.InnerXml.ToLower.IndexOf("inlinechoiceinteraction") >= 0 Then
                RemoveInlineChoices(node)
            End If

            strValue = ""
            ' The leading CRLF added here is itself turned into a single space by the replacements
            ' that follow: raw CR and tabs become spaces, LF is dropped, and only <br /> markers
            ' end up as CRLF.
            strValue = strValue & vbCrLf & node.InnerXml
            strValue = strValue.Replace(vbCr, " ").Replace(vbLf, "").Replace(vbTab, " ").Replace("<br />", vbCrLf)

            ' Only the first text entry interaction is replaced: its self-closing tag, up to and
            ' including />, becomes a 13-underscore blank.
            Dim tmpInt As Integer = strValue.ToLower.IndexOf("<textentryinteraction")
            If tmpInt >= 0 Then
                strValue = strValue.Remove(tmpInt, strValue.IndexOf("/>", tmpInt) - tmpInt + 2)
                strValue = strValue.Insert(tmpInt, "_____________")
            End If

            ' Strips tags one at a time, from the first < to the first > in the string. It stops
            ' at the first < followed by a space, so a literal comparison sign, and any tag after
            ' it, stays. Example: <p>Hi <b>you</b></p> becomes Hi you.
            Do While strValue.IndexOf("<") >= 0 And Not strValue.Chars(strValue.IndexOf("<") + 1) = " "
                tmpInt = strValue.IndexOf("<")
                strValue = strValue.Remove(tmpInt, strValue.IndexOf(">") - tmpInt + 1)
            Loop

            ' Repeats until no double space remains, since one Replace pass turns three spaces
            ' into two.
            Do While strValue.IndexOf("  ") >= 0
                strValue = strValue.Replace("  ", " ")
            Loop

            Return strValue

        Else
            If node.HasChildNodes Then
                Dim strCurVal As String
                Dim strReturnVal As String = ""

                ' Children are copied to a list first because matching ones are removed from the
                ' node, which would disturb a For Each over ChildNodes.
                Dim childList As New ArrayList
                For Each tmpNode In node.ChildNodes
                    childList.Add(tmpNode)
                Next
                For Each tmpNode In childList
                    strCurVal = extractBlockQuote(tmpNode)
                    strReturnVal = strReturnVal & strCurVal
                    If Not strCurVal = "" Then
                        ' The whole child is removed when any text came from it, including any
                        ' content outside the quote that it also holds.
                        node.RemoveChild(tmpNode)
                    End If
                Next

                Return strReturnVal
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the itemBody under the node and sets the record's question text from it: body text,
    ''' then any blockquote text and the interaction prompt, each on its own line. It removes the
    ''' choice interaction from the body so choice text is not read as question text; the record is
    ''' passed ByRef so these writes reach the caller.
    ''' </summary>
    Private Sub ParseQuestionText(ByVal node As XmlNode, ByRef tempslide As TPSlide)
        Dim tempxml As XmlNode
        Dim strPrompt As String = ""
        Dim QuesLink As String = ""

        If node.Name.ToLower = "itembody" Then
            ' When this loop exits early, tempxml is the first choiceInteraction or
            ' inlineChoiceInteraction directly under the body.
            For Each tempxml In node.ChildNodes
                If tempxml.Name.ToLower = "choiceinteraction" Or tempxml.Name.ToLower = "inlinechoiceinteraction" Then
                    Exit For
                End If
            Next

            'Look for any blockquote responses
            If node.InnerXml.ToLower.IndexOf("blockquote") >= 0 Then
                ' Runs before InnerText is read, so quote text is taken out of the body and
                ' appended separately; the check is a case-insensitive substring test on the body
                ' markup.
                QuesLink = extractBlockQuote(node)
            End If

            If Not tempxml Is Nothing Then
                ' The last prompt child wins; line feeds are dropped and tabs become spaces.
                For Each subxml As XmlNode In tempxml.ChildNodes
                    If subxml.Name.ToLower = "prompt" Then
                        strPrompt = subxml.InnerText.Replace(vbLf, "").Replace(vbTab, " ")
                    End If
                Next

                ' A block choice interaction is removed whole; inline ones are replaced by blanks
                ' in place.
                If tempxml.Name.ToLower = "choiceinteraction" Then
                    node.RemoveChild(tempxml)
                Else
                    RemoveInlineChoices(node)
                End If
            End If

            ' An img reference found past the first character sets the question image: the name is
            ' read from 16 characters after img up to the next double quote, and the position is
            ' R.
            If node.InnerXml.IndexOf("img") > 0 Then
                Dim tmpStr As String = node.InnerXml.Substring(node.InnerXml.IndexOf("img") + 16)
                tempslide.QuesFileName = tmpStr.Substring(0, tmpStr.IndexOf(""""))
                tempslide.QuesImagePos = "R"
            End If

            ' Body text after the removals above; line feeds are dropped and tabs become spaces.
            tempslide.QuesText = node.InnerText.Replace(vbLf, "").Replace(vbTab, " ")
            If Not QuesLink = "" Then
                tempslide.QuesText = tempslide.QuesText & vbCrLf & QuesLink
            End If
            ' Only when a prompt exists are double spaces collapsed and leading CRLF pairs
            ' removed, two characters per pass.
            If Not strPrompt = "" Then
                tempslide.QuesText = tempslide.QuesText & vbCrLf & strPrompt
                Do While tempslide.QuesText.IndexOf("  ") >= 0
                    tempslide.QuesText = tempslide.QuesText.Replace("  ", " ")
                Loop

                Do While tempslide.QuesText.IndexOf(vbCrLf) = 0
                    tempslide.QuesText = tempslide.QuesText.Substring(2)
                Loop
            End If
        ElseIf node.HasChildNodes Then
            'Not an itemslide, loop through nodes to find it.
            For Each tempxml In node.ChildNodes
                ParseQuestionText(tempxml, tempslide)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces every inlineChoiceInteraction under the node with a text blank of seven
    ''' underscores. Direct matches are gathered first and swapped after the loop, since changing
    ''' ChildNodes during the For Each would disturb it; other children with children are searched
    ''' recursively during the loop, which only changes deeper levels.
    ''' </summary>
    Private Sub RemoveInlineChoices(ByRef node As XmlNode)
        Dim tmpnode, tmpparentnode As XmlNode
        Dim tmpnode2 As XmlNode
        Dim removeNode As Boolean
        Dim inlineNodes As New ArrayList

        tmpparentnode = Nothing
        removeNode = False
        'check for inlinechoiceinteraction
        For Each tmpnode In node.ChildNodes
            If tmpnode.Name.ToLower = "inlinechoiceinteraction" Then
                tmpparentnode = tmpnode
                removeNode = True
                inlineNodes.Add(tmpnode)
            ElseIf tmpnode.HasChildNodes Then
                'if not found and has child nodes check children
                RemoveInlineChoices(tmpnode)
            End If
        Next
        ' tmpparentnode only tells whether any match was found before it is reused as the loop
        ' variable.
        If removeNode And Not tmpparentnode Is Nothing Then
            For Each tmpparentnode In inlineNodes
                ' A document fragment is inserted as its children, so the blank lands as a plain
                ' text node after the interaction, which is then removed.
                tmpnode2 = node.OwnerDocument.CreateNode(XmlNodeType.DocumentFragment, "b", tmpparentnode.NamespaceURI)
                tmpnode2.InnerText = "_______"
                node.InsertAfter(tmpnode2, tmpparentnode)
                node.RemoveChild(tmpparentnode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks the subtree depth-first and appends each simpleChoice or inlineChoice to the record in
    ''' document order: its text to AnsText and its identifier to AnsAlias, creating both lists on
    ''' first use. A choice without an identifier attribute throws.
    ''' </summary>
    Private Sub ParseResponses(ByVal node As XmlNode, ByRef tempslide As TPSlide)
        Dim tmpnode As XmlNode

        If node.Name.ToLower = "simplechoice" Or node.Name.ToLower = "inlinechoice" Then
            If tempslide.AnsAlias Is Nothing Then
                tempslide.AnsAlias = New ArrayList
            End If

            If tempslide.AnsText Is Nothing Then
                tempslide.AnsText = New ArrayList
            End If

            ' The first feedbackInline child is removed before InnerText is read so feedback does
            ' not become part of the choice text; the loop exits right after the removal, as the
            ' collection it walks has changed.
            If node.HasChildNodes Then
                For Each tempxml As XmlNode In node.ChildNodes
                    If tempxml.Name.ToLower = "feedbackinline" Then
                        node.RemoveChild(tempxml)
                        Exit For
                    End If
                Next
            End If

            tempslide.AnsText.Add(node.InnerText)
            tempslide.AnsAlias.Add(node.Attributes("identifier").Value)
        ElseIf node.HasChildNodes Then
            For Each tmpnode In node.ChildNodes
                ParseResponses(tmpnode, tempslide)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the text of the first value element whose parent is correctResponse, searching
    ''' depth-first, or an empty string. FindCorrectAnswer is the variant that returns all of them.
    ''' </summary>
    Private Function FindAnswer(ByVal node As XmlNode) As String
        'Sets the correct answer
        If (node.ParentNode.Name.ToLower = "correctresponse" And node.Name.ToLower = "value") Then
            Return node.InnerText
        ElseIf node.HasChildNodes Then
            'If the valuenode isn't directly below the "correctresponse" node
            'continue searching the childnodes to find it.
            Dim tempnode As XmlNode
            Dim answer As String
            For Each tempnode In node.ChildNodes
                answer = FindAnswer(tempnode)
                If answer <> "" Then
                    Return answer
                End If
            Next
            Return ""
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Makes sure the hidden template presentation exists in the user's application-data folder, as
    ''' .pptx when the PowerPoint version number is above 11 and .ppt otherwise. With Update set the
    ''' existing file is deleted first, forcing a rebuild. The template holds the generic slides
    ''' that buildSlide copies for choice questions.
    ''' </summary>
    Public Sub CreateTemplates(Optional ByVal Update As Boolean = False)
        ' Task pane creation is switched off while the template is built and switched back on at
        ' the end.
        ControlModule.m_bCreateTaskPane = False
        Dim IsChanged As Boolean = False

        ' A nonzero presentation count counts as True. Slide sorter view is left for normal view
        ' while building, and IsChanged records that.
        If ControlModule.PPApp.Presentations.Count Then
            If ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter Then
                ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                IsChanged = True
            End If
        End If

        If Update Then
            ' Val reads the leading number of the version string, so 12.0 gives 12.
            If Val(ControlModule.PPApp.Version) > 11 Then
                If System.IO.File.Exists(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then
                    System.IO.File.Delete(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx")
                End If
            Else
                If System.IO.File.Exists(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then
                    System.IO.File.Delete(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt")
                End If
            End If
        End If

        If Val(ControlModule.PPApp.Version) > 11 Then
            If Not System.IO.File.Exists(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx") Then
                Dim LibraryObject As Object

                ' At least one presentation is opened so that PPApp.ActivePresentation is
                ' available when the task pane key is read back after saving.
                If ControlModule.PPApp.Presentations.Count = 0 Then
                    ControlModule.PPApp.Presentations.Add()
                End If

                ' The template presentation is opened without a window and tagged as the template.
                Dim oPresentation As PowerPoint.Presentation = ControlModule.PPApp.Presentations.Add(MsoTriState.msoFalse)
                oPresentation.Tags.Add("ParserTemplate", "True")
                Dim oProgress As New frmProgress

                oProgress.lblCaption.Text = ControlModule.DISPLAYTEXT("Parser-ProgressConfig")
                oProgress.PBar.Maximum = 10
                oProgress.Show()
                System.Windows.Forms.Application.DoEvents()
                'Add the template slides that will be used as the basis of questions.
                oProgress.PBar.Value = 1
                ' buildSlide later inserts template slide AnswerCount - 1 from this file, so
                ' choice questions with 2 to 10 answers map onto slides 1 to 9.
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 2
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 3
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 4
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 5
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 6
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 7
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 8
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 9
                ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
                oProgress.PBar.Value = 10

                ' While the template is saved, m_sCurrentTPKey holds the template's task pane key
                ' and m_bIgnoreActivate is raised; afterwards the key is set back from the active
                ' presentation.
                ControlModule.m_sCurrentTPKey = oPresentation.Tags("taskpanekey")

                ControlModule.m_bIgnoreActivate = True
                oPresentation.SaveAs(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", PowerPoint.PpSaveAsFileType.ppSaveAsDefault)
                ControlModule.m_bIgnoreActivate = False

                ControlModule.m_sCurrentTPKey = ControlModule.PPApp.ActivePresentation.Tags("taskpanekey")
                oPresentation.Close()
                LibraryObject = oPresentation
                ControlModule.ReleaseCOMObjects(LibraryObject)
                oPresentation = LibraryObject
                ' The saved template is marked hidden.
                System.IO.File.SetAttributes(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", IO.FileAttributes.Hidden)
                oProgress.Close()

                ' The view is restored only when a template was built here; for versions above 11
                ' the window stays in normal view, older versions go back to slide sorter. When
                ' the file already exists, the switch to normal view made above is not undone.
                If IsChanged Then
                    If Val(ControlModule.PPApp.Version) > 11 Then
                        ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                    Else
                        ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter
                    End If
                End If
            End If
        ElseIf Not System.IO.File.Exists(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt") Then
            ' Same build as above for versions up to 11, saved as .ppt.
            Dim LibraryObject As Object

            If ControlModule.PPApp.Presentations.Count = 0 Then
                ControlModule.PPApp.Presentations.Add()
            End If

            Dim oPresentation As PowerPoint.Presentation = ControlModule.PPApp.Presentations.Add(MsoTriState.msoFalse)
            oPresentation.Tags.Add("ParserTemplate", "True")
            Dim oProgress As New frmProgress

            oProgress.lblCaption.Text = ControlModule.DISPLAYTEXT("Parser-ProgressConfig")
            oProgress.PBar.Maximum = 10
            oProgress.Show()
            System.Windows.Forms.Application.DoEvents()
            'Add the template slides that will be used as the basis of questions.
            oProgress.PBar.Value = 1
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 2
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 3
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 4
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 5
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 6
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 7
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 8
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 9
            ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, False, "", "", 0, oPresentation, True, True, Nothing, 0, False, False, Nothing)
            oProgress.PBar.Value = 10

            ControlModule.m_sCurrentTPKey = oPresentation.Tags("taskpanekey")

            ControlModule.m_bIgnoreActivate = True
            oPresentation.SaveAs(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", PowerPoint.PpSaveAsFileType.ppSaveAsDefault)
            ControlModule.m_bIgnoreActivate = False

            ControlModule.m_sCurrentTPKey = ControlModule.PPApp.ActivePresentation.Tags("taskpanekey")
            oPresentation.Close()
            LibraryObject = oPresentation
            ControlModule.ReleaseCOMObjects(LibraryObject)
            oPresentation = LibraryObject
            System.IO.File.SetAttributes(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", IO.FileAttributes.Hidden)
            oProgress.Close()

            If IsChanged Then
                If Val(ControlModule.PPApp.Version) > 11 Then
                    ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
                Else
                    ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter
                End If
            End If
        End If

        ControlModule.m_bCreateTaskPane = True
    End Sub

    ''' <summary>
    ''' Resets CurSlideInfo to fresh empty lists, empty strings, no choices and MultiResponse 1.
    ''' Creating new lists leaves the lists shared with the SlideList entry untouched.
    ''' </summary>
    Private Sub ClearCurInfo()
        'Clears information in the objCurInfo structure.
        Me.CurSlideInfo.AnsText = New ArrayList
        Me.CurSlideInfo.AnsAlias = New ArrayList
        Me.CurSlideInfo.AnsValue = New ArrayList
        Me.CurSlideInfo.AnsFileName = New ArrayList
        Me.CurSlideInfo.AnsInlineData = New ArrayList
        Me.CurSlideInfo.AnswerCount = 0
        Me.CurSlideInfo.QuesText = ""
        Me.CurSlideInfo.QuesAlias = ""
        Me.CurSlideInfo.QuesFileName = ""
        Me.CurSlideInfo.QuesImagePos = ""
        Me.CurSlideInfo.QID = ""
        Me.CurSlideInfo.SType = ""
        Me.CurSlideInfo.STopic = ""
        Me.CurSlideInfo.STopicID = ""
        Me.CurSlideInfo.MultiResponse = 1
    End Sub

    ''' <summary>
    ''' Formatting pass that runs once after building. For each new slide carrying a SlideGUID tag
    ''' it refits the TPQuestion box and the TPAnswers box to their text and shrinks their fonts
    ''' until they fit, then sets m_bDone, which releases the wait in Parse.
    ''' </summary>
    Private Sub m_tmrFormat_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_tmrFormat.Tick
        ' Stopped first so the 3000 ms interval does not fire again while the DoEvents calls below
        ' pump messages.
        Me.m_tmrFormat.Stop()

        For i As Integer = Me.m_iStart To Me.m_iStop
            ' Each slide is selected and messages are pumped before its shapes are changed.
            ControlModule.PPApp.ActivePresentation.Slides(i).Select()
            System.Windows.Forms.Application.DoEvents()

            If ControlModule.PPApp.ActivePresentation.Slides(i).Tags.Item("SlideGUID") <> "" Then
                ' AutoSize is set to none and then to shape-to-fit, repeating the assignment with
                ' DoEvents until it reads back, before the height check in AdjustTextbox.
                ControlModule.PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
                Do Until ControlModule.PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    ControlModule.PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    System.Windows.Forms.Application.DoEvents()
                Loop
                Me.AdjustTextbox(ControlModule.PPApp.ActivePresentation.Slides(i).Shapes("TPQuestion"), True)

                ' Scans the shapes by name, so a slide without a TPAnswers shape is passed over
                ' instead of indexing a name that is not there.
                For j As Integer = 1 To ControlModule.PPApp.ActivePresentation.Slides(i).Shapes.Count
                    If ControlModule.PPApp.ActivePresentation.Slides(i).Shapes(j).Name = "TPAnswers" Then
                        ControlModule.PPApp.ActivePresentation.Slides(i).Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
                        Do Until ControlModule.PPApp.ActivePresentation.Slides(i).Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                            ControlModule.PPApp.ActivePresentation.Slides(i).Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                            System.Windows.Forms.Application.DoEvents()
                        Loop
                        Me.AdjustTextbox(ControlModule.PPApp.ActivePresentation.Slides(i).Shapes("TPAnswers"), False)
                        Exit For
                    End If

                Next
            End If

        Next
        Me.m_bDone = True
    End Sub

    ''' <summary>
    ''' Steps the shape's font down through GetNextSize while the shape is taller than its limit:
    ''' 132 points for a question box, 307 for an answer box. It stops once the font is 8 points or
    ''' below. Each step sets shape-to-fit autosize so the height follows the new size; question
    ''' boxes are also moved to 5 points from the top.
    ''' </summary>
    Private Sub AdjustTextbox(ByVal CurShape As PowerPoint.Shape, ByVal IsTitle As Boolean)
        Dim intHeight, nextsize As Integer

        If IsTitle Then
            intHeight = 132
        Else
            intHeight = 307
        End If

        While CurShape.Height > intHeight
            If CurShape.TextFrame.TextRange.Font.Size <= 8 Then
                Exit Sub
            End If

            ' Example: a 28-point question 160 points tall goes to 24, then 20 and so on until it
            ' is 132 points or less, or the font reaches 8.
            nextsize = GetNextSize(CurShape.TextFrame.TextRange.Font.Size)
            CurShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
            CurShape.TextFrame.TextRange.Font.Size = nextsize
            If IsTitle Then
                CurShape.Top = 5
            End If

            System.Windows.Forms.Application.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Maps a font size to the next smaller step of the list 8, 9, 10, 12, 14, 16, 18, 20, 24, 28,
    ''' 32, 36, 40, 44. Any input above 8 gets a strictly smaller result; 9 and 8 both give 8, and
    ''' anything from 45 up gives 44. Example: 24 gives 20, 13 gives 12.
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
    ''' Adds one slide for CurSlideInfo to the active presentation and fills it: question text with
    ''' inline formatting, tags describing answers and correct values, the answer box and chart for
    ''' choice slides, and picture choices for type P. An empty type code counts as skipped.
    ''' CurSlideInfo is cleared at the end, ready for the next record.
    ''' </summary>
    Private Sub buildSlide()
        Dim DoChart, DoQuesFormat As Boolean
        Dim strQuestionText As String
        Dim strAnswers, strAliases, strvalues, strcorrects As String
        Dim QuesProgress, i, slideCount, LibraryCounter As Integer
        Dim ChartObject As Object
        Dim shp As PowerPoint.Shape
        Dim CurSlide As PowerPoint.Slide
        Dim QuesShape, AnsShape As PowerPoint.Shape
        Dim bolHasCorrect As Boolean
        Dim BulletList(), tmpStr As String
        Dim nextLine As Integer
        Dim lSlideHeight, lSlideWidth As Integer
        Dim strCAliases, strIndices As String

        strAnswers = ""
        QuesProgress = 1
        ' tmpStr holds a vertical tab; question and answer text, and the shape text reread for
        ' parsing, have it turned into a carriage return.
        tmpStr = vbVerticalTab

        ' Records of unknown item type arrive with SType Nothing, which equals an empty string
        ' here.
        If CurSlideInfo.SType = "" Then
            Me.iSkipped += 1
            Exit Sub
        End If

        CurSlideInfo.QuesText = CurSlideInfo.QuesText.Replace(tmpStr, Chr(13))
        ControlModule.m_bCreateTaskPane = False

        ' The rewrite goes into AnsText itself, which is shared with the SlideList entry.
        For LibraryCounter = 0 To CurSlideInfo.AnsText.Count - 1
            CurSlideInfo.AnsText(LibraryCounter) = CurSlideInfo.AnsText(LibraryCounter).Replace(tmpStr, vbCr)
        Next

        If ControlModule.PPApp.Presentations.Count > 0 Then
            lSlideHeight = ControlModule.PPApp.ActivePresentation.PageSetup.SlideHeight
            lSlideWidth = ControlModule.PPApp.ActivePresentation.PageSetup.SlideWidth
        End If

        slideCount = ControlModule.PPApp.ActivePresentation.Slides.Count
        nextLine = 0
        Me.iTot = 0

        ' Chooses how the slide is created. M, E and F use InsertNewSlide; every other non-empty
        ' code, including Q, copies a template slide. DoQuesFormat marks slides whose TPQuestion
        ' shape is formatted, DoChart those with an answer box and chart.
        Select Case CurSlideInfo.SType
            Case "M"
                slideCount = ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.M2M, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, False, Nothing)
                CurSlide = ControlModule.PPApp.ActivePresentation.Slides(ControlModule.PPApp.ActivePresentation.Slides.Count)
                QuesShape = CurSlide.Shapes(1)
                ' Scale question: the question text is wrapped in <u> markers, the marked run is
                ' found, underlined, and the markers are removed.
                QuesShape.TextFrame.TextRange.Text = ControlModule.DISPLAYTEXT("M2MScale") & " <u>" & CurSlideInfo.QuesText & "</u>"
                With QuesShape.TextFrame.TextRange.Find("<u>" & CurSlideInfo.QuesText & "</u>", 0, MsoTriState.msoTrue)
                    .Font.Underline = True
                    .Replace("<u>", "")
                    .Replace("</u>", "")
                End With

                DoQuesFormat = False
                DoChart = False

            Case "E"
                DoQuesFormat = True
                DoChart = False
                slideCount = ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, False, Nothing)

            Case "F"
                slideCount = ControlModule.m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, False, Nothing)
                DoQuesFormat = True
                DoChart = False

            Case Is <> ""
                If Val(ControlModule.PPApp.Version) > 11 Then
                    ' Copies one slide, number AnswerCount - 1, from the template file to the end
                    ' of the presentation; the new slide is then the last one. Example: four
                    ' choices copy template slide 3.
                    slideCount = ControlModule.PPApp.ActivePresentation.Slides.InsertFromFile(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx", ControlModule.PPApp.ActivePresentation.Slides.Count, Me.CurSlideInfo.AnswerCount - 1, Me.CurSlideInfo.AnswerCount - 1)
                Else
                    slideCount = ControlModule.PPApp.ActivePresentation.Slides.InsertFromFile(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.ppt", ControlModule.PPApp.ActivePresentation.Slides.Count, Me.CurSlideInfo.AnswerCount - 1, Me.CurSlideInfo.AnswerCount - 1)
                End If
                slideCount = ControlModule.PPApp.ActivePresentation.Slides.Count
                DoQuesFormat = True
                DoChart = True

            Case Else
                ControlModule.m_bCreateTaskPane = True
                Me.iSkipped += 1
                Exit Sub
        End Select

        ' nextLine is 0 and iTot was reset above, so the prompt uses the third text in place of a
        ' total.
        Me.Prompt = ControlModule.DISPLAYTEXT("Parser-strPromptBuildQues1") & " " & nextLine.ToString & " " & ControlModule.DISPLAYTEXT("Parser-strPromptBuildQues2") & " " & IIf((Not Me.iTot = 0), Me.iTot.ToString, ControlModule.DISPLAYTEXT("Parser-strPromptBuildQues3")) & ControlModule.DISPLAYTEXT("Parser-strPromptBuildQues4") & " "

        ' Unless the window is already in slide sorter, versions above 11 are put in normal view
        ' and older ones in slide sorter.
        If Not ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter Then
            If Val(ControlModule.PPApp.Version) > 11 Then
                ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewNormal
            Else
                ControlModule.PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter
            End If
        End If
        ' For M, E and F slideCount is the index returned by InsertNewSlide; for copied slides it
        ' is the last index.
        CurSlide = ControlModule.PPApp.ActivePresentation.Slides(slideCount)
        If DoQuesFormat Then
            QuesShape = CurSlide.Shapes("TPQuestion")
        End If

        If DoChart Then
            AnsShape = CurSlide.Shapes("TPAnswers")
        End If
        ' Extra slide tags for the speed scoring and demographic codes; P gets its picture
        ' handling further down.
        Select Case CurSlideInfo.SType
            Case "P"
            Case "S"
                CurSlide.Tags.Add("SpeedScoring", "True")
            Case "D"
                CurSlide.Tags.Add("Demographic", "True")
        End Select

        BulletList = Nothing
        ' A record without a question ID gets a new GUID without dashes.
        If Not CurSlideInfo.QID = "" Then
            CurSlide.Tags.Add("QuestionID", CurSlideInfo.QID)
        Else
            CurSlide.Tags.Add("QuestionID", System.Guid.NewGuid.ToString.Replace("-", ""))
        End If

        CurSlide.Tags.Add("Topic", CurSlideInfo.STopic)
        CurSlide.Tags.Add("TopicID", CurSlideInfo.STopicID)


        ' Question image: the picture is added at its own size in the top-left corner with the
        ' aspect ratio locked, and the question box is narrowed by its width and moved to start 5
        ' points right of that width. An image file that does not exist gets a 142 by 142
        ' placeholder shape instead.
        If CurSlideInfo.QuesFileName <> "" Then
            If System.IO.File.Exists(CurPath & "\Images\" & CurSlideInfo.QuesFileName) Then
                shp = CurSlide.Shapes.AddPicture(CurPath & "\Images\" & CurSlideInfo.QuesFileName, MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                shp.LockAspectRatio = MsoTriState.msoTrue

                If Not CurSlideInfo.QuesImagePos = "F" Then
                    ' Except for position F, the picture is capped at 142 high and 250 wide; with
                    ' the ratio locked, each cap scales both sides. Example: 400 by 300 becomes
                    ' about 189 by 142, and R then places it at 720 minus 189, about 531, from the
                    ' left.
                    If shp.Height > 142 Then
                        shp.Height = 142
                    End If
                    If shp.Width > 250 Then
                        shp.Width = 250
                    End If

                    If CurSlideInfo.QuesImagePos = "R" Then
                        shp.Left = 720 - shp.Width
                    End If
                Else
                    ' Position F places the picture behind everything at 54 points from the left
                    ' and hides the question box.
                    shp.Left = 54
                    shp.ZOrder(MsoZOrderCmd.msoSendToBack)
                    QuesShape.Visible = MsoTriState.msoFalse
                End If
            Else
                shp = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, 0, 0, 142, 142)
            End If
            QuesShape.Width -= shp.Width
            QuesShape.Left = shp.Width + 5
            shp = Nothing
        End If

        'BEGIN Adding Shape formatting
        strQuestionText = CurSlideInfo.QuesText
        If DoQuesFormat Then
            'Check if the <question> tag was added and if not add it.
            If Not strQuestionText.StartsWith("<", StringComparison.Ordinal) Then
                ' Plain text is escaped by replaceChars and wrapped in a question element; text
                ' already starting with < is parsed as markup as it stands.
                strQuestionText = "<question>" & replaceChars(strQuestionText) & "</question>"
            End If

            'Redirect the text so it can be manipulated.
            Dim qDOC As New XmlDocument
            qDOC.XmlResolver = Nothing
            qDOC.LoadXml(strQuestionText)
            Dim LoopCounter As Integer = 0
            Dim node As XmlNode

            node = qDOC.DocumentElement
            ' InnerXml differing from InnerText means markup is present. The raw markup goes into
            ' the shape and is then stripped or turned into formatting through Find and Replace on
            ' the shape text. Without markup, the plain text is used directly.
            If Not node.InnerXml.Equals(node.InnerText) Then
                'Setting the text BEFORE the paragraph attributes are set makes sure
                'that there are no other existing paragraph attributes
                QuesShape.TextFrame.TextRange.Text = node.InnerXml

                'Add all custom XML Attributes and remove extra from custom XML.
                Dim TRange As PowerPoint.TextRange = Nothing

                ' Removes each para opening tag and the first closing </para>, keeping the
                ' enclosed text. The Try swallows failed lookups, and the loop only ends when no
                ' <para remains in the shape text.
                Do While QuesShape.TextFrame.TextRange.Text.IndexOf("<para") >= 0
                    Try
                        Dim iStart As Integer = QuesShape.TextFrame.TextRange.Text.IndexOf("<para")
                        Dim iEnd As Integer = QuesShape.TextFrame.TextRange.Text.IndexOf(">", iStart)
                        Dim strattrib As String = QuesShape.TextFrame.TextRange.Text.Substring(iStart, iEnd - iStart + 1)
                        strattrib.Replace("'", """")

                        TRange = QuesShape.TextFrame.TextRange.Find(strattrib)
                        TRange.Text = ""
                        TRange = QuesShape.TextFrame.TextRange.Find("</para>")
                        TRange.Text = ""

                        TRange = Nothing

                    Catch ex As Exception
                        'continue with remainder of text.
                    End Try
                Loop

                Do While QuesShape.TextFrame.TextRange.Text.IndexOf("<variable") >= 0
                    Try
                        Dim iStart As Integer = QuesShape.TextFrame.TextRange.Text.IndexOf("<variable")
                        Dim iEnd As Integer = QuesShape.TextFrame.TextRange.Text.IndexOf(">", iStart)
                        Dim strattrib As String = QuesShape.TextFrame.TextRange.Text.Substring(iStart, iEnd - iStart + 1)
                        strattrib.Replace("'", """")

                        TRange = QuesShape.TextFrame.TextRange.Find(strattrib)
                        TRange.Text = ""
                        TRange = QuesShape.TextFrame.TextRange.Find("</variable>")
                        TRange.Text = ""

                        TRange = Nothing

                    Catch ex As Exception
                        'continue with remainder of text.
                    End Try
                Loop

                ' A graph element is removed with its content, up to and including </graph> (8
                ' characters); without a closing tag only the opening tag goes. Example: <graph
                ' a>x</graph> starts at 0 with </graph> at 10, so 18 characters go.
                Do While QuesShape.TextFrame.TextRange.Text.IndexOf("<graph") >= 0
                    Try
                        Dim iStart As Integer = QuesShape.TextFrame.TextRange.Text.IndexOf("<graph")
                        Dim iEnd As Integer = QuesShape.TextFrame.TextRange.Text.IndexOf("</graph>", iStart)
                        Dim strattrib As String
                        If iEnd >= 0 Then
                            strattrib = QuesShape.TextFrame.TextRange.Text.Substring(iStart, iEnd - iStart + 8)
                        Else
                            strattrib = QuesShape.TextFrame.TextRange.Text.Substring(iStart, QuesShape.TextFrame.TextRange.Text.IndexOf(">", iStart) - iStart + 1)
                        End If
                        strattrib.Replace("'", """")

                        TRange = QuesShape.TextFrame.TextRange.Find(strattrib)
                        TRange.Text = ""

                        TRange = Nothing

                    Catch ex As Exception
                        'continue with remainder of text.
                    End Try
                Loop

                ' The shape text is reparsed so the formatting passes work from what the shape now
                ' holds.
                qDOC.LoadXml("<question>" & QuesShape.TextFrame.TextRange.Text.Replace(tmpStr, Chr(13)) & "</question>")
                node = qDOC.DocumentElement

                Dim children As XmlNodeList
                Dim subXML As XmlNode

                ' Each pass formats the top-level elements it finds, then reparses the shape text,
                ' until no markup is left or 101 passes have run. Nested elements become top-level
                ' ones on a later pass once their outer tags are removed. Elements whose names are
                ' not handled below stay in the text, so such text only leaves through the pass
                ' limit.
                Do While Not node.InnerXml.Equals(node.InnerText)
                    If LoopCounter > 100 Then
                        Exit Do
                    Else
                        LoopCounter += 1
                        children = node.ChildNodes

                        For Each subXML In children
                            'Clear the TRange
                            TRange = Nothing

                            Select Case subXML.Name
                                ' The opening tag is rebuilt from the attributes in double quotes,
                                ' the form InnerXml writes, so it matches the raw markup in the
                                ' shape only when the source used that form too. Tables holding
                                ' pict-data are dropped; others become a new line plus their plain
                                ' text. The Try passes over tables that cannot be found.
                                Case "table"
                                    Try
                                        Dim tempstr As String = "<table"
                                        Dim xAttrib As XmlAttributeCollection = subXML.Attributes
                                        Dim xAttribs As XmlAttribute

                                        For Each xAttribs In xAttrib
                                            tempstr &= " " & xAttribs.Name & "=""" & xAttribs.Value & """"
                                        Next
                                        tempstr &= ">"

                                        TRange = QuesShape.TextFrame.TextRange.Find(tempstr & subXML.InnerXml & "</table>", 0, MsoTriState.msoTrue)
                                        If subXML.InnerXml.IndexOf("<pict-data>") > -1 Then
                                            TRange.Replace(tempstr & subXML.InnerXml & "</table>", "")
                                        Else
                                            TRange.Replace(tempstr & subXML.InnerXml & "</table>", vbCr & subXML.InnerText)
                                        End If

                                        TRange = Nothing
                                        xAttrib = Nothing
                                        xAttribs = Nothing
                                    Catch ex As Exception
                                        'Weird error on pict-data attributes for the table tag.
                                    End Try

                                ' InnerXml writes an empty br as <br />, so that is the string
                                ' searched for; the first one found becomes a carriage return.
                                Case "br"
                                    'You want to replace line breaks with carriage returns.
                                    TRange = QuesShape.TextFrame.TextRange.Find("<br />", 0, MsoTriState.msoTrue)
                                    TRange.Replace("<br />", vbCr)
                                    TRange = Nothing

                                ' Italic, superscript, subscript, bold and underline work alike:
                                ' the tagged run is found case-sensitively, the style is applied
                                ' to it, and its tags are removed within that run.
                                Case "i"
                                    TRange = QuesShape.TextFrame.TextRange.Find("<i>" & subXML.InnerXml & "</i>", 0, MsoTriState.msoTrue)
                                    TRange.Font.Italic = True
                                    TRange.Replace("<i>", "")
                                    TRange.Replace("</i>", "")
                                    TRange = Nothing

                                ' Equations, and pictures below, are removed together with their
                                ' content.
                                Case "equation"
                                    TRange = QuesShape.TextFrame.TextRange.Find("<equation>" & subXML.InnerXml & "</equation>", 0, MsoTriState.msoTrue)
                                    TRange.Replace("<equation>" & subXML.InnerXml & "</equation>", "")
                                    TRange = Nothing
                                Case "picture"
                                    Dim xAttrib As XmlAttributeCollection = subXML.Attributes
                                    Dim xAttribs As XmlAttribute
                                    Dim tmp As String = ""
                                    For Each xAttribs In xAttrib
                                        tmp &= " " & xAttribs.Name & "=""" & xAttribs.Value & """"
                                    Next
                                    tmp.Substring(0, tmp.Length - 1)

                                    TRange = QuesShape.TextFrame.TextRange.Find("<picture" & tmp & ">" & subXML.InnerXml & "</picture>")
                                    TRange.Replace("<picture" & tmp & ">" & subXML.InnerXml & "</picture>", "")

                                    TRange = Nothing
                                    xAttrib = Nothing
                                    xAttribs = Nothing

                                Case "sup"
                                    TRange = QuesShape.TextFrame.TextRange.Find("<sup>" & subXML.InnerXml & "</sup>", 0, MsoTriState.msoTrue)
                                    TRange.Font.Superscript = True
                                    TRange.Replace("<sup>", "")
                                    TRange.Replace("</sup>", "")
                                    TRange = Nothing

                                Case "sub"
                                    TRange = QuesShape.TextFrame.TextRange.Find("<sub>" & subXML.InnerXml & "</sub>", 0, MsoTriState.msoTrue)
                                    TRange.Font.Subscript = True
                                    TRange.Replace("<sub>", "")
                                    TRange.Replace("</sub>", "")
                                    TRange = Nothing

                                Case "b"
                                    TRange = QuesShape.TextFrame.TextRange.Find("<b>" & subXML.InnerXml & "</b>", 0, MsoTriState.msoTrue)
                                    TRange.Font.Bold = True
                                    TRange.Replace("<b>", "")
                                    TRange.Replace("</b>", "")
                                    TRange = Nothing

                                Case "u"
                                    TRange = QuesShape.TextFrame.TextRange.Find("<u>" & subXML.InnerXml & "</u>", 0, MsoTriState.msoTrue)
                                    TRange.Font.Underline = True
                                    TRange.Replace("<u>", "")
                                    TRange.Replace("</u>", "")
                                    TRange = Nothing

                            End Select
                        Next
                    End If

                    ' Reparse after the pass; the loop test then compares the new markup with its
                    ' text.
                    qDOC.LoadXml("<question>" & QuesShape.TextFrame.TextRange.Text.Replace(tmpStr, Chr(13)) & "</question>")
                    node = qDOC.DocumentElement
                    children = Nothing
                    subXML = Nothing

                Loop
                'end the do while
                TRange = Nothing
            Else
                ' No markup: the parsed text, whose entities the XML parser has already decoded,
                ' is used.
                QuesShape.TextFrame.TextRange.Text = node.InnerText
            End If
            ' Entities left by the markup path are turned back into characters; &amp; goes last,
            ' so &amp;lt; ends as &lt; rather than <.
            QuesShape.TextFrame.TextRange.Replace("&lt;", "<")
            QuesShape.TextFrame.TextRange.Replace("&gt;", ">")
            QuesShape.TextFrame.TextRange.Replace("&amp;", "&")

            ' Repeats the assignment with DoEvents until shape-to-fit autosize reads back.
            Do While QuesShape.TextFrame.AutoSize <> PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                QuesShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                System.Windows.Forms.Application.DoEvents()
            Loop

            'release memory used for var's in this area
            qDOC = Nothing
            node = Nothing
        End If
        'END Add shape formatting

        'Creating answer text string
        strAnswers = ""
        strAliases = ""
        strvalues = ""
        bolHasCorrect = False
        strcorrects = ""

        ' Builds delimited lists over the choices: answer texts joined by <br />, labels, values,
        ' and a corrected list in which anything other than correct, in any case, becomes
        ' Incorrect. AnsAlias, AnsText and AnsValue each need at least AnswerCount entries.
        For i = 0 To CurSlideInfo.AnswerCount - 1
            If CurSlideInfo.AnsAlias.Item(i).ToString <> "" Then
                If i > 0 Then
                    strAnswers &= "<br />"
                End If
                strAnswers &= CurSlideInfo.AnsText.Item(i).ToString
                strAliases &= CurSlideInfo.AnsAlias.Item(i).ToString & ControlModule.m_oSettings.DEL1
            Else
                If i > 0 Then
                    strAnswers &= "<br />"
                End If
                ' A choice with an empty identifier is labelled by its own text, cut to 23
                ' characters plus ... when it is 26 characters or longer. Example: a 30-character
                ' answer gets a 26-character label; a 25-character one is kept whole.
                If CurSlideInfo.AnsText.Item(i).ToString.Length < 26 Then
                    strAnswers &= CurSlideInfo.AnsText.Item(i).ToString
                    strAliases &= CurSlideInfo.AnsText.Item(i).ToString & ControlModule.m_oSettings.DEL1
                Else
                    strAnswers &= CurSlideInfo.AnsText.Item(i).ToString
                    strAliases &= CurSlideInfo.AnsText.Item(i).ToString.Substring(0, 23).ToString & "..." & ControlModule.m_oSettings.DEL1
                End If
            End If
            strvalues &= CurSlideInfo.AnsValue.Item(i).ToString & ControlModule.m_oSettings.DEL1

            If CurSlideInfo.AnsValue.Item(i).ToString.ToLower = "correct" Then
                bolHasCorrect = True
                strcorrects &= CurSlideInfo.AnsValue.Item(i).ToString & ControlModule.m_oSettings.DEL1
            Else
                strcorrects = strcorrects & "Incorrect" & ControlModule.m_oSettings.DEL1
            End If
        Next

        ' Removes the delimiter appended after the last item.
        If strvalues.Length > 1 Then
            strvalues = strvalues.Substring(0, strvalues.Length - ControlModule.m_oSettings.DEL1.Length).ToString
            strcorrects = strcorrects.Substring(0, strcorrects.Length - ControlModule.m_oSettings.DEL1.Length).ToString
        End If

        If strAliases.Length > 1 Then
            strAliases = strAliases.Substring(0, strAliases.Length - ControlModule.m_oSettings.DEL1.Length).ToString
        End If

        CurSlide.Tags.Add("ChartLabels", strAliases)
        ' Values gets the corrected list when at least one choice is correct, and the raw values
        ' otherwise.
        If Not bolHasCorrect Then
            CurSlide.Tags.Add("Values", strvalues)
        Else
            CurSlide.Tags.Add("Values", strcorrects)
        End If

        ' NumResponses is the smaller of MultiResponse and AnswerCount. Example: three correct
        ' values on a two-choice slide give 2; a fill-in slide with no choices gives 0.
        If CurSlideInfo.MultiResponse <= CurSlideInfo.AnswerCount Then
            CurSlide.Tags.Add("NumResponses", CurSlideInfo.MultiResponse.ToString)
        Else
            CurSlide.Tags.Add("NumResponses", CurSlideInfo.AnswerCount.ToString)
        End If

        ' The full question text stands in as the alias when the record has none.
        If CurSlideInfo.QuesAlias = "" Then
            CurSlide.Tags.Add("QuestionAlias", CurSlideInfo.QuesText)
        Else
            CurSlide.Tags.Add("QuestionAlias", CurSlideInfo.QuesAlias)
        End If

        ' Answer box and chart are filled only on chart slides with at least one choice. The
        ' answer list is escaped, parsed inside an answers element and handled like the question:
        ' para, variable and graph tags are stripped, then inline formatting is applied pass by
        ' pass.
        If (CurSlideInfo.AnswerCount > 0) And DoChart Then
            strAnswers = replaceChars(strAnswers)
            Dim strXML As String = "<answers>" & strAnswers & "</answers>"
            Dim docXML As New XmlDocument
            docXML.LoadXml(strXML)
            Dim node As XmlNode = docXML.DocumentElement
            AnsShape.TextFrame.TextRange.Text = node.InnerXml
            Dim hasChildren As Boolean = False
            Dim anssubdoc As New XmlDocument

            'Add all custom XML Attributes and remove extra from custom XML.
            Dim TRange As PowerPoint.TextRange
            Do While AnsShape.TextFrame.TextRange.Text.IndexOf("<para") >= 0
                Try
                    Dim iStart As Integer = AnsShape.TextFrame.TextRange.Text.IndexOf("<para")
                    Dim iEnd As Integer = AnsShape.TextFrame.TextRange.Text.IndexOf(">", iStart)
                    Dim strattrib As String = AnsShape.TextFrame.TextRange.Text.Substring(iStart, iEnd - iStart + 1)
                    strattrib.Replace("'", """")

                    TRange = AnsShape.TextFrame.TextRange.Find(strattrib)
                    TRange.Text = ""
                    TRange = AnsShape.TextFrame.TextRange.Find("</para>")
                    TRange.Text = ""

                    TRange = Nothing

                Catch ex As Exception
                    'continue with remainder of text.
                End Try
            Loop

            Do While AnsShape.TextFrame.TextRange.Text.IndexOf("<variable") >= 0
                Try
                    Dim iStart As Integer = AnsShape.TextFrame.TextRange.Text.IndexOf("<variable")
                    Dim iEnd As Integer = AnsShape.TextFrame.TextRange.Text.IndexOf(">", iStart)
                    Dim strattrib As String = AnsShape.TextFrame.TextRange.Text.Substring(iStart, iEnd - iStart + 1)
                    strattrib.Replace("'", """")

                    TRange = AnsShape.TextFrame.TextRange.Find(strattrib)
                    TRange.Text = ""
                    TRange = AnsShape.TextFrame.TextRange.Find("</variable>")
                    TRange.Text = ""

                    TRange = Nothing

                Catch ex As Exception
                    'continue with remainder of text.
                End Try
            Loop

            Do While AnsShape.TextFrame.TextRange.Text.IndexOf("<graph") >= 0
                Try
                    Dim iStart As Integer = AnsShape.TextFrame.TextRange.Text.IndexOf("<graph")
                    Dim iEnd As Integer = AnsShape.TextFrame.TextRange.Text.IndexOf("</graph>", iStart)
                    Dim strattrib As String = AnsShape.TextFrame.TextRange.Text.Substring(iStart, iEnd - iStart + 8)
                    strattrib.Replace("'", """")

                    TRange = AnsShape.TextFrame.TextRange.Find(strattrib)
                    TRange.Text = ""

                    TRange = Nothing

                Catch ex As Exception
                    'continue with remainder of text.
                End Try
            Loop


            ' Reparsed from the shape text for the formatting passes.
            anssubdoc.LoadXml("<question>" & AnsShape.TextFrame.TextRange.Text.Replace(tmpStr, Chr(13)) & "</question>")
            node = anssubdoc.DocumentElement

            Dim children As XmlNodeList
            Dim subXML As XmlNode

            ' Repeats until the parsed text and markup agree, with &amp; treated as plain text.
            Dim AnsLoopCounter As Integer = 0
            Do While Not node.InnerText.Equals(node.InnerXml.Replace("&amp;", "&"))
                ' Stops after 101 passes, as in the question loop.
                If AnsLoopCounter > 100 Then
                    Exit Do
                End If
                AnsLoopCounter += 1
                children = node.ChildNodes

                For Each subXML In children
                    TRange = Nothing
                    Select Case subXML.Name
                        Case "table"
                            Dim tempstr As String = "<table"
                            Dim xAttrib As XmlAttributeCollection = subXML.Attributes
                            Dim xAttribs As XmlAttribute

                            For Each xAttribs In xAttrib
                                tempstr &= " " & xAttribs.Name & "=""" & xAttribs.Value & """"
                            Next
                            tempstr &= ">"

                            TRange = AnsShape.TextFrame.TextRange.Find(tempstr & subXML.InnerXml & "</table>", 0, MsoTriState.msoTrue)
                            ' Tables in answers always become their plain text, with no new line
                            ' added.
                            TRange.Replace(tempstr & subXML.InnerXml & "</table>", subXML.InnerText)

                            TRange = Nothing
                            xAttrib = Nothing
                            xAttribs = Nothing
                        Case "i"
                            TRange = AnsShape.TextFrame.TextRange.Find("<i>" & subXML.InnerXml & "</i>", 0, MsoTriState.msoTrue)
                            TRange.Font.Italic = True
                            TRange.Replace("<i>", "", 0, MsoTriState.msoTrue)
                            TRange.Replace("</i>", "", 0, MsoTriState.msoTrue)
                            TRange = Nothing
                        Case "br"
                            'You want to replace line breaks with carriage returns.
                            TRange = AnsShape.TextFrame.TextRange.Find("<br />", 0, MsoTriState.msoTrue)
                            ' Answer breaks become CRLF, where the question used a bare carriage
                            ' return.
                            TRange.Replace("<br />", vbCrLf)
                            TRange = Nothing
                        Case "equation"
                            TRange = AnsShape.TextFrame.TextRange.Find("<equation>" & subXML.InnerXml & "</equation>", 0, MsoTriState.msoTrue)
                            TRange.Replace("<equation>" & subXML.InnerXml & "</equation>", "")
                            TRange = Nothing
                        Case "sup"
                            TRange = AnsShape.TextFrame.TextRange.Find("<sup>" & subXML.InnerXml & "</sup>", 0, MsoTriState.msoTrue)
                            TRange.Font.Superscript = True
                            TRange.Replace("<sup>", "")
                            TRange.Replace("</sup>", "")
                            TRange = Nothing
                        Case "sub"
                            TRange = AnsShape.TextFrame.TextRange.Find("<sub>" & subXML.InnerXml & "</sub>", 0, MsoTriState.msoTrue)
                            TRange.Font.Subscript = True
                            TRange.Replace("<sub>", "")
                            TRange.Replace("</sub>", "")
                            TRange = Nothing
                        Case "b"
                            TRange = AnsShape.TextFrame.TextRange.Find("<b>" & subXML.InnerXml & "</b>", 0, MsoTriState.msoTrue)
                            TRange.Font.Bold = True
                            TRange.Replace("<b>", "")
                            TRange.Replace("</b>", "")
                            TRange = Nothing
                        Case "u"
                            TRange = AnsShape.TextFrame.TextRange.Find("<u>" & subXML.InnerXml & "</u>", 0, MsoTriState.msoTrue)
                            TRange.Font.Underline = True
                            TRange.Replace("<u>", "")
                            TRange.Replace("</u>", "")
                            TRange = Nothing
                    End Select

                    ' The shape text is reparsed into docXML after every element and node is
                    ' rebound, so the loop test sees the latest text; the For Each keeps walking
                    ' the child list taken at the start of the pass.
                    docXML.LoadXml("<answers>" & AnsShape.TextFrame.TextRange.Text.Replace(tmpStr, Chr(13)) & "</answers>")
                    node = docXML.DocumentElement
                Next

                'this whole section is a hack to handle a textrange date that
                'does not get changed to the correct value. The findandreplace
                'does not and can not find the date for some reason...
                If node.InnerXml.IndexOf("&lt;") > -1 Then
                    ' Setting InnerText changes only the in-memory node, not the shape. Example:
                    ' for a &lt; b the text is a < b; after writing a *lt; b both sides of the
                    ' loop test match, so a pass that leaves only escaped brackets ends the loop.
                    node.InnerText = node.InnerText.Replace("<", "*lt;")
                End If
                If node.InnerXml.IndexOf("&gt;") > -1 Then
                    node.InnerText = node.InnerText.Replace(">", "*gt;")
                End If
                subXML = Nothing
                children = Nothing
            Loop

            'some misc code that is always called
            Do While AnsShape.TextFrame.TextRange.Text.IndexOf("&lt;") > -1
                ' Each Replace is repeated until the entity no longer appears in the shape text.
                AnsShape.TextFrame.TextRange.Replace("&lt;", "<")
            Loop
            Do While AnsShape.TextFrame.TextRange.Text.IndexOf("&gt;") > -1
                AnsShape.TextFrame.TextRange.Replace("&gt;", ">")
            Loop
            Do While AnsShape.TextFrame.TextRange.Text.IndexOf("&amp;") > -1
                AnsShape.TextFrame.TextRange.Replace("&amp;", "&")
            Loop

            ' Trims carriage returns, line feeds, vertical tabs and tabs from both ends.
            AnsShape.TextFrame.TextRange.Text = AnsShape.TextFrame.TextRange.Text.Trim(Chr(13), Chr(13), Chr(10), Chr(11), Chr(9))
            ' The answer-box tags record the final text, its length, font size and bullet style.
            AnsShape.Tags.Add("TextLength", AnsShape.TextFrame.TextRange.Text.Length.ToString)
            AnsShape.Tags.Add("FontSize", AnsShape.TextFrame.TextRange.Font.Size.ToString)
            AnsShape.Tags.Add("BulletType", AnsShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString)
            AnsShape.Tags.Add("AnswerText", AnsShape.TextFrame.TextRange.Text)

            ' The chart is an embedded OLE object on the slide, driven late-bound below.
            ChartObject = CurSlide.Shapes("TPChart").OLEFormat.Object

            If Not CurSlideInfo.AnsAlias Is Nothing Then
                'Add a tag just incase the user aborts the import.
                strCAliases = ""
                For LibraryCounter = 0 To CurSlideInfo.AnsAlias.Count - 1
                    ' Each alias is prefixed with DEL1 and the first prefix is cut off. Example:
                    ' A, B, C give A DEL1 B DEL1 C.
                    strCAliases = strCAliases & ControlModule.m_oSettings.DEL1 & CurSlideInfo.AnsAlias.Item(LibraryCounter)
                Next

                CurSlide.Tags.Add("AnswersAlias", strCAliases.Substring(ControlModule.m_oSettings.DEL1.Length))
            ElseIf Not AnsShape Is Nothing And Not AnsShape.TextFrame.TextRange.Text = "" Then
                ' Without aliases, the answer lines, split at CRLF, serve as aliases.
                CurSlide.Tags.Add("AnswersAlias", AnsShape.TextFrame.TextRange.Text.Replace(Chr(13) & Chr(10), ControlModule.m_oSettings.DEL1))
            End If

            ' ChartLabels, first written with the label list, is written again here as 0 or 1 from
            ' the presentation settings.
            If ControlModule.m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Aliases Then
                CurSlide.Tags.Add("ChartLabels", 0)
            Else
                CurSlide.Tags.Add("ChartLabels", 1)
            End If

            'Set the bullet type, and font size for the Text Range AFTER HAVING PLACED THE CHART!!!
            ControlModule.m_oCharts.SetBullets(CurSlide, ChartObject, CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count, False, False)

            'Set the chart colors
            If Not CurSlide.Tags.Item("ChartColorIndices") = "" Then
                ' A color list stored on the slide takes precedence over the settings default.
                strIndices = CurSlide.Tags.Item("ChartColorIndices")
            Else
                strIndices = ControlModule.m_oSettings.ChartColorIndices
            End If

            ' User-defined colors use the index list, color-scheme mode passes none, and
            ' correct/incorrect mode colors points from the slide's Values tag; each mode is
            ' recorded as 1, 0 or 2 in ChartColors.
            If ControlModule.m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.UserDefined Then
                ControlModule.m_oCharts.SetChartColors(ChartObject, CType(Val(CurSlide.Shapes.Item("TPChart").Tags("ChartType")), Charts.TPChartType), strIndices, 0)
                CurSlide.Tags.Add("ChartColors", 1)

            ElseIf ControlModule.m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.ColorScheme Then
                ControlModule.m_oCharts.SetChartColors(ChartObject, CType(Val(CurSlide.Shapes.Item("TPChart").Tags("ChartType")), Charts.TPChartType), "", 0)
                CurSlide.Tags.Add("ChartColors", 0)

            ElseIf ControlModule.m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                ControlModule.m_oCharts.SetCorrectPoints(ChartObject, CurSlide.Tags.Item("Values"), CType(Val(CurSlide.Shapes.Item("TPChart").Tags("ChartType")), Charts.TPChartType), strIndices, 0)
                CurSlide.Tags.Add("ChartColors", 2)
            End If

            ' Versions above 11 refresh the chart first; the chart server is then updated and quit
            ' for every version.
            If Val(ControlModule.PPApp.Version) > 11 Then
                ChartObject.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If

            ChartObject.application.update()
            ChartObject.application.quit()
            If CurSlide.Tags.Item("ZeroBased") = "True" Then
                Try
                    For i = 1 To CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                        ' Zero-based slides number bullets from the digit 0: character code 47 + i
                        ' gives 48, the code for 0, on the first paragraph.
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(i, -1).ParagraphFormat.Bullet.Character = 47 + i
                    Next
                Catch ex As Exception
                End Try
            End If

            TRange = Nothing
            anssubdoc = Nothing
            node = Nothing

        End If

        ' Picture slides get a group of picture, label and arrow per choice and the text answer
        ' box is hidden; this uses AnsShape, which is only set on chart slides.
        If CurSlideInfo.SType = "P" And CurSlideInfo.AnswerCount > 0 Then
            'All conditions have been set, create the picture slide.
            MakePicSlide(CurSlide, ControlModule.m_oSlides.GetBullets(False, Nothing))
            AnsShape.Visible = MsoTriState.msoFalse

            'Add a switch tag to easily determine if the slide is a picture slide.
            CurSlide.Tags.Add("PictureSlide", "True")
        End If

        ControlModule.PPApp.ActivePresentation.Slides(ControlModule.PPApp.ActivePresentation.Slides.Count).Select()

        ' Clears CurSlideInfo with new lists, so the shared lists of the SlideList entry keep
        ' their content; on slides without a chart ChartObject is still Nothing when released.
        Me.ClearCurInfo()
        ControlModule.ReleaseCOMObjects(ChartObject)
        ControlModule.m_bCreateTaskPane = True
        ChartObject = Nothing
        CurSlide = Nothing
        BulletList = Nothing
        QuesShape = Nothing
        AnsShape = Nothing
        DoQuesFormat = False
        DoChart = False

    End Sub

    ''' <summary>
    ''' Places one labelled picture per choice on the slide. For each choice it takes an image from
    ''' AnsFileName, else from base64 data in AnsInlineData written to a temporary JPEG, else a
    ''' placeholder shape; sizes it to the box from GetShapeSize; adds a label from BulletList and a
    ''' curved arrow; and groups the three with a PCIndex tag. BulletList needs at least AnswerCount
    ''' entries.
    ''' </summary>
    Private Sub MakePicSlide(ByRef CurSlide As PowerPoint.Slide, ByRef BulletList() As String)
        Dim PicSizeBoth(,) As Single
        Dim newHeight, newWidth As Single
        Dim bDirExisted As Boolean
        Dim i As Integer

        ' Zero-based slides are labelled with the digits 0 to 9, which covers up to ten choices.
        If CurSlide.Tags("ZeroBased") = "True" Then
            BulletList = New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        End If

        Dim FName As String
        Dim UsersFolder As String
        Dim tShape, tText, ZZshape, grpShape As PowerPoint.Shape
        Dim AllShapes() As Object

        FName = ""
        ' Temporary folder under the roaming application data folder for decoded inline images.
        UsersFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Contoso Learning\DraleZa Parser\Temp\"
        tShape = Nothing
        AllShapes = Nothing
        PicSizeBoth = Nothing
        newHeight = 0
        newWidth = 0
        bDirExisted = False

        For i = 1 To Me.CurSlideInfo.AnswerCount
            ' Fetches the position table and sets the size box through the ByRef arguments; the
            ' values depend only on AnswerCount.
            PicSizeBoth = GetShapeSize(newHeight, newWidth)

            ' A file name at this position takes precedence over inline data; a listed file that
            ' does not exist gets a square placeholder as wide as the box.
            If CurSlideInfo.AnsFileName.Count >= i Then
                FName = CurSlideInfo.AnsFileName.Item(i - 1).ToString

                If System.IO.File.Exists(CurPath & "\Images\" & FName) Then
                    tShape = CurSlide.Shapes.AddPicture(CurPath & "\Images\" & FName, MsoTriState.msoFalse, MsoTriState.msoTrue, -1000, 100, -1, -1)
                Else
                    tShape = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, newWidth, newWidth)
                End If
            ElseIf CurSlideInfo.AnsInlineData.Count >= i Then
                ' Decodes base64 image data, saves it as pic plus the choice number with a .jpg
                ' extension in the temporary folder, and inserts that file.
                Dim strTemp As String = Me.CurSlideInfo.AnsInlineData.Item(i - 1).ToString
                Dim ms As New MemoryStream(Convert.FromBase64String(strTemp))

                If Not IO.Directory.Exists(UsersFolder) Then
                    IO.Directory.CreateDirectory(UsersFolder)
                    ' bDirExisted is set only when this call created the folder; from then on the
                    ' folder is deleted after every choice and created again for the next inline
                    ' image.
                    bDirExisted = True
                End If
                Dim bmp As New Bitmap(ms)

                bmp.Save(UsersFolder & "pic" & i & ".jpg", ImageFormat.Jpeg)
                tShape = CurSlide.Shapes.AddPicture(UsersFolder & "pic" & i & ".jpg", MsoTriState.msoFalse, MsoTriState.msoTrue, -1000, 100, -1, -1)
            Else
                tShape = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, newWidth, newWidth)
            End If

            If bDirExisted Then
                IO.Directory.Delete(UsersFolder, True)
            End If

            ' Shapes are added 1000 points left of the slide and moved into place; with the ratio
            ' locked, the height and width caps scale both sides.
            tShape.LockAspectRatio = MsoTriState.msoTrue

            If tShape.Height > newHeight Then
                tShape.Height = newHeight
            End If

            If tShape.Width > newWidth Then
                tShape.Width = newWidth
            End If

            ' Row i - 1 of the table gives Top in column 0 and Left in column 1; without a table
            ' the shapes are stepped 10 points down and right per choice.
            If Not PicSizeBoth Is Nothing Then
                'We have resized shape information
                tShape.Top = PicSizeBoth(i - 1, 0)
                tShape.Left = PicSizeBoth(i - 1, 1)
            Else
                'No Dynamic sizing information is available
                tShape.Top = i * 10
                tShape.Left = i * 10
            End If

            tShape.Name = "PSPic" & i.ToString

            ' The label is a 50 by 30 text box holding BulletList(i - 1) in 24-point text, placed
            ' directly above the picture at the same left edge.
            tText = CurSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, 100, 50, 30)
            tText.Name = "PSText" & i.ToString
            tText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
            tText.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
            tText.TextFrame.TextRange.Text = BulletList(i - 1)
            tText.TextFrame.TextRange.Font.Size = 24
            tText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
            tText.Top = tShape.Top - tText.Height
            tText.Left = tShape.Left

            ' A 15 by 40 curved arrow sits 20 points below the label's top and 15 points to its
            ' left.
            ZZshape = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCurvedRightArrow, -1000, 100, 15, 40)
            ZZshape.Name = "PSArrow" & i.ToString
            ZZshape.Top = tText.Top + 20
            ZZshape.Left = tText.Left - 15

            ' The three shapes are grouped through the names just assigned to them.
            AllShapes = New String() {"PSPic" & i.ToString, "PSText" & i.ToString, "PSArrow" & i.ToString}
            grpShape = CurSlide.Shapes.Range(AllShapes).Group
            grpShape.Tags.Add("PCIndex", i.ToString)

            ' The group name ends with i - 1 on zero-based slides and with i otherwise, while
            ' PCIndex stays one-based.
            If CurSlide.Tags("ZeroBased") = "True" Then
                grpShape.Name = ControlModule.DISPLAYTEXT("Parser-PicChoice") & " " & (i - 1).ToString
            Else
                grpShape.Name = ControlModule.DISPLAYTEXT("Parser-PicChoice") & " " & i.ToString
            End If
        Next

        tText = Nothing
        tShape = Nothing
        ZZshape = Nothing
        grpShape = Nothing
    End Sub

    ''' <summary>
    ''' Returns a layout for AnswerCount picture choices, one row per choice with Top in column 0
    ''' and Left in column 1, in points, and sets the largest picture height and width through the
    ''' ByRef arguments. Counts 2 to 10 have fixed tables; any other count gets a 50 by 50 box and
    ''' Nothing.
    ''' </summary>
    Private Function GetShapeSize(ByRef CurHeight As Single, ByRef CurWidth As Single) As Single(,)
        Select Case Me.CurSlideInfo.AnswerCount
            ' Two choices are stacked at tops 168 and 322, both 36 from the left, each at most 120
            ' high and 324 wide.
            Case 2
                CurHeight = 120
                CurWidth = 324
                Dim PicSize(1, 1) As Single
                PicSize(0, 0) = 168
                PicSize(0, 1) = 36
                PicSize(1, 0) = 322
                PicSize(1, 1) = 36
                Return PicSize
            ' Three choices zigzag left, right, left at tops 162, 258 and 354.
            Case 3
                CurHeight = 90
                CurWidth = 150
                Dim PicSize(2, 1) As Single
                PicSize(0, 0) = 162
                PicSize(0, 1) = 42
                PicSize(1, 0) = 258
                PicSize(1, 1) = 246
                PicSize(2, 0) = 354
                PicSize(2, 1) = 42
                Return PicSize
            ' Four choices form a two-by-two grid: tops 162 and 324, lefts 30 and 234, each box at
            ' most 120 by 155.
            Case 4
                CurHeight = 120
                CurWidth = 155
                Dim PicSize(3, 1) As Single
                PicSize(0, 0) = 162
                PicSize(0, 1) = 30
                PicSize(1, 0) = 162
                PicSize(1, 1) = 234
                PicSize(2, 0) = 324
                PicSize(2, 1) = 30
                PicSize(3, 0) = 324
                PicSize(3, 1) = 234
                Return PicSize
            Case 5
                CurHeight = 72
                CurWidth = 119
                Dim PicSize(4, 1) As Single
                PicSize(0, 0) = 168
                PicSize(0, 1) = 30
                PicSize(1, 0) = 168
                PicSize(1, 1) = 270
                PicSize(2, 0) = 270
                PicSize(2, 1) = 150
                PicSize(3, 0) = 366
                PicSize(3, 1) = 30
                PicSize(4, 0) = 366
                PicSize(4, 1) = 270
                Return PicSize
            Case 6
                CurHeight = 72
                CurWidth = 119
                Dim PicSize(5, 1) As Single
                PicSize(0, 0) = 168
                PicSize(0, 1) = 54
                PicSize(1, 0) = 168
                PicSize(1, 1) = 258
                PicSize(2, 0) = 270
                PicSize(2, 1) = 54
                PicSize(3, 0) = 270
                PicSize(3, 1) = 258
                PicSize(4, 0) = 372
                PicSize(4, 1) = 54
                PicSize(5, 0) = 372
                PicSize(5, 1) = 258
                Return PicSize
            ' Seven to nine choices fill rows of three at tops 168, 264 and 360 and lefts 42, 162
            ' and 282, left to right.
            Case 7
                CurHeight = 60
                CurWidth = 84
                Dim PicSize(6, 1) As Single
                PicSize(0, 0) = 168
                PicSize(0, 1) = 42
                PicSize(1, 0) = 168
                PicSize(1, 1) = 162
                PicSize(2, 0) = 168
                PicSize(2, 1) = 282
                PicSize(3, 0) = 264
                PicSize(3, 1) = 42
                PicSize(4, 0) = 264
                PicSize(4, 1) = 162
                PicSize(5, 0) = 264
                PicSize(5, 1) = 282
                PicSize(6, 0) = 360
                PicSize(6, 1) = 42
                Return PicSize
            Case 8
                CurHeight = 60
                CurWidth = 84
                Dim PicSize(7, 1) As Single
                PicSize(0, 0) = 168
                PicSize(0, 1) = 42
                PicSize(1, 0) = 168
                PicSize(1, 1) = 162
                PicSize(2, 0) = 168
                PicSize(2, 1) = 282
                PicSize(3, 0) = 264
                PicSize(3, 1) = 42
                PicSize(4, 0) = 264
                PicSize(4, 1) = 162
                PicSize(5, 0) = 264
                PicSize(5, 1) = 282
                PicSize(6, 0) = 360
                PicSize(6, 1) = 42
                PicSize(7, 0) = 360
                PicSize(7, 1) = 162
                Return PicSize
            Case 9
                CurHeight = 60
                CurWidth = 84
                Dim PicSize(8, 1) As Single
                PicSize(0, 0) = 168
                PicSize(0, 1) = 42
                PicSize(1, 0) = 168
                PicSize(1, 1) = 162
                PicSize(2, 0) = 168
                PicSize(2, 1) = 282
                PicSize(3, 0) = 264
                PicSize(3, 1) = 42
                PicSize(4, 0) = 264
                PicSize(4, 1) = 162
                PicSize(5, 0) = 264
                PicSize(5, 1) = 282
                PicSize(6, 0) = 360
                PicSize(6, 1) = 42
                PicSize(7, 0) = 360
                PicSize(7, 1) = 162
                PicSize(8, 0) = 360
                PicSize(8, 1) = 282
                Return PicSize
            ' Ten choices use four rows starting higher, at tops 150, 234, 318 and 402.
            Case 10
                CurHeight = 60
                CurWidth = 84
                Dim PicSize(9, 1) As Single
                PicSize(0, 0) = 150
                PicSize(0, 1) = 42
                PicSize(1, 0) = 150
                PicSize(1, 1) = 162
                PicSize(2, 0) = 150
                PicSize(2, 1) = 282
                PicSize(3, 0) = 234
                PicSize(3, 1) = 42
                PicSize(4, 0) = 234
                PicSize(4, 1) = 162
                PicSize(5, 0) = 234
                PicSize(5, 1) = 282
                PicSize(6, 0) = 318
                PicSize(6, 1) = 42
                PicSize(7, 0) = 318
                PicSize(7, 1) = 162
                PicSize(8, 0) = 318
                PicSize(8, 1) = 282
                PicSize(9, 0) = 402
                PicSize(9, 1) = 42
                Return PicSize
            Case Else
                'There is no mathematical pattern for creating a list 
                'of points for each shape. We will have to handle the index 
                'just as a Picture bullet slide, and space them using the
                'old formula for static shapes.
                CurHeight = 50
                ' Other counts, including 0, 1 and anything above 10, get a 50 by 50 box and no
                ' table, so MakePicSlide falls back to stepped positions.
                CurWidth = 50
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Escapes text so it can be parsed as XML while keeping tags: &amp; always, &gt; only after a
    ''' space, &lt; only before a space or as &lt;&gt;. A &lt; followed by a letter is left alone
    ''' and read as markup. Example: x&lt;&gt;y &amp; z &gt;w becomes x&amp;lt;&amp;gt;y &amp;amp; z
    ''' &amp;gt;w.
    ''' </summary>
    Private Function replaceChars(ByVal sStr As String) As String
        ' & goes first so the entities added by the later replacements are not escaped again.
        sStr = sStr.Replace("&", "&amp;")
        sStr = sStr.Replace(" >", " &gt;")
        sStr = sStr.Replace("< ", "&lt; ")
        sStr = sStr.Replace("<>", "&lt;&gt;")
        Return sStr
    End Function
End Class
End Namespace
