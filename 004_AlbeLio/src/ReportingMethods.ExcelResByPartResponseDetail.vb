' Builds an Excel report, through Office interop, of each participant's answers to a session's
' questions, or of their scores alone, from TPSession.xml in the given folder. The method loads
' the XML and fills the participant list and a ReportInfo with per-participant responses and
' totals. It then writes one bordered block for each participant with responses: a name header, a
' coloured row per question in full mode, and rows for percent correct, total points and
' optionally total time. Blocks run down the sheet and spill onto further sheets near the row
' limit; titles and a legend are added to every used sheet afterwards. The workbook is then either
' saved into the bundle folder or left open in a visible Excel, and each exit path (finish,
' cancel, error) releases the COM objects and restores the culture.
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Module ReportingMethods



#Region "Excel"

#Region "ResByPart"

#Region "ResByPartCorrect"

#Region "ResByPartDetails"
    ''' <summary>
    ''' ScoresOnly drops the per-question rows and keeps only each participant's totals. Path is the
    ''' folder holding TPSession.xml. Bundled saves the workbook into the bundle folder and closes
    ''' Excel instead of showing it. Nothing is returned: the result is the workbook itself. Errors
    ''' raised after Excel starts are passed back to the caller once cleanup has run.
    ''' </summary>
    Public Sub ExcelResByPartResponseDetail(ByVal ScoresOnly As Boolean, ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' Set once any written response is longer than 30 characters. It later makes column G
        ' auto-fit on every sheet instead of taking a fixed width.
        Dim bLongResp As Boolean
        ' Stays False until the first participant block is finished, so iPartResp is measured from
        ' that first block alone.
        Dim validchars As Boolean = False
        '***********************************************************************
        'Purpose:       Sets up the workbooks and the worksheet, then calls the
        '               proper procedure for Response Detail or Score only
        '***********************************************************************
        Dim repInfo As ReportInfo
        Dim part As ParticipantList
        Dim j As Integer, k As Integer
        ' n is the 1-based index of the sheet being written. It grows by one each time a block
        ' would pass the row limit, and the header loop at the end visits sheets 1 to n.
        Dim m As Integer, n As Integer = 1
        ' Counts participants that have responses and supplies the number in the fallback "Part N"
        ' labels; participants without responses do not advance it.
        Dim iPartNum As Integer
        ' Next free row on the current sheet. Each write below moves it down, and it goes back to
        ' 10 when a new sheet is started.
        Dim startingRow As Integer
        Dim aCorrectAns() As Integer
        Dim numRowsUsed() As RowsUsed
        Dim aQuestInfo() As QuestionInfo
        Dim aResps() As String, aTimes() As String
        Dim aStartTimes() As Long
        Dim lTotTime As Long
        ' Running total in seconds of the current participant's non-negative response times; reset
        ' at the start of each block.
        Dim dTotalTime As Double
        Dim sFormat As String
        Dim bIsAnon As Boolean
        Dim bZeroBased As Boolean
        Dim bIsNumeric As Boolean
        Dim oSess, oAns, oRoot, oResps As XmlElement
        Dim oOpts As XmlElement
        Dim iAnsCount As Integer
        ' Height in rows of the first participant block, used as the size estimate for every later
        ' block in the row-limit check; zero until that block ends.
        Dim iPartResp As Integer
        Dim iQuestRow As Integer
        ' rng is reused for every range written, so each assignment drops the previous reference.
        Dim rng As Excel.Range, iStartRow As Integer
        Dim part_sheet As Excel.Worksheet
        Dim sQuestType As String
        Dim excelApp As New Excel.Application
        ' SetCulture receives Excel's UI language and reports whether it changed anything.
        ' RestoreCulture is called on each way out only when it did.
        Dim bCultureChanged As Boolean = SetCulture(excelApp.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI))
        Dim part_xdoc As XmlDocument = New XmlDocument()
        Dim bPartHasResp As Boolean = False
        Dim bIncorrect As Boolean = False
        Dim bCorrect As Boolean = False
        Dim sztext As String
        Dim sqText As String
        Dim partName As String
        ' The wait cursor is put back to the default on every exit path below.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            ' A load failure is shown in a message box, sets part_xdoc to Nothing and quits Excel.
            ' The report body is then skipped and the method falls through to the final cleanup.
            part_xdoc.Load(Path & "\TPSession.xml")
        Catch e As Exception
            Language.TPMessageBox(e.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            part_xdoc = Nothing
            excelApp.Quit()
        End Try
        ' Any error from here on reaches the Catch at the end, which shuts down a hidden Excel,
        ' restores state and rethrows.
        Try
        If part_xdoc IsNot Nothing Then
            ' FillPartInfo fills the participant list from the session XML when it holds no
            ' participants yet; HasParticipants is checked again below to choose between blocks
            ' and a no-participants page.
            If part.HasParticipants = False Then FillPartInfo(part, part_xdoc)
            ' Workbooks.Add creates a workbook with Excel's default sheets, and the loop below
            ' acts on the first three of them.
            excelApp.Workbooks.Add()
            Dim sSheetName As String

            If ScoresOnly = True Then
                sSheetName = CheckReportNameLength(Language.DISPLAYTEXT("SelfAssScore"))
            Else
                sSheetName = CheckReportNameLength(Language.DISPLAYTEXT("Resp"))
            End If

            '*******************************************************************
            'Rename the first sheet and hide the extra sheets
            Dim Counter As Integer
            Dim MyStr As String
            ' Sheet 1 takes the localised report name. Sheets 2 and 3, if the default workbook has
            ' them, are hidden and shown again only when a block overflows onto them. Any sheet
            ' beyond the third is left untouched.
            For Counter = 1 To excelApp.ActiveWorkbook.Sheets.Count

                Select Case Counter
                    Case 1 'rename the report sheet
                        MyStr = excelApp.ActiveWorkbook.Sheets(Counter).name
                        excelApp.ActiveWorkbook.Sheets(MyStr).Name = sSheetName
                    Case 2 'hide the second sheet
                        sztext = excelApp.ActiveWorkbook.Sheets(Counter).name
                        excelApp.ActiveWorkbook.Sheets(sztext).Visible = False
                    Case 3 'hide the third sheet
                        partName = excelApp.ActiveWorkbook.Sheets(Counter).name
                        excelApp.ActiveWorkbook.Sheets(partName).Visible = False
                End Select
            Next
            '***************************************************************************
            If (Val(excelApp.Version) > 11) Then
                excelApp.ActiveWorkbook.CheckCompatibility = False
            End If

            ' The renamed first sheet is fetched by its new name; part_sheet then points at the
            ' sheet being written and is swapped when an overflow sheet is started.
            part_sheet = excelApp.ActiveWorkbook.Sheets(sSheetName)
            ' Cells follow the reading direction of the main form: left-aligned normally,
            ' right-aligned in right-to-left mode. Every range below that sets its own alignment
            ' repeats this choice.
            If frmMain.m_bRightToLeft = False Then
                part_sheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            Else
                part_sheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            End If

            SetExcelFontFormat(part_sheet)
            ' Column G, which holds responses, and column C are text-formatted so Excel keeps
            ' entries such as "01" as typed instead of converting them to numbers or dates.
            part_sheet.Columns("G").Numberformat = "@"
            part_sheet.Columns(3).NumberFormat = "@"

            ' Without participants, the Else branch near the end writes a title and a
            ' no-participants message instead of blocks.
            If part.HasParticipants Then
                ' sFormat is the letter of a block's last column. It is H when response times sit
                ' beside full responses and G otherwise, and totals, borders and colouring end at
                ' it. For example, gbShowTimes True and ScoresOnly False gives "H".
                sFormat = IIf(gbShowTimes AndAlso Not ScoresOnly, "H", "G")
                'Start assigning the info to the cells
                m_frmMain.PBar.Value = 0

                ' FillReportInfo collects per-participant response strings, response times and
                ' totals into repInfo. DeviceIDList lines up with PartResps, so an index found in
                ' one addresses the other. The state of the answer-letters checkbox is passed
                ' along.
                Call FillReportInfo(repInfo, part_xdoc, True, part, (frmMain.chkAnsLetters.CheckState <> CheckState.Unchecked), False)
                ' Full reports start their blocks at row 10 because rows 6 to 8 receive the colour
                ' legend. Score-only reports have no legend and start at row 6.
                If ScoresOnly = True Then
                    startingRow = 6
                Else
                    startingRow = 10
                End If
                ' Column H receives the response times when they are shown.
                part_sheet.Columns(8).ColumnWidth = 20
                ' The progress bar follows the participant index j. DoEvents keeps the form
                ' responsive and lets a cancel request set m_bCancelReport between participants.
                m_frmMain.PBar.Maximum = part.Participant.Length
                For j = 0 To UBound(part.Participant)
                    m_frmMain.PBar.Value = j
                    System.Windows.Forms.Application.DoEvents()
                    If (m_bCancelReport) Then
                        ' On cancel the flag is cleared for the next report and the workbook is
                        ' closed without saving. Excel then quits, the COM references are
                        ' released, and the cursor and culture are restored before the early exit.
                        m_bCancelReport = False
                        excelApp.ActiveWorkbook.Close(False)
                        excelApp.Quit()
                        m_frmMain.PBar.Value = 0
                        ReleaseCOMObjects(rng)
                        ReleaseCOMObjects(part_sheet)
                        ReleaseCOMObjects(excelApp)
                        rng = Nothing
                        part_sheet = Nothing
                        excelApp = Nothing
                        oRoot = Nothing
                        oResps = Nothing
                        oSess = Nothing
                        oAns = Nothing
                        part_xdoc = Nothing
                        GC.Collect()
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        If bCultureChanged Then
                            RestoreCulture()
                        End If
                        Exit Sub
                    End If
                    ' k is this participant's slot in repInfo, or -1 when the ID has no entry.
                    ' Such participants get no block, and neither do those with an empty response
                    ' string. k is used again for the total rows further down.
                    k = repInfo.DeviceIDList.IndexOf(part.Participant(j).ID)
                    If k >= 0 And repInfo.HasResponses = True Then
                        If repInfo.PartResps(k).Responses <> "" Then
                            iPartNum += 1
                            bPartHasResp = True
                            ' Normalises the response string. The field delimiter token becomes a
                            ' tab so the string can be split, and the escaped forms of semicolon,
                            ' comma and slash (single characters and |name| tokens) are turned
                            ' back into the characters. The result is written back into repInfo.
                            repInfo.PartResps(k).Responses = Replace(repInfo.PartResps(k).Responses, "^/*|_DELIM4_|", vbTab)
                            repInfo.PartResps(k).Responses = Replace(repInfo.PartResps(k).Responses, "¤", ";")
                            repInfo.PartResps(k).Responses = Replace(repInfo.PartResps(k).Responses, "§", ",")
                            repInfo.PartResps(k).Responses = Replace(repInfo.PartResps(k).Responses, "¬", "/")
                            repInfo.PartResps(k).Responses = Replace(repInfo.PartResps(k).Responses, "|smicln|", ";")
                            repInfo.PartResps(k).Responses = Replace(repInfo.PartResps(k).Responses, "|cma|", ",")
                            repInfo.PartResps(k).Responses = Replace(repInfo.PartResps(k).Responses, "|slsh|", "/")

                            ' aResps(m) then holds the raw response to the m-th question and
                            ' aTimes(m) its response time, both in question order.
                            aResps = Split(repInfo.PartResps(k).Responses, vbTab)
                            aTimes = Split(repInfo.PartResps(k).ResponseTimes, "^/*|_DELIM4_|")
                            dTotalTime = 0
                            sqText = ""

                            ' The block label is the first name, then a space and the last name,
                            ' each used only when its column exists and holds text. If the result
                            ' is only spaces, the label becomes "Part N (ID)". Anonymous lists get
                            ' "Part N" with no ID. With only a last name present, the label starts
                            ' with a space.
                            If part.Anonymous = False Then
                                If part.HeaderNameHash.Contains(Language.DISPLAYTEXT("First Name")) Then
                                    If part.Participant(j).Pfields(part.HeaderNameHash(Language.DISPLAYTEXT("First Name"))) IsNot Nothing Then
                                        If part.Participant(j).Pfields(part.HeaderNameHash(Language.DISPLAYTEXT("First Name"))) <> "" Then
                                            sqText = part.Participant(j).Pfields(part.HeaderNameHash(Language.DISPLAYTEXT("First Name")))
                                        End If
                                    End If
                                End If
                                If part.HeaderNameHash.Contains(Language.DISPLAYTEXT("Last Name")) Then
                                    If part.Participant(j).Pfields(part.HeaderNameHash(Language.DISPLAYTEXT("Last Name"))) IsNot Nothing Then
                                        If part.Participant(j).Pfields(part.HeaderNameHash(Language.DISPLAYTEXT("Last Name"))) <> "" Then
                                            sqText = sqText & " " & part.Participant(j).Pfields(part.HeaderNameHash(Language.DISPLAYTEXT("Last Name")))
                                        End If
                                    End If
                                End If
                                If Replace(sqText, " ", "") = "" Then
                                    sqText = Language.DISPLAYTEXT("Part") & " " & iPartNum & " (" & part.Participant(j).ID & ")"
                                End If
                            Else
                                sqText = Language.DISPLAYTEXT("Part") & " " & iPartNum
                            End If
                            ' The row limit is checked by assuming each block is as tall as the
                            ' first. Example: the first block starts at 10 and leaves startingRow
                            ' at 25, so iPartResp is 15. A block due at row 65525 gives 65540, so
                            ' writing moves to sheet n+1. Before the first block is measured,
                            ' iPartResp is 0 and only startingRow counts.
                            If startingRow + iPartResp >= 65536 Then  'number of rows in Excel 2003
                                n += 1
                                ' A sheet is added after the last one only when the workbook has
                                ' fewer than n sheets. Otherwise an existing default sheet is
                                ' reused, possibly a hidden one, which is why it is made visible
                                ' below.
                                If excelApp.ActiveWorkbook.Sheets.Count < n Then excelApp.ActiveWorkbook.Sheets.Add(After:=excelApp.ActiveWorkbook.Sheets(excelApp.ActiveWorkbook.Sheets.Count))
                                excelApp.ActiveWindow.DisplayGridlines = False
                                part_sheet = CType(excelApp.ActiveWorkbook.Sheets(n), Excel.Worksheet)
                                If frmMain.m_bRightToLeft = False Then
                                    part_sheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    part_sheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                SetExcelFontFormat(part_sheet)
                                part_sheet.Columns("G").Numberformat = "@"
                                part_sheet.Columns(3).NumberFormat = "@"
                                excelApp.ActiveWorkbook.Sheets(n).Visible = True
                                ' Selecting the sheet makes it active, so the DisplayGridlines
                                ' setting that follows applies to it.
                                excelApp.Worksheets(n).Select()
                                excelApp.ActiveWindow.DisplayGridlines = False


                                If frmMain.m_bRightToLeft = False Then
                                    part_sheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    part_sheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                ' Overflow sheets are named by their number followed by three
                                ' dots, for example "2...".
                                part_sheet.Name = n.ToString + "..." '<-- To rename the tab

                                SetExcelFontFormat(part_sheet)

                                ' On overflow sheets every column is text-formatted, not just C
                                ' and G as on the first sheet.
                                part_sheet.Columns.NumberFormat = "@"

                                ' Blocks on any new sheet start at row 10, leaving room for the
                                ' title rows written at the end.
                                startingRow = 10
                            End If

                            If Not ScoresOnly Then
                                ' The name header is merged over A to F when responses follow in G
                                ' (and times in H). In score-only reports it spans A to G.
                                rng = part_sheet.get_Range("A" & startingRow & ":" & "F" & startingRow) 'Get the correct first cell
                            Else
                                rng = part_sheet.get_Range("A" & startingRow & ":" & "G" & startingRow) 'Get the correct first cell
                            End If
                            With rng
                                ' Text format makes the merged cell keep the label exactly as
                                ' built.
                                .NumberFormat = "@"
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter 'hor align center
                                .Merge() 'merge
                                .FormulaR1C1 = sqText
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous 'boarder
                                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                .Font.Bold = True 'sets the font to bold
                                .Interior.ColorIndex = 24
                            End With

                            ' Full reports put column headings beside the name: responses in G
                            ' and, when times are shown, times in H, with the same borders, bold
                            ' font and fill as the name cell.
                            If Not ScoresOnly Then

                                rng = part_sheet.get_Range("G" & startingRow & ":" & "G" & startingRow)
                                With rng
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                    .FormulaR1C1 = Language.DISPLAYTEXT("Resps")
                                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                    .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                    .Font.Bold = True
                                    .Interior.ColorIndex = 24
                                End With
                                If gbShowTimes Then
                                    rng = part_sheet.get_Range("H" & startingRow & ":" & "H" & startingRow)
                                    With rng
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                        .FormulaR1C1 = Language.DISPLAYTEXT("Times")
                                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous 'for boarder
                                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                        .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                        .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                        .Font.Bold = True
                                        .Interior.ColorIndex = 24
                                    End With
                                End If
                            End If
                            ' iStartRow keeps the block's first row, so a non-attending
                            ' participant's whole block can be recoloured once it is complete.
                            iStartRow = startingRow
                            startingRow = startingRow + 1
                            ' Each child of the questions element is one question. m counts the
                            ' questions that keep a slot and indexes aResps, aTimes, aStartTimes,
                            ' aQuestInfo and numRowsUsed.
                            oRoot = part_xdoc.DocumentElement.SelectSingleNode("questions")
                            If Not oRoot Is Nothing Then
                                m = 0

                                For Each oSess In oRoot.ChildNodes
                                    ' With times hidden, a start time is stored for each question
                                    ' here. With times shown it is stored further down, and only
                                    ' for non-anonymous questions that have responses.
                                    If gbShowTimes = False Then
                                        ReDim Preserve aStartTimes(m)
                                        aStartTimes(m) = CLng(oSess.SelectSingleNode("responses").Attributes("starttime").Value)
                                    End If

                                    ' aCorrectAns, aQuestInfo and numRowsUsed grow by ReDim
                                    ' Preserve to index m only for questions with at least one
                                    ' recorded response.
                                    If oSess.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                                        ReDim Preserve aCorrectAns(m)
                                        ReDim Preserve aQuestInfo(m)
                                        ReDim Preserve numRowsUsed(m)
                                        Try
                                            ' GetAttribute returns an empty string for a missing
                                            ' attribute, and converting that to Boolean throws.
                                            ' The Catch therefore treats a missing or unreadable
                                            ' flag as False; numericresponse is read the same way
                                            ' below.
                                            bIsAnon = oSess.GetAttribute("anonymous")
                                        Catch ex As Exception
                                            bIsAnon = False
                                        End Try
                                        ' Non-anonymous questions are processed here. Anonymous
                                        ' ones go to the Else at the end, which gives their slot
                                        ' back.
                                        If bIsAnon = False Then
                                            If gbShowTimes Then
                                                ReDim Preserve aStartTimes(m)
                                                aStartTimes(m) = CLng(oSess.SelectSingleNode("responses").Attributes("starttime").Value)
                                            End If
                                            'creating ths correct answer section
                                            If ScoresOnly = False Then
                                                ' zerobased decides whether numeric response codes
                                                ' index the answers from 0 or from 1. An absent or
                                                ' empty attribute means 1-based.
                                                If oSess.HasAttribute("zerobased") AndAlso oSess.GetAttribute("zerobased") <> "" Then
                                                    bZeroBased = CBool(oSess.GetAttribute("zerobased"))
                                                Else
                                                    bZeroBased = False
                                                End If
                                                Try
                                                    bIsNumeric = oSess.GetAttribute("numericresponse")
                                                Catch ex As Exception
                                                    bIsNumeric = False
                                                End Try
                                                sQuestType = oSess.GetAttribute("type")
                                                ' Vertical tabs are dropped and tabs become two
                                                ' spaces before the text is stored, so the row
                                                ' estimate below measures the text as it will be
                                                ' shown.
                                                sztext = Replace(oSess.SelectSingleNode("text").InnerText, vbVerticalTab, "")
                                                sztext = Replace(sztext, vbTab, "  ")
                                                aQuestInfo(m).QText = sztext
                                                ' Wrapped rows are estimated at 65 characters per
                                                ' row, rounded up. For example, 100 characters
                                                ' gives 1.54, so 2 rows; 97 gives 1.49, so 2 rows; 65
                                                ' or fewer is 1 row.
                                                If Len(sztext) > 65 Then
                                                    numRowsUsed(m).QRowsUsed = CInt(Math.Ceiling(Len(sztext) / 65))
                                                Else
                                                    numRowsUsed(m).QRowsUsed = 1
                                                End If
                                                ' AllCorrectAns becomes a bracketed list, shown
                                                ' under a wrongly answered question. Each question
                                                ' type fills it differently.
                                                aQuestInfo(m).AllCorrectAns = "["
                                                iAnsCount = 0
                                                Select Case sQuestType
                                                    Case "F"
                                                        ' Fill-in questions keep their accepted keywords in
                                                        ' one semicolon-separated keywords element, and its
                                                        ' value attribute goes into AnswerVals(0). The
                                                        ' keyword text enters the bracket as is, or through
                                                        ' ReturnFormattedNumericResponseString for numeric
                                                        ' questions. Without a keywords element the value is
                                                        ' empty, which leaves the question ungraded later.
                                                        oOpts = oSess.SelectSingleNode("keywords")
                                                        If Not oOpts Is Nothing Then
                                                            aQuestInfo(m).Answers = Split(oOpts.InnerText, ";")
                                                            ReDim aQuestInfo(m).AnswerVals(0)
                                                            aQuestInfo(m).AnswerVals(0) = oOpts.GetAttribute("value")
                                                            If bIsNumeric Then
                                                                aQuestInfo(m).AllCorrectAns += ReturnFormattedNumericResponseString(Split(oOpts.InnerText, ";"))
                                                            Else
                                                                aQuestInfo(m).AllCorrectAns += oOpts.InnerText
                                                            End If
                                                        Else
                                                            ReDim aQuestInfo(m).AnswerVals(0)
                                                            aQuestInfo(m).AnswerVals(0) = ""
                                                            aQuestInfo(m).AllCorrectAns += ""
                                                        End If
                                                        ' Drops a trailing space, if there is one, and then
                                                        ' closes the bracket. If that fails, the Catch
                                                        ' closes the bracket instead.
                                                        Try
                                                            If aQuestInfo(m).AllCorrectAns.EndsWith(" ") Then aQuestInfo(m).AllCorrectAns =
                                                                    aQuestInfo(m).AllCorrectAns.Remove(
                                                                        aQuestInfo(m).AllCorrectAns.Length - 1,
                                                                        1)
                                                            aQuestInfo(m).AllCorrectAns += "]"
                                                        Catch
                                                            aQuestInfo(m).AllCorrectAns += "]"
                                                        End Try
                                                    Case "H"
                                                        ' Hot-spot questions first take Answers from the
                                                        ' keywords split, then overwrite them by position
                                                        ' with the answer texts. AnswerVals is sized from
                                                        ' the answers count attribute. The bracket holds the
                                                        ' localised correct-order label followed by the
                                                        ' keywords, with semicolons turned into commas.
                                                        aQuestInfo(m).Answers = Split(oSess.SelectSingleNode("keywords").InnerText, ";")
                                                        oOpts = oSess.SelectSingleNode("answers")
                                                        ReDim aQuestInfo(m).AnswerVals(Val(CDbl(oOpts.GetAttribute("count")) - 1))
                                                        For Each oAns In oOpts
                                                            aQuestInfo(m).AnswerVals(iAnsCount) = oAns.GetAttribute("value")
                                                            aQuestInfo(m).Answers(iAnsCount) = oAns.SelectSingleNode("text").InnerText
                                                            iAnsCount += 1
                                                        Next
                                                        ' If any step here throws, the Catch leaves
                                                        ' AllCorrectAns as built so far, without the closing
                                                        ' bracket.
                                                        Try
                                                            aQuestInfo(m).AllCorrectAns =
                                                                    aQuestInfo(m).AllCorrectAns +
                                                                    (Language.DISPLAYTEXT("ResByPartCorrectOrder") & " ")
                                                            aQuestInfo(m).AllCorrectAns +=
                                                                oSess.SelectSingleNode("keywords").InnerText.Replace(";", ",")
                                                            aQuestInfo(m).AllCorrectAns += "]"
                                                        Catch

                                                        End Try
                                                    Case Else
                                                        ' Other types read each answer's text and value. An
                                                        ' answer counts as correct when its value is
                                                        ' "correct" in any letter case, or a number above
                                                        ' zero, and the correct texts are joined with "; ".
                                                        oOpts = oSess.SelectSingleNode("answers")
                                                        If oOpts Is Nothing Then
                                                        Else
                                                            ReDim aQuestInfo(m).Answers(Val(CDbl(oOpts.GetAttribute("count")) -
                                                                                            1))
                                                            ReDim aQuestInfo(m).AnswerVals(Val(CDbl(oOpts.GetAttribute("count")) - 1))
                                                            For Each oAns In oOpts 'get the answer
                                                                aQuestInfo(m).AnswerVals(iAnsCount) = oAns.GetAttribute("value")
                                                                aQuestInfo(m).Answers(iAnsCount) = oAns.SelectSingleNode("text").InnerText

                                                                If (LCase(oAns.GetAttribute("value")) = "correct" OrElse (IsNumeric(oAns.GetAttribute("value")) AndAlso Val(oAns.GetAttribute("value")) > 0)) Then
                                                                    aQuestInfo(m).AllCorrectAns += oAns.SelectSingleNode("text").InnerText & "; "
                                                                End If
                                                                iAnsCount += 1
                                                            Next oAns
                                                            ' The last space and the last semicolon are removed
                                                            ' before the bracket is closed. Example: values
                                                            ' correct, 0 and 2 on texts A, B and C give "[A; C;
                                                            ' ", then "[A; C;", then "[A; C]". With no correct
                                                            ' answer the string is "[" with no space, so Remove
                                                            ' throws and the Catch leaves just "[".
                                                            Try
                                                                aQuestInfo(m).AllCorrectAns =
                                                                        aQuestInfo(m).AllCorrectAns.Remove(
                                                                            aQuestInfo(m).AllCorrectAns.LastIndexOf(" "), 1)
                                                                aQuestInfo(m).AllCorrectAns =
                                                                        aQuestInfo(m).AllCorrectAns.Remove(
                                                                            aQuestInfo(m).AllCorrectAns.LastIndexOf(";"), 1)
                                                                aQuestInfo(m).AllCorrectAns += "]"
                                                            Catch

                                                            End Try
                                                        End If
                                                End Select
                                                ' QNumber is the question's 1-based position among
                                                ' the kept questions; the same m + 1 prefixes the
                                                ' text in the sheet.
                                                aQuestInfo(m).QNumber = m + 1
                                                iQuestRow = startingRow
                                                bIncorrect = False
                                                bCorrect = False
                                                ' The question text is merged over A to F across its
                                                ' estimated rows. For example, 100 characters gives
                                                ' 2 rows, so a question at row 12 merges A12:F13.
                                                If numRowsUsed(m).QRowsUsed > 1 Then
                                                    rng =
                                                        part_sheet.Cells.get_Range(
                                                            ("A" & startingRow & ":" & "F" &
                                                             (startingRow + numRowsUsed(m).QRowsUsed - 1)))
                                                Else
                                                    rng = part_sheet.Cells.get_Range(
                                                                "A" & startingRow & ":" & "F" & startingRow)
                                                End If
                                                With rng
                                                    .Merge()
                                                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                                    .WrapText = True
                                                    .FormulaR1C1 = (m + 1) & ") " & aQuestInfo(m).QText.Replace(vbVerticalTab, "").Replace(vbTab, "  ") ' drop vertical tabs, replace tabs with 2 spaces
                                                End With
                                                ' startingRow moves to the question's last text row.
                                                ' The response and its colouring still go on
                                                ' iQuestRow, the first row.
                                                startingRow = startingRow + (numRowsUsed(m).QRowsUsed - 1)
                                                ' This participant's raw response to question m,
                                                ' before markers are stripped or codes mapped to
                                                ' answer text.
                                                sztext = aResps(m)

                                                Select Case sQuestType
                                                    Case "F", "E" ' Fill in the blank
                                                        If sQuestType = "F" Then
                                                            ' A fill-in question is graded only when its value
                                                            ' is not "no value" (any letter case), "0" or empty,
                                                            ' and only for a participant who attended. In every
                                                            ' other case it stays neither correct nor incorrect.
                                                            If LCase(aQuestInfo(m).AnswerVals(0)) <> "no value" AndAlso
                                                                aQuestInfo(m).AnswerVals(0) <> "0" AndAlso
                                                                aQuestInfo(m).AnswerVals(0) <> "" Then
                                                                If part.Participant(j).Attended = True Then
                                                                    ' Unless the response is "-", its last character is
                                                                    ' removed before matching. It then counts as correct
                                                                    ' when CheckKeywords matches it to a keyword or, for
                                                                    ' numeric questions, CheckNumericResponse accepts
                                                                    ' it.
                                                                    If sztext <> "-" Then sztext = sztext.Remove(sztext.Length - 1, 1)
                                                                    If aQuestInfo(m).Answers.Length > 0 Then
                                                                        If CheckKeywords(aQuestInfo(m).Answers, sztext) OrElse
                                                                            (bIsNumeric AndAlso CheckNumericResponse(sztext, aQuestInfo(m).Answers)) Then
                                                                            bCorrect = True
                                                                        Else
                                                                            bIncorrect = True
                                                                        End If
                                                                    End If
                                                                End If
                                                            Else
                                                                '***QType = "NV"
                                                                bCorrect = False
                                                                bIncorrect = False
                                                            End If
                                                        Else
                                                            ' Essay Question or Short answer
                                                            bCorrect = False
                                                            bIncorrect = False
                                                        End If
                                                    ' Survey questions are never graded and show "-" in
                                                    ' place of the response.
                                                    Case "M" 'survey
                                                        bCorrect = False
                                                        bIncorrect = False
                                                        sztext = "-"
                                                    Case "H" 'Hot spot
                                                        ' Response strings for these types carry marker
                                                        ' letters. An "i" marks incorrect and wins over a
                                                        ' "c", which marks correct. Spaces and both letters
                                                        ' are then stripped. Example: "2c" counts as correct
                                                        ' and leaves "2".
                                                        If sztext.Contains("i") Then
                                                            bIncorrect = True
                                                        Else
                                                            If sztext.Contains("c") Then bCorrect = True
                                                        End If
                                                        sztext = sztext.Replace(" ", "").Replace("c", "").Replace("i", "")
                                                    Case Else
                                                        If sztext.Contains("i") Then
                                                            bIncorrect = True
                                                        Else
                                                            If sztext.Contains("c") Then bCorrect = True
                                                        End If
                                                        sztext = sztext.Replace(" ", "").Replace("c", "").Replace("i", "")
                                                        ' Numeric codes are replaced by answer texts. A
                                                        ' single digit is used directly when zero-based.
                                                        ' When 1-based, "0" means the tenth answer (index 9)
                                                        ' and other digits shift down by one. Example: "3"
                                                        ' on a 1-based question shows Answers(2).
                                                        If IsNumeric(sztext) Then
                                                            If Len(sztext) = 1 Then
                                                                If bZeroBased Then
                                                                    sztext = aQuestInfo(m).Answers(Val(sztext))
                                                                Else
                                                                    If sztext = "0" Then
                                                                        sztext = aQuestInfo(m).Answers(9)
                                                                    Else
                                                                        sztext = aQuestInfo(m).Answers(Val(sztext) - 1)
                                                                    End If
                                                                End If
                                                            Else
                                                                ' Longer codes are split on commas and each part
                                                                ' mapped the same way, two-digit ones included. The
                                                                ' texts are joined with "; " and the last semicolon
                                                                ' removed, which leaves a trailing space. Example:
                                                                ' 1-based codes 1 and 10 give Answers(0) & "; " &
                                                                ' Answers(9) & " ".
                                                                Dim aszTemp As String() = Split(sztext, ",")
                                                                sztext = ""
                                                                For Counter = 0 To aszTemp.Length - 1
                                                                    If (bZeroBased) Then
                                                                        sztext = sztext + aQuestInfo(m).Answers(Val(aszTemp(Counter))) _
                                                                                + "; "
                                                                    Else
                                                                        sztext = sztext + aQuestInfo(m).Answers(Val(aszTemp(Counter)) - 1) _
                                                                                + "; "
                                                                    End If
                                                                Next
                                                                sztext = sztext.Remove(sztext.LastIndexOf(";"), 1)
                                                            End If
                                                        End If
                                                End Select
                                                ' A question marked incorrect and not correct gets
                                                ' an extra italic row beneath it with the bracketed
                                                ' correct answers, indented by four spaces. The
                                                ' block's right border is carried down that row in
                                                ' column sFormat.
                                                If bIncorrect AndAlso Not bCorrect Then
                                                    startingRow = startingRow + 1
                                                    rng = part_sheet.Cells.get_Range("A" & startingRow & ":" & "F" & startingRow)
                                                    With rng
                                                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                                        .Merge()
                                                        .Font.Italic = True
                                                        .FormulaR1C1 = Space(4) & aQuestInfo(m).AllCorrectAns
                                                    End With
                                                    rng = part_sheet.Cells.get_Range(sFormat & startingRow & ":" & sFormat & startingRow)
                                                    rng.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                                End If
                                                ' The response goes into column G of the question's
                                                ' first row, not onto the correct-answer row added
                                                ' just above.
                                                rng = part_sheet.Cells.get_Range("G" & iQuestRow & ":" & "G" & iQuestRow) 'Get the correct first cell
                                                With rng
                                                    .FormulaR1C1 = sztext
                                                    If Len(sztext) > 30 Then bLongResp = True
                                                End With
                                                ' G through sFormat is filled by outcome, with
                                                ' incorrect tested first. The fill and font pairs
                                                ' match the legend samples written later: B6 for
                                                ' correct, B7 for incorrect and B8 for neither.
                                                rng = part_sheet.Cells.get_Range("G" & iQuestRow & ":" & sFormat & iQuestRow)
                                                With rng
                                                    If bIncorrect Then
                                                        .Font.ColorIndex = 2
                                                        .Interior.ColorIndex = 53
                                                    ElseIf bCorrect Then
                                                        .Font.ColorIndex = 2
                                                        .Interior.ColorIndex = 50
                                                    ElseIf bCorrect = False AndAlso bIncorrect = False Then
                                                        .Font.ColorIndex = 1
                                                        .Interior.ColorIndex = 15
                                                    End If
                                                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                                    .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                                End With


                                                If gbShowTimes Then
                                                    ' The response time is the question's response tick
                                                    ' value minus its start tick value, shown in seconds
                                                    ' through ReturnSecondsFromTicks. A negative
                                                    ' difference shows "-" and adds nothing to
                                                    ' dTotalTime. Example: start 1000 and response 900
                                                    ' give -100, so "-".
                                                    lTotTime = CLng(Val(aTimes(m))) - aStartTimes(m)
                                                    part_sheet.Cells.get_Range("H" & iQuestRow & ":" & "H" & iQuestRow) _
                                                        .FormulaR1C1 = IIf(lTotTime < 0, "-", ReturnSecondsFromTicks(lTotTime))
                                                    dTotalTime += IIf(lTotTime >= 0, ReturnSecondsFromTicks(lTotTime), 0)
                                                End If
                                                ' Step past the question's last row and move m to
                                                ' the next question's slot.
                                                startingRow = startingRow + 1
                                                m = m + 1
                                            Else
                                                ' Score-only reports write no question row but still
                                                ' advance m to the next slot.
                                                m = m + 1
                                            End If '********Ends Here (ScoresOnly = False)
                                        Else
                                            ' An anonymous question gives back the slot just
                                            ' added. Each array is shortened by one (to empty if
                                            ' it was the only slot), and m is not advanced.
                                            ReDim Preserve aCorrectAns(UBound(aCorrectAns, 1) - 1)
                                            ReDim Preserve aQuestInfo(UBound(aQuestInfo, 1) - 1)
                                            ReDim Preserve numRowsUsed(UBound(numRowsUsed, 1) - 1)
                                        End If
                                    End If
                                Next oSess
                            End If
                            'Show totaling heading
                            rng = part_sheet.Cells.get_Range("A" & startingRow & ":" & IIf(gbShowTimes AndAlso Not ScoresOnly, "G", "F") & startingRow)
                            ' Percent-correct row. The label spans A up to the column just left of
                            ' sFormat, and the value sits in sFormat.
                            With rng
                                .Font.Bold = True
                                .Merge()
                                .WrapText = True
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                .FormulaR1C1 = Language.DISPLAYTEXT("RespByPartResCor%")
                            End With
                            rng = part_sheet.Cells.get_Range(sFormat & startingRow & ":" & sFormat & startingRow)
                            With rng
                                .Font.Bold = True
                                .Merge()
                                .WrapText = True
                                ' Totals are aligned to the trailing edge: right in left-to-right
                                ' layout, left in right-to-left.
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                Else
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                                End If
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous

                                ' Percent correct is CTotal divided by GradedQuesCnt, times 100,
                                ' rounded to 2 places, with "%" added. For example, 3 of 4 graded
                                ' gives "75%". With no graded questions "-" is shown instead.
                                .FormulaR1C1 = If(repInfo.GradedQuesCnt = 0, "-", Math.Round(repInfo.PartResps(k).CTotal / repInfo.GradedQuesCnt * 100, 2) &
                                                    "%")
                            End With

                            startingRow = startingRow + 1
                            rng = part_sheet.Cells.get_Range("A" & startingRow & ":" & IIf(gbShowTimes AndAlso Not ScoresOnly, "G", "F") & startingRow)
                            With rng
                                .Font.Bold = True
                                .Merge()
                                .WrapText = True
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                ' When no time row follows, this total-points row closes the block
                                ' with a double bottom border.
                                If gbShowTimes = False Then
                                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble
                                End If
                                .FormulaR1C1 = Language.DISPLAYTEXT("TotPts")
                            End With
                            rng = part_sheet.Cells.get_Range(sFormat & startingRow & ":" & sFormat & startingRow)
                            With rng
                                .Font.Bold = True
                                .Merge()
                                .WrapText = True
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                Else
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                                End If
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                If gbShowTimes = False Then
                                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble
                                End If
                                ' Total points from repInfo, rounded to 2 places and written as
                                ' text.
                                .FormulaR1C1 = CStr(Math.Round(repInfo.PartResps(k).PTotal, 2))
                            End With
                            ' With times shown, a third total row carries the response time and
                            ' takes over the double closing border.
                            If gbShowTimes Then
                                startingRow = startingRow + 1
                                rng = part_sheet.Cells.get_Range("A" & startingRow & ":" & IIf(gbShowTimes AndAlso Not ScoresOnly, "G", "F") & startingRow)
                                With rng
                                    .Font.Bold = True
                                    .Merge()
                                    .WrapText = True
                                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble
                                    .FormulaR1C1 = Language.DISPLAYTEXT("TotRespTime")
                                End With
                                rng = part_sheet.Cells.get_Range(sFormat & startingRow & ":" & sFormat & startingRow)
                                With rng
                                    .Font.Bold = True
                                    .Merge()
                                    .WrapText = True
                                    If frmMain.m_bRightToLeft = False Then
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                    Else
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                                    End If
                                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble
                                    ' Score-only reports skip the per-question step that adds up
                                    ' times, so the total is built here from aTimes and
                                    ' aStartTimes. It covers every element of aTimes except the
                                    ' last and counts negative differences as zero.
                                    If ScoresOnly Then
                                        For Counter = 0 To UBound(aTimes) - 1
                                            lTotTime = CLng(Val(aTimes(Counter))) - aStartTimes(Counter)
                                            dTotalTime += IIf(lTotTime >= 0, ReturnSecondsFromTicks(lTotTime), 0)
                                        Next
                                    End If
                                    .FormulaR1C1 = dTotalTime
                                End With
                            End If
                            ' A participant who did not attend has the whole block, from the name
                            ' header to the last total row, redrawn in another font colour.
                            If part.Participant(j).Attended = False Then
                                part_sheet.get_Range("A" & iStartRow & ":" & sFormat & startingRow).Font.ColorIndex = 48
                            End If
                            ' Two blank rows separate blocks. After the first block, iPartResp
                            ' records its height for the row-limit check. When the
                            ' print-page-breaks box is checked, a horizontal page break is then
                            ' placed before the next block.
                            startingRow = startingRow + 2
                            If validchars = False Then
                                validchars = True
                                iPartResp = startingRow - 10
                            End If
                            '---------Adding a page break if the print page breaks checkbox is checked
                            If m_frmMain.ChkPrintPageBreaks.Checked = True Then excelApp.ActiveWindow.SelectedSheets.HPageBreaks.Add(part_sheet.Rows(startingRow))
                        End If
                    End If
                Next j
                'for active sheet not empty worksheet
                If Not bPartHasResp Then
                    ' When no participant had responses, the current sheet gets the title, session
                    ' name, creation time and a no-responses message in place of blocks.
                    rng = part_sheet.get_Range("A1:G1")
                    With rng
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter 'center alignment
                        .Merge()
                        If ScoresOnly Then
                            .FormulaR1C1 = Language.DISPLAYTEXT("ResByPartScoreOnlyTitle")
                        Else
                            .FormulaR1C1 = Language.DISPLAYTEXT("ResByPartResDetTitle")
                        End If
                        .Font.Bold = True 'sets the font to bold
                    End With
                    rng = part_sheet.get_Range("A3:G3")
                    With rng
                        If frmMain.m_bRightToLeft = False Then
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft 'left alignment
                        Else
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                        End If
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                        .Font.Bold = True 'sets the font to bold
                    End With
                    rng = part_sheet.get_Range("A4:G4")
                    With rng
                        If frmMain.m_bRightToLeft = False Then
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft 'left alignment
                        Else
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                        End If
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now().ToShortDateString & " " & Now().ToShortTimeString
                        .Font.Bold = True 'sets the font to bold
                    End With
                    rng = part_sheet.get_Range("A7:I7")
                    With rng
                        If frmMain.m_bRightToLeft = False Then
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft 'left alignment
                        Else
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                        End If
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("NoRespInPart")
                        .Font.Bold = True 'sets the font to bold
                        .Font.ColorIndex = 9
                    End With
                Else
                    ' Otherwise sheets 1 to n each get the title in A1:G1, the session name in row
                    ' 3, and the creation date and time in row 4. Blocks start at row 6 or 10, so
                    ' these rows are free.
                    For Counter = 1 To n
                        part_sheet =
                            CType(
                                excelApp.ActiveWorkbook.Sheets(
                                    excelApp.Worksheets(Counter).Name), Excel.Worksheet)
                        rng = part_sheet.get_Range("A1:G1")
                        With rng
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter 'center alignment
                            .Merge()
                            If ScoresOnly Then
                                .FormulaR1C1 = Language.DISPLAYTEXT("ResByPartScoreOnlyTitle")
                            Else
                                .FormulaR1C1 = Language.DISPLAYTEXT("ResByPartResDetTitle")
                            End If
                            .Font.Bold = True 'sets the font to bold
                        End With
                        rng = part_sheet.get_Range("A3:G3")
                        With rng
                            If frmMain.m_bRightToLeft = False Then
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft 'left alignment
                            Else
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                            End If
                            .Merge()
                            .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                            .Font.Bold = True 'sets the font to bold
                        End With
                        rng = part_sheet.get_Range("A4:G4")
                        With rng
                            If frmMain.m_bRightToLeft = False Then
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft 'left alignment
                            Else
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                            End If
                            .Merge()
                            .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now().ToShortDateString & " " & Now().ToShortTimeString
                            .Font.Bold = True 'sets the font to bold
                        End With
                        ' Column G is auto-fitted when any response was longer than 30 characters
                        ' and otherwise fixed at width 25.
                        If bLongResp Then
                            part_sheet.Columns("G").AutoFit()
                        Else
                            'Excel 11 issue
                            part_sheet.Columns("G").columnwidth = 25
                        End If
                        ' Full reports get a legend in A6:B8, with each label in column A beside a
                        ' sample cell in B. The samples use the fill and font pairs given to
                        ' correct, incorrect and ungraded responses.
                        If Not ScoresOnly Then
                            'modified to look nice in print preview

                            rng = part_sheet.get_Range("A6:A6")
                            With rng
                                .ColumnWidth = 11
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                .FormulaR1C1 = Language.DISPLAYTEXT("SelfAssCor") & " ="
                                .Font.Bold = True
                            End With
                            rng = part_sheet.get_Range("A7:A7")
                            With rng
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .FormulaR1C1 = Language.DISPLAYTEXT("RespByPartResInc") & " ="
                                .Font.Bold = True
                            End With

                            rng = part_sheet.get_Range("A8:A8")
                            With rng
                                .ColumnWidth = 11
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                .FormulaR1C1 = Language.DISPLAYTEXT("RespByPartResNoVal") & " ="
                                .Font.Bold = True
                            End With
                            ' Column 1 is auto-fitted after the legend labels are written, so they
                            ' fit their column.
                            part_sheet.Columns(1).autofit()
                            rng = part_sheet.get_Range("B6:B6")
                            With rng
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                .Interior.ColorIndex = 50 'GREEN
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                .Font.ColorIndex = 2 'white
                                .FormulaR1C1 = Language.DISPLAYTEXT("Resp")
                            End With
                            rng = part_sheet.get_Range("B7:B7")
                            With rng
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                .Interior.ColorIndex = 53
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                .Font.ColorIndex = 2
                                .FormulaR1C1 = Language.DISPLAYTEXT("Resp")
                            End With
                            rng = part_sheet.get_Range("B8:B8")
                            With rng
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                End If
                                .Interior.ColorIndex = 15
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                .Font.ColorIndex = 1
                                .FormulaR1C1 = Language.DISPLAYTEXT("Resp")
                            End With
                        Else
                            ' Score-only sheets have no legend, and every used column is
                            ' auto-fitted instead.
                            part_sheet.UsedRange.Columns.AutoFit()
                        End If
                    Next
                End If

                ' A1 is selected on the last sheet handled by the loop, so the workbook opens at
                ' the top.
                part_sheet.Cells(1, 1).Select()

                ' A custom document property, keyed by the localised report-type text, records the
                ' localised report kind inside the workbook.
                excelApp.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("ResByPart"))
                excelApp.ActiveWindow.DisplayGridlines = False
                If Bundled = True Then
                    ' Bundled reports are saved to the Bundle folder under USERAPPDATA, named by
                    ' m_iReportBundNum. They become .xls when Excel is older than version 12 or
                    ' the workbook is in compatibility mode, and .xlsx otherwise. Newer Excel in
                    ' compatibility mode is given xlExcel8 explicitly, while older Excel uses its
                    ' default format.
                    If Val(excelApp.Version) < 12 OrElse excelApp.ActiveWorkbook.Excel8CompatibilityMode = True Then
                        ' Xls
                        If Val(excelApp.Version) < 12 Then
                            excelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls",
                                                           (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), XlSaveAsAccessMode.xlNoChange, (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                        Else
                            excelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls",
                                                           Excel.XlFileFormat.xlExcel8, (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), XlSaveAsAccessMode.xlNoChange, (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                        End If
                    Else
                        ' Xlsx
                        excelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx",
                                                               (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (Excel.XlSaveAsAccessMode.xlNoChange), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                    End If
                    ' Once the bundle file is written, the workbook is closed and Excel quits.
                    excelApp.ActiveWorkbook.Close()
                    excelApp.Quit()
                Else
                    ' Otherwise Excel is made visible and left running with the unsaved report for
                    ' the user.
                    excelApp.Visible = True
                End If
            Else
                ' With no participants, the first worksheet gets the same title, session and
                ' creation rows plus a no-participants message. It is then tagged and saved or
                ' shown just as in the branch above.
                part_sheet = CType(excelApp.ActiveWorkbook.Sheets(excelApp.Worksheets(1).Name), Excel.Worksheet)

                rng = part_sheet.get_Range("A1:G1")
                With rng
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter 'center alignment
                    .Merge()
                    If ScoresOnly Then
                        .FormulaR1C1 = Language.DISPLAYTEXT("ResByPartScoreOnlyTitle")
                    Else
                        .FormulaR1C1 = Language.DISPLAYTEXT("ResByPartResDetTitle")
                    End If
                    .Font.Bold = True 'sets the font to bold
                End With
                rng = part_sheet.get_Range("A3:G3")
                With rng
                    If frmMain.m_bRightToLeft = False Then
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft 'left alignment
                    Else
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                    End If
                    .Merge()
                    .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                    .Font.Bold = True 'sets the font to bold
                End With
                rng = part_sheet.get_Range("A4:G4")
                With rng
                    If frmMain.m_bRightToLeft = False Then
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft 'left alignment
                    Else
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                    End If
                    .Merge()
                    .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now().ToShortDateString & " " & Now().ToShortTimeString
                    .Font.Bold = True 'sets the font to bold
                End With
                rng = part_sheet.get_Range("A7:I7")
                With rng
                    If frmMain.m_bRightToLeft = False Then
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft 'left alignment
                    Else
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                    End If
                    .Merge()
                    .FormulaR1C1 = Language.DISPLAYTEXT("PListNoPart")
                    .Font.Bold = True 'sets the font to bold
                    .Font.ColorIndex = 9
                End With
                part_sheet.Cells(1, 1).Select()

                ' Same report-type property and gridline setting as in the participant branch.
                excelApp.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("ResByPart"))
                excelApp.ActiveWindow.DisplayGridlines = False
                If Bundled = True Then
                    If Val(excelApp.Version) < 12 OrElse excelApp.ActiveWorkbook.Excel8CompatibilityMode = True Then
                        ' Xls
                        If Val(excelApp.Version) < 12 Then
                            excelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls",
                                                           (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), XlSaveAsAccessMode.xlNoChange, (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                        Else
                            excelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls",
                                                           Excel.XlFileFormat.xlExcel8, (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), XlSaveAsAccessMode.xlNoChange, (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                        End If
                    Else
                        ' Xlsx
                        excelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx",
                                                               (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (Excel.XlSaveAsAccessMode.xlNoChange), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                    End If
                    excelApp.ActiveWorkbook.Close()
                    excelApp.Quit()
                Else
                    excelApp.Visible = True

                End If
            End If
        End If
        Catch
            ' The hidden Excel instance is shut down and the cursor and culture are put back
            ' before the error is passed on to the caller.
            If Not excelApp.Visible Then
                ' Only a hidden Excel is shut down. DisplayAlerts is turned off first so Quit does
                ' not wait on a save prompt, while a visible Excel is left with the user.
                excelApp.DisplayAlerts = False
                excelApp.Quit()
            End If
            m_frmMain.PBar.Value = 0
            ReleaseCOMObjects(rng)
            ReleaseCOMObjects(part_sheet)
            ReleaseCOMObjects(excelApp)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            If bCultureChanged Then
                RestoreCulture()
            End If
            ' Throw with no argument passes on the original exception with its stack trace.
            Throw
        End Try

        ' Reached after a normal finish and after a failed XML load. The progress bar is reset and
        ' the COM references released and cleared. A collection is then forced so the dropped
        ' Excel wrappers can be finalised, before the cursor and culture are put back.
        m_frmMain.PBar.Value = 0
        ReleaseCOMObjects(rng)
        ReleaseCOMObjects(part_sheet)
        ReleaseCOMObjects(excelApp)
        rng = Nothing
        part_sheet = Nothing
        excelApp = Nothing
        oRoot = Nothing
        oResps = Nothing
        oSess = Nothing
        oAns = Nothing
        part_xdoc = Nothing
        GC.Collect()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If bCultureChanged Then
            RestoreCulture()
        End If
    End Sub
#End Region

#End Region

#End Region

#End Region

End Module
