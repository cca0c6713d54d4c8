' Builds delimited text lines for a session export and hands them to an accumulated export string
' or a preview box. GetLine returns one field fragment per call, and the Tag chooses whether that
' fragment is question text, answer text, a blank, responses, a score or a participant data
' column. Every fragment ends with the export delimiter. WriteLine and BuildExample both drop one
' trailing delimiter before using the line. m_bJoin is shared state: the next blank, score or
' participant-data field consumes it and then clears it.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports TurningPoint.LicenseManager
Imports Excel = Microsoft.Office.Interop.Excel
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports TurningPoint.LectureTools.QuestionInfo
Imports TurningPoint.Exceptions
Imports Excel_v11 = Microsoft.Office.Interop.Excel
Imports QPData
Imports TurningPoint.EventCache

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

    '############################################################################ MODULE and CLASS VARIABLES ############################################################################
#Region "Control Declarations"

#End Region

    '############################################################################ GetLine (General) ####################################################################
    'Summary: Get a single line of data for one question or participant.
    '############################################################################ GetLine ####################################################################
    Function GetLine(ByVal Tag As String, ByVal Index As Long) As String
        ' CurString starts as Nothing, so if no case appends anything the function returns Nothing
        ' rather than an empty string.
        Dim CurString As String, CurItem As String
        Dim i As Integer, j As Integer
        Select Case Tag
            Case "Q"
                If QuestionView.Items.Count > 0 Then
                    ' Index is zero-based, but m_tQnA is read at Index + 1, so question 0 maps to
                    ' m_tQnA(1). Line breaks in the question text become spaces so the record
                    ' stays on one line.
                    CurString &= m_tExport.Qualifier & Replace(m_tQnA(Index + 1).Question, vbCrLf, " ") & m_tExport.Qualifier & m_tExport.Delimiter
                End If
            Case "A"
                If QuestionView.Items.Count > 0 Then
                    If m_tExport.ShowAnswers Then
                        For i = 1 To m_tQnA(Index + 1).AnswerCnt
                            ' An answer is written when JustCorrect is off, or when its AnswerVal
                            ' is exactly "Correct". With JustCorrect on and three answers of which
                            ' only the second is "Correct", one field is written.
                            If Not m_tExport.JustCorrect Or m_tQnA(Index + 1).Answers(i).AnswerVal = "Correct" Then
                                CurString &= m_tExport.Qualifier & Replace(m_tQnA(Index + 1).Answers(i).AnswerTxt, vbCrLf, " ") & m_tExport.Qualifier & m_tExport.Delimiter
                            End If
                        Next
                    End If
                End If
            Case "B"
                ' When m_bJoin is set, the field opens with JoinDelimiter instead of the
                ' qualifier. With qualifier " and delimiter , a normal blank field is "",.
                If m_bJoin Then
                    CurString &= m_tExport.JoinDelimiter & m_tExport.Qualifier & m_tExport.Delimiter
                Else
                    CurString &= m_tExport.Qualifier & m_tExport.Qualifier & m_tExport.Delimiter
                End If
                ' Clearing here means a join request applies to one field only.
                m_bJoin = False
            Case "R"
                ' In horizontal layout, Index is a question and each participant adds one column.
                ' In vertical layout, Index is a participant and each checked question adds one
                ' column.
                If m_tExport.HorizontalResults Then
                    If m_tCurPartList.Participant IsNot Nothing Then
                        Dim Responses() As String
                        ' The loop reads PartResps at the same position i as the participant, so
                        ' the two arrays must be in the same order. Each Responses string holds
                        ' one semicolon-separated entry per question.
                        For i = 0 To UBound(m_tCurPartList.Participant)
                            ' A participant with no stored responses, or with fewer responses than
                            ' Index + 1, gets an empty field, so later participants keep their
                            ' columns.
                            If Not m_tResponses.PartResps Is Nothing AndAlso Not m_tResponses.PartResps(i).Responses = "" Then
                                Responses = Split(m_tResponses.PartResps(i).Responses, ";")
                                If Index <= UBound(Responses) Then
                                    Try
                                        ' Stored responses carry escaped separators, and these
                                        ' replacements restore them. For example, "A|cma|B"
                                        ' becomes "A,B" and "x¬y" becomes "x/y". The restoring
                                        ' must happen after the Split, or the restored semicolons
                                        ' would create extra entries.
                                        Responses(Index) = Replace(Responses(Index), "¤", ";")
                                        Responses(Index) = Replace(Responses(Index), "§", ",")
                                        Responses(Index) = Replace(Responses(Index), "¬", "/")
                                        Responses(Index) = Replace(Responses(Index), "|smicln|", ";")
                                        Responses(Index) = Replace(Responses(Index), "|cma|", ",")
                                        Responses(Index) = Replace(Responses(Index), "|slsh|", "/")
                                        If m_tExport.UseAlphaChars Then
                                            ' Only slide types Q and H are passed through
                                            ' ReturnAlphaChars with that question's ZeroBased
                                            ' flag. Continue For then skips the plain write, so
                                            ' each participant still gets exactly one field.
                                            If m_tQnA(Index + 1).SlideType.ToUpper = "Q" OrElse m_tQnA(Index + 1).SlideType.ToUpper = "H" Then
                                                CurString += m_tExport.Qualifier & ReturnAlphaChars(Responses(Index), m_tQnA(Index + 1).ZeroBased) & m_tExport.Qualifier & m_tExport.Delimiter
                                                Continue For
                                            End If
                                        End If
                                        CurString &= m_tExport.Qualifier & Responses(Index) & m_tExport.Qualifier & m_tExport.Delimiter
                                    Catch
                                    End Try
                                Else
                                    CurString &= m_tExport.Qualifier & m_tExport.Qualifier & m_tExport.Delimiter
                                End If
                            Else
                                CurString &= m_tExport.Qualifier & m_tExport.Qualifier & m_tExport.Delimiter
                            End If
                        Next
                    End If
                Else   'Vertical Orientation
                    ' With no PartResps at all, an empty array is used. Its UBound is -1, so the
                    ' first checked question hits Exit For and no response fields are written.
                    Dim Responses() As String = If(m_tResponses.PartResps Is Nothing, New String() {}, Split(m_tResponses.PartResps(Index).Responses, ";"))
                    ' QuestionView item j corresponds to m_tQnA(j + 1), the same off-by-one
                    ' mapping used for Index above.
                    For j = 0 To UBound(m_tQnA) - 1
                        If QuestionView.Items(j).Checked Then
                            ' Unlike the horizontal layout, missing trailing responses are not
                            ' padded with empty fields; the line simply ends early.
                            If j > UBound(Responses) Then Exit For
                            Responses(j) = Replace(Responses(j), "¤", ";") 'Question text cannot contain SCOLON char
                            Responses(j) = Replace(Responses(j), "§", ",") 'Question text cannot contain COMMA char
                            Responses(j) = Replace(Responses(j), "¬", "/") 'Question text cannot contain SLASH char
                            Responses(j) = Replace(Responses(j), "|smicln|", ";")
                            Responses(j) = Replace(Responses(j), "|cma|", ",")
                            Responses(j) = Replace(Responses(j), "|slsh|", "/")
                            If m_tExport.UseAlphaChars Then
                                If m_tQnA(j + 1).SlideType.ToUpper = "Q" OrElse m_tQnA(j + 1).SlideType.ToUpper = "H" Then
                                    CurString += m_tExport.Qualifier & ReturnAlphaChars(Responses(j), m_tQnA(j + 1).ZeroBased) & m_tExport.Qualifier & m_tExport.Delimiter
                                    Continue For
                                End If
                            End If
                            CurString &= m_tExport.Qualifier & Responses(j) & m_tExport.Qualifier & m_tExport.Delimiter
                        End If
                    Next
                End If
            ' The first letter S marks a score field. GetScore receives Index together with the
            ' value type chosen from the tag's last letter.
            Case "Sp", "Sl", "Sv"
                Try
                    ' The last character picks the score kind: p is percent, l grade and v point total.
                    Select Case Tag.Substring(Tag.Length - 1)
                        Case "p"
                            CurItem = GetScore(Index, EXValType._ValsPercent)
                        Case "l"
                            CurItem = GetScore(Index, EXValType._ValsGrade)
                        Case "v"
                            CurItem = GetScore(Index, EXValType._ValsTotal)

                    End Select

                    ' Score fields honour m_bJoin the same way blank fields do: they start with
                    ' JoinDelimiter and clear the flag afterwards.
                    If m_bJoin Then
                        CurString &= m_tExport.JoinDelimiter & CurItem & m_tExport.Qualifier & m_tExport.Delimiter
                    Else
                        CurString &= m_tExport.Qualifier & CurItem & m_tExport.Qualifier & m_tExport.Delimiter
                    End If
                    m_bJoin = False
                Catch
                    'If an error occurs, do nothing.
                End Try
            Case Else
                Try
                    ' Any numeric tag means a participant data column. Non-numeric tags that match
                    ' no case produce nothing.
                    If IsNumeric(Tag) Then
                        Dim CurData As String = ""

                        ' PBar.Value minus one is used as the zero-based index into DataView, so
                        ' the progress bar position selects which data column is being written.
                        Select Case DataView.Items(PBar.Value - 1).Text
                            Case ControlModule.DISPLAYTEXT("DevID").ToString
                                ' The device ID column is taken from the participant's ID rather
                                ' than from Pfields.
                                CurData = m_tCurPartList.Participant(Index).ID
                            Case Else
                                ' Other columns are found by header name through HeaderNameHash,
                                ' which gives the Pfields position. A name not in the hash leaves
                                ' CurData empty, so an empty qualified field is still written.
                                If m_tCurPartList.HeaderNameHash.ContainsKey(DataView.Items(PBar.Value - 1).Text) Then
                                    CurData = m_tCurPartList.Participant(Index).Pfields(m_tCurPartList.HeaderNameHash(DataView.Items(PBar.Value - 1).Text))
                                End If
                        End Select

                        ' The join handling matches the blank and score fields, so a join request
                        ' can carry across any of these field kinds.
                        If m_bJoin Then
                            CurString &= m_tExport.JoinDelimiter & CurData & m_tExport.Qualifier & m_tExport.Delimiter
                        Else
                            CurString &= m_tExport.Qualifier & CurData & m_tExport.Qualifier & m_tExport.Delimiter
                        End If
                        m_bJoin = False
                    End If
                Catch
                    'If an error occurs, do nothing.
                End Try
        End Select
        Return CurString
    End Function

    '############################################################################ WriteLine ####################################################################
    'Summary: Write a line to the export file.
    '############################################################################ WriteLine ####################################################################
    Private Function WriteLine(ByVal CurString As String) As Boolean
        Try
            ' Exactly one trailing delimiter is removed. With delimiter ",", "a,b," becomes "a,b".
            ' A string shorter than the delimiter, or Nothing, makes Substring throw, so the
            ' function returns False and nothing is appended.
            If CurString.Substring(CurString.Length - m_tExport.Delimiter.Length) = m_tExport.Delimiter Then CurString = CurString.Substring(0, CurString.Length - m_tExport.Delimiter.Length)
            ' Lines are separated by vbCrLf, and the first line is stored without a leading break.
            If m_sFullExport = "" Then
                m_sFullExport = CurString
            Else
                m_sFullExport &= vbCrLf & CurString
            End If
            WriteLine = True
        Catch
            Return False
        End Try
    End Function

    '############################################################################ BuildExample ####################################################################
    'Summary: Split up and display a single line of data as an example.
    '############################################################################ BuildExample ####################################################################
    Private Sub BuildExample(ByVal CurString As String)
        Try
            ' The trimming is the same as in WriteLine. If it fails, for example on Nothing,
            ' txtExample keeps its previous text.
            If CurString.Substring(CurString.Length - m_tExport.Delimiter.Length) = m_tExport.Delimiter Then CurString = CurString.Substring(0, CurString.Length - m_tExport.Delimiter.Length)
            txtExample.Text = CurString
        Catch
        End Try
    End Sub

    '############################################################################ IsResponseCorrect ####################################################################
    'Summary: Checks whether a response value counts as correct. Numeric values above 0 are correct. Indeterminates return false as well and are considered skipped.
    '############################################################################ IsResponseCorrect ####################################################################
    Private Function IsResponseCorrect(ByVal value As String) As Boolean
        ' The comparison ignores case because the value is lowered first, so "CORRECT" and
        ' "Correct" both return True.
        Select Case value.ToLower()
            Case "correct"
                Return True
            Case "incorrect"
                Return False
            Case "no value"
                Return False
            Case ""
                Return False
        End Select

        ' Numeric values are compared as Double. "2.5" gives True, while "0" and "-3" give False.
        If IsNumeric(value) Then
            If CDbl(value) > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            ' Nothing returned from a Boolean function becomes False, so any unrecognised
            ' non-numeric text also counts as not correct.
            Return Nothing
        End If
    End Function

End Class
End Namespace
