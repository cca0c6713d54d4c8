' Checks and repairs question slides, keeps the answer-value tags of each slide in step with its
' answer paragraphs, and fills in percentage text. All of this state lives in PowerPoint tags, on
' the slide and on its "TPAnswers" shape, and it is keyed by tag names. The task pane is updated
' only when PowerPoint's version number is above 11 and the pane exists. CheckSlide is the main
' entry point: it validates the question and answer shapes, offers to rebuild them, and then
' refreshes aliases, picture, chart or percentage content. Its other path demotes the slide.
Imports System.Text
Imports Microsoft.Office.Interop
Namespace TurningPoint
Partial Module ControlModule

#Region "Variables"
#End Region
#Region "Methods"
    ''' <summary>
    ''' Numbers each answer paragraph from zero with a character bullet. Paragraphs(-1, -1) spans
    ''' the whole text range, so its Count is the number of paragraphs. Paragraph Cnt gets character
    ''' code 47 + Cnt, so paragraph 1 gets 48, which is the ASCII digit '0', and paragraph 2 gets
    ''' '1'.
    ''' </summary>
    Public Sub UpdateZeroBasedBullets(ByRef oSlide As PowerPoint.Slide)
        For Cnt As Integer = 1 To oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
            oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(Cnt, -1).ParagraphFormat.Bullet.Character = 47 + Cnt
        Next
    End Sub

    Private Sub m_oAnsTaskPane_MultipleResponseChanged(ByVal e As ContextTaskPane.TPActionPane.MultipleResponseEventArgs) Handles m_oAnsTaskPane.MultipleResponseChanged
        ' Tags.Add replaces any tag of the same name, so this overwrites the stored response
        ' count. The count is stored only while a slide is current.
        If m_oCurrentSlide IsNot Nothing Then m_oCurrentSlide.Tags.Add("NumResponses", e.Responses)
    End Sub
    Public Sub m_oAnsTaskPane_NumericDetailsSelected() Handles m_oAnsTaskPane.NumericDetailsSelected
        ' The dialog opens with the slide's current answer and range tags, so an existing setup
        ' can be edited in place.
        Dim NRWin As New frmNumericResponse(m_oCurrentSlide.Tags.Item("Keywords"), m_oCurrentSlide.Tags.Item("NRMinimum"), m_oCurrentSlide.Tags.Item("NRMaximum"))
        NRWin.ShowDialog()
        ' Nothing is written on cancel, so the slide keeps its previous tags.
        If Not NRWin.Cancel Then
            m_oCurrentSlide.Tags.Add("Keywords", NRWin.CorrectAnswer)
            If NRWin.chkSetRange.Checked Then
                m_oCurrentSlide.Tags.Add("NRMaximum", NRWin.Max)
                m_oCurrentSlide.Tags.Add("NRMinimum", NRWin.Min)
            Else
                ' When the range box is unchecked, both bounds are set to empty strings rather
                ' than left as they were. A range saved earlier therefore does not persist.
                m_oCurrentSlide.Tags.Add("NRMaximum", "")
                m_oCurrentSlide.Tags.Add("NRMinimum", "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets up the task pane for a fill-in-the-blank slide, or for a numeric-response slide when
    ''' IsNumericResponse is True. It reads its tags from the first slide in the selection. The
    ''' demographic and priority-ranking options are turned off, and their toolbar buttons are
    ''' disabled.
    ''' </summary>
    Public Sub SetFIBTaskPane(ByVal oSel As PowerPoint.Selection, Optional ByVal IsNumericResponse As Boolean = False)
        Dim ctlSlideOptions As Control = m_oAnsTaskPane.Controls.Item("gbSlideOpts")
        Dim tsSlideOpts As ToolStrip = CType(ctlSlideOptions.Controls.Item("tsSlideOpts"), ToolStrip)
        m_oAnsTaskPane.setDemographic(False)
        tsSlideOpts.Items.Item("btnDemographic").Enabled = False

        ctlSlideOptions = m_oAnsTaskPane.Controls.Item("gbDefaultVals")
        ' Shows the point values stored on the slide as the defaults for correct and incorrect
        ' answers.
        ctlSlideOptions.Controls.Item("txtCorrectVal").Text = oSel.SlideRange(1).Tags.Item("CorrectPointValue")
        ctlSlideOptions.Controls.Item("txtIncorrectVal").Text = oSel.SlideRange(1).Tags.Item("IncorrectPointValue")
        m_oAnsTaskPane.Controls.Item("gbDefaultVals").Visible = True
        m_oAnsTaskPane.Controls.Item("gbClearAnswers").Visible = True
        m_oAnsTaskPane.Controls.Item("gbFIBSlide").Visible = True
        ' The per-answer values group is hidden because this kind of slide holds its accepted
        ' values in the FIB combo. The multiple-response group is still shown, but it is disabled.
        m_oAnsTaskPane.Controls.Item("gbAnsVals").Visible = False
        m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Visible = True
        m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Enabled = False
        m_oAnsTaskPane.setPriorityRanking(False, 0)
        tsSlideOpts.Items.Item("btnPriorityRanking").Enabled = False

        ctlSlideOptions = m_oAnsTaskPane.Controls.Item("gbFIBSlide")
        m_oAnsTaskPane.FillFIBCombo(oSel.SlideRange(1).Tags.Item("Values"))
        ' Numeric mode swaps the keyword box for the button that opens the numeric-range dialog.
        ' It also shrinks the group to a height of 92 instead of the 154 used in keyword mode.
        If IsNumericResponse Then
            ctlSlideOptions.Controls.Item("txtKeywords").Visible = False
            ctlSlideOptions.Controls.Item("btnSetNRVals").Visible = True
            ctlSlideOptions.Text = DISPLAYTEXT.Item("NROptions")
            ctlSlideOptions.Width = 176
            ctlSlideOptions.Height = 92
        Else
            ctlSlideOptions.Controls.Item("txtKeywords").Text = oSel.SlideRange(1).Tags.Item("Keywords")
            ctlSlideOptions.Controls.Item("txtKeywords").Visible = True
            ctlSlideOptions.Controls.Item("btnSetNRVals").Visible = False
            ctlSlideOptions.Text = DISPLAYTEXT.Item("FIBOptions")
            ctlSlideOptions.Width = 176
            ctlSlideOptions.Height = 154
        End If
    End Sub
    ''' <summary>
    ''' Runs only on slides tagged SlideType "Q". It checks that the "TPQuestion" and "TPAnswers"
    ''' shapes exist and contain text, and adds one message line for each problem. When there is a
    ''' problem and Silent is False, the user may rebuild the shapes; answering No calls DemoteSlide
    ''' instead. When Silent is True, any problem demotes the slide without a prompt.
    ''' </summary>
    Public Sub CheckSlide(ByRef oSlide As PowerPoint.Slide, Optional ByVal Silent As Boolean = False)
        Dim MyMessage As String
        Dim oAns, oQuest As PowerPoint.Shape

        If oSlide.Tags.Item("SlideType") = "Q" Then
            Dim AnsError As Boolean = False
            Dim QuesError As Boolean = False
            Dim MissingAnswers As Boolean = False
            Dim MissingQuestion As Boolean = False
            Try
                ' Looking up a shape that is not on the slide throws, so the Catch marks the
                ' placeholder itself as missing. An empty text instead sets MissingQuestion, which
                ' only refills the text.
                oQuest = oSlide.Shapes("TPQuestion")
                If oQuest.TextFrame.TextRange.Text = "" Then
                    MyMessage = MyMessage + vbNewLine & DISPLAYTEXT.Item("CtlMod-ContainQuesTxt")
                    MissingQuestion = True
                End If
            Catch ex As Exception
                MyMessage = MyMessage + vbNewLine & DISPLAYTEXT.Item("CtlMod-ContainPHolder")
                QuesError = True
            End Try
            Try
                oAns = oSlide.Shapes("TPAnswers")
                If oAns.TextFrame.TextRange.Text = "" Then
                    MyMessage = MyMessage + vbNewLine & DISPLAYTEXT.Item("CtlMod-ContainAnsTxt")
                    MissingAnswers = True
                End If
            Catch ex As Exception
                ' A missing answers shape reports the same message as empty answer text; only the
                ' flag differs.
                MyMessage = MyMessage + vbNewLine & DISPLAYTEXT.Item("CtlMod-ContainAnsTxt")
                AnsError = True
            End Try
            ' MyMessage starts as Nothing. VB string comparison treats Nothing as equal to "", so
            ' this test is False when no problem was recorded.
            If MyMessage <> "" Then
                If Not Silent Then
                    If TPMessageBox(DISPLAYTEXT.Item("CtlMod-CorrectSlideP1") & " " & oSlide.SlideIndex.ToString & " " & DISPLAYTEXT.Item("CtlMod-CorrectSlideP2") & MyMessage & vbNewLine & vbNewLine & DISPLAYTEXT.Item("CtlMod-CorrectSlideP3") & vbNewLine & DISPLAYTEXT.Item("CtlMod-CorrectSlideP4"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        If QuesError Then
                            ' Val reads the leading number of the version string. On versions
                            ' above 11, a failed AddPlaceholder falls back to deleting the first
                            ' shape whose name contains "TITLE" and then adding the placeholder
                            ' again. Older versions add it directly, with no fallback.
                            If Val(PPApp.Version) > 11 Then
                                Try
                                    oQuest = oSlide.Shapes.AddPlaceholder(Microsoft.Office.Interop.PowerPoint.PpPlaceholderType.ppPlaceholderTitle)
                                    oQuest.Name = "TPQuestion"
                                    ' Setting MissingQuestion on a new placeholder makes the
                                    ' text-filling step below fill the empty new shape.
                                    MissingQuestion = True
                                Catch ex As Exception
                                    For i As Integer = 1 To oSlide.Shapes.Count
                                        If oSlide.Shapes.Item(i).Name.ToUpper.Contains("TITLE") = True Then
                                            oSlide.Shapes.Item(i).Delete()
                                            oQuest = oSlide.Shapes.AddPlaceholder(Microsoft.Office.Interop.PowerPoint.PpPlaceholderType.ppPlaceholderTitle)
                                            oQuest.Name = "TPQuestion"
                                            MissingQuestion = True
                                            Exit For
                                        End If
                                    Next
                                End Try
                            Else
                                oQuest = oSlide.Shapes.AddPlaceholder(Microsoft.Office.Interop.PowerPoint.PpPlaceholderType.ppPlaceholderTitle)
                                oQuest.Name = "TPQuestion"
                                MissingQuestion = True
                            End If
                        End If
                        If AnsError Then
                            If Val(PPApp.Version) > 11 Then
                                Try
                                    oAns = oSlide.Shapes.AddPlaceholder(Microsoft.Office.Interop.PowerPoint.PpPlaceholderType.ppPlaceholderBody)
                                    oAns.Name = "TPAnswers"
                                    MissingAnswers = True
                                Catch ex As Exception
                                    ' Same fallback as for the question, but it looks for a shape
                                    ' named like a text placeholder. At most one shape is deleted
                                    ' because of Exit For.
                                    For i As Integer = 1 To oSlide.Shapes.Count
                                        If oSlide.Shapes.Item(i).Name.ToUpper.Contains("TEXT PLACEHOLDER") = True Then
                                            oSlide.Shapes.Item(i).Delete()
                                            oAns = oSlide.Shapes.AddPlaceholder(Microsoft.Office.Interop.PowerPoint.PpPlaceholderType.ppPlaceholderBody)
                                            oAns.Name = "TPAnswers"
                                            MissingAnswers = True
                                            Exit For
                                        End If
                                    Next
                                End Try
                            Else
                                oAns = oSlide.Shapes.AddPlaceholder(Microsoft.Office.Interop.PowerPoint.PpPlaceholderType.ppPlaceholderBody)
                                oAns.Name = "TPAnswers"
                                MissingAnswers = True
                            End If
                        End If
                        If MissingQuestion Then
                            ' Restores the text from the QuestionAlias tag when one is stored;
                            ' otherwise it uses the default prompt text.
                            If oSlide.Tags.Item("QuestionAlias") <> "" Then
                                oQuest.TextFrame.TextRange.Text = oSlide.Tags.Item("QuestionAlias")
                            Else
                                oQuest.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntQuesTxt")
                            End If
                        End If
                        If MissingAnswers Then
                            ' The numbered bullet type, the style from settings and a start value
                            ' of 1 are set before the text, so the refilled answers come back
                            ' numbered.
                            oAns.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                            oAns.TextFrame.TextRange.ParagraphFormat.Bullet.Style = m_oSettings.PresentationSettings.AnswerBulletType
                            oAns.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                            If oSlide.Tags.Item("AnswersAlias") <> "" Then
                                If Val(PPApp.Version) > 11 Then
                                    ' AnswersAlias holds one answer per DEL1-separated item. Each
                                    ' DEL1 becomes a paragraph break (Chr(13) on versions above
                                    ' 11, vbNewLine on older ones), so each answer lands in its
                                    ' own paragraph.
                                    oAns.TextFrame.TextRange.Text = oSlide.Tags.Item("AnswersAlias").Replace(m_oSettings.DEL1, Chr(13))
                                Else
                                    oAns.TextFrame.TextRange.Text = oSlide.Tags.Item("AnswersAlias").Replace(m_oSettings.DEL1, vbNewLine)
                                End If
                            Else
                                oAns.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntAnsTxt")
                            End If
                        End If
                    Else
                        ' Answering No leaves the shapes untouched, and the slide is demoted
                        ' instead.
                        DemoteSlide(oSlide)
                        Exit Sub
                    End If
                Else
                    DemoteSlide(oSlide)
                    Exit Sub
                End If
            End If
            ' From here on, both answer shapes are known to exist. The text stored in the
            ' AnswerText tag is compared with the live text to detect edits made since the aliases
            ' were last built.
            Dim oAnsList As String = ""
            If oSlide.Shapes.Item("TPAnswers").Tags.Item("AnswerText") IsNot Nothing Then oAnsList = oSlide.Shapes.Item("TPAnswers").Tags.Item("AnswerText")
            If oAnsList.Length > 0 Then
                ' Line feeds, carriage returns, vertical tabs (Chr(11), PowerPoint's in-paragraph
                ' line break) and tabs are removed from both strings. Only the visible characters
                ' are compared, so a change in line-break style alone does not count as an edit.
                oAnsList = Replace(oAnsList, Chr(10), "")
                oAnsList = Replace(oAnsList, Chr(13), "")
                oAnsList = Replace(oAnsList, Chr(13) & Chr(10), "")
                oAnsList = Replace(oAnsList, Chr(11), "")
                oAnsList = Replace(oAnsList, Chr(9), "")
            End If
            Dim oAnsList2 As String = oSlide.Shapes("TPAnswers").TextFrame.TextRange.Text
            oAnsList2 = Replace(oAnsList2, Chr(10), "")
            oAnsList2 = Replace(oAnsList2, Chr(13), "")
            oAnsList2 = Replace(oAnsList2, Chr(13) & Chr(10), "")
            oAnsList2 = Replace(oAnsList2, Chr(11), "")
            oAnsList2 = Replace(oAnsList2, Chr(9), "")
            Dim oldNumAnswers As Integer = 0
            ' TryParse leaves oldNumAnswers at 0 when the tag is missing or not numeric. A slide
            ' with answers then always differs in count and refreshes its aliases.
            Integer.TryParse(oSlide.Shapes("TPAnswers").Tags.Item("oldNumAnswers"), oldNumAnswers)
            ' Aliases are rebuilt when either the text or the number of answer paragraphs has
            ' changed. For example, splitting one answer into two keeps the same characters but
            ' raises the count.
            If oAnsList <> oAnsList2 OrElse oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count <> oldNumAnswers Then
                UpdateAliases(oSlide)
            End If
            If oSlide.Tags.Item("PictureSlide") = "True" Then m_oSlides.CheckPicSlide(oSlide, False)
            ' LCase makes the test case-insensitive. Slides that are not ResponsesOnly get a chart
            ' check; ResponsesOnly slides only get their percentage text refreshed.
            If LCase(oSlide.Tags.Item("ResponsesOnly")) <> "true" Then
                CheckForChartUpdate(oSlide, False)
            Else
                UpdatePercentageText(oSlide, False)
            End If
        ElseIf oSlide.Tags.Item("SlideType") = "F" OrElse oSlide.Tags.Item("SlideType") = "E" OrElse oSlide.Tags.Item("SlideType") = "M" OrElse oSlide.Tags.Item("SlideType") = "A" OrElse oSlide.Tags.Item("SlideType") = "T" OrElse oSlide.Tags.Item("SlideType") = "P" OrElse oSlide.Tags.Item("SlideType") = "V" OrElse oSlide.Tags.Item("SlideType") = "W" Then
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the DEL1-separated "Values" tag so that it holds one entry per answer paragraph.
    ''' Blank entries become "No Value", or "Incorrect" once any entry is "Correct". The tag is left
    ''' unchanged when there are more values than answers. Afterwards the task pane is given the
    ''' answer count and the values.
    ''' </summary>
    Public Sub CheckAnswerValues(ByRef oSlide As PowerPoint.Slide)

        Dim iCorrectAnsLoc As Boolean = False
        Dim x As Integer
        Dim AnsCount As Integer = oSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
        Dim VArray() As String
        Dim myValues As String = ""
        ' Split on an empty or absent tag yields a single empty element. A new one-answer slide
        ' therefore takes the branch below and gets "No Value".
        VArray = Split(oSlide.Tags.Item("Values"), m_oSettings.DEL1)
        If AnsCount = 1 And Trim(VArray(0)) = "" Then
            VArray(0) = "No Value"
            For x = 0 To AnsCount - 1
                If x < VArray.Length Then
                    If VArray(x) <> "" Then
                        myValues = myValues & m_oSettings.DEL1 & VArray(x)
                    Else
                        myValues = myValues & m_oSettings.DEL1 & "No Value"
                    End If
                Else
                    myValues = myValues & m_oSettings.DEL1 & "No Value"
                End If
            Next
            ' Every item is written with DEL1 in front of it, and Substring drops the leading DEL1
            ' so that the tag has separators only between items.
            oSlide.Tags.Add("Values", myValues.Substring(m_oSettings.DEL1.Length))
        End If
        If AnsCount = VArray.Length Then
            For x = 0 To VArray.Length - 1
                ' "Correct" must match exactly; one match is enough to switch blanks to
                ' "Incorrect" for the whole slide.
                If VArray(x) = "Correct" Then iCorrectAnsLoc = True
            Next
            If iCorrectAnsLoc Then
                For x = 0 To VArray.Length - 1
                    If VArray(x) = "No Value" Then
                        ' Only entries that already read "No Value" are converted here. In this
                        ' equal-length branch, entries that are blank but not yet "No Value" stay
                        ' blank.
                        VArray(x) = "Incorrect"
                        ' The matching task pane combo is updated as each entry changes, but only
                        ' on versions above 11 and while the pane exists.
                        If Val(PPApp.Version) > 11 Then If Not m_oAnsTaskPane Is Nothing Then m_oAnsTaskPane.FillAnsValCombos(x, "Incorrect")
                    End If
                Next
                myValues = ""
                For x = 0 To VArray.Length - 1
                    myValues = myValues & m_oSettings.DEL1 & VArray(x)
                Next
                oSlide.Tags.Add("Values", myValues.Substring(m_oSettings.DEL1.Length))
            Else
                For x = 0 To VArray.Length - 1
                    If Trim(VArray(x)) = "" Then VArray(x) = "No Value"
                Next
                myValues = ""
                For x = 0 To VArray.Length - 1
                    myValues = myValues & m_oSettings.DEL1 & VArray(x)
                Next
                oSlide.Tags.Add("Values", myValues.Substring(m_oSettings.DEL1.Length))
            End If
        ElseIf AnsCount > VArray.Length Then
            ' More answers than values: blanks are first normalised to "No Value", so that the
            ' Correct pass below can convert them. For example, Values of "Correct", DEL1, "" with
            ' 3 answers ends up as Correct, Incorrect, Incorrect.
            For x = 0 To VArray.Length - 1
                If Trim(VArray(x)) = "" Then VArray(x) = "No Value"
            Next
            For x = 0 To VArray.Length - 1
                If VArray(x) = "Correct" Then iCorrectAnsLoc = True
            Next
            If iCorrectAnsLoc Then
                For x = 0 To VArray.Length - 1
                    If VArray(x) = "No Value" Then
                        VArray(x) = "Incorrect"
                        If Val(PPApp.Version) > 11 Then If Not m_oAnsTaskPane Is Nothing Then m_oAnsTaskPane.FillAnsValCombos(x, "Incorrect")
                    End If
                Next
                myValues = ""
                For x = 0 To AnsCount - 1
                    If x < VArray.Length Then
                        myValues = myValues & m_oSettings.DEL1 & VArray(x)
                    Else
                        ' Answers beyond the stored values are padded with "Incorrect" because a
                        ' correct answer exists.
                        myValues = myValues & m_oSettings.DEL1 & "Incorrect"
                    End If
                Next
                oSlide.Tags.Add("Values", myValues.Substring(m_oSettings.DEL1.Length))
            Else
                myValues = ""
                For x = 0 To AnsCount - 1
                    If x < VArray.Length Then
                        If Trim(VArray(x)) <> "" Then
                            myValues = myValues & m_oSettings.DEL1 & VArray(x)
                        Else
                            myValues = myValues & m_oSettings.DEL1 & "No Value"
                        End If
                    Else
                        ' Without a correct answer, the padding is "No Value".
                        myValues = myValues & m_oSettings.DEL1 & "No Value"
                    End If
                Next
                oSlide.Tags.Add("Values", myValues.Substring(m_oSettings.DEL1.Length))
            End If
        End If
        ' The tag is read back rather than the local values. This also covers the case where
        ' AnsCount is smaller than the number of values and the tag was not rewritten.
        If Val(PPApp.Version) > 11 Then
            If Not m_oAnsTaskPane Is Nothing Then
                m_oAnsTaskPane.setNumberOfAnswers(AnsCount)
                m_oAnsTaskPane.SetAllAnswerValues(oSlide.Tags.Item("Values"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes one line per tab-separated number in Value to "TPPercentages", formatted as Format
    ''' requests. For example, "0.25" with "0%" gives Round(0.25, 2) * 100 = 25 and so "25%". A
    ''' Format not listed appends no number, but the line separators are still added.
    ''' </summary>
    Public Sub PopulatePercentages(ByRef CurSlide As PowerPoint.Slide, ByVal Value As String, ByVal Format As String)
        Dim sbFB As New StringBuilder
        Dim AnswerTF As PowerPoint.Shape = CurSlide.Shapes("TPAnswers")
        Dim PercentageTF As PowerPoint.Shape = CurSlide.Shapes("TPPercentages")
        Dim VArray() As String
        Dim myLines As Integer
        VArray = Split(Value, vbTab)
        For x As Integer = 0 To VArray.Length - 1
            Select Case Format
                Case "0"
                    sbFB.Append(VArray(x))
                Case "0%"
                    sbFB.Append(Math.Round(CDbl(VArray(x)), 2) * 100 & "%")
                Case "0.0%"
                    sbFB.Append(Math.Round(CDbl(VArray(x)), 3) * 100 & "%")
                Case "0.00%"
                    sbFB.Append(Math.Round(CDbl(VArray(x)), 4) * 100 & "%")
            End Select
            With AnswerTF.TextFrame.TextRange
                ' The height of the last paragraph in the percentage box (its text before this
                ' call overwrites it) is compared with the height of answer paragraph x+1. When
                ' they differ, and this is not the last answer, Chr(11) line breaks are added. For
                ' example, an answer that wraps to 3 lines gets 2 extra breaks, so the next
                ' percentage lines up with the next answer.
                If PercentageTF.TextFrame.TextRange.Paragraphs(PercentageTF.TextFrame.TextRange.Paragraphs(-1, -1).Count, -1).BoundHeight <> .Paragraphs(x + 1, -1).BoundHeight Then
                    If (x + 1) < .Paragraphs(-1, -1).Count Then
                        myLines = .Paragraphs(x + 1, -1).Lines(-1, -1).Count
                        myLines = myLines - 1
                        For myLine As Integer = 1 To myLines
                            sbFB.Append(Chr(11))
                        Next
                    End If
                End If
                ' Paragraph separators go between the items only, using Chr(13) on versions above
                ' 11 and vbNewLine on older ones. No separator is added after the last item, which
                ' avoids a trailing empty paragraph.
                If x < VArray.Length - 1 Then
                    If Val(PPApp.Version) > 11 Then
                        sbFB.Append(Chr(13))
                    Else
                        sbFB.Append(vbNewLine)
                    End If
                End If
            End With
        Next
        ' The whole text is replaced in one assignment, so earlier percentage lines do not remain.
        CurSlide.Shapes("TPPercentages").TextFrame.TextRange.Text = sbFB.ToString()
    End Sub
    ''' <summary>
    ''' Counts ch as the number of Split pieces minus one. For example, "a,b,c" with "," gives 3
    ''' pieces and so 2.
    ''' </summary>
    Public Function ReturnCharOccurrences(ByVal str As String, ByVal ch As Char) As Integer
        If str.Contains(ch) Then Return Split(str, ch).Length - 1 Else Return 0
    End Function
#End Region
End Module
End Namespace
