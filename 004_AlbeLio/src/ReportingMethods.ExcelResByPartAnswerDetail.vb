' Builds an Excel workbook through Office interop that shows, for each participant who has
' recorded responses, every answered question with its answer options and that participant's
' response, plus response times when gbShowTimes is set. The session is read from TPSession.xml
' under Path. FillPartInfo and FillReportInfo supply the participant list and the per-device
' response strings. The question table is built once per sheet from the first responding
' participant, and later participants get a copy of that block with their own responses filled in.
' The row cursor start, the table's last row offset, the per-question row offsets in axis and the
' last answer column strAnsLetter carry the layout across loop iterations. The workbook is then
' saved to the bundle folder and closed, or left open and visible.
Imports System.IO
Imports ChilkatDotNet.CkBinData
Imports TPExportReports
Imports Office = Microsoft.Office.Core
Imports System.Xml
Imports System.Xml.XPath
Imports System.Collections.Generic

Partial Public Module ReportingMethods

#Region "Reports by Participant"

#Region "Excel"

    ''' <summary>
    ''' Path is the folder that must contain TPSession.xml. When Bundled is True, the workbook is
    ''' saved under USERAPPDATA\Bundle with m_iReportBundNum as its file name and Excel is quit.
    ''' Otherwise Excel is made visible with the unsaved workbook.
    ''' </summary>
    Public Sub ExcelResByPartAnswerDetail(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        '************************************************************************
        'Purpose:   To create the Results By Participant Answer Detail report
        'Inputs:    Bundling info
        'Outputs:   Creates the Excel report
        '************************************************************************

        Dim xl As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.ApplicationClass
        ' BoolEssay is read from the card's "anonymous" attribute. A card where it is True is
        ' given no layout row, no axis entry and no question number.
        Dim BoolEssay, zBoolNumericResponse As Boolean
        Dim partno As Int32
        Dim ReportInfo As ReportInfo
        Dim Part_info As ParticipantList
        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim xlRangeB, xlRangeC As Microsoft.Office.Interop.Excel.Range
        ' start is the next free worksheet row. It moves down through participant headers,
        ' question blocks and spacer rows, and it is reset to 6 on every new sheet.
        Dim start As Integer
        ' offset is the last row of the question table built for the first participant on a sheet.
        ' Copies for later participants and the border and shading ranges are sized from it.
        Dim offset As Integer
        ' axis(i) is the row of question i relative to the first question row (row 7 on the built
        ' block). The same offsets place each later participant's responses inside the copied
        ' block.
        Dim axis() As Integer
        ' intCorrResp(k) holds k when answer k is correct and -1 otherwise. A row is highlighted
        ' only when its index equals its own entry.
        Dim intCorrResp() As Integer
        Dim zstrAnswers() As String
        Dim bFoundReader As Boolean
        Dim card As System.Xml.XmlElement
        Dim questions As System.Xml.XmlElement
        ' lngResps(i) is the start time of the i-th question that has responses. Subtracting it
        ' from a response's time gives the answer time for that question.
        Dim lngResps() As Int64
        Dim answer As System.Xml.XmlElement
        Dim keywords As System.Xml.XmlElement
        Dim xmlDoc As New System.Xml.XmlDocument
        ' blnMultSheets becomes True once a question table has been built on the current sheet.
        ' While it is True, later participants copy that table instead of rebuilding it from the
        ' XML.
        Dim blnMultSheets As Boolean
        ' sheetcount is the index of the sheet being written. It grows by one each time the row
        ' limit forces a new sheet.
        Dim sheetcount As Integer = 1
        Dim a(), b() As String
        Dim q As Int32
        Dim i As Int32
        Dim lngRespTimes As Int64
        Dim answerchar As String
        Dim AlphaChar As String = IIf(gbShowTimes, "LMNOPQRSTU", "JKLMNOPQRS")
        ' strNameCol is the first answer column. The "answers" header and the boxed answer table
        ' start here.
        Dim strNameCol As String = IIf(gbShowTimes, "L", "J")
        Dim strAnsLetter As String
        Dim zintLoop As Integer
        Dim zintRow, zintCurrRow As Int32
        ' zintMaxResps is the largest number of answer rows any question produced. It sets how
        ' many answer columns get the header, the inner borders and the alternating shading.
        Dim zintMaxResps As Int32
        Dim zstrQuestion As String
        Dim intSpacesNeeded, intResponsesForCurrQuestion As Int32
        Dim blnLonger As Boolean = False
        ' strCorrCells collects the cell ranges of correct answers for highlighting after the
        ' table is drawn. It always keeps one empty slot at its end, and strCorrTypes holds the
        ' question type for each range at the same index.
        Dim strCorrCells() As String
        Dim strCorrTypes() As String
        ' intRangeCPart stays -1 until a table has been built. It then records which participant's
        ' block xlRangeC covers, for the attendance check after the loop.
        Dim intRangeCPart As Int32 = -1
        Dim intCorrCount As Int32
        Dim blnCultureChanged As Boolean
        Dim blnHasAnsLetters As Boolean
        Dim intPartRow As Int32
        Dim strID As String
        Dim intTotResp As Int32
        Dim longestans As Int32
        Dim blnImported As Boolean
        Dim dblTotAnsTime As Double

        ' SetCulture is handed Excel's UI language. Its Boolean result decides whether
        ' RestoreCulture must run on each exit path, both the cancel path and the normal end.
        blnCultureChanged = SetCulture(xl.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

        ' The arrays start with one element so that UBound works before anything is added. For
        ' strCorrCells, that single element is the empty slot the append logic writes into.
        ReDim intCorrResp(1 - 1)
        ReDim zstrAnswers(1 - 1)
        ReDim strCorrCells(1 - 1)

        Dim sKeywords() As String

        ' The "answer letters" checkbox decides whether options are labelled A), B), … or with
        ' numbers.
        blnHasAnsLetters = CBool(frmMain.chkAnsLetters.CheckState)

        Cursor.Current = Cursors.WaitCursor

        ' If the session file cannot be loaded, the exception text is shown and Excel is quit.
        ' xmlDoc is then set to Nothing, so all report building is skipped but the COM release and
        ' culture restore at the end still run.
        Try
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            Language.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            xmlDoc = Nothing
            xl.Quit()
        End Try
        If xmlDoc Is Nothing = False Then
            'check the participant list
            '''''''''''''''''''''''''''
            'Make sure we have a participant list built
            If Not Part_info.HasParticipants Then
                FillPartInfo(Part_info, xmlDoc)
            End If
            xl.Workbooks.Add()

            'Rename the report sheets to be more meaningful
            Dim sSheetName As String
            ' The first sheet is renamed to the localized report name, shortened by
            ' CheckReportNameLength. Sheets 2 and 3, if present, are hidden here and are reused as
            ' overflow sheets when the row limit is reached.
            sSheetName = CheckReportNameLength(Language.DISPLAYTEXT("SelfAssAns"))
            For sheetNum As Integer = 1 To xl.ActiveWorkbook.Sheets.Count
                Dim xlSheeta, xlSheetb As String
                Select Case sheetNum
                    Case 1
                        xlSheeta = xl.ActiveWorkbook.Sheets(sheetNum).name
                        xl.ActiveWorkbook.Sheets(xlSheeta).Name = sSheetName
                    Case 2
                        xlSheeta = xl.ActiveWorkbook.Sheets(sheetNum).name
                        xl.ActiveWorkbook.Sheets(xlSheeta).Visible = False
                    Case 3
                        xlSheetb = xl.ActiveWorkbook.Sheets(sheetNum).name
                        xl.ActiveWorkbook.Sheets(xlSheetb).Visible = False
                End Select
            Next

            ' Version strings above 11 (Excel 2007 and later) support CheckCompatibility. Turning
            ' it off keeps the save from raising a compatibility prompt.
            If Val(xl.Version) > 11 Then
                'we know that the file formats in Office 2007 could cause a problem here, so turn off the compatibility check
                xl.ActiveWorkbook.CheckCompatibility = False
            End If

            ' The sheet is looked up by the name just assigned, so the renamed first sheet becomes
            ' the working sheet.
            xlSheet = xl.ActiveWorkbook.Sheets(sSheetName)

            If frmMain.m_bRightToLeft = False Then
                xlSheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            Else
                xlSheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            End If
            SetExcelFontFormat(xlSheet)
            ' The "@" text format makes Excel store responses and answers exactly as written,
            ' instead of converting values that look like numbers or dates.
            xlSheet.Columns().NumberFormat = "@"

            ' The title, session name and creation time go in rows 1, 3 and 4, so participant
            ' blocks start at row 6. The same three rows are repeated on every overflow sheet.
            xlRangeB = xlSheet.Range("A1:H1")
            With xlRangeB
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("ResByPartDetTitle")
                .Font.Bold = True
            End With

            xlRangeB = xlSheet.Range("A3:I3")
            With xlRangeB
                If frmMain.m_bRightToLeft = False Then
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                End If
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With

            xlRangeB = xlSheet.Range("A4:I4")
            With xlRangeB
                If frmMain.m_bRightToLeft = False Then
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                End If
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With

            If Part_info.HasParticipants Then
                'load reportinfo with all the questions, answers, and responses
                '''''''''
                m_frmMain.PBar.Value = 0
                ' FillReportInfo loads the questions, answers and per-device responses.
                ' DeviceIDList and PartResps used below come from it, and the progress bar is
                ' reset first because this step drives it.
                FillReportInfo(ReportInfo, xmlDoc, True, Part_info, frmMain.chkAnsLetters.CheckState, False)

                ' Row 6 is the header row of the first participant block, and the "answers" header
                ' is also placed on row 6.
                start = 6

                ' Column H holds the responses, so it gets a fixed starting width. It is
                ' auto-fitted at the end only if a response is longer than 20 characters.
                xlSheet.Columns(8).ColumnWidth = 20

                ''participant responses
                '''''''''''
                'loop through all participants
                '''''''''''''''''''''''
                m_frmMain.PBar.Maximum = Part_info.Participant.Length
                ' Each participant is processed in list order. Those who are not found in the
                ' response data, or who have an empty response string, get no block and are not
                ' counted.
                For partno = 0 To UBound(Part_info.Participant)
                    'update the status bar
                    m_frmMain.PBar.Value = partno
                    ' DoEvents lets a click on the cancel control be processed, so m_bCancelReport
                    ' can become True between participants.
                    System.Windows.Forms.Application.DoEvents()
                    'stop here if the user cancelled the report
                    If m_bCancelReport Then
                        ' On cancel, the flag is reset for the next report and the workbook is
                        ' closed without saving. Excel is then quit, COM references are released
                        ' and the culture is restored before returning, so no partial report is
                        ' kept.
                        m_bCancelReport = False
                        xl.ActiveWorkbook.Close(False)
                        xl.Quit()
                        m_frmMain.PBar.Value = 0
                        ReleaseCOMObjects(xlRangeB)
                        ReleaseCOMObjects(xlSheet)
                        ReleaseCOMObjects(xl)
                        xlRangeB = Nothing : xlSheet = Nothing : xl = Nothing
                        questions = Nothing
                        answer = Nothing
                        card = Nothing
                        keywords = Nothing
                        xmlDoc = Nothing
                        GC.Collect()
                        Cursor.Current = Cursors.Default
                        If blnCultureChanged Then RestoreCulture()
                        Exit Sub
                    End If
                    ' The participant's device ID is looked up in the report's device list. A
                    ' result of -1 means no responses were recorded for that device.
                    intPartRow = ReportInfo.DeviceIDList.IndexOf(Part_info.Participant(partno).ID)
                    If intPartRow >= 0 And ReportInfo.HasResponses Then
                        If ReportInfo.PartResps(intPartRow).Responses <> "" Then
                            ' intTotResp counts only participants with responses. It numbers the
                            ' "Part N" labels, so skipped participants leave no gaps.
                            intTotResp += 1
                            ' blnImported records that at least one participant block was written.
                            ' If it stays False, the "no responses" message is shown instead.
                            blnImported = True
                            'replace delimiters
                            ReportInfo.PartResps(intPartRow).Responses = Replace(ReportInfo.PartResps(intPartRow).Responses, "^/*|_DELIM4_|", vbTab)

                            'replace equation and hot spot delimiters
                            ReportInfo.PartResps(intPartRow).Responses = Replace(ReportInfo.PartResps(intPartRow).Responses, "¤", ";")
                            ReportInfo.PartResps(intPartRow).Responses = Replace(ReportInfo.PartResps(intPartRow).Responses, "§", ",")
                            ReportInfo.PartResps(intPartRow).Responses = Replace(ReportInfo.PartResps(intPartRow).Responses, "¬", "/")
                            ReportInfo.PartResps(intPartRow).Responses = Replace(ReportInfo.PartResps(intPartRow).Responses, "|smicln|", ";")
                            ReportInfo.PartResps(intPartRow).Responses = Replace(ReportInfo.PartResps(intPartRow).Responses, "|cma|", ",")
                            ReportInfo.PartResps(intPartRow).Responses = Replace(ReportInfo.PartResps(intPartRow).Responses, "|slsh|", "/")

                            'responses and response times
                            a = Split(ReportInfo.PartResps(intPartRow).Responses, vbTab)
                            ' Response times are split on the original delimiter token, because
                            ' only the response string was rewritten above. Entry n of b lines up
                            ' with entry n of a.
                            b = Split(ReportInfo.PartResps(intPartRow).ResponseTimes, "^/*|_DELIM4_|")
                            dblTotAnsTime = 0
                            strID = ""
                            'name
                            If Part_info.Anonymous = False Then
                                ' The label is the first name followed by the last name. Each part
                                ' is used only when the localized column header exists in
                                ' HeaderNameHash and the participant's field is non-empty.
                                If Part_info.HeaderNameHash.Contains(Language.DISPLAYTEXT("First Name")) Then If Not Part_info.Participant(partno).Pfields(Part_info.HeaderNameHash(Language.DISPLAYTEXT("First Name"))) Is Nothing AndAlso Not Part_info.Participant(partno).Pfields(Part_info.HeaderNameHash(Language.DISPLAYTEXT("First Name"))) = "" Then strID = Part_info.Participant(partno).Pfields(Part_info.HeaderNameHash(Language.DISPLAYTEXT("First Name")))
                                If Part_info.HeaderNameHash.Contains(Language.DISPLAYTEXT("Last Name")) Then If Not Part_info.Participant(partno).Pfields(Part_info.HeaderNameHash(Language.DISPLAYTEXT("Last Name"))) Is Nothing AndAlso Not Part_info.Participant(partno).Pfields(Part_info.HeaderNameHash(Language.DISPLAYTEXT("Last Name"))) = "" Then strID &= " " & Part_info.Participant(partno).Pfields(Part_info.HeaderNameHash(Language.DISPLAYTEXT("Last Name")))
                                ' If both name fields are blank, the label falls back to the
                                ' running count and the device ID. For example, the third
                                ' responding participant becomes "Part 3 (id)". For anonymous
                                ' lists the ID is left out.
                                If Replace(strID, " ", "") = "" Then strID = Language.DISPLAYTEXT("Part") & " " & intTotResp & " (" & Part_info.Participant(partno).ID & ")"
                            Else
                                strID = Language.DISPLAYTEXT("Part") & " " & intTotResp
                            End If


                            ' Sheets from Excel versions before 12 hold 65536 rows. When the next
                            ' block would start at or beyond that row, a fresh sheet is prepared,
                            ' and blnMultSheets is reset so the question table is rebuilt there.
                            If start + offset >= 65536 AndAlso Val(xl.Version) < 12 Then
                                blnMultSheets = False
                                sheetcount += 1
                                ' A sheet is added only when the workbook has fewer than
                                ' sheetcount sheets, so the hidden default sheets 2 and 3 are used
                                ' first.
                                If xl.ActiveWorkbook.Sheets.Count < sheetcount Then
                                    xl.ActiveWorkbook.Sheets.Add(After:=xl.ActiveWorkbook.Sheets(xl.ActiveWorkbook.Sheets.Count))
                                End If
                                xl.ActiveWindow.DisplayGridlines = False
                                xlSheet = xl.ActiveWorkbook.Sheets(sheetcount)
                                xl.ActiveWorkbook.Sheets(sheetcount).Visible = True
                                xl.Worksheets(sheetcount).Select()
                                xl.ActiveWindow.DisplayGridlines = False
                                If frmMain.m_bRightToLeft = False Then
                                    xlSheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    xlSheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                ' Overflow sheets are named by their index, for example "2...",
                                ' and get the same title rows and formatting as the first sheet.
                                xlSheet.Name = sheetcount & "..."
                                SetExcelFontFormat(xlSheet)
                                xlSheet.Columns().NumberFormat = "@"

                                xlRangeB = xlSheet.Range("A1:H1")

                                With xlRangeB
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                    .Merge()
                                    .FormulaR1C1 = Language.DISPLAYTEXT("ResByPartDetTitle")
                                    .Font.Bold = True
                                End With

                                xlRangeB = xlSheet.Range("A3:I3")

                                With xlRangeB
                                    If frmMain.m_bRightToLeft = False Then
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    Else
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                    End If
                                    .Merge()
                                    .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                                    .Font.Bold = True
                                End With

                                xlRangeB = xlSheet.Range("A4:I4")

                                With xlRangeB
                                    If frmMain.m_bRightToLeft = False Then
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    Else
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                    End If
                                    .Merge()
                                    .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                                    .Font.Bold = True
                                End With

                                ' The new sheet's layout starts at row 6, like the first sheet, so
                                ' the copy ranges that assume rows 6 and 7 still hold.
                                start = 6
                                xlSheet.Columns(8).ColumnWidth = 20
                            End If

                            ' The participant label fills A:F of the block's header row. H gets
                            ' the "responses" heading and, with times shown, J gets the "times"
                            ' heading.
                            xlRangeB = xlSheet.Range("A" & start & ":" & "F" & start)
                            With xlRangeB
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                .Merge()
                                .FormulaR1C1 = strID
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Font.Bold = True
                                .Interior.ColorIndex = 24
                            End With

                            xlSheet.Range("G:G").ColumnWidth = 3
                            xlSheet.Range("I:I").ColumnWidth = 3
                            If gbShowTimes Then xlSheet.Range("K:K").ColumnWidth = 3

                            xlRangeB = xlSheet.Range("H" & start & ":" & "H" & start)
                            With xlRangeB
                                .Merge()
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                .FormulaR1C1 = Language.DISPLAYTEXT("Resps")
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Font.Bold = True
                                .Interior.ColorIndex = 24
                            End With

                            'response time label
                            If gbShowTimes Then
                                xlRangeB = xlSheet.Range("J" & start & ":" & "J" & start)

                                With xlRangeB
                                    .Merge()
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                    .FormulaR1C1 = Language.DISPLAYTEXT("Times")
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    .Font.Bold = True
                                    .Interior.ColorIndex = 24

                                End With
                            End If
                            ' start now points to the first question row of this participant's
                            ' block.
                            start = start + 1
                            If blnMultSheets Then
                                ' This branch copies the table already built on this sheet (rows 7
                                ' to offset, columns A:G) to the new block. Row 6 to offset+1 of
                                ' the answer columns is copied to the header row, so answer texts,
                                ' shading and correct-answer highlighting come along. For example,
                                ' with offset 10 and start 14, rows 7–10 land on rows 14–17.
                                xlSheet.Cells.Range("A" & 7 & ":" & "G" & offset).Copy(xlSheet.Cells.Range("A" & start))
                                xlSheet.Cells.Range(strNameCol & 6 & ":" & strAnsLetter & offset + 1).Copy(xlSheet.Cells.Range(strNameCol & start - 1))

                                ' Responses are written only when the split response list has at
                                ' least as many entries as recorded questions. Otherwise the block
                                ' is left with no responses.
                                If UBound(axis) <= UBound(a) Then
                                    For zintLoop = 0 To UBound(axis)
                                        xlSheet.Cells(start + axis(zintLoop), 8).formular1c1 = a(zintLoop)
                                        If gbShowTimes Then
                                            ' The answer time is the response's time value minus
                                            ' the question's start time. A negative result, such
                                            ' as a missing time that Val reads as 0, is shown as
                                            ' "-" and is not added to the total.
                                            lngRespTimes = CLng(Val(b(zintLoop))) - lngResps(zintLoop)
                                            xlSheet.Cells(start + axis(zintLoop), 10).formular1c1 = IIf(lngRespTimes < 0, "-", ReturnSecondsFromTicks(lngRespTimes))
                                            dblTotAnsTime += IIf(lngRespTimes >= 0, ReturnSecondsFromTicks(lngRespTimes), 0)
                                        End If
                                        'check the length of the response; if greater than 20 chars, widen the column
                                        If a(zintLoop).Length > 20 Then
                                            blnLonger = True
                                        End If
                                    Next
                                End If

                                'mark non-attendees in dark grey
                                If Part_info.Participant(partno).Attended = False Then
                                    ' Participants marked as not attending get dark grey text from
                                    ' their header row to the row after the copied table.
                                    xlSheet.Range("A" & start - 1 & ":" & strAnsLetter & start + offset - 6).Font.ColorIndex = 48
                                End If
                                ' This jumps past the copied table. With start 14 and offset 10,
                                ' start becomes 19. With times shown, the total is written on row
                                ' 18 and start moves on to 20.
                                start = start + offset - 5
                                If gbShowTimes Then
                                    xlSheet.Cells(start - 1, 10).formular1c1 = dblTotAnsTime
                                    xlSheet.Cells(start - 1, 10).font.bold = True
                                    xlSheet.Cells(start - 1, 8).formular1c1 = Language.DISPLAYTEXT("TotRespTime")
                                    xlSheet.Cells(start - 1, 8).font.bold = True
                                    start = start + 1
                                End If
                            Else
                                ' longestans keeps the first question row. The attendance range
                                ' xlRangeC starts one row above it, at the participant header.
                                longestans = start
                                questions = xmlDoc.DocumentElement.SelectSingleNode("questions")

                                If Not questions Is Nothing Then
                                    i = 0
                                    bFoundReader = False
                                    ' i counts only cards that have responses. lngResps(i) is
                                    ' redimensioned before that check, so a card without responses
                                    ' has its start time overwritten by the next card's.
                                    For Each card In questions.ChildNodes
                                        'record the responses
                                        ReDim Preserve lngResps(i)
                                        lngResps(i) = card.SelectSingleNode("responses").Attributes("starttime").Value
                                        If card.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                                            ReDim Preserve axis(i)
                                            Try
                                                BoolEssay = CBool(card.GetAttribute("anonymous"))
                                            Catch ex As Exception
                                                BoolEssay = False
                                            End Try
                                            Try
                                                zBoolNumericResponse = CBool(card.GetAttribute("numericresponse"))
                                            Catch ex As Exception
                                                zBoolNumericResponse = False
                                            End Try

                                            ' Cards whose "anonymous" attribute is True get no
                                            ' table row. Their axis slot is removed again in the
                                            ' Else branch below.
                                            If BoolEssay = False Then
                                                ' A true "zerobased" attribute makes numbered
                                                ' options start at 0 instead of 1. Lettered options
                                                ' are not affected.
                                                If card.HasAttribute("zerobased") AndAlso card.GetAttribute("zerobased") <> "" AndAlso CBool(card.GetAttribute("zerobased")) Then
                                                    bFoundReader = True
                                                Else
                                                    bFoundReader = False
                                                End If
                                                ReDim intCorrResp(0)
                                                ' Types F and E have a single answer row. It shows
                                                ' the keywords, numeric keywords formatted by
                                                ' ReturnFormattedNumericResponseString2, or a
                                                ' placeholder. Index 0 is marked correct only when
                                                ' keywords exist.
                                                If card.GetAttribute("type") = "F" OrElse card.GetAttribute("type") = "E" Then
                                                    answer = card.SelectSingleNode("keywords")

                                                    ReDim zstrAnswers(0)

                                                    If zBoolNumericResponse Then
                                                        'get right justified responses
                                                        If Not answer Is Nothing AndAlso answer.InnerText <> "" Then
                                                            zstrAnswers(0) = ReturnFormattedNumericResponseString2(Split(answer.InnerText, ";"))
                                                            intCorrResp(0) = 0
                                                        Else
                                                            zstrAnswers(0) = IIf(card.GetAttribute("type") = "F", Language.DISPLAYTEXT("RespByPartNoKeys"), Language.DISPLAYTEXT("Essay"))
                                                            intCorrResp(0) = -1
                                                        End If
                                                    Else
                                                        If Not answer Is Nothing AndAlso answer.InnerText <> "" Then
                                                            zstrAnswers(0) = Language.DISPLAYTEXT("KeyWds") & ": " & Replace(answer.InnerText, ";", "; ")
                                                            intCorrResp(0) = 0
                                                        Else
                                                            zstrAnswers(0) = IIf(card.GetAttribute("type") = "F", Language.DISPLAYTEXT("RespByPartNoKeys"), Language.DISPLAYTEXT("Essay"))
                                                            intCorrResp(0) = -1
                                                        End If
                                                    End If
                                                    intResponsesForCurrQuestion = 1

                                                    If intResponsesForCurrQuestion > zintMaxResps Then zintMaxResps = intResponsesForCurrQuestion
                                                Else
                                                    ' For type H, the semicolon-separated keywords are
                                                    ' matched to the answers by index and appended to
                                                    ' each answer's text as its match.
                                                    If card.GetAttribute("type") = "H" Then
                                                        sKeywords = Split(card.SelectSingleNode("keywords").InnerText, ";")
                                                    End If
                                                    answer = card.SelectSingleNode("answers")
                                                    ' The answers node's "count" attribute sizes both
                                                    ' arrays. Each option is labelled with its letter,
                                                    ' its 0- or 1-based number, and its text.
                                                    ReDim zstrAnswers(CInt(answer.GetAttribute("count")) - 1)
                                                    ReDim intCorrResp(CInt(answer.GetAttribute("count")) - 1)

                                                    intResponsesForCurrQuestion = 0
                                                    For Each keywords In card.SelectSingleNode("answers")
                                                        If bFoundReader Then
                                                            If blnHasAnsLetters Then
                                                                zstrAnswers(intResponsesForCurrQuestion) = Mid("ABCDEFGHIJ", intResponsesForCurrQuestion + 1, 1) & ")  " & keywords.SelectSingleNode("text").InnerText
                                                            Else
                                                                zstrAnswers(intResponsesForCurrQuestion) = intResponsesForCurrQuestion & ")  " & keywords.SelectSingleNode("text").InnerText
                                                            End If
                                                        Else
                                                            If blnHasAnsLetters Then
                                                                zstrAnswers(intResponsesForCurrQuestion) = Mid("ABCDEFGHIJ", intResponsesForCurrQuestion + 1, 1) & ")  " & keywords.SelectSingleNode("text").InnerText
                                                            Else
                                                                zstrAnswers(intResponsesForCurrQuestion) = intResponsesForCurrQuestion + 1 & ")  " & keywords.SelectSingleNode("text").InnerText
                                                            End If
                                                        End If
                                                        If card.GetAttribute("type") = "H" Then zstrAnswers(intResponsesForCurrQuestion) += " (" & Language.DISPLAYTEXT("ResQuesMatches") & " " & sKeywords(intResponsesForCurrQuestion) & ")"
                                                        ' An option is correct when its "value" attribute is
                                                        ' "correct" (in any case) or a number greater than
                                                        ' zero. Zero, negative and non-numeric values leave
                                                        ' it at -1.
                                                        If LCase(keywords.GetAttribute("value")) = "correct" OrElse IsNumeric(keywords.GetAttribute("value")) Then
                                                            If LCase(keywords.GetAttribute("value")) = "correct" OrElse CInt(keywords.GetAttribute("value")) > 0 Then
                                                                'store correct answers
                                                                intCorrResp(intResponsesForCurrQuestion) = intResponsesForCurrQuestion
                                                            Else
                                                                intCorrResp(intResponsesForCurrQuestion) = -1
                                                            End If
                                                        Else
                                                            intCorrResp(intResponsesForCurrQuestion) = -1
                                                        End If
                                                        intResponsesForCurrQuestion += 1
                                                    Next
                                                    If intResponsesForCurrQuestion > zintMaxResps Then zintMaxResps = intResponsesForCurrQuestion
                                                End If
                                                ' Vertical tabs are removed and tabs become two
                                                ' spaces before the question text is written and
                                                ' measured.
                                                zstrQuestion = Replace(card.SelectSingleNode("text").InnerText, vbVerticalTab, "")
                                                zstrQuestion = Replace(zstrQuestion, vbTab, "  ")
                                                'question
                                                intSpacesNeeded = 0
                                                ' Long questions get extra merged rows, one per full
                                                ' 65 characters. A 140-character question gives q =
                                                ' 2, so A:F is merged over three rows, and
                                                ' intSpacesNeeded records the two extra rows.
                                                If Len(zstrQuestion) > 65 Then
                                                    q = Int(Len(zstrQuestion) / 65)
                                                    xlRangeB = xlSheet.Range("A" & start & ":" & "F" & q + start)
                                                    intSpacesNeeded = q
                                                Else
                                                    xlRangeB = xlSheet.Range("A" & start & ":" & "F" & start)
                                                End If
                                                With xlRangeB
                                                    If frmMain.m_bRightToLeft = False Then
                                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                                    Else
                                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                                    End If
                                                    .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlJustify
                                                    .WrapText = True
                                                    ' Clearing the merge state first keeps a leftover
                                                    ' merge from interfering before the range is merged
                                                    ' again.
                                                    .MergeCells = False
                                                    .Merge()

                                                    ' The question number i+1 counts only the questions
                                                    ' shown, so it matches the index used in axis and
                                                    ' lngResps.
                                                    .FormulaR1C1 = (i + 1) & ") " & zstrQuestion.Replace(vbVerticalTab, "").Replace(vbTab, "  ")
                                                End With
                                                zintLoop = 0
                                                intCorrCount = 0
                                                'answers
                                                For zintRow = 0 To UBound(zstrAnswers)
                                                    ' Answer k goes in column k+1 of AlphaChar on the
                                                    ' question's first row. Without times, answer 0 goes
                                                    ' in J and answer 1 in K.
                                                    answerchar = Mid(AlphaChar, zintRow + 1, 1)
                                                    q = 0
                                                    ' Answers over 30 characters wrap into merged rows,
                                                    ' one extra row per full 30 characters. A
                                                    ' 75-character answer gives q = 2 and spans three
                                                    ' rows.
                                                    If zstrAnswers(zintRow).Length > 30 Then
                                                        q = Len(zstrAnswers(zintRow))
                                                        q = Int(Len(zstrAnswers(zintRow)) / 30)
                                                        xlRangeB = xlSheet.Range(answerchar & start & ":" & answerchar & q + start)
                                                        xlRangeB.ColumnWidth = 30
                                                        With xlRangeB
                                                            If frmMain.m_bRightToLeft = False Then
                                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                                            Else
                                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                                            End If
                                                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlJustify
                                                            .WrapText = True
                                                            .MergeCells = False
                                                            .Merge()
                                                            .FormulaR1C1 = zstrAnswers(zintRow)
                                                        End With
                                                        ' When this option is correct, its range and
                                                        ' question type are stored in the trailing empty
                                                        ' slot, and the array is grown to make a new empty
                                                        ' slot.
                                                        If zintRow = intCorrResp(zintRow) Then
                                                            ReDim Preserve strCorrTypes(UBound(strCorrCells))
                                                            strCorrTypes(UBound(strCorrCells)) = card.GetAttribute("type")
                                                            strCorrCells(UBound(strCorrCells)) = answerchar & start & ":" & answerchar & q + start
                                                            ReDim Preserve strCorrCells(UBound(strCorrCells) + 1)
                                                            intCorrCount += 1
                                                        End If
                                                    Else
                                                        xlSheet.Range(answerchar & start & ":" & answerchar & start).FormulaR1C1 = zstrAnswers(zintRow)
                                                        xlSheet.Range(answerchar & start & ":" & answerchar & start).ColumnWidth = 30
                                                        If zintRow = intCorrResp(zintRow) Then
                                                            ReDim Preserve strCorrTypes(UBound(strCorrCells))
                                                            strCorrTypes(UBound(strCorrCells)) = card.GetAttribute("type")
                                                            ' In this branch q is 0, so the stored range is the
                                                            ' single answer cell.
                                                            strCorrCells(UBound(strCorrCells)) = answerchar & start & ":" & answerchar & q + start
                                                            ReDim Preserve strCorrCells(UBound(strCorrCells) + 1)
                                                            intCorrCount += 1
                                                        End If
                                                    End If
                                                    ' zintLoop ends as the most extra rows any answer of
                                                    ' this question needed.
                                                    If q > zintLoop Then
                                                        zintLoop = q
                                                    End If
                                                Next

                                                ' The offset is taken relative to row 7, so the
                                                ' first shown question on a sheet has axis 0.
                                                axis(i) = start - 7

                                                'keep track of the longest either response or answer
                                                If intSpacesNeeded > zintLoop Then
                                                    start += intSpacesNeeded
                                                Else
                                                    start += zintLoop
                                                End If

                                                start = start + 1
                                                blnMultSheets = True
                                                i = i + 1
                                            Else
                                                ' For an anonymous card this shrinks axis again,
                                                ' removing the slot reserved at index i. i is not
                                                ' advanced, so the next question reuses that index.
                                                ReDim Preserve axis(UBound(axis) - 1)
                                            End If
                                        End If
                                    Next
                                End If

                                'responses
                                If UBound(axis) <= UBound(a) Then
                                    For zintLoop = 0 To UBound(axis)
                                        ' In a freshly built table the first question sits on row
                                        ' 7, so response n goes to row axis(n) + 7 in column H.
                                        ' Times go in column J.
                                        xlSheet.Cells(axis(zintLoop) + 7, 8).formular1c1 = a(zintLoop)
                                        If gbShowTimes Then
                                            lngRespTimes = CLng(Val(b(zintLoop))) - lngResps(zintLoop)
                                            xlSheet.Cells(axis(zintLoop) + 7, 10).formular1c1 = IIf(lngRespTimes < 0, "-", ReturnSecondsFromTicks(lngRespTimes))
                                            dblTotAnsTime += IIf(lngRespTimes >= 0, ReturnSecondsFromTicks(lngRespTimes), 0)
                                        End If
                                        ' Any response over 20 characters causes column H to be
                                        ' auto-fitted at the end.
                                        If a(zintLoop).Length > 20 AndAlso Not blnLonger Then
                                            blnLonger = True
                                        End If
                                    Next
                                End If
                                ' The total response time, in the same units
                                ' ReturnSecondsFromTicks returns, is written on the row after the
                                ' last question.
                                If gbShowTimes Then
                                    xlSheet.Cells(start, 10).formular1c1 = dblTotAnsTime
                                    xlSheet.Cells(start, 10).Font.Bold = True
                                    xlSheet.Cells(start, 8).formular1c1 = Language.DISPLAYTEXT("TotRespTime")
                                    xlSheet.Cells(start, 8).Font.Bold = True
                                End If
                                start = start + 1

                                ' offset is set to the last question row. For example, if the
                                ' questions used rows 7–10, start is 12 here and offset is 10,
                                ' with or without the time row.
                                offset = start - 2
                                ' xlRangeC covers this participant's header and table up to the
                                ' last used answer column. intRangeCPart records whose block it is
                                ' for the attendance check after the loop.
                                xlRangeC = xlSheet.Range("A" & longestans - 1 & ":" & Mid(AlphaChar, zintMaxResps, 1) & offset)
                                intRangeCPart = partno

                                'add the answers header
                                strAnsLetter = Mid(AlphaChar, zintMaxResps, 1)
                                ' The "answers" header is placed on row 6, which is the first
                                ' block's header row on every sheet, because only the first block
                                ' on a sheet is built here.
                                xlRangeB = xlSheet.Range(strNameCol & 6 & ":" & strAnsLetter & "6")
                                With xlRangeB
                                    .Merge()
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                    .FormulaR1C1 = Language.DISPLAYTEXT("RespByPartAns")
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    .Font.Bold = True
                                    .Interior.ColorIndex = 24
                                End With

                                'add boxes around the table
                                xlRangeB = xlSheet.Range(strNameCol & "7" & ":" & strAnsLetter & offset)
                                With xlRangeB
                                    .BorderAround(, , Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic)
                                    'adds the inner vertical line
                                    If zintMaxResps > 1 Then
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                    End If
                                End With

                                'add grey background for alternating columns
                                For zintCurrRow = 1 To zintMaxResps
                                    answerchar = Mid(AlphaChar, zintCurrRow, 1)
                                    If zintCurrRow Mod 2 <> 0 Then
                                        xlRangeB = xlSheet.Range(answerchar & "7" & ":" & answerchar & offset)
                                        xlRangeB.Interior.Color = RGB(192, 192, 192)
                                    End If
                                Next

                                'highlight the correct answers
                                For zintLoop = 0 To UBound(strCorrCells) - 1
                                    xlRangeB = xlSheet.Range(strCorrCells(zintLoop))
                                    With xlRangeB
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                        'change the colours for everything except hotspot, which will have a graphic
                                        If strCorrTypes(zintLoop) <> "H" Then
                                            .Font.ColorIndex = 2
                                            .Interior.ColorIndex = 50
                                        End If
                                    End With
                                Next
                                ' One blank row is left after the table before the next
                                ' participant header.
                                start = start + 1
                            End If

                            ' With the page-break option set, a horizontal break is inserted
                            ' before the next block's row, so each participant starts a new
                            ' printed page.
                            If m_frmMain.ChkPrintPageBreaks.Checked Then
                                xl.ActiveWindow.SelectedSheets.HPageBreaks.Add(xlSheet.Rows(start))
                            End If
                        End If
                    End If
                Next
                ' This greys the block of the participant whose table was built last on a sheet,
                ' if that participant did not attend. Copied blocks are handled inside the loop.
                If ReportInfo.HasResponses AndAlso intRangeCPart >= 0 AndAlso Not Part_info.Participant(intRangeCPart).Attended Then
                    xlRangeC.Font.ColorIndex = 48
                End If
                If blnLonger Then
                    xlSheet.Columns("H").AutoFit()
                End If
                If gbShowTimes Then xlSheet.Columns("J").Autofit()
                ' If no participant had responses, row 7 holds a message instead of a table.
                If blnImported = False Then
                    xlRangeB = xlSheet.Range("A7:I7")
                    With xlRangeB
                        If frmMain.m_bRightToLeft = False Then
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                        Else
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                        End If
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("NoRespInPart")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If

                xlSheet.Cells(1, 1).select()

                ' The workbook gets a custom string property that records the report type.
                xl.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, Office.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("ResByPart"))

                xl.ActiveWindow.DisplayGridlines = False
                If Bundled Then
                    ' Excel before version 12 saves in its default .xls format. Newer Excel in
                    ' compatibility mode saves explicitly as Excel 8 (.xls), and otherwise the
                    ' workbook is saved as .xlsx.
                    If Val(xl.Version) < 12 OrElse xl.ActiveWorkbook.Excel8CompatibilityMode Then
                        If Val(xl.Version) < 12 Then
                            xl.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                        Else
                            xl.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8)
                        End If
                    Else
                        xl.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
                    End If
                    ' A bundled report is closed after saving and Excel is quit. Otherwise Excel is
                    ' made visible and left open for the user.
                    xl.ActiveWorkbook.Close()
                    xl.Quit()
                Else
                    xl.Visible = True
                End If
            Else
                ' This branch runs when the participant list has no participants. Row 7 of the
                ' first sheet gets a message, and the workbook is saved or shown the same way as
                ' the report.
                xlRangeB = xlSheet.Range("A7:I7")
                With xlRangeB
                    If frmMain.m_bRightToLeft = False Then
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    Else
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                    End If
                    .Merge()
                    .FormulaR1C1 = Language.DISPLAYTEXT("PListNoPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With

                xlSheet.Cells(1, 1).select()

                xl.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, Office.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("ResByPart"))

                xl.ActiveWindow.DisplayGridlines = False
                If Bundled Then
                    If Val(xl.Version) < 12 OrElse xl.ActiveWorkbook.Excel8CompatibilityMode Then
                        If Val(xl.Version) < 12 Then
                            xl.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                        Else
                            xl.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8)
                        End If
                    Else
                        xl.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
                    End If
                    xl.ActiveWorkbook.Close()
                    xl.Quit()
                Else
                    xl.Visible = True
                End If
            End If

        End If
        ' Both the normal path and the failed-load path end here. Interop references are released
        ' and the collector is run so that the Excel process can exit, and the cursor and culture
        ' are restored.
        m_frmMain.PBar.Value = 0

        ReleaseCOMObjects(xlRangeB)
        ReleaseCOMObjects(xlSheet)
        ReleaseCOMObjects(xl)

        xlRangeB = Nothing : xlSheet = Nothing : xl = Nothing
        questions = Nothing
        answer = Nothing
        card = Nothing
        keywords = Nothing
        xmlDoc = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default

        If blnCultureChanged Then RestoreCulture()

    End Sub

#End Region

#End Region

End Module
