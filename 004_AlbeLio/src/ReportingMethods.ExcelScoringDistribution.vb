' Builds a scoring distribution report in a new Excel workbook from the session XML file found in
' the folder Path. The first default sheet is renamed and gets a title header, a table of attended
' participants grouped by how many graded questions they answered correctly, and a per-question
' table whose row layout depends on each question's type attribute. Participant and score data
' come from FillPartInfo and FillReportInfo, while per-question counts are tallied here from the
' response elements. A progress bar advances per question, and pumping UI messages lets
' m_bCancelReport abort the run and discard the workbook. Bundled runs save the file and quit
' Excel; other runs leave Excel visible.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO

Partial Public Module ReportingMethods
#Region "Excel Reports"

    ''' <summary>
    ''' Path names a folder, not a file; the session XML is loaded from a fixed file name inside it.
    ''' When Bundled is False, the finished workbook stays open in a visible Excel window for the
    ''' user. When it is True, the workbook is saved under the bundle folder and Excel is quit. The
    ''' exit paths for a load failure, a user cancel and a normal finish all reset the progress bar,
    ''' release the COM references and restore the culture when it was changed.
    ''' </summary>
    Public Sub ExcelScoringDistribution(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' A new Excel instance is started for each call. Instances started through automation are
        ' hidden, which is why the non-bundled path sets Visible at the end.
        Dim objApp As New Excel.Application
        Dim objSheet As Excel.Worksheet
        ' For each block, objRange and objCells point to the same Range. objCells is cleared after
        ' every block, while objRange keeps the last range and is the one released at the end.
        Dim objCells As Excel.Range
        Dim objRange As Excel.Range
        Dim bSetCulture As Boolean
        Dim Doc As XmlDocument
        Dim Quesions As XmlElement
        Dim Question As XmlElement
        Dim Answer As XmlElement
        Dim AnsChoice As XmlElement
        Dim Response As XmlElement
        ' The culture is set from Excel's user interface language before any sheet text is
        ' written. The returned flag is kept so that both the cancel path and the normal end call
        ' RestoreCulture only when it is True.
        bSetCulture = SetCulture(objApp.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI))
        Doc = New XmlDocument
        Try
            ' A load failure is reported, Excel is quit and Doc is cleared, which skips all sheet
            ' building. The references still go through the common cleanup below.
            Doc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            ' The full exception text goes to the user, and no sheet content is written for this
            ' run.
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Doc = Nothing
            objApp.Quit()
        End Try
        ' Everything up to the save or display step runs only when the file loaded. The cleanup
        ' after this block runs in either case.
        If Not Doc Is Nothing Then
            ' When the root has no questions child, Quesions is Nothing and the sheet gets only
            ' its title rows before it is saved or shown.
            Quesions = Doc.DocumentElement.SelectSingleNode("questions")
            ' Both are declared without New and filled below. FillPartInfo builds the participant
            ' list from Doc, and FillReportInfo uses that list to supply PartResps, with Attended
            ' and CTotal, and GradedQuesCnt.
            Dim rInfo As TPReportsOther.ReportInfo
            Dim pList As TPReportsOther.ParticipantList
            Dim bZeroBased As Boolean
            Dim bNumResp As Boolean
            Dim ReportName As String
            Dim strName As String
            Dim lnCnt As Integer
            Dim lnCount As Integer
            Dim lnParts As Integer
            Dim lnPosition As Integer
            Dim lnTotParts As Integer
            Dim lnAnsInt As Integer
            Dim DevID As String
            Dim strTemp As String
            Dim strChar As String
            ' One counting array is reused throughout. It serves first as the score histogram
            ' indexed by correct-answer total, then per question as counts indexed by answer
            ' digit, by number of matched positions or by keyword index. Each use resizes it with
            ' ReDim without Preserve, which also zeroes it.
            Dim lnAnsPtr() As Integer
            Dim sKeyWords() As String
            Dim lnTemp As Integer
            Dim lnCorr As Integer
            Dim sAns As String
            Dim lnNumOthers As Integer
            ' For fill-in questions this holds the split keyword list. It is upper-cased when text
            ' answers are matched and left unchanged when passed to the numeric check.
            Dim sValUpper() As String
            Dim sCorrIncorr As String

            ' The added workbook becomes ActiveWorkbook, through which every later sheet,
            ' compatibility and save call is made.
            objApp.Workbooks.Add()

            ' Only the first sheet stays visible and becomes objSheet. Sheets two and three are
            ' hidden rather than deleted. With a single default sheet only Case 1 runs, and any
            ' sheets past the third stay visible.
            For lnCount = 1 To objApp.ActiveWorkbook.Sheets.Count
                Select Case lnCount
                    Case 1
                        ' The sheet is renamed through a name lookup, then fetched again by its
                        ' new name so that objSheet refers to the renamed sheet.
                        ReportName = objApp.ActiveWorkbook.Sheets(lnCount).name
                        strName = CheckReportNameLength(Language.DISPLAYTEXT("ScoreDistName"))
                        objApp.ActiveWorkbook.Sheets(ReportName).Name = strName
                        objSheet = objApp.ActiveWorkbook.Sheets(strName)
                    Case 2
                        strName = objApp.ActiveWorkbook.Sheets(lnCount).Name
                        objApp.ActiveWorkbook.Sheets(strName).Visible = False
                    Case 3
                        strName = objApp.ActiveWorkbook.Sheets(lnCount).Name
                        objApp.ActiveWorkbook.Sheets(strName).Visible = False
                End Select
            Next
            ' Version is a string such as "12.0", which Val turns into 12. CheckCompatibility
            ' exists from version 12 on, and turning it off stops the compatibility checker from
            ' prompting when the workbook is later saved in the older format.
            If Val(objApp.Version) > 11 Then
                objApp.ActiveWorkbook.CheckCompatibility = False
            End If

            ' The whole sheet defaults to left alignment and the shared font format, and each
            ' block below sets its own alignment over this.
            objSheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            SetExcelFontFormat(objSheet)
            ' Columns B to H carry both tables, and the merges below span these columns, so
            ' changing this width changes every table's width.
            objRange = objSheet.Range("B:H")
            objRange.ColumnWidth = 10
            ' The title row spans A to I, one column wider on each side than the tables. Text is
            ' written through FormulaR1C1, as with every cell in this report.
            objRange = objSheet.Range("A1:I1")
            objCells = objRange
            objCells.HorizontalAlignment = Constants.xlCenter
            objCells.Merge()
            objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistTitle")
            objCells.Font.Bold = True
            objCells = Nothing
            objRange = objSheet.Range("A3:I3")
            objCells = objRange
            objCells.HorizontalAlignment = Constants.xlLeft
            objCells.Merge()
            objCells.FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
            objCells.Font.Bold = True
            objCells = Nothing
            objRange = objSheet.Range("A4:I4")
            objCells = objRange
            objCells.HorizontalAlignment = Constants.xlLeft
            objCells.Merge()
            ' The date and time come from the local clock, formatted with the current culture's
            ' short patterns.
            objCells.FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            objCells.Font.Bold = True
            objCells = Nothing

            ' The bar is reset before counting. Maximum is set from the questions count attribute,
            ' and each question later sets Value to its 1-based position.
            m_frmMain.PBar.Value = 0

            If Not Quesions Is Nothing Then
                ' The count attribute is compared as a number. When it is zero, only the header
                ' rows are written.
                If Quesions.GetAttribute("count") > 0 Then
                    m_frmMain.PBar.Maximum = Val(Quesions.GetAttribute("count"))

                    ' The participant list must be filled before FillReportInfo, which receives it
                    ' together with the checkbox choice between letters and numbers for answers.
                    If Not pList.HasParticipants Then
                        FillPartInfo(pList, Doc)
                    End If
                    FillReportInfo(rInfo, Doc, True, pList, CBool(frmMain.chkAnsLetters.CheckState), False)

                    ' Bucket i counts attended participants with exactly i graded questions
                    ' correct, so GradedQuesCnt + 1 slots are needed. With 4 graded questions the
                    ' indices run from 0 to 4.
                    ReDim lnAnsPtr(rInfo.GradedQuesCnt)
                    lnTotParts = 0
                    ' A length of 1 means there are no graded questions, so no buckets are filled
                    ' and only attendees are counted. The table below then shows a single row of
                    ' dashes.
                    If lnAnsPtr Is Nothing OrElse lnAnsPtr.Length <= 1 Then
                        For lnCount = 0 To UBound(rInfo.PartResps)
                            If rInfo.PartResps(lnCount).Attended Then
                                lnTotParts += 1
                            End If
                        Next
                    Else
                        For lnCount = 0 To UBound(rInfo.PartResps)
                            If rInfo.PartResps(lnCount).Attended Then
                                ' CTotal has to lie between 0 and GradedQuesCnt to be used as an
                                ' index. For example, a participant with 3 correct answers adds
                                ' one to lnAnsPtr(3). Absent participants are counted in neither
                                ' place.
                                lnAnsInt = rInfo.PartResps(lnCount).CTotal
                                lnAnsPtr(lnAnsInt) += 1
                                lnTotParts += 1
                            End If
                        Next
                    End If

                    ' Row 7 heads the score section, row 8 is left blank, and the table starts at
                    ' row 9.
                    objRange = objSheet.Range("B7:H7")
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.Merge()
                    ' Section headings use 14-point bold text on an 18-point row, here and for the
                    ' question section further down.
                    objCells.Font.Size = 14
                    objCells.RowHeight = 18
                    objCells.Font.Bold = True
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistScoreDist")
                    objCells = Nothing

                    ' Header cells use fill color index 24 and a medium outline. Row 9 is made 50
                    ' points high so the wrapped localized headings fit.
                    objRange = objSheet.Range("B9:E9")
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.VerticalAlignment = Constants.xlCenter
                    objCells.BorderAround(, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic)
                    objCells.Merge()
                    objCells.Interior.ColorIndex = 24
                    objCells.WrapText = True
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistScoreRatios")
                    objCells.Font.Bold = True
                    objCells = Nothing
                    objSheet.Rows(9).RowHeight = 50

                    objRange = objSheet.Range("F9:H9")
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.VerticalAlignment = Constants.xlCenter
                    objCells.BorderAround(, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic)
                    objCells.Merge()
                    objCells.Interior.ColorIndex = 24
                    objCells.WrapText = True
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistNumParts")
                    objCells.Font.Bold = True
                    objCells = Nothing

                    ' Rows start at 10 and list scores from highest to lowest. With 4 graded
                    ' questions, row 10 shows "4 out of 4" with the count from lnAnsPtr(4), and
                    ' row 14 shows "0 out of 4" with lnAnsPtr(0). The loop runs once more than the
                    ' number of graded questions, so the case with no graded questions still
                    ' writes one row.
                    lnPosition = 10
                    For lnCount = 0 To UBound(lnAnsPtr)
                        objRange = objSheet.Range("B" & lnPosition & ":E" & lnPosition)
                        objCells = objRange
                        objCells.HorizontalAlignment = Constants.xlCenter
                        ' Outer table edges are medium and inner edges thin, so the left edge of
                        ' column B and the right edge of column H differ from the rest.
                        objCells.Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                        objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                        objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                        objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                        objCells.Merge()
                        If Not lnAnsPtr Is Nothing AndAlso lnAnsPtr.Length > 1 Then
                            ' The displayed score is UBound minus the loop index, which matches
                            ' the reversed read in the count column below.
                            objCells.FormulaR1C1 = UBound(lnAnsPtr) - lnCount & " " & Language.DISPLAYTEXT("ScoreDistOutOf") & "  " & UBound(lnAnsPtr)
                        Else
                            objCells.FormulaR1C1 = "-"
                        End If
                        objCells = Nothing

                        objRange = objSheet.Range("F" & lnPosition & ":H" & lnPosition)
                        objCells = objRange
                        objCells.HorizontalAlignment = Constants.xlCenter
                        objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                        objCells.Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                        objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                        objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                        objCells.Merge()
                        If Not lnAnsPtr Is Nothing AndAlso lnAnsPtr.Length > 1 Then
                            ' This uses the same reversed index as the label, so each count lines
                            ' up with its score.
                            objCells.FormulaR1C1 = lnAnsPtr(UBound(lnAnsPtr) - lnCount)
                        Else
                            objCells.FormulaR1C1 = "-"
                        End If
                        objCells = Nothing
                        ' Data rows are fixed at 14 points so that merged cells do not resize
                        ' them.
                        objSheet.Rows(lnPosition).RowHeight = 14
                        lnPosition += 1
                    Next

                    ' The loop has already moved past its last row, so one is subtracted to put
                    ' the closing medium border on the final data row.
                    objRange = objSheet.Range("B" & lnPosition - 1 & ":H" & lnPosition - 1)
                    objRange.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                    ' One blank row follows, then the total of attended participants. This total
                    ' counts every attendee whether or not any questions were graded.
                    lnPosition += 1
                    objRange = objSheet.Range("B" & lnPosition & ":E" & lnPosition)
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlRight
                    objCells.Merge()
                    objCells.Font.Bold = True
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistTotParts")
                    objCells = Nothing
                    objRange = objSheet.Range("F" & lnPosition & ":H" & lnPosition)
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.Merge()
                    objCells.Font.Bold = True
                    objCells.FormulaR1C1 = lnTotParts
                    objCells = Nothing
                    objSheet.Rows(lnPosition).RowHeight = 16

                    ' Three rows further down, the question section starts with its own heading,
                    ' and its column header follows two rows below that.
                    lnPosition += 3
                    objRange = objSheet.Range("B" & lnPosition & ":H" & lnPosition)
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.Merge()
                    objCells.Font.Size = 14
                    objCells.RowHeight = 18
                    objCells.Font.Bold = True
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistQuesData")
                    objCells = Nothing

                    lnPosition += 2
                    ' The header row is 40 points high for the wrapped headings. The four header
                    ' blocks set the question table's columns: B for the question number, C for
                    ' the answer value, D to F for the answer choice and G to H for the response
                    ' count.
                    objSheet.Rows(lnPosition).RowHeight = 40

                    objRange = objSheet.Range("B" & lnPosition & ":B" & lnPosition)
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.VerticalAlignment = Constants.xlCenter
                    objCells.BorderAround(, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic)
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("Ques")
                    objCells.Interior.ColorIndex = 24
                    objCells.Font.Bold = True
                    objCells = Nothing
                    objRange = objSheet.Range("C" & lnPosition & ":C" & lnPosition)
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.VerticalAlignment = Constants.xlCenter
                    objCells.BorderAround(, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic)
                    objCells.Interior.ColorIndex = 24
                    objCells.WrapText = True
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistAnsVal")
                    objCells.Font.Bold = True
                    objCells = Nothing
                    objRange = objSheet.Range("D" & lnPosition & ":F" & lnPosition)
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.VerticalAlignment = Constants.xlCenter
                    objCells.BorderAround(, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic)
                    objCells.Merge()
                    objCells.WrapText = True
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistAnsChoice")
                    objCells.Interior.ColorIndex = 24
                    objCells.Font.Bold = True
                    objCells = Nothing
                    objRange = objSheet.Range("G" & lnPosition & ":H" & lnPosition)
                    objCells = objRange
                    objCells.HorizontalAlignment = Constants.xlCenter
                    objCells.VerticalAlignment = Constants.xlCenter
                    objCells.BorderAround(, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic)
                    objCells.Merge()
                    objCells.WrapText = True
                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ScoreDistNumResps")
                    objCells.Interior.ColorIndex = 24
                    objCells.font.bold = True
                    objCells = Nothing

                    ' lnCnt is the 1-based question number shown in column B and passed to the
                    ' progress bar. It rises for every child of questions, whatever the type.
                    lnPosition += 1
                    lnCnt = 1
                    ' Each child of questions is cast to XmlElement, so the questions element must
                    ' contain only element children.
                    For Each Question In Quesions.ChildNodes
                        ' zerobased is read only when present and non-empty, and its text is
                        ' converted to Boolean, so values such as "True" and "False" are expected.
                        ' Otherwise answers are treated as numbered from 1.
                        If Question.HasAttribute("zerobased") AndAlso Question.GetAttribute("zerobased") <> "" Then
                            bZeroBased = Question.GetAttribute("zerobased")
                        Else
                            bZeroBased = False
                        End If
                        ' A missing numericresponse attribute makes the Boolean conversion throw.
                        ' The error is swallowed and bNumResp is set to False for that question.
                        Try
                            bNumResp = Question.GetAttribute("numericresponse")
                        Catch ex As Exception
                            bNumResp = False
                        End Try

                        ' Any error in the progress update or the cancel check is discarded and
                        ' the question is still written. This includes a Value beyond PBar.Maximum
                        ' when more question elements exist than the count attribute states.
                        Try
                            m_frmMain.PBar.Value = lnCnt
                            ' Pumping messages here is what lets a cancel click on the form set
                            ' m_bCancelReport while the report is running.
                            System.Windows.Forms.Application.DoEvents()
                            If m_bCancelReport Then
                                ' The flag is cleared so the next report does not stop at once.
                                ' The workbook is closed without saving and Excel is quit before
                                ' the same reference release and culture restore done at the
                                ' normal end.
                                m_bCancelReport = False
                                objApp.ActiveWorkbook.Close(False)
                                objApp.Quit()
                                m_frmMain.PBar.Value = 0
                                ReleaseCOMObjects(objRange)
                                ReleaseCOMObjects(objSheet)
                                ReleaseCOMObjects(objApp)
                                objRange = Nothing
                                objSheet = Nothing
                                objApp = Nothing
                                Quesions = Nothing
                                Answer = Nothing
                                AnsChoice = Nothing
                                Response = Nothing
                                Doc = Nothing
                                ' Forcing a collection after the references are dropped lets their
                                ' runtime wrappers be finalized now rather than at some later
                                ' collection.
                                GC.Collect()
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                                If bSetCulture Then
                                    RestoreCulture()
                                End If
                                ' Returning here skips the save step and the normal-end cleanup,
                                ' which the lines above have already done.
                                Exit Sub
                            Else
                                m_frmMain.PBar.Value = lnCnt
                            End If
                        Catch
                        End Try
                        System.Windows.Forms.Application.DoEvents()
                        ' Questions of type M carry no responses node, so Response is refreshed
                        ' only for the other types. Case M never reads it.
                        If Not Question.GetAttribute("type") = "M" Then
                            Response = Question.SelectSingleNode("responses")
                        End If
                        ' Each case writes its own block of rows and moves lnPosition past it. A
                        ' type other than these six writes nothing, yet lnCnt still rises, so the
                        ' number of the next question skips one.
                        Select Case Question.GetAttribute("type")
                            Case "Q"
                                ' Buckets are indexed by answer digit, so the array runs from 0 to
                                ' the answers count. Each response text holds one digit per choice
                                ' selected, and every digit adds one to its bucket. With 4
                                ' answers, the responses "2", "24" and "1" give lnAnsPtr(1) = 1,
                                ' lnAnsPtr(2) = 2 and lnAnsPtr(4) = 1. A digit above the answers
                                ' count would be out of range.
                                ReDim lnAnsPtr(Val(Question.SelectSingleNode("answers").Attributes.GetNamedItem("count").Value))
                                ' lnTemp is both the first bucket read and the first choice label:
                                ' 0 when answers are numbered from zero and 1 otherwise.
                                If bZeroBased Then
                                    lnTemp = 0
                                Else
                                    lnTemp = 1
                                End If
                                For Each Answer In Response
                                    strTemp = Answer.InnerText
                                    For lnCount = 1 To Len(strTemp)
                                        strChar = Mid(strTemp, lnCount, 1)
                                        ' In one-based numbering, a "0" keypress stands for the
                                        ' tenth choice and is counted in bucket 10, which exists
                                        ' only when there are at least 10 answers. Characters that
                                        ' are not digits are ignored.
                                        If strChar = "0" AndAlso Not bZeroBased Then
                                            lnAnsPtr(10) += 1
                                        ElseIf strChar Like "#" Then
                                            lnAnsPtr(strChar) += 1
                                        End If
                                    Next lnCount
                                Next
                                ' The question number cell spans one row per answer choice. The
                                ' loop below writes that many rows when the answers node has as
                                ' many children as its count.
                                objRange = objSheet.Range("B" & lnPosition & ":B" & lnPosition + Val(Question.SelectSingleNode("answers").Attributes.GetNamedItem("count").Value) - 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                objCells.FormulaR1C1 = lnCnt
                                objCells = Nothing
                                ' Labels use the letters A to J when the answer-letters box is
                                ' checked. Zero-based answers shift by one so that 0 maps to "A",
                                ' while one-based answers use lnTemp directly so that 1 maps to
                                ' "A". For instance, lnTemp 2 gives "C" when zero-based and "B"
                                ' when one-based. Past the tenth letter, Mid returns an empty
                                ' label. With the box cleared, the bucket number itself is shown.
                                For Each AnsChoice In Question.SelectSingleNode("answers")
                                    strChar = ""
                                    If frmMain.chkAnsLetters.Checked Then
                                        If bZeroBased Then
                                            strChar = Mid("ABCDEFGHIJ", lnTemp + 1, 1)
                                        Else
                                            strChar = Mid("ABCDEFGHIJ", lnTemp, 1)
                                        End If
                                    Else
                                        strChar = lnTemp
                                    End If
                                    objRange = objSheet.Range("C" & lnPosition & ":C" & lnPosition)
                                    objCells = objRange
                                    ' Column C is set to text format before writing, so numeric
                                    ' answer values are kept as written instead of being converted
                                    ' by Excel.
                                    objCells.NumberFormat = "@"
                                    objCells.BorderAround(, XlBorderWeight.xlThin)
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    ' Numeric values are shown as they are. "correct" and
                                    ' "incorrect" in any letter case are replaced by localized
                                    ' words, and any other or empty value is shown as the
                                    ' localized no-value text.
                                    If AnsChoice.GetAttribute("value") <> "" AndAlso (IsNumeric(AnsChoice.GetAttribute("value")) OrElse AnsChoice.GetAttribute("value").ToUpper = "CORRECT" OrElse AnsChoice.GetAttribute("value").ToUpper = "INCORRECT") Then
                                        Select Case AnsChoice.GetAttribute("value").ToUpper
                                            Case "CORRECT"
                                                sAns = Language.DISPLAYTEXT("SelfAssCor")
                                            Case "INCORRECT"
                                                sAns = Language.DISPLAYTEXT("RespByPartResInc")
                                            Case Else
                                                sAns = AnsChoice.GetAttribute("value")
                                        End Select
                                        objCells.FormulaR1C1 = sAns
                                    Else
                                        objCells.FormulaR1C1 = Language.DISPLAYTEXT("RespByPartResNoVal")
                                    End If
                                    objCells = Nothing
                                    objRange = objSheet.Range("D" & lnPosition & ":F" & lnPosition)
                                    objCells = objRange
                                    objCells.BorderAround(, XlBorderWeight.xlThin)
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.FormulaR1C1 = strChar
                                    objCells = Nothing
                                    objRange = objSheet.Range("G" & lnPosition & ":H" & lnPosition)
                                    objCells = objRange
                                    objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                                    objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    ' lnTemp walks the buckets in the same order as the answer
                                    ' elements, so each row's count belongs to the digit its label
                                    ' shows.
                                    objCells.FormulaR1C1 = lnAnsPtr(lnTemp)
                                    objCells = Nothing
                                    lnTemp += 1
                                    lnPosition += 1
                                Next
                                ' The block is closed with a medium bottom border on its last row,
                                ' the one before the current lnPosition.
                                objRange = objSheet.Range("B" & lnPosition - 1 & ":H" & lnPosition - 1)
                                objRange.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells = Nothing
                            Case "W"
                                ' This is a fixed scale with ten one-based buckets, and a "0"
                                ' keypress is counted in bucket 10. Val turns any other character
                                ' into its digit. A character that is not a digit becomes 0 and
                                ' lands in bucket 0, which is never displayed.
                                ReDim lnAnsPtr(10)
                                lnTemp = 1
                                For Each Answer In Response
                                    strTemp = Answer.InnerText
                                    For lnCount = 1 To Len(strTemp)
                                        strChar = Mid(strTemp, lnCount, 1)
                                        If strChar = "0" Then
                                            lnAnsPtr(10) += 1
                                        Else
                                            lnAnsPtr(Val(strChar)) += 1
                                        End If
                                    Next lnCount
                                Next
                                ' The block is always 10 rows, one per step, so the question
                                ' number cell spans lnPosition to lnPosition + 9.
                                objRange = objSheet.Range("B" & lnPosition & ":B" & lnPosition + 9)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                objCells.FormulaR1C1 = lnCnt
                                objCells = Nothing
                                For lnCount = 1 To 10
                                    ' Labels run from 10% at lnTemp 1 to 100% at lnTemp 10, and
                                    ' each row shows the count of bucket lnTemp. Column C carries
                                    ' the no-value text on every row.
                                    strChar = (lnTemp * 10) & "%"
                                    objRange = objSheet.Range("C" & lnPosition & ":C" & lnPosition)
                                    objCells = objRange
                                    objCells.NumberFormat = "@"
                                    objCells.BorderAround(, XlBorderWeight.xlThin)
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("RespByPartResNoVal")
                                    objCells = Nothing
                                    objRange = objSheet.Range("D" & lnPosition & ":F" & lnPosition)
                                    objCells = objRange
                                    objCells.BorderAround(, XlBorderWeight.xlThin)
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.FormulaR1C1 = strChar
                                    objCells = Nothing
                                    objRange = objSheet.Range("G" & lnPosition & ":H" & lnPosition)
                                    objCells = objRange
                                    objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                                    objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.FormulaR1C1 = lnAnsPtr(lnTemp)
                                    objCells = Nothing
                                    lnTemp += 1
                                    lnPosition += 1
                                Next
                                objRange = objSheet.Range("B" & lnPosition - 1 & ":H" & lnPosition - 1)
                                objRange.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells = Nothing
                            Case "H"
                                ' Bucket i counts responses that match exactly i positions, so the
                                ' array runs from 0 to the answers count.
                                ReDim lnAnsPtr(Val(Question.SelectSingleNode("answers").Attributes.GetNamedItem("count").Value))
                                ' Keywords give the expected character for each position,
                                ' separated by semicolons. "10" is rewritten as "0" so the tenth
                                ' choice matches the single "0" digit in response text. For
                                ' example, "1;3;10" becomes {"1", "3", "0"}. The response "130"
                                ' then matches 3 positions, while "310" matches only the third.
                                sKeyWords = Split(Question.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")
                                lnTemp = 1
                                For Each Answer In Response
                                    lnCorr = 0
                                    strTemp = Answer.InnerText
                                    DevID = Answer.GetAttribute("id")
                                    ' Responses from device IDs that are not in the participant
                                    ' list are skipped entirely.
                                    lnParts = pList.DeviceIDList.IndexOf(DevID)
                                    If lnParts >= 0 Then
                                        ' Positions are compared by index, so the response text
                                        ' must not be longer than the keyword list. A position
                                        ' counts only when the participant attended.
                                        For lnCount = 1 To Len(strTemp)
                                            strChar = Mid(strTemp, lnCount, 1)
                                            If pList.Participant(lnParts).Attended AndAlso strChar = sKeyWords(lnCount - 1) Then
                                                lnCorr += 1
                                            End If
                                        Next lnCount
                                        ' Each known response adds one to the bucket for its total
                                        ' of matched positions, including 0.
                                        lnAnsPtr(lnCorr) += 1
                                    End If
                                Next
                                ' Column C has no per-row value for this type, so a single merged
                                ' dash spans all count + 1 rows, as does the question number in
                                ' column B.
                                objRange = objSheet.Range("C" & lnPosition & ":C" & lnPosition + UBound(lnAnsPtr))
                                objCells = objRange
                                objCells.BorderAround(, XlBorderWeight.xlThin)
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.FormulaR1C1 = "-"
                                objCells = Nothing
                                objRange = objSheet.Range("B" & lnPosition & ":B" & lnPosition + Val(Question.SelectSingleNode("answers").Attributes.GetNamedItem("count").Value))
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                objCells.FormulaR1C1 = lnCnt
                                objCells = Nothing
                                ' Rows run from the most matches to none. With 3 answers, the
                                ' labels read matched 3/3, 2/3, 1/3 and 0/3, each next to the
                                ' bucket for that total.
                                For lnCount = 0 To UBound(lnAnsPtr)
                                    strChar = ""
                                    If frmMain.chkAnsLetters.Checked Then
                                        strChar = Mid("ABCDEFGHIJ", lnTemp, 1)
                                    Else
                                        strChar = lnTemp
                                    End If
                                    objRange = objSheet.Range("D" & lnPosition & ":F" & lnPosition)
                                    objCells = objRange
                                    objCells.BorderAround(, XlBorderWeight.xlThin)
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("ResQuesMatched") & " " & UBound(lnAnsPtr) - lnCount & "/" & UBound(lnAnsPtr)
                                    objCells = Nothing
                                    objRange = objSheet.Range("G" & lnPosition & ":H" & lnPosition)
                                    objCells = objRange
                                    objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                                    objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.FormulaR1C1 = lnAnsPtr(UBound(lnAnsPtr) - lnCount)
                                    objCells = Nothing
                                    lnTemp += 1
                                    lnPosition += 1
                                Next
                                objRange = objSheet.Range("B" & lnPosition - 1 & ":H" & lnPosition - 1)
                                objRange.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells = Nothing
                            Case "F"
                                ' lnNumOthers counts attended responses that match no keyword.
                                ' They are shown on an extra row after the keyword rows.
                                lnNumOthers = 0
                                ' Numeric-response questions get a single row. The keyword list is
                                ' handed to CheckNumericResponse to judge each answer, and
                                ' ReturnFormattedNumericResponseString supplies the label text for
                                ' that row.
                                If bNumResp Then
                                    ReDim sKeyWords(0)
                                    ReDim lnAnsPtr(0)
                                    sValUpper = Split(Question.SelectSingleNode("keywords").InnerText, ";")
                                    ' In this branch sKeyWords holds a single entry, the formatted
                                    ' label, so the rows below show one keyword row plus the other
                                    ' row.
                                    sKeyWords(0) = ReturnFormattedNumericResponseString(sValUpper)
                                    For Each Answer In Response
                                        Try
                                            ' Answers are upper-cased so the later comparison
                                            ' ignores case. A failure here leaves an empty answer
                                            ' string.
                                            strTemp = Answer.InnerText.ToUpper
                                        Catch
                                            strTemp = ""
                                        End Try
                                        DevID = Answer.GetAttribute("id")
                                        lnCount = pList.DeviceIDList.IndexOf(DevID)
                                        ' Only responses from known devices whose participants
                                        ' attended are counted. Others are left out of both the
                                        ' keyword counts and the other count.
                                        If lnCount >= 0 Then
                                            If pList.Participant(lnCount).Attended Then
                                                If CheckNumericResponse(strTemp, sValUpper) Then
                                                    lnAnsPtr(0) += 1
                                                Else
                                                    lnNumOthers += 1
                                                End If
                                            End If
                                        End If
                                    Next
                                Else
                                    ' A text answer matches a keyword only when the two are equal
                                    ' after both are upper-cased. Array.IndexOf takes the first
                                    ' match, so a keyword listed twice collects counts only in its
                                    ' first slot. The original-case list is kept for display.
                                    sValUpper = Split(Question.SelectSingleNode("keywords").InnerText.ToUpper, ";")
                                    sKeyWords = Split(Question.SelectSingleNode("keywords").InnerText, ";")
                                    ReDim lnAnsPtr(UBound(sKeyWords))
                                    For Each Answer In Response
                                        Try
                                            strTemp = Answer.InnerText.ToUpper
                                        Catch
                                            strTemp = ""
                                        End Try
                                        DevID = Answer.GetAttribute("id")
                                        lnCount = pList.DeviceIDList.IndexOf(DevID)
                                        If lnCount >= 0 Then
                                            If pList.Participant(lnCount).Attended Then
                                                If Array.IndexOf(sValUpper, strTemp) >= 0 Then
                                                    ' The index found here is the same position in
                                                    ' sKeyWords, since both lists come from one split of
                                                    ' the same text.
                                                    lnAnsPtr(Array.IndexOf(sValUpper, strTemp)) += 1
                                                Else
                                                    lnNumOthers += 1
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                ' The block has one row per keyword plus the other row. With 3
                                ' keywords, column B spans lnPosition to lnPosition + 3, which is
                                ' four rows. Val here just passes the array length through.
                                objRange = objSheet.Range("B" & lnPosition & ":B" & lnPosition + Val(sKeyWords.Length))
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.FormulaR1C1 = lnCnt
                                objCells = Nothing
                                ' The keywords node must carry a value attribute. When it is
                                ' "correct", "incorrect" or a positive number, column C spans only
                                ' the keyword rows with that value, and the other row below gets
                                ' the localized incorrect text. Any other value makes one no-value
                                ' cell span the keyword rows and the other row together.
                                If Question.SelectSingleNode("keywords").Attributes.GetNamedItem("value").Value.ToUpper = "CORRECT" _
                                    OrElse Question.SelectSingleNode("keywords").Attributes.GetNamedItem("value").Value.ToUpper = "INCORRECT" _
                                    OrElse (IsNumeric(Question.SelectSingleNode("keywords").Attributes.GetNamedItem("value").Value) AndAlso Val(Question.SelectSingleNode("keywords").Attributes.GetNamedItem("value").Value) > 0) Then
                                    ' Only "correct" is replaced by localized text. "incorrect"
                                    ' and numbers are shown as written in the attribute.
                                    Select Case Question.SelectSingleNode("keywords").Attributes.GetNamedItem("value").Value.ToUpper
                                        Case "CORRECT"
                                            sCorrIncorr = Language.DISPLAYTEXT("SelfAssCor")
                                        Case Else
                                            sCorrIncorr = Question.SelectSingleNode("keywords").Attributes.GetNamedItem("value").Value
                                    End Select
                                    objRange = objSheet.Range("C" & lnPosition & ":C" & lnPosition + Val(sKeyWords.Length) - 1)
                                    objCells = objRange
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.BorderAround(, XlBorderWeight.xlThin)
                                    objCells.FormulaR1C1 = sCorrIncorr
                                    objCells = Nothing
                                    ' This single cell sits on the other row, one past the last
                                    ' keyword row.
                                    objRange = objSheet.Range("C" & lnPosition + Val(sKeyWords.Length) & ":C" & lnPosition + Val(sKeyWords.Length))
                                    objCells = objRange
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("RespByPartResInc")
                                    objCells = Nothing
                                Else
                                    objRange = objSheet.Range("C" & lnPosition & ":C" & lnPosition + Val(sKeyWords.Length))
                                    objCells = objRange
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                    objCells.FormulaR1C1 = Language.DISPLAYTEXT("RespByPartResNoVal")
                                    objCells = Nothing
                                End If
                                ' There is one row per keyword, in keyword order, so
                                ' lnAnsPtr(lnCount) lines up with its label. In the numeric case
                                ' this is one row. Empty keywords, such as one left by a trailing
                                ' semicolon, show a dash.
                                For lnCount = 0 To UBound(sKeyWords)
                                    objRange = objSheet.Range("D" & lnPosition & ":F" & lnPosition)
                                    objCells = objRange
                                    objCells.BorderAround(, XlBorderWeight.xlThin)
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    If sKeyWords(lnCount) <> "" Then
                                        ' Text format keeps keywords such as numbers with leading
                                        ' zeros exactly as written.
                                        objCells.NumberFormat = "@"
                                        objCells.FormulaR1C1 = sKeyWords(lnCount)
                                    Else
                                        objCells.FormulaR1C1 = "-"
                                    End If
                                    objCells = Nothing
                                    objRange = objSheet.Range("G" & lnPosition & ":H" & lnPosition)
                                    objCells = objRange
                                    objCells.Merge()
                                    objCells.HorizontalAlignment = Constants.xlCenter
                                    objCells.VerticalAlignment = Constants.xlCenter
                                    objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                                    objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                    objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                    objCells.FormulaR1C1 = lnAnsPtr(lnCount)
                                    objCells = Nothing
                                    lnPosition += 1
                                Next
                                ' The other row follows directly and shows lnNumOthers. Its medium
                                ' bottom border closes the block before lnPosition moves past it.
                                objRange = objSheet.Range("D" & lnPosition & ":F" & lnPosition)
                                objCells = objRange
                                objCells.BorderAround(, XlBorderWeight.xlThin)
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.FormulaR1C1 = Language.DISPLAYTEXT("RespOther")
                                objCells = Nothing
                                objRange = objSheet.Range("G" & lnPosition & ":H" & lnPosition)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                objCells.FormulaR1C1 = lnNumOthers
                                objCells = Nothing
                                objRange = objSheet.Range("B" & lnPosition & ":H" & lnPosition)
                                objCells = objRange
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells = Nothing
                                lnPosition += 1
                            Case "E"
                                ' Essay questions have no counts. They get a fixed two-row block
                                ' with dashes in columns C and G to H and the localized essay
                                ' label, and each cell gets its medium bottom border directly.
                                objRange = objSheet.Range("B" & lnPosition & ":B" & lnPosition + 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells.FormulaR1C1 = lnCnt
                                objCells = Nothing
                                objRange = objSheet.Range("C" & lnPosition & ":C" & lnPosition + 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells.FormulaR1C1 = "-"
                                objCells = Nothing
                                objRange = objSheet.Range("D" & lnPosition & ":F" & lnPosition + 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.WrapText = True
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells.FormulaR1C1 = Language.DISPLAYTEXT("Essay")
                                objCells = Nothing
                                objRange = objSheet.Range("G" & lnPosition & ":H" & lnPosition + 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells.FormulaR1C1 = "-"
                                objCells = Nothing
                                ' Moves past both rows of the block.
                                lnPosition += 2
                            Case "M"
                                ' Type M gets the same two-row block as an essay, labeled with the
                                ' localized moment text instead, and has no responses to read.
                                objRange = objSheet.Range("B" & lnPosition & ":B" & lnPosition + 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells.FormulaR1C1 = lnCnt
                                objCells = Nothing
                                objRange = objSheet.Range("C" & lnPosition & ":C" & lnPosition + 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.WrapText = True
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells.FormulaR1C1 = "-"
                                objCells = Nothing
                                objRange = objSheet.Range("D" & lnPosition & ":F" & lnPosition + 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells.FormulaR1C1 = Language.DISPLAYTEXT("Moment")
                                objCells = Nothing
                                objRange = objSheet.Range("G" & lnPosition & ":H" & lnPosition + 1)
                                objCells = objRange
                                objCells.Merge()
                                objCells.HorizontalAlignment = Constants.xlCenter
                                objCells.VerticalAlignment = Constants.xlCenter
                                objCells.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                                objCells.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                objCells.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                                objCells.FormulaR1C1 = "-"
                                objCells = Nothing
                                lnPosition += 2
                        End Select
                        ' Advanced for every child, including unrecognized types.
                        lnCnt += 1
                    Next
                End If
            End If

            ' Selecting A1 leaves the view at the top of the sheet. Gridlines are hidden on the
            ' active window, which belongs to the new workbook.
            objSheet.Cells(1, 1).Select()
            objApp.ActiveWindow.DisplayGridlines = False

            ' Bundled reports go to the Bundle folder under USERAPPDATA, named by
            ' m_iReportBundNum. Before version 12, the default save format is the older .xls
            ' format. Version 12 or later in compatibility mode saves explicitly as xlExcel8 under
            ' .xls, and otherwise the file is .xlsx. OrElse keeps Excel8CompatibilityMode from
            ' being read on versions that lack it. For example, version "11.0" yields .xls, and
            ' "14.0" outside compatibility mode yields .xlsx.
            If Bundled Then
                If Val(objApp.Version) < 12 OrElse objApp.ActiveWorkbook.Excel8CompatibilityMode = True Then
                    If Val(objApp.Version) < 12 Then
                        objApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    Else
                        objApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", XlFileFormat.xlExcel8)
                    End If
                Else
                    objApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
                End If
                ' Nothing is shown in bundled mode, so the saved workbook is closed and Excel is
                ' quit here.
                objApp.ActiveWorkbook.Close()
                objApp.Quit()
            Else
                ' Excel stays running and visible for the user. Only this code's references to it
                ' are released below.
                objApp.Visible = True
            End If
        End If


        ' This is the common end for both a finished report and a load failure. The references are
        ' released and dropped, a collection is forced, the cursor is restored, and the culture is
        ' put back when SetCulture returned True.
        m_frmMain.PBar.Value = 0
        ReleaseCOMObjects(objRange)
        ReleaseCOMObjects(objSheet)
        ReleaseCOMObjects(objApp)
        objRange = Nothing
        objSheet = Nothing
        objApp = Nothing
        Quesions = Nothing
        Question = Nothing
        Answer = Nothing
        AnsChoice = Nothing
        Response = Nothing
        Doc = Nothing
        GC.Collect()
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        ' Paired with the SetCulture call at the start, so the culture is restored only when it
        ' was set there.
        If bSetCulture Then
            RestoreCulture()
        End If

    End Sub


#End Region
End Module
