' Builds the text of a session export from the Reports tab. The ordered items in DataView choose
' the fields of each line, the checked items in QuestionView choose which questions appear, and
' participant and response data fill in the values. BuildExport picks one of three layouts from
' m_tExport and hands each finished line to WriteLine. At the end it puts m_sFullExport, which is
' cleared at the start, into txtExport. In example mode the first line built goes to BuildExample
' instead, and the method returns at once. ReturnAlphaChars turns digit strings into letters.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class frmSessionMgmt
	Inherits System.Windows.Forms.Form
	'This class deals with the majority of form controls on the Reports Tab.

#Region "Export"
	''' <summary>
	''' Item tags drive each line: a numeric tag is a participant field, B an empty field, J a join,
	''' a two-letter tag starting with S a score, and other tags go to GetLine. Each field is
	''' written as qualifier, value, qualifier, delimiter, so a double-quote qualifier and a comma
	''' delimiter turn Ann into "Ann",.
	''' </summary>
	Public Sub BuildExport(ByVal Example As Boolean)
		Dim sScore As String
		Dim bJoinRemoved As Boolean
		Dim sLine As String	' holds the line to be written in the code

		m_sFullExport = ""
		m_bJoin = False
		' When the delimiter is not a format, a numeric delimiter gives a count of spaces: "3"
		' becomes three spaces, and a value CInt cannot convert falls back to one space.
		If Not m_tExport.DelimiterFormat Then
			If IsNumeric(m_tExport.delimiter) Then
				Try
					m_tExport.delimiter = Space(CInt(Val(m_tExport.delimiter)))
				Catch ex As Exception
					m_tExport.delimiter = " "
				End Try
			End If
		End If

		PBar.visible = True
		' The maximum matches the item count so each per-item step fits the bar; with no items,
		' 100 keeps the bar valid.
		If DataView.Items.Count > 0 Then
			PBar.Maximum = DataView.Items.Count
		Else
			PBar.Maximum = 100
		End If

		If m_tExport.Responses Then
			' Horizontal layout writes one line per participant with responses, then one line per
			' checked question.
			If m_tExport.HorizontalResults Then
				Dim sScoreType As String

				'Add Participant responses
				If m_tCurPartList.Participant IsNot Nothing Then    'Is there data to export?
					For Ndx_Line = 0 To UBound(m_tCurPartList.Participant)
						Dim iParticipant As Long = CLng(Ndx_Line) '15.0 cast integer to long
						If Not m_tResponses.PartResps Is Nothing Then
							' Participants with an empty response string are skipped; PartResps is
							' read at the same index as Participant, so it needs at least as many
							' entries.
							If m_tResponses.PartResps(Ndx_Line).Responses <> "" Then
								sLine = ""

								For i = 0 To DataView.Items.Count - 1
									'Update status bar
									PBar.Value = i + 1
									'Build string
									Dim tExportItem As String = ""
									If IsNumeric(DataView.Items(i).Tag) Then
										'15.0 replace string literal "ParticipantID" with constant Devid
										Select Case DataView.Items(i).Text
											' The device ID column reads the participant's ID; any
											' other column is found by its header text through
											' HeaderNameHash.
											Case DISPLAYTEXT("DevID").ToString()
												tExportItem = m_tCurPartList.Participant(Ndx_Line).ID
											Case Else
												tExportItem = m_tCurPartList.Participant(Ndx_Line).Pfields(m_tCurPartList.HeaderNameHash(DataView.Items(i).Text))
										End Select
										' After a join, the field's opening qualifier is already
										' in sLine, so only the join delimiter goes before the
										' value.
										If bJoinRemoved Then
											sLine = sLine & m_tExport.JoinDelimiter & tExportItem & m_tExport.Qualifier & m_tExport.delimiter
										Else
											sLine = sLine & m_tExport.Qualifier & tExportItem & m_tExport.Qualifier & m_tExport.delimiter
										End If
										bJoinRemoved = False
									ElseIf DataView.Items(i).Tag = "B" Then
										'for a blank between questions, add 2 sets of quotes so the results remain in column
										If bJoinRemoved Then
											sLine = sLine & m_tExport.JoinDelimiter & m_tExport.Qualifier & m_tExport.delimiter
										Else
											sLine = sLine & m_tExport.Qualifier & m_tExport.Qualifier & m_tExport.delimiter
										End If
										bJoinRemoved = False
									ElseIf DataView.Items(i).Tag = "J" Then
										bJoinRemoved = True
										If Len(sLine) = 0 Then
											' A join before any item opens the field itself, so
											' the next item adds the join delimiter after the
											' opening qualifier.
											sLine = m_tExport.Qualifier
										Else
											' Trimming the last qualifier and delimiter reopens
											' the previous field. With qualifier " and delimiter ,
											' the line "Ann", becomes "Ann, and a following item
											' Smith with a space join delimiter gives "Ann
											' Smith",.
											sline = sline.substring(0, sLine.Length - Len(m_tExport.qualifier & m_tExport.delimiter))
										End If
									ElseIf DataView.Items(i).Tag = "Sp" Or DataView.Items(i).Tag = "Sl" Or DataView.Items(i).Tag = "Sv" Then
										' The last letter of the tag picks the score kind: p gives
										' percent, l grade and v point total.
										sScoreType = DataView.Items(i).Tag.substring(DataView.Items(i).Tag.length - 1).ToString
										If sScoreType = "p" Then
											sScore = GetScore(Ndx_Line, EXValType._ValsPercent)
										ElseIf sScoreType = "l" Then
											sScore = GetScore(Ndx_Line, EXValType._ValsGrade)
										ElseIf sScoreType = "v" Then
											sScore = GetScore(Ndx_Line, EXValType._ValsTotal)
										End If
										If bJoinRemoved Then
											sLine = sLine & m_tExport.JoinDelimiter & sScore & m_tExport.Qualifier & m_tExport.delimiter
										Else
											sLine = sLine & m_tExport.Qualifier & sScore & m_tExport.Qualifier & m_tExport.delimiter
										End If
										bJoinRemoved = False
									End If
								Next i
								' In example mode only the first participant line with responses
								' is shown, and the method leaves before any question lines.
								If Example Then
									BuildExample(sLine)
									PBar.visible = False
									PBar.Value = 0
									Exit Sub
								Else
									WriteLine(sLine)
								End If
							End If
						End If
					Next
				End If

				'Loop through each question and print the question and Answer if its checked
				For Ndx_Question = 1 To UBound(m_tQnA)
					If QuestionView.Items(Ndx_Question - 1).Checked Then
						sLine = ""
						For i = 0 To DataView.Items.Count - 1
							'Update status bar
							PBar.Value = i + 1

							'Build string
							If Not IsNumeric(DataView.Items(i).Tag) AndAlso DataView.Items(i).Tag.ToString.Substring(0, DataView.Items(i).Tag.length - 1) <> "S" Then
								' The tag minus its last character equals S only for the
								' two-letter score tags, so scores stay out of question lines,
								' while one-letter tags such as Q, A, B and J pass.
								sLine = sLine & GetLine(CStr(DataView.Items(i).Tag), Ndx_Question - 1)
							End If
						Next
						If Example Then
							BuildExample(sLine)
							PBar.visible = False
							PBar.Value = 0
							Exit Sub
						Else
							WriteLine(sLine)
						End If
					End If
				Next
			Else
				' Vertical layout writes the questions first, built from Q and A items only and
				' skipped when nothing was added, then participant lines from every other item.
				If m_tExport.Questions Then
					For Ndx_Question = 1 To UBound(m_tQnA)
						'Build string based on the response summary section of export criteria
						sLine = ""
						If QuestionView.Items(Ndx_Question - 1).Checked Then
							For i = 0 To DataView.Items.Count - 1
								'Build string
								If Not IsNumeric(DataView.Items(i).Tag) Then
									Select Case DataView.Items(i).Tag.ToString
										Case "Q"
											sLine = sLine & GetLine("Q", Ndx_Question - 1)
										Case "A"
											sLine = sLine & GetLine("A", Ndx_Question - 1)
									End Select
								End If
							Next
						End If
						If sLine <> "" Then
							If Example Then
								BuildExample(sLine)
								PBar.Visible = False
								PBar.Value = 0
								Exit Sub
							Else
								WriteLine(sLine)
							End If
						End If
					Next
				End If

				If m_tCurPartList.Participant IsNot Nothing Then
					For Ndx_Line = 0 To UBound(m_tCurPartList.Participant)
						If Not m_tResponses.PartResps Is Nothing Then
							If m_tResponses.PartResps(Ndx_Line).Responses <> "" Then
								sLine = ""
								For Ndx_Txn = 0 To DataView.Items.Count - 1
									'Update status bar
									PBar.Value = Ndx_Txn + 1

									'Build string
									If IsNumeric(DataView.Items(Ndx_Txn).Tag) OrElse
									   (DataView.Items(Ndx_Txn).Tag <> "Q" AndAlso
										DataView.Items(Ndx_Txn).Tag <> "A") Then
										If Not IsNumeric(DataView.Items(Ndx_Txn).Tag) AndAlso
											DataView.Items(Ndx_Txn).Tag = "J" Then
											' m_bJoin is cleared only at the start of BuildExport,
											' so once any join is seen it stays True for the rest
											' of the export.
											m_bJoin = True
											If Len(sLine) = 0 Then
												sLine = m_tExport.Qualifier
											Else
												sline = sline.substring(0, sLine.Length - Len(m_tExport.qualifier & m_tExport.delimiter))
											End If
										Else
											' Here GetLine receives the participant index rather
											' than a question index.
											sLine = sLine & GetLine(CStr(DataView.Items(Ndx_Txn).Tag), CInt(Ndx_Line))
										End If
									End If
								Next
								If Example Then
									BuildExample(sLine)
									PBar.visible = False
									PBar.value = 0
									Exit Sub
								Else
									WriteLine(sLine)
								End If
							End If
						End If
					Next
				End If
			End If
		Else
			'Line by Line Loop
			Dim QuestionsPrinted As Boolean
			' Question lines are written whenever an item's text is the question display text. The
			' participant block runs once, during the first item, so participants come before
			' questions unless that first item is the question item.
			For LineLoop = 1 To DataView.Items.Count
				PBar.Value = LineLoop
				'Build string
				If DataView.Items(LineLoop - 1).Text = DISPLAYTEXT("Ques") Then
					For Ndx_Question = 1 To UBound(m_tQnA)
						If QuestionView.Items(Ndx_Question - 1).Checked Then
							sLine = ""
							For i = 0 To DataView.Items.Count - 1 'for all potential headers....
								If Not IsNumeric(DataView.Items(i).Tag) Then
									If DataView.Items(i).Tag.substring(0, DataView.Items(i).Tag.length - 1) <> "S" Then 'and all the constants that are not scores
										sLine = sLine & GetLine(CStr(DataView.Items(i).Tag), Ndx_Question - 1)
									End If
								End If
							Next
							If Example Then
								BuildExample(sLine)
								PBar.visible = False
								PBar.value = 0
								Exit Sub
							Else
								WriteLine(sLine)
							End If
						End If
					Next
				End If
				If Not QuestionsPrinted Then
					QuestionsPrinted = True
					If m_tCurPartList.Participant IsNot Nothing Then
						For Ndx_Line = 0 To UBound(m_tCurPartList.Participant)
							' HasResponses is checked before PartResps is indexed.
							If m_tResponses.HasResponses AndAlso m_tResponses.PartResps(Ndx_Line).Responses <> "" Then
								sLine = ""
								For i = 1 To DataView.Items.Count
									'Update status bar
									PBar.Value = i

									'Build string
									If Not IsNumeric(DataView.Items(i - 1).Tag) AndAlso
									   Not (DataView.Items(i - 1).Tag = "B" OrElse
										   DataView.Items(i - 1).Tag = "J" OrElse
										   DataView.Items(i - 1).Tag.substring(0, 1) = "S") Then Continue For
									' Items reaching here are numeric fields, blanks, joins or
									' scores; the Continue For above skipped every other constant.
									If Not IsNumeric(DataView.Items(i - 1).Tag) AndAlso
									   DataView.Items(i - 1).Tag = "J" Then
										m_bJoin = True
										If Len(sLine) = 0 Then
											sLine = m_tExport.Qualifier
										Else
											sline = sline.substring(0, sLine.Length - Len(m_tExport.qualifier & m_tExport.delimiter))
										End If
									Else
										sLine = sLine & GetLine(CStr(DataView.Items(i - 1).Tag), CInt(Ndx_Line))
									End If
								Next
								If Example Then
									BuildExample(sLine)
									PBar.visible = False
									PBar.value = 0
									Exit Sub
								Else
									WriteLine(sLine)
								End If
							End If
						Next
					End If
				End If
			Next
		End If
		'15.1.1 - Fixed: Blank lines being inserted in the export file when not selected in options
		If Not Example Then
			'Write extra info that was selected during incremental export to file.
			Dim sExtraExportInfo As String = ConvertGridToString
			' The grid text goes in front only when headers are wanted and it holds more than line
			' breaks.
			txtExport.text = IIf(m_tExport.IncludeHeaders AndAlso sExtraExportInfo.Replace(vbCrLf, "") <> "", sExtraExportInfo, "") + m_sFullExport
		End If

		PBar.visible = False
		PBar.value = 0
	End Sub

	''' <summary>
	''' Maps digits to letters one character at a time. Zero-based maps 0 to A through 9 to J;
	''' otherwise 1 is A through 9 is I, and 0 is J. "10" is replaced first so that it becomes a
	''' single J, not AJ, and "3" gives C.
	''' </summary>
	Private Function ReturnAlphaChars(ByVal str As String, ByVal zerobased As Boolean) As Object
		If zerobased Then
			Return str.Replace("0", "A").Replace("1", "B").Replace("2", "C").Replace("3", "D").Replace("4", "E").Replace("5", "F").Replace("6", "G").Replace("7", "H").Replace("8", "I").Replace("9", "J")
		Else
			Return str.Replace("10", "J").Replace("0", "J").Replace("1", "A").Replace("2", "B").Replace("3", "C").Replace("4", "D").Replace("5", "E").Replace("6", "F").Replace("7", "G").Replace("8", "H").Replace("9", "I")
		End If
	End Function

#End Region

#Region "ControlObjects"

#End Region

End Class
End Namespace
