' Builds an Excel workbook through COM automation that lists, for each participant of a session,
' the questions asked, the correct answers, that participant's responses, optional response times,
' and a percentage score. Data flows from TPSession.xml in the given folder through FillPartInfo
' into a participant list and through FillReportInfo into per-device response records, which
' ExcelResByPart then walks in participant order. The first participant with responses on a sheet
' gets a full question block built from the XML. Later participants on that sheet copy that block
' and fill only the answer, time and score cells at stored row offsets. The workbook is then shown
' to the user or, when bundled, saved into the bundle folder and closed, and COM objects are
' released on the normal, cancel and error paths.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.IO

Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices


Partial Public Module ReportingMethods

	''' <summary>
	''' Path is a folder, not a file: TPSession.xml is read from inside it. Bundled decides the
	''' ending: False leaves Excel open and visible, True saves the workbook under the bundle number
	''' and quits Excel.
	''' </summary>
	Public Sub ExcelResByPart(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
		' A new Excel instance is started on each call. It is released in the Finally block, or
		' earlier on cancel; after a cancel, oExcel is Nothing and the Finally block skips its
		' cleanup.
		Dim oExcel As Excel.Application = New Excel.ApplicationClass
		Dim currentSheet As Excel.Worksheet
		Dim r1 As Excel.Range
		Dim r2 As Excel.Range

		Dim bEndPointCol As Boolean
		Dim bAddedDesc As Boolean
		Dim bAnonymous As Boolean

		Dim bFoundResps As Boolean
		Dim sPartName As String
		Dim lTimes() As Long
		Dim iQuesRow() As Integer
		Dim vers As Integer
		Dim iExtraRows As Integer

		' May need to change display language
		Dim changedDisplayCulture As Boolean = TPReportsOther.SetCulture(oExcel.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

		' Filled by FillPartInfo only when it reports no participants. Its Participant array
		' drives the main loop, and HeaderNameHash maps localized column titles to field indexes
		' in each participant's Pfields.
		Dim partList As TPReportsOther.ParticipantList

		Dim xmlDoc As New System.Xml.XmlDocument
		Dim dr As System.Xml.XmlElement
		Dim xQuestions As System.Xml.XmlElement
		Dim xAnswer As System.Xml.XmlElement
		Dim xQuestion As System.Xml.XmlElement

		Dim ansArr() As String
		Dim resArr() As String
		' Index of the worksheet being written. It starts at the first sheet and grows by one each
		' time a sheet runs out of rows on Excel versions whose sheets stop at 65536 rows.
		Dim i As Integer = 1
		Dim point As Double, text As String
		Dim lElapsed As Long
		Dim n As Integer
		' Row of the score line in the first full question block on the current sheet. Since that
		' block starts at row 7, iGrpPartMax - 6 is its height and A7:G(iGrpPartMax) is what later
		' participants copy. It is zero until that block exists.
		Dim iGrpPartMax As Integer
		' Counts participants that pass the HasResponses check, so default names such as Part 3
		' follow that order, including participants whose response string turns out empty.
		Dim ctr As Integer
		Dim PartResps As TPReportsOther.ReportInfo
		Dim k2 As Integer
		Dim row As Integer
		Dim startY As Integer
		Dim iAns As Integer

		' The wait cursor is set back to the default in the Finally block and on the cancel path.
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

		' The outer Try makes sure Excel is quit on an error and that COM references, cursor and
		' culture are restored in Finally.
		Try
		Try
			' A load failure is shown to the user and Excel is quit. xmlDoc is set to Nothing, so
			' the whole report body below is skipped while Finally still cleans up.
			xmlDoc.Load(Path & "\TPSession.xml")
		Catch ex As Exception
			Language.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
			oExcel.Quit()
			xmlDoc = Nothing
		End Try
		If Not xmlDoc Is Nothing Then
			' Participants are read from the same session document when none are present yet.
			If Not partList.HasParticipants Then
				FillPartInfo(partList, xmlDoc)
			End If
			Dim sSheetName As String
			Dim sSheet1Name As String
			Dim sSheet2Name As String
			Dim sSheet3Name As String


			' The new workbook's first sheet becomes the report sheet under the checked localized
			' name. The second and third sheets, if the default workbook has them, are hidden and
			' shown again only when rows overflow onto them.
			oExcel.Workbooks.Add()
			sSheetName = CheckReportNameLength(CType(Language.DISPLAYTEXT("ResByPart"), String))
			For iSheet As Integer = 1 To oExcel.ActiveWorkbook.Sheets.Count
				Select Case iSheet
					Case 1
						sSheet1Name = oExcel.ActiveWorkbook.Sheets(iSheet).name
						oExcel.ActiveWorkbook.Sheets(sSheet1Name).Name = sSheetName
					Case 2
						sSheet2Name = oExcel.ActiveWorkbook.Sheets(iSheet).name
						oExcel.ActiveWorkbook.Sheets(sSheet2Name).Visible = False
					Case 3
						sSheet3Name = oExcel.ActiveWorkbook.Sheets(iSheet).name
						oExcel.ActiveWorkbook.Sheets(sSheet3Name).Visible = False
				End Select
			Next

			' Version is a string such as 12.0, so Val gives its major number. For Excel 12 and
			' later, the workbook's compatibility check is turned off, so saving does not run that
			' check.
			If Val(oExcel.Version) > 11 Then
				oExcel.ActiveWorkbook.CheckCompatibility = False
			End If

			currentSheet = oExcel.ActiveWorkbook.Sheets(sSheetName)
			If Not frmMain.m_bRightToLeft Then
				currentSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
			Else
				currentSheet.Cells.HorizontalAlignment = Excel.Constants.xlRight
			End If
			SetExcelFontFormat(currentSheet)
			' Every cell is formatted as text ("@"), so responses such as 1/2 are stored as typed
			' and not converted by Excel.
			currentSheet.Cells.NumberFormat = "@"

			' Rows 1, 3 and 4 hold the title, session name and creation time. Row 5 stays empty,
			' and participant headers start at row 6.
			r1 = currentSheet.Range("A1:H1")
			With r1
				.HorizontalAlignment = Excel.Constants.xlCenter
				.Merge()
				.FormulaR1C1 = Language.DISPLAYTEXT("ResPartTitle")
				.Font.Bold = True
			End With

			r1 = currentSheet.Range("A3:I3")
			With r1
				If Not frmMain.m_bRightToLeft Then
					.HorizontalAlignment = Excel.Constants.xlLeft
				Else
					.HorizontalAlignment = Excel.Constants.xlRight
				End If
				.Merge()
				.FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
				.Font.Bold = True
			End With

			r1 = currentSheet.Range("A4:I4")
			With r1
				If Not frmMain.m_bRightToLeft Then
					.HorizontalAlignment = Excel.Constants.xlLeft
				Else
					.HorizontalAlignment = Excel.Constants.xlRight
				End If
				.Merge()
				.FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
				.Font.Bold = True
			End With

			If partList.HasParticipants Then
				m_frmMain.PBar.Value = 0
				' FillReportInfo builds one response record per device in PartResps. The
				' answer-letter option follows the state of the main form's checkbox.
				FillReportInfo(PartResps, xmlDoc, True, partList, frmMain.chkAnsLetters.CheckState <> System.Windows.Forms.CheckState.Unchecked, False)
				row = 6
				' Column H (8) receives responses and the score line. It starts at width 20 and is
				' autofitted when a sheet is left or the report ends.
				currentSheet.Columns(8).ColumnWidth = 20

				m_frmMain.PBar.Maximum = partList.Participant.Length

				For iParticipant As Integer = 0 To UBound(partList.Participant) Step 1

					m_frmMain.PBar.Value = iParticipant
					' DoEvents lets the form repaint and register a cancel request, which is
					' polled through m_bCancelReport just below.
					System.Windows.Forms.Application.DoEvents()

					' Cancel closes the workbook unsaved, releases the COM objects and restores
					' cursor and culture here. oExcel is set to Nothing, so the Finally block,
					' which still runs on Exit Sub, skips a second release.
					If m_bCancelReport Then
						m_bCancelReport = False
						oExcel.ActiveWorkbook.Close(False)
						oExcel.Quit()
						m_frmMain.PBar.Value = 0
						Call ReleaseCOMObjects(r1)
						Call ReleaseCOMObjects(currentSheet)
						Call ReleaseCOMObjects(oExcel)
						r1 = Nothing
						currentSheet = Nothing
						oExcel = Nothing
						xQuestions = Nothing
						dr = Nothing
						xQuestion = Nothing
						xAnswer = Nothing
						xmlDoc = Nothing
						System.GC.Collect()
						System.Windows.Forms.Cursor.Current = Cursors.Default
						If changedDisplayCulture Then RestoreCulture()
						Exit Sub
					End If

					' Matches the participant to a response record by ID. IndexOf gives -1 when
					' the device has no record, and such participants are left out of the report.
					k2 = CType(PartResps.DeviceIDList.IndexOf(partList.Participant(iParticipant).ID), Integer)
					If k2 >= 0 Then
						If PartResps.HasResponses Then 'if question is not a statement (i.e. has a response)

							ctr += 1
							' Only participants with a non-empty response string get a block and
							' set bFoundResps; the others still advance ctr.
							If PartResps.PartResps(k2).Responses <> "" Then

								bFoundResps = True

								' Responses arrive as one string with a delimiter token between
								' questions. The token becomes a tab so Split can cut on it, and
								' the stored placeholders are turned back into semicolon, comma
								' and slash for display.
								PartResps.PartResps(k2).Responses = Replace(PartResps.PartResps(k2).Responses, "^/*|_DELIM4_|", vbTab)
								PartResps.PartResps(k2).Responses = Replace(PartResps.PartResps(k2).Responses, "¤", ";")
								PartResps.PartResps(k2).Responses = Replace(PartResps.PartResps(k2).Responses, "§", ",")
								PartResps.PartResps(k2).Responses = Replace(PartResps.PartResps(k2).Responses, "¬", "/")
								PartResps.PartResps(k2).Responses = Replace(PartResps.PartResps(k2).Responses, "|smicln|", ";")
								PartResps.PartResps(k2).Responses = Replace(PartResps.PartResps(k2).Responses, "|cma|", ",")
								PartResps.PartResps(k2).Responses = Replace(PartResps.PartResps(k2).Responses, "|slsh|", "/")

								ansArr = Split(PartResps.PartResps(k2).Responses, vbTab)
								' Response times use the same delimiter token and are split
								' without decoding, giving one tick value per position in ansArr.
								resArr = Split(PartResps.PartResps(k2).ResponseTimes, "^/*|_DELIM4_|")
								point = 0
								sPartName = ""
								' Named lists show the First then Last name, looked up through the
								' localized header titles. A blank result falls back to, for
								' example, Part 3 (ID), while anonymous lists show only Part 3
								' without the ID.
								If Not partList.Anonymous Then
									If partList.HeaderNameHash.Contains(Language.DISPLAYTEXT("First Name")) Then
										If partList.Participant(iParticipant).Pfields(partList.HeaderNameHash(Language.DISPLAYTEXT("First Name"))) IsNot Nothing Then
											If partList.Participant(iParticipant).Pfields(partList.HeaderNameHash(Language.DISPLAYTEXT("First Name"))) <> "" Then
												sPartName = partList.Participant(iParticipant).Pfields(partList.HeaderNameHash(Language.DISPLAYTEXT("First Name")))
											End If
										End If
									End If
									If partList.HeaderNameHash.Contains(Language.DISPLAYTEXT("Last Name")) Then
										If partList.Participant(iParticipant).Pfields(partList.HeaderNameHash(Language.DISPLAYTEXT("Last Name"))) IsNot Nothing Then
											If partList.Participant(iParticipant).Pfields(partList.HeaderNameHash(Language.DISPLAYTEXT("Last Name"))) <> "" Then
												sPartName = sPartName & " " & partList.Participant(iParticipant).Pfields(partList.HeaderNameHash(Language.DISPLAYTEXT("Last Name")))
											End If
										End If
									End If
									If Replace(sPartName, " ", "") = "" Then
										sPartName = Language.DISPLAYTEXT("Part") & " " & ctr & " (" & partList.Participant(iParticipant).ID & ")"
									End If
								Else
									sPartName = Language.DISPLAYTEXT("Part") & " " & ctr
								End If

								' Takes the major version from the version string, so 11.0 gives
								' 11. Assigning the string to an Integer relies on Option Strict
								' Off.
								vers = oExcel.Version.Remove(oExcel.Version.IndexOf("."))
								' The block stays on the current sheet when Excel is past version
								' 11 or when another block of up to iGrpPartMax rows still fits
								' under 65536. Otherwise the Else branch moves to a new sheet.
								If row + iGrpPartMax + 1 <= 65536 OrElse vers > 11 Then
									' Participant header band: the name is merged across A to F,
									' with Resps over column H and Times over column J when times
									' are shown.
									r1 = currentSheet.Range("A" & row & ":F" & row)
									With r1
										.NumberFormat = "@"
										.HorizontalAlignment = Excel.Constants.xlCenter
										.Merge()
										.FormulaR1C1 = sPartName
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Font.Bold = True
										.Interior.ColorIndex = 24
									End With
									r1 = currentSheet.Range("H" & row & ":H" & row)
									With r1
										.HorizontalAlignment = Excel.Constants.xlCenter
										.FormulaR1C1 = Language.DISPLAYTEXT("Resps")
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Font.Bold = True
										.Interior.ColorIndex = 24
									End With
									' The same gbShowTimes flag decides whether time cells and the
									' time total are written further down.
									If gbShowTimes Then
										r1 = currentSheet.Range("J" & row & ":J" & row)
										With r1
											.HorizontalAlignment = Excel.Constants.xlCenter
											.FormulaR1C1 = Language.DISPLAYTEXT("Times")
											.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
											.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
											.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
											.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
											.Font.Bold = True
											.Interior.ColorIndex = 24
										End With
									End If


									' The participant's block starts on the row below its header.
									row = row + 1
								Else
									' Clearing bAddedDesc makes the new sheet get a full question
									' block rebuilt from the XML, because the copy source
									' A7:G(iGrpPartMax) lives on the previous sheet.
									bAddedDesc = False
									i = i + 1
									' Uses the hidden default sheets first and adds a sheet at the
									' end only when sheet i does not exist yet.
									If oExcel.ActiveWorkbook.Sheets.Count < i Then
										oExcel.ActiveWorkbook.Sheets.Add(After:=oExcel.ActiveWorkbook.Sheets(oExcel.ActiveWorkbook.Sheets.Count))
									End If
									' Autofits column H of the sheet being left before switching
									' to sheet i.
									currentSheet.Columns("H").Autofit()
									oExcel.ActiveWindow.DisplayGridlines = False

									currentSheet = oExcel.ActiveWorkbook.Sheets(i)
									oExcel.ActiveWorkbook.Sheets(i).Visible = True
									oExcel.Worksheets(i).Select()
									oExcel.ActiveWindow.DisplayGridlines = False

									If Not frmMain.m_bRightToLeft Then
										currentSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
									Else
										currentSheet.Cells.HorizontalAlignment = Excel.Constants.xlRight
									End If
									' Overflow sheets are named by their index followed by three
									' dots, for example 2..., and repeat the title rows of the
									' first sheet.
									currentSheet.Name = i & "..."
									SetExcelFontFormat(currentSheet)
									currentSheet.Cells.NumberFormat = "@"

									r1 = currentSheet.Range("A1:H1")
									With r1
										.HorizontalAlignment = Excel.Constants.xlCenter
										.Merge()
										.FormulaR1C1 = Language.DISPLAYTEXT("ResPartTitle")
										.Font.Bold = True
									End With

									r1 = currentSheet.Range("A3:I3")
									With r1

										If Not frmMain.m_bRightToLeft Then
											.HorizontalAlignment = Excel.Constants.xlLeft
										Else
											.HorizontalAlignment = Excel.Constants.xlRight
										End If
										.Merge()
										.FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
										.Font.Bold = True
									End With

									r1 = currentSheet.Range("A4:I4")
									With r1
										If Not frmMain.m_bRightToLeft Then
											.HorizontalAlignment = Excel.Constants.xlLeft
										Else
											.HorizontalAlignment = Excel.Constants.xlRight
										End If
										.Merge()
										.FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
										.Font.Bold = True
									End With

									' Restarts at row 6 so the new sheet's layout matches the
									' row-7 origin that the iQuesRow offsets assume.
									row = 6

									r1 = currentSheet.Range("A" & row & ":F" & row)
									With r1
										.NumberFormat = "@"
										.HorizontalAlignment = Excel.Constants.xlCenter
										.Merge()
										.FormulaR1C1 = sPartName
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Font.Bold = True
										.Interior.ColorIndex = 24
									End With
									r1 = currentSheet.Range("H" & row & ":H" & row)
									With r1
										.HorizontalAlignment = Excel.Constants.xlCenter
										.FormulaR1C1 = Language.DISPLAYTEXT("Resps")
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Font.Bold = True
										.Interior.ColorIndex = 24
									End With
									If gbShowTimes Then
									r1 = currentSheet.Range("J" & row & ":J" & row)
									With r1
										.HorizontalAlignment = Excel.Constants.xlCenter
										.FormulaR1C1 = Language.DISPLAYTEXT("Times")
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
										.Font.Bold = True
										.Interior.ColorIndex = 24
									End With
									End If
									row = row + 1
								End If
								lElapsed = 0

								'Print choices answered
								If bAddedDesc Then
									' Later participants on the same sheet copy the questions and
									' correct answers from A7:G(iGrpPartMax) to the current row.
									' Each answer then goes in column H at row plus that
									' question's offset. For example, if the first block spans
									' rows 7-12 and this block starts at 15, offset 3 lands in
									' H18.
									currentSheet.Cells.Range("A" & 7 & ":G" & iGrpPartMax).Copy(currentSheet.Cells.Range("A" & row))
									' Answers are written only when there are at least as many
									' answers as question rows; otherwise column H stays blank for
									' this participant.
									If UBound(iQuesRow) <= UBound(ansArr) Then
										For iAns = 0 To UBound(iQuesRow)
											currentSheet.Cells(row + iQuesRow(iAns), 8).formular1c1 = ansArr(iAns)
											If gbShowTimes Then
												' Elapsed time is the response ticks minus the
												' question's start ticks. A negative value shows a
												' dash and adds nothing to point, which sums the
												' seconds of valid times.
												lElapsed = CLng(Val(resArr(iAns))) - lTimes(iAns)
												currentSheet.Cells(row + iQuesRow(iAns), 10).formular1c1 = IIf(lElapsed < 0, "-", ReturnSecondsFromTicks(lElapsed))
												point = point + IIf(lElapsed >= 0, ReturnSecondsFromTicks(lElapsed), 0)
											End If
										Next
									End If
									startY = row
									' Moves past the copied block. With iGrpPartMax 12 and a block
									' starting at 15, row becomes 21, and the score goes on row
									' 20, which is the copy of the first block's score line.
									row = row + iGrpPartMax - 6
									' GradedQuesCnt is used directly as a condition, so zero
									' graded questions skips the score and the division. For
									' example, CTotal 3 of 4 gives 75%.
									If PartResps.GradedQuesCnt Then
										currentSheet.Cells(row - 1, 8).formular1c1 = Math.Round((PartResps.PartResps(k2).CTotal / PartResps.GradedQuesCnt) * 100, 2) & "%"
										currentSheet.Cells(row - 1, 8).Font.Bold = True
										If gbShowTimes Then
											currentSheet.Cells(row - 1, 10).formular1c1 = point
											currentSheet.Cells(row - 1, 10).Font.Bold = True
										End If
									End If
									' Participants not marked as attended get font colour index 48
									' from their header row down to the score row.
									If Not partList.Participant(iParticipant).Attended Then
										currentSheet.Range("A" & (startY - 1) & ":H" & (row - 1)).Font.ColorIndex = 48
									End If
									' Leaves one empty row before the next participant's header.
									row = row + 1
								Else
									' First participant on a sheet: the question block is built
									' from the XML, starting on the row below the header, which is
									' row 7 on every sheet.
									startY = row
									xQuestions = CType(xmlDoc.DocumentElement.SelectSingleNode("questions"), System.Xml.XmlElement)
									If Not xQuestions Is Nothing Then
										n = 0

										For Each xQuestion In xQuestions.ChildNodes
											' iQuesRow and lTimes grow for each question, but n
											' advances only for written questions. A skipped
											' question's slot is overwritten by the next one, and
											' the trim to n - 1 after the loop drops any leftover.
											ReDim Preserve iQuesRow(n)
											ReDim Preserve lTimes(n)
											' starttime is read for every question before any
											' check, so a question lacking a responses element or
											' that attribute raises an exception, which the outer
											' Catch handles by quitting Excel and rethrowing.
											lTimes(n) = CType(xQuestion.SelectSingleNode("responses").Attributes("starttime").Value, Long)
											' Questions whose responses element has no children
											' get no row and do not advance n.
											If xQuestion.SelectSingleNode("responses").ChildNodes.Count > 0 Then
												' A missing or unparsable anonymous attribute counts
												' as not anonymous.
												Try
													bAnonymous = CBool(xQuestion.GetAttribute("anonymous"))
												Catch exb As Exception
													bAnonymous = False
												End Try
												If Not bAnonymous Then
													text = Replace(xQuestion.SelectSingleNode("text").InnerText, vbVerticalTab, "")
													text = Replace(text, vbTab, "  ")
													RemoveVBChars(text)
													' Long text gets extra merged rows. CInt(Len / 65)
													' rounds to the nearest integer, so 140 characters
													' give 2 extra rows (a three-row range), while 97
													' characters give 1.
													If Len(text) > 65 Then
														iExtraRows = CInt(Len(text) / 65)
														r1 = currentSheet.Range("A" & row & ":F" & iExtraRows + row)
														row = row + iExtraRows
													Else
														r1 = currentSheet.Range("A" & row & ":F" & row)
													End If
													With r1
														If Not frmMain.m_bRightToLeft Then
															.HorizontalAlignment = Excel.Constants.xlLeft
														Else
															.HorizontalAlignment = Excel.Constants.xlRight
														End If
														.VerticalAlignment = Excel.Constants.xlBottom
														.WrapText = True
														.MergeCells = False
														.Merge()
														' Questions are numbered n + 1 by written position,
														' so skipped questions leave no gaps in the
														' numbering.
														.FormulaR1C1 = (CType(n + 1, String) & ") " & text.Replace(vbVerticalTab, "").Replace(vbTab, "  "))
													End With

													' Stores the offset from row 7 to the question's
													' last row, since row already includes any extra
													' rows. The answer in column H therefore sits beside
													' the bottom-aligned end of the text.
													iQuesRow(n) = row - 7
													row = row + 1
													If xQuestion.SelectSingleNode("answers") IsNot Nothing Then
														For Each xAnswer In xQuestion.SelectSingleNode("answers")
															' Only correct answers are listed under the
															' question, in columns B to F: a value of correct in
															' any letter case, or a numeric value above zero.
															If LCase(xAnswer.GetAttribute("value")) = "correct" OrElse
															   (IsNumeric(xAnswer.GetAttribute("value")) AndAlso
																Val(xAnswer.GetAttribute("value")) > 0) Then
																text = xAnswer.SelectSingleNode("text").InnerText.Replace(vbCrLf, " ")
																'The above line needs to be added to replace the line feed character in the text node.
																If Len(text) > 65 Then
																	iExtraRows = CInt(Len(text) / 65)
																	r1 = currentSheet.Range("B" & row & ":F" & iExtraRows + row)
																	row = row + iExtraRows
																Else
																	r1 = currentSheet.Range("B" & row & ":F" & row)
																End If
																With r1
																	If Not frmMain.m_bRightToLeft Then
																		.HorizontalAlignment = Excel.Constants.xlLeft
																	Else
																		.HorizontalAlignment = Excel.Constants.xlRight
																	End If
																	.VerticalAlignment = Excel.Constants.xlBottom
																	.MergeCells = False
																	.WrapText = True
																	.Merge()
																	.FormulaR1C1 = text
																End With

																row = row + 1
															End If
														Next
													End If
													' Set once any question is written, so following
													' participants on this sheet copy this block instead
													' of rebuilding it.
													bAddedDesc = True
													n = n + 1
												Else
													' An anonymous question drops the slot just added
													' and is neither shown nor counted in n.
													ReDim Preserve iQuesRow(UBound(iQuesRow) - 1)
												End If
											End If
										Next
										' Trims the array to the written questions. With none
										' written it becomes empty, and no answers are placed.
										ReDim Preserve iQuesRow(n - 1)
									End If
									If UBound(iQuesRow) <= UBound(ansArr) Then
										For iAns = 0 To UBound(iQuesRow)
											' Offsets are added to 7 here instead of to row,
											' because this block itself starts at row 7.
											currentSheet.Cells(iQuesRow(iAns) + 7, 8).formular1c1 = ansArr(iAns)
											If gbShowTimes Then
												lElapsed = CLng(Val(resArr(iAns))) - lTimes(iAns)
												currentSheet.Cells(iQuesRow(iAns) + 7, 10).formular1c1 = IIf(lElapsed < 0, "-", ReturnSecondsFromTicks(lElapsed))
												point = point + IIf(lElapsed >= 0, ReturnSecondsFromTicks(lElapsed), 0)
											End If
										Next
									End If
									' The score line is the row after the last question or answer
									' line: the percentage goes in column H and the time total in
									' column J.
									If PartResps.GradedQuesCnt Then
										currentSheet.Cells(row, 8).formular1c1 = Math.Round((PartResps.PartResps(k2).CTotal / PartResps.GradedQuesCnt) * 100, 2) & "%"
										currentSheet.Cells(row, 8).Font.Bold = True
										If gbShowTimes Then
											currentSheet.Cells(row, 10).formular1c1 = point
											currentSheet.Cells(row, 10).Font.Bold = True
										End If
									End If
									If Not partList.Participant(iParticipant).Attended Then
										currentSheet.Range("A" & startY - 1 & ":H" & row).Font.ColorIndex = 48
									End If
									' Leaves one empty row and records the score row as
									' iGrpPartMax. For example, a score on row 12 gives
									' iGrpPartMax 12 and puts the next header on row 14.
									row = row + 2
									iGrpPartMax = row - 2
								End If

								' Optional page break at the row where the next participant's
								' header will start.
								If m_frmMain.ChkPrintPageBreaks.Checked Then
									oExcel.ActiveWindow.SelectedSheets.HPageBreaks.Add(currentSheet.Rows(row))
								End If
							End If
						End If
					End If
				Next iParticipant

				' Autofits columns H and J of the last sheet written; column J is autofitted only
				' here.
				currentSheet.Columns("H").Autofit()
				currentSheet.Columns("J").Autofit()
				If bEndPointCol Then r2.Font.ColorIndex = 48

				' When no participant had a non-empty response string, a notice goes into row 7 of
				' the current sheet.
				If Not bFoundResps Then
					r1 = currentSheet.Range("A7:I7")
					With r1
						If Not frmMain.m_bRightToLeft Then
							.HorizontalAlignment = Excel.Constants.xlLeft
						Else
							.HorizontalAlignment = Excel.Constants.xlRight
						End If
						.Merge()
						.FormulaR1C1 = Language.DISPLAYTEXT("NoRespInPart")
						.Font.Bold = True
						.Font.ColorIndex = 9
					End With
				End If
				currentSheet.Cells(1, 1).Select()
				' Tags the workbook with a custom document property holding the localized report
				' type.
				oExcel.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("ResByPart"))
				oExcel.ActiveWindow.DisplayGridlines = False

				' Bundled runs save by Excel version: before 12 as .xls in the default format, 12
				' or later in compatibility mode as .xls with the Excel 8 format, otherwise as
				' .xlsx. Every file is named by m_iReportBundNum in the bundle folder.
				If Not Bundled Then
					'If executing from the chart, make excel visible.
					oExcel.Visible = True
				Else
					'Save bundled sheets
					If Val(oExcel.Version) < 12 OrElse oExcel.ActiveWorkbook.Excel8CompatibilityMode = True Then
						'excel2003 or compatibility is true
						If Val(oExcel.Version) < 12 Then
							'excel2003 or compatibility is true
							oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", ,,,,, Excel.XlSaveAsAccessMode.xlNoChange)
						Else
							'excel2007 and compatibility is true
							oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", Excel.XlFileFormat.xlExcel8,,,,, Excel.XlSaveAsAccessMode.xlNoChange)
						End If
					Else ' excel2007 or newer
						oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xlsx",,,,,, Excel.XlSaveAsAccessMode.xlNoChange)
					End If
					' Excel is quit right after saving, so a bundled run leaves no open instance;
					' COM release follows in Finally.
					oExcel.ActiveWorkbook.Close()
					oExcel.Quit()
				End If
			Else
				'no participants to report
				r1 = currentSheet.Range("A7:I7")
				' With no participants, only this notice is written to row 7. The workbook is then
				' tagged, shown or saved the same way as a full report.
				With r1
					If Not frmMain.m_bRightToLeft Then
						.HorizontalAlignment = Excel.Constants.xlLeft
					Else
						.HorizontalAlignment = Excel.Constants.xlRight
					End If
					.Merge()
					.FormulaR1C1 = Language.DISPLAYTEXT("PListNoPart")
					.Font.Bold = True
					.Font.ColorIndex = 9
				End With
				currentSheet.Cells(1, 1).Select()
				oExcel.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("ResByPart"))
				oExcel.ActiveWindow.DisplayGridlines = False
				If Not Bundled Then
					'If executing from the chart, make excel visible.
					oExcel.Visible = True
				Else
					'Save bundled sheets
					If Val(oExcel.Version) < 12 OrElse oExcel.ActiveWorkbook.Excel8CompatibilityMode = True Then
						'excel2003 or compatibility is true
						If Val(oExcel.Version) < 12 Then
							'excel2003 or compatibility is true
							oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", ,,,,, Excel.XlSaveAsAccessMode.xlNoChange)
						Else
							'excel2007 and compatibility is true
							oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", Excel.XlFileFormat.xlExcel8,,,,, Excel.XlSaveAsAccessMode.xlNoChange)
						End If
					Else ' excel2007 or newer
						oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xlsx",,,,,, Excel.XlSaveAsAccessMode.xlNoChange)
					End If
					oExcel.ActiveWorkbook.Close()
					oExcel.Quit()
				End If
			End If
		End If

		Catch
			' DisplayAlerts is turned off so Quit does not wait on a prompt about the unsaved
			' workbook. The exception is rethrown to the caller after Finally runs.
			If oExcel IsNot Nothing Then
				oExcel.DisplayAlerts = False
				oExcel.Quit()
			End If
			Throw
		Finally
		' Skipped after a cancel, which has already released everything and set oExcel to Nothing.
		' Cursor and culture are restored only inside this check.
		If oExcel IsNot Nothing Then
		m_frmMain.PBar.Value = 0
		' Releases the last range, the current sheet and the application, then drops the XML
		' references and forces a collection before restoring the cursor and culture.
		Call ReleaseCOMObjects(r1)
		Call ReleaseCOMObjects(currentSheet)
		Call ReleaseCOMObjects(oExcel)
		r1 = Nothing
		currentSheet = Nothing
		oExcel = Nothing
		xQuestions = Nothing
		dr = Nothing
		xQuestion = Nothing
		xAnswer = Nothing
		xmlDoc = Nothing
		System.GC.Collect()
		System.Windows.Forms.Cursor.Current = Cursors.Default
		If changedDisplayCulture Then RestoreCulture()
		End If
		End Try

	End Sub

End Module
