' Builds one PowerPoint slide from the question held in CurSlideInfo, then clears that record.
' buildSlide first normalizes the answer texts and aliases, then picks a slide source by SType:
' scale, essay and fill-in slides come from m_oSlides.InsertNewSlide, while other types copy a
' layout from the parser template file, chosen by answer count. The text goes into the TPQuestion
' and TPAnswers shapes, where leftover markup and entities are stripped. Slide and shape tags
' record IDs, keywords, chart labels, values and response counts. The TPChart graph is then styled
' through m_oCharts, images are placed and ClearCurInfo runs, so CurSlideInfo must be filled
' before each call.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Core

Imports Microsoft
Imports System
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports stdole
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class ZipParser

    ''' <summary>
    ''' Reads CurSlideInfo, PPApp and the m_oSettings, m_oSlides and m_oCharts helpers, and writes
    ''' the class fields iTot, iSkipped and Prompt. A rejected question returns before any slide is
    ''' added and without calling ClearCurInfo. Type H is not counted; an unsupported type or answer
    ''' count increments iSkipped.
    ''' </summary>
    Public Sub buildSlide()

        Dim tpSld As PowerPoint.Slide
        Dim s As PowerPoint.Shape = Nothing
        Dim sAns As PowerPoint.Shape = Nothing
        Dim sImg As PowerPoint.Shape = Nothing
        Dim answerString As String = ""
        Dim bAddQues As Boolean
        Dim bAddAnswers As Boolean
        Dim tpSldsCount As Integer
        Dim bAnyImages As Boolean
        ' Holds the split Values entries while blank entries are replaced.
        Dim strBullets() As String
        Dim bCorrect As Boolean
        Dim strAnsValues As String
        Dim csvAnsValues As String
        Dim intBase As Integer
        Dim strTemp As String
        Dim strTemp2 As String
        Dim j As Integer
        Dim r As PowerPoint.TextRange
        Dim xnode As Xml.XmlNode
        Dim strCorrects As String
        Dim ii As Integer
        ' ix and iy are the left and top of the next picture placed in a row. iy stays 10 for
        ' question images and is moved near the bottom edge for answer images.
        Dim ix As Integer = 10
        Dim iy As Integer = 10
        Dim dblValue As Double
        Dim strVal As String
        Dim myCount As Integer
        Dim oChart As Graph.Chart
        Dim chartColor As String
        Dim AnsBlank As String
        Dim PromptCount As Integer
        Dim iQues As Integer

        Dim ansID As String()

        'Blank answer alternative
        AnsBlank = vbVerticalTab

        'Set my incrementer
        PromptCount = 1

        'Check to see if question text has the blank answer alternative
        CurSlideInfo.QuesText = CurSlideInfo.QuesText.Replace(AnsBlank, vbCr)

        'Do special characters conversions in answer text and answer alias
        myCount = 0
        ' AnsText entries get the same vertical-tab to carriage-return conversion as the question
        ' text, so a blank alternative becomes a paragraph break. The Nothing check lets a
        ' question with no answer list pass.
        If Not CurSlideInfo.AnsText Is Nothing Then
            For myCount = 0 To CurSlideInfo.AnsText.Count - 1
                CurSlideInfo.AnsText.Item(myCount) = CurSlideInfo.AnsText.Item(myCount).Replace(AnsBlank, vbCr)
            Next
        End If
        ' Each alias is normalized in place. An empty alias first copies the answer text at the
        ' same index, so AnsText needs at least as many items as AnsAlias.
        ' ReplaceSpecialCharacters then runs, and the listed inline formatting tags and <br> are
        ' deleted, leaving plain text for chart labels. Matching is case-sensitive, so only the
        ' exact spellings listed are removed.
        If Not CurSlideInfo.AnsAlias Is Nothing Then
            For myCount = 0 To CurSlideInfo.AnsAlias.Count - 1
                If CurSlideInfo.AnsAlias.Item(myCount) = "" Then
                    CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsText.Item(myCount)
                End If

                CurSlideInfo.AnsAlias.Item(myCount) = ReplaceSpecialCharacters(CurSlideInfo.AnsAlias.Item(myCount).ToString)
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("<i>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("</i>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("<b>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("</b>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("<u>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("</u>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("<sup>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("</sup>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("</SUP>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("<sub>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("</sub>", "")
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("<br>", "")
                ' &quot; becomes a straight double quote; it is the only entity decoded in this
                ' loop.
                CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("&quot;", Chr(34))

                'Get rid of any images inserted as answers by the parser.
                If CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf("<img") > -1 Then
                    ' Only the first <img ...> tag is cut out, from its '<' through the first '>'
                    ' after it. For "Dog<img src=a.png>", <img is at 3 and > at 17, so 17 - 3 + 1
                    ' = 15 characters are removed, leaving "Dog".
                    CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Remove(CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf("<img"), (CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf(">", CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf("<img")) - CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf("<img") + 1))
                End If

                'Remove any xml markup that is for screen readers from the asnwer choices
                While (CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf("<span") > -1)
                    Dim spanBegin As Integer
                    Dim spanLength As Integer
                    spanBegin = CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf("<span")
                    ' Each pass removes the first opening <span ...> tag, from its '<' through the
                    ' next '>', then every </span> at once. The loop ends when no opening tag is
                    ' left. For "<span class=x>Yes</span>" the opening tag spans 0 through 13, so
                    ' 14 characters go, leaving "Yes".
                    spanLength = ((CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf(">", CurSlideInfo.AnsAlias.Item(myCount).ToString.IndexOf("<span") + 1)) - spanBegin)
                    CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Remove(spanBegin, spanLength + 1)
                    CurSlideInfo.AnsAlias.Item(myCount) = CurSlideInfo.AnsAlias.Item(myCount).ToString.Replace("</span>", "")
                End While
            Next
        End If

        Dim SH As Integer
        Dim SW As Integer
        ' The slide size is read only when a presentation is open, but ActivePresentation is used
        ' unconditionally from here on. A presentation must therefore already be open.
        If PPApp.Presentations.Count > 0 Then
            SH = PPApp.ActivePresentation.PageSetup.SlideHeight
            SW = PPApp.ActivePresentation.PageSetup.SlideWidth
        End If

        ' Starts as the current slide count. Each creating branch below then sets it from its
        ' insert call, and the slide at that index is fetched after the Select.
        tpSldsCount = PPApp.ActivePresentation.Slides.Count

        'Reset number of questions and prompt variables
        iQues = 0
        ' iTot is a class field reset for each slide. With it at zero, the prompt below shows the
        ' Parser-strPromptBuildQues3 text instead of a total.
        iTot = 0

        'Create my slide
        Select Case CurSlideInfo.SType

            ' A scale slide is inserted as a new slide rather than copied from the template. It is
            ' taken as the presentation's last slide, and its first shape gets the M2MScale
            ' display text followed by the question.
            Case "M" 'Scales
                'Scales slide template has been longer than layouts
                'for the other slides.  It just didn't work well
                'with modifying the template file.  It does work OK
                'as an inserted slide.  It was decided to maintain
                'consistent functionality in this one case as opposed
                'to developing separate case handlers for a template
                'based slide or an inserted slide.
                tpSldsCount = m_oSlides.InsertNewSlide(Slides.TPSlideType.M2M, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, False, Nothing)

                'Get my new slide object
                tpSld = PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count)
                s = tpSld.Shapes(1)
                ' The question is wrapped in <u> markers so that a case-sensitive Find locates
                ' exactly that run. The run is underlined and the markers are deleted, so only the
                ' question, not the prefix, is underlined.
                s.TextFrame.TextRange.Text = DISPLAYTEXT("M2MScale") & " <u>" & CurSlideInfo.QuesText & "</u>"

                r = s.TextFrame.TextRange.Find("<u>" & CurSlideInfo.QuesText & "</u>", , True)
                r.Font.Underline = True
                r.Replace("<u>", "")
                r.Replace("</u>", "")
                r = Nothing

                ' Neither named shape is looked up for scale slides, so s remains the first shape
                ' set above and is the one later image code resizes.
                bAddQues = False

                bAddAnswers = False

            Case "E"

                ' Essay and fill-in slides fill only the question shape; their answers are kept as
                ' the Keywords tag below.
                bAddQues = True

                bAddAnswers = False

                tpSldsCount = m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, False, Nothing)

            Case "F"

                tpSldsCount = m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, False, "", "", 0, Nothing, True, True, Nothing, 0, False, False, Nothing)

                bAddQues = True

                bAddAnswers = False

            ' H questions produce no slide and are not counted in iSkipped.
            Case "H"

                Exit Sub

            Case Else

                ' An empty type is accepted only when exVOn is False. Accepted questions need 2 to
                ' 10 answers. Any other count, or a rejected type, increments iSkipped and
                ' returns.
                If Not (CurSlideInfo.SType = "") Or Not exVOn Then
                    If CurSlideInfo.AnswerCount >= 2 And CurSlideInfo.AnswerCount <= 10 Then
                        If Val(PPApp.Version) > 11 Then
                            ' InsertFromFile copies one template slide, number AnswerCount - 1,
                            ' after the current last slide, so template slide n holds the layout
                            ' for n + 1 answers. With 4 answers, slide 3 is copied. Versions above
                            ' 11 read the .pptx template; older ones read the .ppt file.
                            tpSldsCount = PPApp.ActivePresentation.Slides.InsertFromFile(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) + "\parser" & ".pptx", PPApp.ActivePresentation.Slides.Count, CurSlideInfo.AnswerCount - 1, CurSlideInfo.AnswerCount - 1)
                        Else
                            tpSldsCount = PPApp.ActivePresentation.Slides.InsertFromFile(m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) + "\parser" & ".ppt", PPApp.ActivePresentation.Slides.Count, CurSlideInfo.AnswerCount - 1, CurSlideInfo.AnswerCount - 1)
                        End If
                        ' InsertFromFile returns how many slides were inserted, not an index, so
                        ' the count is read again. Because the copy went after the last slide,
                        ' that count is its index.
                        tpSldsCount = PPApp.ActivePresentation.Slides.Count
                        bAddQues = True
                        bAddAnswers = True
                    Else
                        iSkipped = iSkipped + 1
                        Exit Sub
                    End If
                Else
                    iSkipped = iSkipped + 1
                    Exit Sub
                End If

        End Select

        ' Built from the two counters reset above; IIf shows the total only when iTot is nonzero.
        Prompt = DISPLAYTEXT("Parser-strPromptBuildQues1") & (" " & iQues.ToString & " ") & DISPLAYTEXT("Parser-strPromptBuildQues2") & (" " + IIf(Not iTot = 0, iTot.ToString, DISPLAYTEXT("Parser-strPromptBuildQues3")) + DISPLAYTEXT("Parser-strPromptBuildQues4")) & " "

        'Get the last created slide
        tpSld = PPApp.ActivePresentation.Slides.Item(tpSldsCount)

        'Get the question shape if we need it
        If bAddQues Then
            ' Shapes are found by name, so the inserted layout must contain TPQuestion, and
            ' TPAnswers when answers are added, or Item raises an error.
            s = tpSld.Shapes.Item("TPQuestion")
        End If

        'Get the answers shape if we need it
        If bAddAnswers Then
            sAns = tpSld.Shapes.Item("TPAnswers")
        End If

        'Some slides need tags
        Select Case CurSlideInfo.SType

            ' P slides get no extra tag.
            Case "P"

            Case "S"
                tpSld.Tags.Add("SpeedScoring", "True")

            Case "D"
                tpSld.Tags.Add("Demographic", "True")
            Case "E", "F"
                ' Essay and fill-in answers are stored as one semicolon-separated Keywords tag.
                ' For example, "cat" and "dog" give "cat;dog" once the trailing semicolon is cut.
                ' Nothing is added without answers, which also keeps Substring from getting a
                ' negative length.
                If CurSlideInfo.AnswerCount > 0 Then
                    Dim keywordslist As String = ""
                    For i As Integer = 0 To CurSlideInfo.AnswerCount - 1
                        keywordslist &= CurSlideInfo.AnsText(i) & ";"
                    Next
                    keywordslist = keywordslist.Substring(0, keywordslist.Length - 1)
                    tpSld.Tags.Add("Keywords", keywordslist)
                End If

        End Select

        ansID = Nothing
        ' A missing QID is replaced by a new GUID with its dashes removed, 32 hex digits, so every
        ' built slide carries a QuestionID.
        If CurSlideInfo.QID <> "" Then
            tpSld.Tags.Add("QuestionID", CurSlideInfo.QID)
        Else
            tpSld.Tags.Add("QuestionID", System.Guid.NewGuid.ToString().Replace("-", ""))
        End If
        If CurSlideInfo.StandardsString <> "" Then
            tpSld.Tags.Add("TPStandards", CurSlideInfo.StandardsString)
        End If
        ' Topic and TopicID are written for every slide, even when empty.
        tpSld.Tags.Add("Topic", CurSlideInfo.STopic)
        tpSld.Tags.Add("TopicID", CurSlideInfo.STopicID)

        ' Ampersands are escaped before replaceChars and the wrapper tags, so literal "&" survives
        ' the markup steps. The entity loops further down turn "&amp;" back into "&".
        strTemp = CurSlideInfo.QuesText.Replace("&", "&amp;")

        If bAddQues Then
            ' The question text passes through replaceChars inside a temporary <question> wrapper.
            ' CDATA markers and the wrapper are then stripped, and <br> becomes CR LF, before the
            ' text goes into the shape.
            strTemp = "<question>" & replaceChars(strTemp) & "</question>"

            strTemp = strTemp.Replace("<![CDATA[", "")
            strTemp = strTemp.Replace("]]>", "")
            strTemp = strTemp.Replace("<br>", vbCrLf)
            strTemp = strTemp.Replace("<question>", "")
            strTemp = strTemp.Replace("</question>", "")

            Dim iPara As Integer = 0

            'Only run the code below if the question shape is being used.

            s.TextFrame.TextRange.Text = strTemp


            Dim rTempRange As PowerPoint.TextRange = Nothing
            Dim parrAns As String
            Dim endpara As Integer
            Dim startpara As Integer
            ' Opening "<para ...>" tags and their "</para>" are removed directly in the shape
            ' text, one pair per pass. A "<para" with no ">" after it (then no later one has
            ' one) ends the removal and stays as written, as do "<variable" and "<graph" below.
            While (s.TextFrame.TextRange.Text.IndexOf("<para") >= 0)
                ' Any error during a pass is swallowed, and the loop tests the shape text again.
                Try
                    startpara = s.TextFrame.TextRange.Text.IndexOf("<para")
                    endpara = s.TextFrame.TextRange.Text.IndexOf(">", startpara)
                    If endpara < 0 Then Exit While
                    ' The tag runs from its '<' to the first '>' after it. For "<para
                    ' id=1>Hi</para>" that is characters 0 through 10, an 11-character string that
                    ' Find then locates in the shape and blanks.
                    parrAns = s.TextFrame.TextRange.Text.Substring(startpara, endpara - startpara + 1)
                    parrAns.Replace("'", Chr(34))
                    rTempRange = s.TextFrame.TextRange.Find(parrAns, 0)
                    rTempRange.Text = ""
                    ' Only the first </para> in the shape is blanked on each pass.
                    rTempRange = s.TextFrame.TextRange.Find("</para>", 0)
                    rTempRange.Text = ""
                    rTempRange = Nothing
                Catch ex As Exception


                End Try
            End While
            Dim varstart As Integer
            Dim varends As Integer
            ' <variable ...> tags and the first </variable> are removed the same way, one of each
            ' per pass.
            While (s.TextFrame.TextRange.Text.IndexOf("<variable") >= 0)
                Try
                    varstart = s.TextFrame.TextRange.Text.IndexOf("<variable")
                    varends = s.TextFrame.TextRange.Text.IndexOf(">", varstart)
                    If varends < 0 Then Exit While
                    parrAns = s.TextFrame.TextRange.Text.Substring(varstart, varends - varstart + 1)
                    parrAns.Replace("'", Chr(34))
                    rTempRange = s.TextFrame.TextRange.Find(parrAns, 0)
                    rTempRange.Text = ""
                    rTempRange = s.TextFrame.TextRange.Find("</variable>", 0)
                    rTempRange.Text = ""
                    rTempRange = Nothing
                Catch ex As Exception

                End Try
            End While
            Dim graphstart As Integer
            Dim graphend As Integer
            While (s.TextFrame.TextRange.Text.IndexOf("<graph") >= 0)
                Try
                    graphstart = s.TextFrame.TextRange.Text.IndexOf("<graph")
                    graphend = s.TextFrame.TextRange.Text.IndexOf("</graph>", graphstart)
                    If graphend < 0 Then Exit While
                    ' A graph block is removed whole, content included, from <graph through its
                    ' closing tag; the added 8 is the length of "</graph>". In "<graph
                    ' t=1>data</graph>" the close starts at 15, so 15 + 8 = 23 characters are
                    ' blanked.
                    parrAns = s.TextFrame.TextRange.Text.Substring(graphstart, graphend - graphstart + 8)
                    parrAns.Replace("'", Chr(34))
                    rTempRange = s.TextFrame.TextRange.Find(parrAns, 0)
                    rTempRange.Text = ""
                    rTempRange = Nothing
                Catch ex As Exception

                End Try
            End While

            ' Any vertical tab still in the question shape is deleted before the tag rendering
            ' below.
            s.TextFrame.TextRange.Text = s.TextFrame.TextRange.Text.ToString.Replace(AnsBlank, "")


            ' ReplaceHTMLTags works on the shape itself once the para, variable and graph markup
            ' is gone. ReplaceSpecialCharacters follows on the result, and entity decoding runs
            ' last.
            ReplaceHTMLTags(s, True)

            rTempRange = Nothing

            ReplaceSpecialCharacters(s)

            ' QuesAlias only chooses the branch; in both, the QuestionAlias tag takes the text now
            ' in the question shape. With no alias, entities are decoded in a copy and the shape
            ' text is left as it is. With an alias, they are decoded in the shape itself.
            If CurSlideInfo.QuesAlias = "" Then
                Dim strqa As String = s.TextFrame.TextRange.Text
                ' The order is lt, gt, amp, quot. Because &amp; is decoded after &lt;, an escaped
                ' "&amp;lt;" ends as "&lt;" rather than "<".
                While strqa.IndexOf("&lt;") > -1
                    strqa = strqa.Replace("&lt;", "<")
                End While
                While strqa.IndexOf("&gt;") > -1
                    strqa = strqa.Replace("&gt;", ">")
                End While
                ' The replacement repeats until none is left, so nested escapes unwrap fully. For
                ' example "&amp;amp;" becomes "&amp;" and then "&".
                While strqa.IndexOf("&amp;") > -1
                    strqa = strqa.Replace("&amp;", "&")
                End While
                While strqa.IndexOf("&quot;") > -1
                    strqa = strqa.Replace("&quot;", Chr(34))
                End While
                tpSld.Tags.Add("QuestionAlias", strqa)
            Else
                While s.TextFrame.TextRange.Text.IndexOf("&lt;") > -1
                    s.TextFrame.TextRange.Replace("&lt;", "<")
                End While
                While s.TextFrame.TextRange.Text.IndexOf("&gt;") > -1
                    s.TextFrame.TextRange.Replace("&gt;", ">")
                End While
                While s.TextFrame.TextRange.Text.IndexOf("&amp;") > -1
                    s.TextFrame.TextRange.Replace("&amp;", "&")
                End While
                While s.TextFrame.TextRange.Text.IndexOf("&quot;") > -1
                    s.TextFrame.TextRange.Replace("&quot;", Chr(34))
                End While
                tpSld.Tags.Add("QuestionAlias", s.TextFrame.TextRange.Text)
            End If
            ' AutoSize is reassigned, with DoEvents in between, until reading it back gives
            ' text-to-fit-shape. The loop blocks until PowerPoint reports that setting.
            While s.TextFrame.AutoSize <> PowerPoint.PpAutoSize.ppAutoSizeTextToFitShape
                s.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeTextToFitShape
                Windows.Forms.Application.DoEvents()
            End While
            xnode = Nothing

        End If

        'Set answer text to blank in case there aren't any answers
        answerString = ""
        strAnsValues = ""
        csvAnsValues = ""

        'Add image(s) if necessary
        bAnyImages = False

        ' Outside QuestionPoint mode, only the first two question images are placed, with fixed
        ' sizing. In that mode every image is placed in a row.
        If Not (CurSlideInfo.QuesImages Is Nothing) Then
            If Not m_bQuestionPoint Then
                If CurSlideInfo.QuesImages.Count > 0 Then

                    'Add the first image that was imported onto my slide
                    bAnyImages = True
                    ' Width and height of -1 insert the picture at its own size at the top-left
                    ' corner, not linked and saved with the document.
                    sImg = tpSld.Shapes.AddPicture(CurSlideInfo.QuesImages.Item(0), MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                    If CurSlideInfo.SType = "Q" Then
                        ' For type Q the image sits at the left: height 142, width capped at 250.
                        ' The question shape is narrowed by the image width and starts 5 points
                        ' right of it. A 200-wide image turns a 500-wide shape into 300 wide at
                        ' left 205.
                        sImg.Height = 142
                        If (sImg.Width > 250) Then
                            sImg.Width = 250
                        End If
                        s.Width -= sImg.Width
                        s.Left = sImg.Width + 5
                    Else
                        'Scale the question image to a reasonable size
                        'that looks ok on the slide with both the question
                        'and answers.
                        sImg.Height = 142
                        If (sImg.Width > 250) Then
                            sImg.Width = 250
                        End If
                        ' Other types center the image. On a 720-point slide with a 250-wide
                        ' image, left = (720 - 250) / 2 = 235, and the top is fixed at 150.
                        sImg.Left = ((CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - sImg.Width) / 2)
                        sImg.Top = 150
                    End If
                    'For the second image we execute the right code
                    If CurSlideInfo.QuesImages.Count > 1 Then
                        ReleaseCOMObjects(sImg)
                        sImg = Nothing
                        'Add the second image that was imported onto my slide
                        sImg = tpSld.Shapes.AddPicture(CurSlideInfo.QuesImages.Item(1), MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                        ' Its aspect ratio is locked before resizing, so the width cap also
                        ' shrinks its height.
                        sImg.LockAspectRatio = MsoTriState.msoTrue
                        If CurSlideInfo.SType = "Q" Then
                            sImg.Height = 142
                            If (sImg.Width > 250) Then
                                sImg.Width = 250
                            End If
                            s.Width -= sImg.Width
                            ' For type Q the second image goes to the right edge, and the question
                            ' shape, narrowed again, sits just left of it. A 720 slide, a 200
                            ' image and a shape now 100 wide give a shape left of 720 - 200 - 100
                            ' = 420 and an image left of 520.
                            s.Left = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - sImg.Width - s.Width
                            sImg.Left = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - sImg.Width
                        Else
                            'Scale the question image to a reasonable size
                            'that looks ok on the slide with both the question
                            'and answers.
                            sImg.Height = 142
                            If (sImg.Width > 250) Then
                                sImg.Width = 250
                            End If
                            sImg.Left = ((CInt(PPApp.ActivePresentation.PageSetup.SlideWidth) - sImg.Width) / 2)
                            ' Other types put the second image centered beneath the first, at top
                            ' 300.
                            sImg.Top = 300
                        End If
                    ElseIf CurSlideInfo.QuesText = "" Then
                        ' With one image and no question text, the image is centered, or, when
                        ' wider than the slide, set to the slide width less 10 at left 5. Unless
                        ' the position is R, it then moves to left 54, goes behind the other
                        ' shapes and the question shape is hidden.
                        sImg.Height = 142
                        If sImg.Width > PPApp.ActivePresentation.PageSetup.SlideWidth Then
                            sImg.Width = PPApp.ActivePresentation.PageSetup.SlideWidth - 10
                            sImg.Left = 5
                        Else
                            sImg.Left = ((PPApp.ActivePresentation.PageSetup.SlideWidth - sImg.Width) / 2)
                        End If
                        If (Not CurSlideInfo.QuesImagePos = "R") Then
                            sImg.Left = 54
                            sImg.ZOrder(ZOrderCmd:=MsoZOrderCmd.msoSendToBack)
                            s.Visible = MsoTriState.msoFalse
                        End If
                    End If
                    ReleaseCOMObjects(sImg)
                    sImg = Nothing
                End If
            Else
                ' QuestionPoint mode places every question image along the top at left edges 0,
                ' 50, 100 and so on, with top iy (10). Each keeps its own size, so wide images
                ' overlap.
                ix = 0
                For Each imgName As String In CurSlideInfo.QuesImages
                    bAnyImages = True
                    sImg = tpSld.Shapes.AddPicture(imgName, MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                    sImg.Left = ix
                    sImg.Top = iy
                    ix += 50
                    ReleaseCOMObjects(sImg)
                    sImg = Nothing
                Next

            End If
        End If
        ' Released again after both branches, so no picture reference is held whichever path ran.
        ReleaseCOMObjects(sImg)
        sImg = Nothing

        ' On an image-only question the empty question shape gets the PicQues display text and is
        ' hidden. AndAlso keeps this from touching s when the question shape was not used.
        If bAddQues AndAlso (s.TextFrame.TextRange.Text = "" And bAnyImages) Then
            s.TextFrame.TextRange.Text = DISPLAYTEXT("PicQues")
            s.Visible = MsoTriState.msoFalse
        End If

        'Add correct answer information to question
        bCorrect = False
        strCorrects = ""
        ' One pass over the answers builds answerString, the texts joined by <answerbreak> for the
        ' answers shape. The same pass builds strAnsValues for chart labels, and csvAnsValues and
        ' strCorrects for the Values tag.
        For ii = 0 To CurSlideInfo.AnswerCount - 1
            If CurSlideInfo.AnsAlias.Item(ii).ToString <> "" Then
                If ii > 0 Then
                    answerString = answerString & "<answerbreak>"
                End If
                answerString = answerString & CurSlideInfo.AnsText.Item(ii).ToString
                strAnsValues = strAnsValues & CurSlideInfo.AnsAlias.Item(ii).ToString & m_oSettings.DEL1
            Else
                If ii > 0 Then
                    answerString = answerString & "<answerbreak>"
                End If
                ' Without an alias, a label of 26 or more characters is cut to its first 23 plus
                ' "...", 26 characters in all. The full text still goes into answerString.
                If CurSlideInfo.AnsText.Item(ii).ToString.Length < 26 Then
                    answerString = answerString & CurSlideInfo.AnsText.Item(ii).ToString
                    strAnsValues = strAnsValues & CurSlideInfo.AnsText.Item(ii).ToString & m_oSettings.DEL1
                Else
                    answerString = answerString & CurSlideInfo.AnsText.Item(ii).ToString
                    strAnsValues = strAnsValues & CurSlideInfo.AnsText.Item(ii).ToString.Substring(0, 23) & "..." & m_oSettings.DEL1
                End If
            End If
            ' A fill-in slide keeps only the first AnsValue, rewritten on each pass, with no
            ' delimiter and no correct-answer check.
            If CurSlideInfo.SType = "F" Then
                csvAnsValues = CurSlideInfo.AnsValue.Item(0).ToString
            Else
                csvAnsValues = csvAnsValues & CurSlideInfo.AnsValue.Item(ii).ToString & m_oSettings.DEL1
                ' "correct" is matched case-insensitively. strCorrects stores the value as written
                ' for a correct answer and "Incorrect" otherwise, one entry per answer.
                If CurSlideInfo.AnsValue.Item(ii).ToString.ToLower = "correct" Then
                    bCorrect = True
                    strCorrects = strCorrects & CurSlideInfo.AnsValue.Item(ii).ToString & m_oSettings.DEL1
                Else
                    strCorrects = strCorrects & "Incorrect" & m_oSettings.DEL1
                End If
            End If
        Next
        ' The trailing delimiter is cut from both lists, except for fill-in, where none was
        ' appended. A string of length 0 or 1 is left alone.
        If csvAnsValues.Length > 1 AndAlso CurSlideInfo.SType <> "F" Then
            csvAnsValues = csvAnsValues.Substring(0, csvAnsValues.Length - m_oSettings.DEL1.Length)
            strCorrects = strCorrects.Substring(0, strCorrects.Length - m_oSettings.DEL1.Length)
        End If
        If strAnsValues.Length > 1 Then
            strAnsValues = strAnsValues.Substring(0, strAnsValues.Length - m_oSettings.DEL1.Length)
        End If
        ' When answers are added, the block below writes ChartLabels again, first with labels
        ' rebuilt from the answers shape and then with a 0 or 1 flag.
        tpSld.Tags.Add("ChartLabels", strAnsValues)
        If bCorrect = False Then
            ' With no correct answer, Values holds the raw values with each blank entry replaced
            ' by "No Value". For example, "5", "" and "3" become "5", "No Value" and "3", joined
            ' by DEL1.
            strBullets = Split(csvAnsValues, m_oSettings.DEL1)
            'convert blank answers to a default value when entering. Import does this too so it can meet with other TestView requirements.
            csvAnsValues = ""
            For j = 0 To strBullets.Length - 1
                If strBullets(j).Equals("") Then
                    strBullets(j) = "No Value"
                End If
            Next
            csvAnsValues = strBullets(0)

            For ii = 1 To strBullets.Length - 1
                csvAnsValues = csvAnsValues & m_oSettings.DEL1 & strBullets(ii)
            Next
            ' The tag is skipped only when the rebuilt string holds nothing but delimiters.
            If csvAnsValues.Replace(m_oSettings.DEL1, "").Length = 0 Then
                'do nothing
            Else
                tpSld.Tags.Add("Values", csvAnsValues)
            End If
            'This is where the values are being handled...
            strBullets = Nothing
        Else
            Dim isNumeric As Boolean
            ' With a correct answer, the raw values are kept only when the string is longer than
            ' the delimiters plus the Correct display text, and at least one entry parses as a
            ' number; otherwise strCorrects is used. With a one-character DEL1, three answers and
            ' a 7-character display text, the threshold is 2 + 7 = 9.
            If csvAnsValues.Length > (m_oSettings.DEL1.Length * (CurSlideInfo.AnswerCount - 1) + DISPLAYTEXT("Correct").ToString.Length) Then
                isNumeric = False
                For Each tt As String In Split(csvAnsValues, m_oSettings.DEL1)
                    strVal = tt
                    ' TryParse uses the current culture, and one numeric entry is enough to keep
                    ' the raw values.
                    If Double.TryParse(strVal, dblValue) Then
                        isNumeric = True
                        Exit For
                    End If
                Next
                If isNumeric = True Then
                    tpSld.Tags.Add("Values", csvAnsValues)
                Else
                    tpSld.Tags.Add("Values", strCorrects)
                End If
            Else
                tpSld.Tags.Add("Values", strCorrects)
            End If
        End If

        'Set the number of responses
        If CurSlideInfo.MultiResponse <= CurSlideInfo.AnswerCount Then
            ' NumResponses is capped at the answer count, so MultiResponse 3 with 2 answers gives
            ' 2.
            tpSld.Tags.Add("NumResponses", CurSlideInfo.MultiResponse.ToString)
        Else
            tpSld.Tags.Add("NumResponses", CurSlideInfo.AnswerCount.ToString)
        End If

        'Add answers if necessary
        If (CurSlideInfo.AnswerCount > 0) And bAddAnswers Then

            ' Only template slides reach this block, since only they set bAddAnswers. replaceChars
            ' runs on the joined text, CR LF pairs are removed, and the same CDATA and wrapper
            ' stripping as for the question follows.
            answerString = replaceChars(answerString)

            'Add the answers to the slide
            answerString = answerString.Replace(vbCrLf, "")

            strTemp2 = "<answers>" & answerString & "</answers>"
            strTemp2 = strTemp2.Replace("<![CDATA[", "")
            strTemp2 = strTemp2.Replace("]]>", "")
            strTemp2 = strTemp2.Replace("<answers>", "")
            strTemp2 = strTemp2.Replace("</answers>", "")
            sAns.TextFrame.TextRange.Text = strTemp2

            'remove the parser para tags from the answer shape
            Dim bErase As Boolean = False
            Dim rAnsRange As PowerPoint.TextRange
            Dim parrAns As String
            Dim startparaAns As Integer
            Dim endparaAns As Integer
            Dim varstartAns As Integer
            Dim varendsAns As Integer
            Dim graphstartAns As Integer
            Dim graphendAns As Integer
            ' The same para, variable and graph removal used on the question shape now runs on the
            ' answers shape, with errors swallowed per pass.
            While (sAns.TextFrame.TextRange.Text.IndexOf("<para") >= 0)
                Try
                    startparaAns = sAns.TextFrame.TextRange.Text.IndexOf("<para")
                    endparaAns = sAns.TextFrame.TextRange.Text.IndexOf(">", startparaAns)
                    parrAns = sAns.TextFrame.TextRange.Text.Substring(startparaAns, endparaAns - startparaAns + 1)
                    parrAns.Replace("'", Chr(34))
                    rAnsRange = sAns.TextFrame.TextRange.Find(parrAns, 0)
                    rAnsRange.Text = ""
                    rAnsRange = sAns.TextFrame.TextRange.Find("</para>", 0)
                    rAnsRange.Text = ""
                    rAnsRange = Nothing
                Catch ex As Exception

                End Try
            End While

            While (sAns.TextFrame.TextRange.Text.IndexOf("<variable") >= 0)
                Try
                    varstartAns = sAns.TextFrame.TextRange.Text.IndexOf("<variable")
                    varendsAns = sAns.TextFrame.TextRange.Text.IndexOf(">", varstartAns)
                    parrAns = sAns.TextFrame.TextRange.Text.Substring(varstartAns, varendsAns - varstartAns + 1)
                    parrAns.Replace("'", Chr(34))
                    rAnsRange = sAns.TextFrame.TextRange.Find(parrAns, 0)
                    rAnsRange.Text = ""
                    rAnsRange = sAns.TextFrame.TextRange.Find("</variable>", 0)
                    rAnsRange.Text = ""
                    rAnsRange = Nothing
                Catch ex As Exception

                End Try
            End While

            While (sAns.TextFrame.TextRange.Text.IndexOf("<graph") >= 0)
                Try
                    graphstartAns = sAns.TextFrame.TextRange.Text.IndexOf("<graph")
                    graphendAns = sAns.TextFrame.TextRange.Text.IndexOf("</graph>", graphstartAns)
                    parrAns = sAns.TextFrame.TextRange.Text.Substring(graphstartAns, graphendAns - graphstartAns + 8)
                    parrAns.Replace("'", Chr(34))
                    rAnsRange = sAns.TextFrame.TextRange.Find(parrAns, 0)
                    rAnsRange.Text = ""
                    rAnsRange = Nothing
                Catch ex As Exception

                End Try
            End While


            ' Leading and trailing line breaks, vertical tabs and tabs are trimmed. This matters
            ' because each paragraph is mapped to an answer index below.
            sAns.TextFrame.TextRange.Text = sAns.TextFrame.TextRange.Text.Trim(vbCrLf, vbCr, vbLf, vbVerticalTab, vbTab)


            ' ReplaceHTMLTags gets False here and True for the question shape. Auto-size is then
            ' forced with the same retry loop.
            ReplaceHTMLTags(sAns, False)
            While (sAns.TextFrame.AutoSize <> PowerPoint.PpAutoSize.ppAutoSizeTextToFitShape)
                sAns.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeTextToFitShape
                Windows.Forms.Application.DoEvents()
            End While
            ' Entities are decoded in the shape in the order lt, gt, amp, quot, with &nbsp; also
            ' becoming a space here.
            While sAns.TextFrame.TextRange.Text.IndexOf("&lt;") > -1
                sAns.TextFrame.TextRange.Replace("&lt;", "<")
            End While
            While sAns.TextFrame.TextRange.Text.IndexOf("&gt;") > -1
                sAns.TextFrame.TextRange.Replace("&gt;", ">")
            End While
            While sAns.TextFrame.TextRange.Text.IndexOf("&amp;") > -1
                sAns.TextFrame.TextRange.Replace("&amp;", "&")
            End While
            While sAns.TextFrame.TextRange.Text.IndexOf("&quot;") > -1
                sAns.TextFrame.TextRange.Replace("&quot;", Chr(34))
            End While
            While sAns.TextFrame.TextRange.Text.IndexOf("&nbsp;") > -1
                sAns.TextFrame.TextRange.Replace("&nbsp;", " ")
            End While

            Dim tagAns As Integer = 0
            strAnsValues = ""
            ' Each paragraph of the answers shape becomes the alias at the same index, so the
            ' shape must not have more paragraphs than AnsAlias has items. Labels are rebuilt from
            ' AnsText, with the 23 plus "..." cut applied when the new alias is 26 or more
            ' characters long.
            For tagAns = 1 To sAns.TextFrame.TextRange.Paragraphs.Count
                CurSlideInfo.AnsAlias.Item(tagAns - 1) = sAns.TextFrame.TextRange.Paragraphs(tagAns).Text
                If CurSlideInfo.AnsAlias.Item(tagAns - 1).ToString.Length < 26 Then
                    strAnsValues = strAnsValues & CurSlideInfo.AnsText.Item(tagAns - 1).ToString & m_oSettings.DEL1
                Else
                    strAnsValues = strAnsValues & CurSlideInfo.AnsText.Item(tagAns - 1).ToString.Substring(0, 23) & "..." & m_oSettings.DEL1
                End If
            Next
            If strAnsValues.Length > 1 Then
                strAnsValues = strAnsValues.Substring(0, strAnsValues.Length - m_oSettings.DEL1.Length)
            End If
            ' Rewritten with the labels rebuilt from the shape.
            tpSld.Tags.Add("ChartLabels", strAnsValues)

            ' Versions above 11 are searched for doubled CR, older ones for doubled CR LF. Each
            ' call turns a double into a single break until none is left, dropping empty
            ' paragraphs.
            If Val(PPApp.Version) > 11 Then
                While (sAns.TextFrame.TextRange.Text.IndexOf(vbCr & vbCr) > -1)
                    sAns.TextFrame.TextRange.Replace(vbCr & vbCr, vbCr)
                End While

            Else

                While (sAns.TextFrame.TextRange.Text.IndexOf(vbCrLf & vbCrLf) > -1)
                    sAns.TextFrame.TextRange.Replace(vbCrLf & vbCrLf, vbCrLf)
                End While
            End If


            ' Vertical tabs left in the answers are deleted, then ReplaceSpecialCharacters runs on
            ' the shape before its final text is measured.
            While (sAns.TextFrame.TextRange.Text.IndexOf(ControlChars.VerticalTab) > -1)
                sAns.TextFrame.TextRange.Replace(vbVerticalTab, "")
            End While

            ReplaceSpecialCharacters(sAns)

            ' These tags on the answers shape record its text, length, font size and bullet style
            ' as they stand after all cleanup.
            sAns.Tags.Add("TextLength", sAns.TextFrame.TextRange.Text.Length.ToString)
            sAns.Tags.Add("FontSize", sAns.TextFrame.TextRange.Font.Size.ToString)
            sAns.Tags.Add("BulletType", sAns.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString)
            sAns.Tags.Add("AnswerText", sAns.TextFrame.TextRange.Text)


            strTemp = ""
            ' AnswersAlias joins each alias, or the answer text when the alias is empty, with CR
            ' LF.
            For myCount = 0 To CurSlideInfo.AnswerCount - 1
                If CurSlideInfo.AnsAlias.Item(myCount) <> "" Then
                    strTemp = strTemp & CurSlideInfo.AnsAlias.Item(myCount) & vbCrLf
                Else
                    strTemp = strTemp & CurSlideInfo.AnsText.Item(myCount) & vbCrLf
                End If
            Next

            'Added other slide types to guard against an index out of range error
            If strTemp <> "" And CurSlideInfo.SType <> "F" And CurSlideInfo.SType <> "E" Then
                ' The last two characters, the final CR LF, are cut before line breaks become
                ' DEL1.
                strTemp = strTemp.Substring(0, strTemp.Length - 2)
                strTemp = strTemp.Replace(vbCrLf, m_oSettings.DEL1).Replace(vbCr, m_oSettings.DEL1)

                ' One Replace pass merges doubled delimiters. If DEL1 were "|", "a||b" would
                ' become "a|b", but "a||||b" only "a||b".
                strTemp = strTemp.Replace(m_oSettings.DEL1 & m_oSettings.DEL1, m_oSettings.DEL1)

                ' Entities are decoded in the order lt, gt, amp, quot, nbsp, and vertical tabs
                ' become spaces, so the tag holds plain text.
                Do While strTemp.IndexOf("&lt;") > -1
                    strTemp = strTemp.Replace("&lt;", "<")
                Loop
                Do While strTemp.IndexOf("&gt;") > -1
                    strTemp = strTemp.Replace("&gt;", ">")
                Loop
                Do While strTemp.IndexOf("&amp;") > -1
                    strTemp = strTemp.Replace("&amp;", "&")
                Loop
                Do While strTemp.IndexOf("&quot;") > -1
                    strTemp = strTemp.Replace("&quot;", Chr(34))
                Loop
                Do While strTemp.IndexOf("&nbsp;") > -1
                    strTemp = strTemp.Replace("&nbsp;", " ")
                Loop
                Do While strTemp.IndexOf(vbVerticalTab) > -1
                    strTemp = strTemp.Replace(vbVerticalTab, " ")
                Loop
                tpSld.Tags.Add("AnswersAlias", strTemp)
            ElseIf sAns IsNot Nothing And sAns.TextFrame.TextRange.Text <> "" Then
                ' Used when strTemp is empty or the type is E or F: the shape text, with CR LF
                ' turned into DEL1.
                tpSld.Tags.Add("AnswersAlias", sAns.TextFrame.TextRange.Text.Replace(vbCrLf, m_oSettings.DEL1))
            End If

            'Set chartlabels.  By default they are set to show answer alternatives.
            'If the preferences are set to display aliases in the charts then we change the tag.
            If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Aliases Then
                ' ChartLabels ends as a flag: 0 when the settings show aliases on charts,
                ' otherwise 1.
                tpSld.Tags.Add("ChartLabels", 0)
            Else
                tpSld.Tags.Add("ChartLabels", 1)
            End If

            'Adjust bullets or numbers
            oChart = tpSld.Shapes.Item("TPChart").OLEFormat.Object
            m_oCharts.SetBullets(tpSld, oChart, tpSld.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs.Count, False, False)
            ' Color indices come from the slide's ChartColorIndices tag when it is set, otherwise
            ' from the settings.
            If (tpSld.Tags("ChartColorIndices") <> "") Then
                chartColor = tpSld.Tags("ChartColorIndices")
            Else
                chartColor = m_oSettings.ChartColorIndices
            End If

            'If colors are user defined make sure 
            If m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.UserDefined Then
                ' ChartColors records the mode: 1 user defined, 0 color scheme, 2
                ' correct/incorrect. The last mode colors points from the Values tag written
                ' above.
                m_oCharts.SetChartColors(oChart, Val(tpSld.Shapes.Item("TPChart").Tags("ChartType")), chartColor, 0)
                tpSld.Tags.Add("ChartColors", 1)
            ElseIf m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.ColorScheme Then
                m_oCharts.SetChartColors(oChart, Val(tpSld.Shapes.Item("TPChart").Tags("ChartType")), "", 0)
                tpSld.Tags.Add("ChartColors", 0)
            ElseIf m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                m_oCharts.SetCorrectPoints(oChart, tpSld.Tags("Values"), Val(tpSld.Shapes.Item("TPChart").Tags("ChartType")), chartColor, 0)
                tpSld.Tags.Add("ChartColors", 2)
            End If

            'Changes question point settings.
            If m_bQuestionPoint Then
                ' In QuestionPoint mode, m_sChartColors applies a mode again after the
                ' settings-based coloring. A correct-answer indicator is added unless
                ' m_sCorrectAnsInd equals the None display text.
                Select Case m_sChartColors
                    Case "Color Scheme"
                        m_oCharts.SetChartColors(oChart, Val(tpSld.Shapes.Item("TPChart").Tags("ChartType")), "", 0)
                        tpSld.Tags.Add("ChartColors", 0)
                    Case "Correct Incorrect"
                        m_oCharts.SetCorrectPoints(oChart, tpSld.Tags("Values"), Val(tpSld.Shapes.Item("TPChart").Tags("ChartType")), chartColor, 0)
                        tpSld.Tags.Add("ChartColors", 2)
                    Case "User Defined"
                        m_oCharts.SetChartColors(oChart, Val(tpSld.Shapes.Item("TPChart").Tags("ChartType")), chartColor, 0)
                        tpSld.Tags.Add("ChartColors", 1)
                End Select

                'If there is a correct answer, need to color that 1 specific answer a different color.
                If m_sCorrectAnsInd <> DISPLAYTEXT("None") Then AddCorrectAnsInd(m_sCorrectAnsInd, tpSld)
            End If

            If Val(PPApp.Version) > 11 Then
                ' Versions above 11 refresh the chart and pump messages first. Every version then
                ' updates and quits the chart's application and releases the chart.
                oChart.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
            oChart.Application.Update()
            oChart.Application.Quit()
            ReleaseCOMObjects(oChart)
            oChart = Nothing


            'Remove para-0 and para-1 from answers shape.
            If tpSld.Tags("ZeroBased") = "True" Then

                Try

                    For intBase = 1 To tpSld.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs.Count
                        ' With ZeroBased set to True, each bullet character is set to code 47 +
                        ' index. Paragraph 1 gets 48 ('0') and paragraph 2 gets 49 ('1'), so
                        ' numbering starts at zero. Errors are ignored.
                        tpSld.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(intBase).ParagraphFormat.Bullet.Character = 47 + intBase
                    Next

                Catch ex As Exception

                End Try
            End If
            rAnsRange = Nothing
        End If

        If CurSlideInfo.HasAnsPics Then
            ' Outside QuestionPoint mode, or in it when answers are not complex, MakePicSlide
            ' builds the picture layout from the bullets, the text answers shape is hidden and
            ' PictureSlide is tagged.
            If m_bQuestionPoint And CurSlideInfo.bComplexAnswers = False Then
                MakePicSlide(tpSld, m_oSlides.GetBullets(False, Nothing))
                sAns.Visible = MsoTriState.msoFalse
                tpSld.Tags.Add("PictureSlide", "True")
            ElseIf m_bQuestionPoint Then
                ' Complex QuestionPoint answers place each image 50 points above the slide's
                ' bottom edge, 50 apart. Each placement narrows the question shape by that image's
                ' width and sets its left to that width plus 5.
                ix = 0
                iy = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight) - 50
                For Each imgName As String In CurSlideInfo.AnsImages
                    bAnyImages = True
                    sImg = tpSld.Shapes.AddPicture(imgName, MsoTriState.msoFalse, MsoTriState.msoTrue, 0, 0, -1, -1)
                    sImg.Left = ix
                    sImg.Top = iy
                    ix += 50
                    s.Width -= sImg.Width
                    s.Left = sImg.Width + 5
                    ReleaseCOMObjects(sImg)
                    sImg = Nothing
                Next
            Else
                MakePicSlide(tpSld, m_oSlides.GetBullets(False, Nothing))
                sAns.Visible = MsoTriState.msoFalse
                tpSld.Tags.Add("PictureSlide", "True")
            End If
        End If

        ' The presentation's last slide is selected.
        PPApp.ActivePresentation.Slides.Item(PPApp.ActivePresentation.Slides.Count).Select()

        If (m_bQuestionPoint) Then
            ' QuestionPoint mode moves the question shape to top 25 after all placement.
            s.Top = 25
        End If
        ' Reached only on this path, after the last read of CurSlideInfo. The early exits leave
        ' the record as it was modified at the start.
        ClearCurInfo()
        tpSld = Nothing
        ansID = Nothing

        s = Nothing
        sAns = Nothing

        bAddQues = False

        bAddAnswers = False

    End Sub

End Class
End Namespace
