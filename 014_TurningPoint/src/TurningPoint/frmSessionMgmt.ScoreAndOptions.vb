' Computes each participant's exported score and handles the form's export-option controls.
' GetScore reads the option buttons to choose between counting correct questions and summing point
' values. It then matches the questions listed in Bonusview against the participant's
' semicolon-separated responses and formats the result as a percentage, letter grade or raw total
' using m_tScale. The answer-display handlers add or remove an "Ans+" row in DataView and set
' ShowAnswers and JustCorrect on m_tExport. The delimiter, fixed-width and join handlers store a
' separator on m_tExport and rebuild through BuildExport once m_bDataLoaded is set, while
' SwapItems exchanges two DataView rows.
Imports System.IO
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the score of the participant at PLIndex as text in the format SFormat selects.
    ''' Responses hold one semicolon-separated segment per question, and a segment may hold several
    ''' comma-separated choices. Each Bonusview item's Tag is a 1-based question number, so segment
    ''' Tag-1 belongs to it. An empty response string skips all scoring and leaves TNum and QCnt at
    ''' zero.
    ''' </summary>
    Private Function GetScore(ByVal PLIndex As Long, ByVal SFormat As Integer) As String
        Dim CorrectAns As Boolean
        Dim ParseAns As Boolean
        ' Records which answer positions (1 to 50) were already chosen for the current question so
        ' repeats can be caught; it is cleared at the start of each question.
        Dim PosLoc(50) As Boolean

        ' The mode is read from the option buttons on every call; if neither is checked, the
        ' earlier CalculateType stays in force.
        If optCI.Checked Then
            m_tExport.CalculateType = CALCS.Correct
        ElseIf optPVALS.Checked Then
            m_tExport.CalculateType = CALCS.Points
        End If

        Dim RetScore As String
        Dim i As Integer
        Dim DeviceIndex As Integer
        Dim BTmp As Integer
        Dim BP As Integer
        ' QCnt is the denominator for Correct mode, and TNum accumulates either correct questions
        ' or points.
        Dim QCnt As Integer = 0
        Dim TNum As Double

        If m_tResponses.PartResps(PLIndex).Responses <> "" Then
            Dim RS() As String
            Dim RS1() As String
            Dim RA As String
            RS = Split(m_tResponses.PartResps(PLIndex).Responses, ";")
            Dim F As Integer
            For i = 1 To Bonusview.Items.Count
                ParseAns = False
                For F = 1 To 50
                    PosLoc(F) = False
                Next
                Select Case m_tExport.CalculateType
                    Case CALCS.Correct
                        ' A question adds to QCnt only when its Bonusview item is unchecked and it
                        ' has an answer valued "Correct" or a positive number. Checked items are
                        ' still scored below, so they raise TNum without raising QCnt; e.g. 5
                        ' counted questions plus 1 checked, all correct, with Max 100 gives 120.
                        For BP = 1 To m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).AnswerCnt
                            If Not Bonusview.Items(i - 1).Checked Then
                                If m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal = "Correct" _
                                    OrElse (IsNumeric(m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal) AndAlso m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal > 0) Then
                                    QCnt = QCnt + 1
                                    Exit For
                                End If
                            End If
                        Next
                        ' For one question, each response overwrites CorrectAns, and choosing the
                        ' same position twice marks it wrong. Any exception below marks the
                        ' question wrong.
                        CorrectAns = True
                        Try 'in case fewer answers in round than previous rounds, need to protect array
                            ' The segment is picked by question number rather than by i, so a
                            ' question with no segment in a shorter response string throws here.
                            RS1 = Split(RS(CInt(Bonusview.Items(i - 1).Tag) - 1), ",")
                            For BTmp = 0 To UBound(RS1)

                                If IsNumeric(RS1(BTmp)) And Not m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).SlideType = "F" Then
                                    BP = RS1(BTmp)
                                    ' Choices become 1-based answer positions: when not ZeroBased,
                                    ' digit 0 stands for the tenth answer (0 becomes 10, 3 stays
                                    ' 3); when ZeroBased every digit moves up by one (0 becomes
                                    ' 1).
                                    If Not m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).ZeroBased Then
                                        If BP = 0 Then BP = 10
                                    Else
                                        BP += 1
                                    End If
                                    CorrectAns = IsResponseCorrect(m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal)
                                    If PosLoc(BP) = True Then
                                        CorrectAns = False
                                    End If
                                    PosLoc(BP) = True
                                ElseIf m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).SlideType = "F" Then
                                    RA = RS1(BTmp)
                                    For BP = 1 To m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).AnswerCnt
                                        ' Free-text responses match when equal after upper-casing
                                        ' and removing spaces, tabs and newlines, so "new york"
                                        ' matches "NewYork". Only a match whose value counts as
                                        ' correct stops the scan; a non-matching answer sets
                                        ' CorrectAns False.
                                        If RA.ToUpper.Trim.Replace(" ", "").Replace(vbTab, "").Replace(vbNewLine, "") = _
                                            m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerTxt.ToUpper.Trim.Replace(" ", "").Replace(vbTab, "").Replace(vbNewLine, "") Then
                                            CorrectAns = IsResponseCorrect(m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal)
                                            If CorrectAns Then
                                                Exit For
                                            End If
                                        Else
                                            CorrectAns = False
                                        End If
                                    Next
                                Else
                                    ' A non-numeric choice on a slide that is not free text counts
                                    ' as wrong.
                                    CorrectAns = False
                                End If
                            Next
                        Catch
                            CorrectAns = False
                        End Try
                        ' In this mode each fully correct question adds exactly 1 to TNum.
                        If CorrectAns Then
                            TNum = TNum + 1
                        End If
                    Case CALCS.Points
                        ' Points are scored only while the loop position i is within the number of
                        ' response segments.
                        If Not i > UBound(RS) + 1 Then
                            RS1 = Split(RS(CInt(Bonusview.Items(i - 1).Tag) - 1), ",")
                            For BTmp = 0 To UBound(RS1)

                                If IsNumeric(RS1(BTmp)) And Not m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).SlideType = "F" Then
                                    BP = RS1(BTmp)
                                    If Not m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).ZeroBased Then
                                        If BP = 0 Then BP = 10
                                    Else
                                        BP += 1
                                    End If
                                    ' A repeated position or one beyond AnswerCnt adds nothing;
                                    ' e.g. choices "2,2" where answer 2 is worth 5 add 5 once.
                                    If Not PosLoc(BP) AndAlso BP <= m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).AnswerCnt Then
                                        ' Numeric values add as points; "Correct" and "Incorrect"
                                        ' fall back to the question's DefaultCorrect and
                                        ' DefaultIncorrect, and any other value adds nothing.
                                        If IsNumeric(m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal) Then
                                            ' CDbl keeps a fractional point value when adding.
                                            TNum += CDbl(m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal)
                                        ElseIf m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal = "Correct" Then
                                            TNum += m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).DefaultCorrect
                                        ElseIf m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal = "Incorrect" Then
                                            TNum += m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).DefaultIncorrect
                                        End If
                                    End If
                                    ' Marked even when out of range or already set, so every later
                                    ' repeat of this position is skipped.
                                    PosLoc(BP) = True
                                ElseIf m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).SlideType = "F" Then
                                    RA = RS1(BTmp)
                                    ' Uses the same normalised comparison as the Correct branch,
                                    ' adds points for the first matching answer whose value is
                                    ' numeric, "Correct" or "Incorrect", and then stops.
                                    For BP = 1 To m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).AnswerCnt
                                        If RA.ToUpper.Trim.Replace(" ", "").Replace(vbTab, "").Replace(vbNewLine, "") = _
                                            m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerTxt.ToUpper.Trim.Replace(" ", "").Replace(vbTab, "").Replace(vbNewLine, "") Then
                                            If IsNumeric(m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal) Then
                                                TNum += CDbl(m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal)
                                                PosLoc(BP) = True
                                                Exit For
                                            ElseIf m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal = "Correct" Then
                                                TNum = TNum + m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).DefaultCorrect
                                                PosLoc(BP) = True
                                                Exit For
                                            ElseIf m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).Answers(BP).AnswerVal = "Incorrect" Then
                                                TNum = TNum + m_tQnA(CInt(Bonusview.Items(i - 1).Tag)).DefaultIncorrect
                                                PosLoc(BP) = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                End Select
            Next

            ' DeviceIndex is looked up only in Points mode; in Correct mode it keeps its default
            ' 0, so the initial-points test there depends only on the roster header and field.
            If (m_tExport.CalculateType = CALCS.Points) Then
                DeviceIndex = m_tCurPartList.Devices.IndexOf(m_tResponses.PartResps(PLIndex).DeviceID)
            End If
            'Now check to see if there are initial points stored in the roster file
            If DeviceIndex >= 0 AndAlso m_tCurPartList.HeaderNameHash.ContainsKey("Initial Points") AndAlso _
                    IsNumeric(m_tCurPartList.Participant(PLIndex).Pfields(CInt(m_tCurPartList.HeaderNameHash("Initial Points")))) Then
                ' The roster row is read at the same index PLIndex as the response record, and a
                ' numeric Initial Points value is added to the total; e.g. 10 initial plus 7
                ' earned gives TNum 17.
                TNum += CDbl(m_tCurPartList.Participant(PLIndex).Pfields(CInt(m_tCurPartList.HeaderNameHash("Initial Points"))))
            End If
        End If

        ' SFormat picks percentage, letter grade or raw total; any other value returns an empty
        ' string.
        Select Case SFormat
            Case EXValType._ValsPercent
                If (m_tExport.CalculateType = CALCS.Correct) Then
                    If QCnt Then
                        ' Scales the correct count to m_tScale.Max over the counted questions,
                        ' rounded to no decimals; e.g. Max 100, TNum 7, QCnt 9 gives 77.78, shown
                        ' as "78%". A zero QCnt skips the division.
                        RetScore = FormatNumber(m_tScale.Max * TNum / QCnt, 0) & "%"
                    Else
                        RetScore = DISPLAYTEXT("0%")
                    End If
                Else
                    ' Points mode scales against m_tScale.TotalPoints instead; e.g. 30 of 40
                    ' points with Max 100 gives "75%".
                    RetScore = FormatNumber(m_tScale.Max * TNum / m_tScale.TotalPoints, 0) & "%"
                End If

            Case EXValType._ValsGrade
                If (m_tExport.CalculateType = CALCS.Correct) Then
                    If QCnt Then
                        RetScore = FormatNumber(m_tScale.Max * TNum / QCnt, 0)
                    Else
                        RetScore = "0"
                    End If
                Else
                    RetScore = FormatNumber(m_tScale.Max * TNum / m_tScale.TotalPoints, 0)
                End If
                ' The grade reuses the scaled number and compares it with the lower bounds from A
                ' down to D; e.g. 78 with bounds 90, 80, 70 and 60 gives "C", and anything below
                ' DLow gives "F".
                If IsNumeric(Val(RetScore)) Then
                    If Val(RetScore) >= m_tScale.ALow Then
                        RetScore = "A"
                    ElseIf Val(RetScore) >= m_tScale.BLow Then
                        RetScore = "B"
                    ElseIf Val(RetScore) >= m_tScale.CLow Then
                        RetScore = "C"
                    ElseIf Val(RetScore) >= m_tScale.DLow Then
                        RetScore = "D"
                    Else
                        RetScore = "F"
                    End If
                Else
                    RetScore = "NA"
                End If

            Case EXValType._ValsTotal
                If (m_tExport.CalculateType = CALCS.Correct) Then
                    If QCnt Then
                        RetScore = FormatNumber(m_tScale.Max * TNum / QCnt, 0)
                    Else
                        RetScore = "0"
                    End If
                Else
                    ' Points mode returns the unscaled total, which can include initial points and
                    ' fractions, e.g. "17.5".
                    RetScore = CStr(TNum)
                End If

            Case Else
                RetScore = ""

        End Select
        Return RetScore
    End Function

    ''' <summary>
    ''' Double-clicking a scheme does the same as pressing Next.
    ''' </summary>
    Private Sub SchemeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchemeView.DoubleClick
        btnNext_Click(btnNext, e)
    End Sub
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Forces the whole form to repaint after a resize.
        Me.Invalidate()
    End Sub
    Private Sub EditQuesView_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles EditQuesView.ItemChecked
        ' Membership toggles, so an item checked and then unchecked drops out, and the list holds
        ' only items toggled an odd number of times.
        If ChkChangedIndex.Contains(e.Item.Index) Then
            ChkChangedIndex.Remove(e.Item.Index)
        Else
            ChkChangedIndex.Add(e.Item.Index)
        End If
        ' Any check change marks the session edited.
        m_bSessionEdited = True
    End Sub
    Private Sub QuestionView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuestionView.SelectedIndexChanged
        Dim AI As Integer
        Try
            ' The list is cleared first, so when nothing is selected SelectedItems(0) throws, the
            ' empty handler swallows it, and AnswerView stays empty.
            AnswerView.Items.Clear()
            For AI = 1 To m_tQnA(CInt(QuestionView.SelectedItems(0).Tag)).AnswerCnt
                ' Each answer's text gets image 13, and its value goes in the first subitem.
                AnswerView.Items.Add(m_tQnA(CInt(QuestionView.SelectedItems(0).Tag)).Answers(AI).AnswerTxt, 13)
                AnswerView.Items(AI - 1).SubItems.Add(m_tQnA(CInt(QuestionView.SelectedItems(0).Tag)).Answers(AI).AnswerVal)
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Exports all answers. It finds the last rows tagged "A" and "Q" in DataView and, if no answer
    ''' row exists, inserts a blue "Ans+" row just after the last question row, or appends it when
    ''' there is none. The handler does not test its own Checked state, so it runs these steps when
    ''' the button is cleared as well.
    ''' </summary>
    Private Sub optAnsAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAnsAll.CheckedChanged
        Dim I As Integer
        Dim AnsLoc As Integer
        Dim FindQues As Integer
        AnsLoc = -1
        FindQues = -1

        For I = 0 To DataView.Items.Count - 1
            Select Case CStr(DataView.Items(I).Tag)
                Case "A"
                    AnsLoc = I
                Case "Q"
                    FindQues = I
            End Select
        Next
        If AnsLoc = -1 Then
            If FindQues <> -1 Then
                With DataView.Items.Insert(FindQues + 1, DISPLAYTEXT("Ans+"), 14)
                    .Tag = "A"
                    .ForeColor = Color.Blue
                End With
            Else
                With DataView.Items.Add(DISPLAYTEXT("Ans+"), 14)
                    .Tag = "A"
                    .ForeColor = Color.Blue
                End With
            End If
        End If

        m_tExport.JustCorrect = False
        m_tExport.ShowAnswers = True
        ' m_bASelected mirrors the no-answers option, not this one.
        m_bASelected = optAnsNone.Checked
    End Sub

    ''' <summary>
    ''' Uses the same row handling as optAnsAll_CheckedChanged but sets JustCorrect so only correct
    ''' answers are exported.
    ''' </summary>
    Private Sub optAnsCor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAnsCor.CheckedChanged
        Dim I As Integer

        Dim AnsLoc As Integer
        Dim FindQues As Integer
        AnsLoc = -1
        FindQues = -1

        For I = 0 To DataView.Items.Count - 1
            Select Case CStr(DataView.Items(I).Tag)
                Case "A"
                    AnsLoc = I
                Case "Q"
                    FindQues = I
            End Select
        Next
        If AnsLoc = -1 Then
            If FindQues <> -1 Then
                With DataView.Items.Insert(FindQues + 1, DISPLAYTEXT("Ans+"), 14)
                    .Tag = "A"
                    .ForeColor = Color.Blue
                End With
            Else
                With DataView.Items.Add(DISPLAYTEXT("Ans+"), 14)
                    .Tag = "A"
                    .ForeColor = Color.Blue
                End With
            End If
        End If

        m_tExport.ShowAnswers = True
        m_tExport.JustCorrect = True
        m_bASelected = optAnsNone.Checked
    End Sub


    Private Sub optAnsNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAnsNone.CheckedChanged
        Dim I As Integer
        For I = 0 To DataView.Items.Count - 1
            If CStr(DataView.Items(I).Tag) = "A" Then
                ' Only the first answer row is removed; leaving the loop right after Remove keeps
                ' it from indexing past the shortened list, because the loop bound was fixed at
                ' the start.
                DataView.Items.Remove(DataView.Items(I))
                Exit For
            End If
        Next
        ' Leaves JustCorrect untouched; only ShowAnswers turns answer output off.
        m_tExport.ShowAnswers = False
        m_bASelected = optAnsNone.Checked
    End Sub

    ''' <summary>
    ''' Each delimiter option stores its separator on m_tExport and, once data is loaded, rebuilds
    ''' the export with BuildExport(True); DoEvents lets the form repaint before the handler
    ''' returns.
    ''' </summary>
    Private Sub optDelimiter0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter0.CheckedChanged
        m_tExport.Delimiter = ","
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optDelimiter1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter1.CheckedChanged
        m_tExport.Delimiter = ";"
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optDelimiter3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter3.CheckedChanged
        m_tExport.Delimiter = " "
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optDelimiter2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter2.CheckedChanged
        ' Tab-separated output.
        m_tExport.Delimiter = vbTab
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optDelimiter4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelimiter4.CheckedChanged
        ' The custom delimiter takes whatever txtDelimiter holds when the option changes; focus
        ' moves there so the text can be typed.
        txtDelimiter.Focus()
        m_tExport.Delimiter = txtDelimiter.Text
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Fixed-width options store runs of spaces as the separator, five more spaces per option from
    ''' optFixed0 to optFixed3.
    ''' </summary>
    Private Sub optFixed0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed0.CheckedChanged
        m_tExport.Delimiter = "     "
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optFixed1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed1.CheckedChanged
        m_tExport.Delimiter = "          "
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optFixed2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed2.CheckedChanged
        m_tExport.Delimiter = "               "
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optFixed3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed3.CheckedChanged
        m_tExport.Delimiter = "                    "
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optFixed4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixed4.CheckedChanged
        ' This option only focuses txtFixed and rebuilds; it does not assign m_tExport.Delimiter,
        ' so the value set by an earlier option remains.
        txtFixed.Focus()
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Join options store JoinDelimiter on m_tExport and rebuild the export the same way as the
    ''' delimiter options.
    ''' </summary>
    Private Sub optJoin0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin0.CheckedChanged
        m_tExport.JoinDelimiter = " "
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optJoin1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin1.CheckedChanged
        m_tExport.JoinDelimiter = ";"
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optJoin2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin2.CheckedChanged
        m_tExport.JoinDelimiter = vbTab
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optJoin3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin3.CheckedChanged
        m_tExport.JoinDelimiter = ","
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optJoin4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optJoin4.CheckedChanged
        ' The custom join separator is read from txtJoin at the moment the option changes.
        txtJoin.Focus()
        m_tExport.JoinDelimiter = txtJoin.Text
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Swaps the row at ItemIndex with the row mvmt places away (e.g. -1 moves it up, 1 down) by
    ''' exchanging text, tag and colour instead of moving the ListViewItem objects. The caller must
    ''' keep ItemIndex + mvmt inside the list.
    ''' </summary>
    Private Sub SwapItems(ByVal ItemIndex As Integer, ByVal mvmt As Integer)
        Dim EIndex As Integer
        Dim ETxt As String
        Dim EImg As String
        Dim EClr As Drawing.Color

        ' EIndex equals ItemIndex here, and EImg holds the row's tag.
        EIndex = DataView.Items(ItemIndex).Index
        ETxt = DataView.Items(ItemIndex).Text
        EImg = DataView.Items(ItemIndex).Tag
        EClr = DataView.Items(ItemIndex).ForeColor

        DataView.Items(ItemIndex).Text = DataView.Items(EIndex + mvmt).Text
        DataView.Items(ItemIndex).Tag = DataView.Items(EIndex + mvmt).Tag
        DataView.Items(ItemIndex).ForeColor = DataView.Items(EIndex + mvmt).ForeColor

        ' Rows tagged "B" or "J" keep whatever image their slot already had; every other tag gets
        ' image 12.
        Select Case DataView.Items(ItemIndex).Tag.ToString
            Case "B"

            Case "J"

            Case Else
                DataView.Items(ItemIndex).ImageIndex = 12
        End Select

        DataView.Items(EIndex + mvmt).Text = ETxt
        DataView.Items(EIndex + mvmt).Tag = EImg
        DataView.Items(EIndex + mvmt).ForeColor = EClr

        Select Case DataView.Items(EIndex + mvmt).Tag.ToString
            Case "B"

            Case "J"

            Case Else
                DataView.Items(EIndex + mvmt).ImageIndex = 12


        End Select


        ' Selection moves with the swapped row to its new position.
        DataView.Items(EIndex).Selected = False
        DataView.Items(EIndex + mvmt).Selected = True
    End Sub

End Class
End Namespace
