' Builds an Excel crosstab report from the session XML in the given folder, with one block of rows
' per question that tallies how each group's devices answered. The single method starts Excel,
' loads the XML, writes a title area, and then walks the questions in order, advancing the shared
' row counter qCount. Each non-anonymous question with responses gets a numbered text row. Tallied
' types also get a clipboard-pasted header row and one count row per group index, with a total
' column and the correct-answer column shaded. The workbook is then saved to the bundle folder and
' closed, or left visible, and each exit path releases the COM references it holds, resets the
' cursor and restores the culture when SetCulture reported a change.
Imports Microsoft.Office.Interop

Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports ChilkatDotNet

Partial Public Module ReportingMethods

#Region "ExcelReports"

    'ExcelCrosstab:  Prints a crosstab report of the session in Excel.
    Public Sub ExcelCrosstab(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' Filled by FillDemoInfo. GroupIndex supplies the label of each count row,
        ' Groups(n).Device holds the device ids checked for group n, and DeviceIDList is also
        ' checked for fill-in responses.
        Dim grpInfo As TPReportsOther.GroupsStruct

        Dim Crosstab As CrossInfo

        ' Next worksheet row to write. It starts at 5 because rows 1, 3 and 4 hold the title,
        ' session name and creation time.
        Dim qCount As Integer
        ' x indexes answers, y indexes characters of a response, z is the digit or match count
        ' being tallied, k is the number of answer columns, grpHolds indexes groups, and ques is
        ' the zero-based number of the current question.
        Dim x As Integer, i As Integer, y As Integer, z As Integer, k As Integer, grpHolds As Integer, ques As Integer
        Dim anonymous As Boolean, numericresponse As Boolean, priority As Boolean, zerobased As Boolean
        Dim type As String
        ' Number of extra rows a long question text spans, derived from its length divided by 90.
        Dim track As Integer
        Dim sKeyWordSplit() As String
        Dim sKeyWords As String
        ' ques_ans holds one label per answer, and grp holds one count per answer column for the
        ' group currently being written.
        Dim ques_ans() As String
        Dim grp() As Integer

        Dim blnReCultured As Boolean
        Dim ExcelApp As New Excel.Application
        ' SetCulture is given Excel's UI language, and its Boolean result decides whether
        ' RestoreCulture has to run on every way out of this method.
        blnReCultured = SetCulture(ExcelApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

        Dim tempRange As Excel.Range

        Dim xmlDoc As New XmlDocument()
        ' The wait cursor is set before any work, which is why every exit path below sets
        ' Cursors.Default again.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim questionNode As XmlElement
        Dim firstLevNode As XmlElement
        Dim questionText As String
        Dim tempStr As String
        Dim tempStrC As String
        Dim tempStrR As String


        Try
            ' A load failure is shown, Excel is quit and the method returns.
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            Language.TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ExcelApp.Quit()
            ReleaseCOMObjects(ExcelApp)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            If blnReCultured Then RestoreCulture()
            Exit Sub
        End Try

        Dim currentWorksheet As Excel.Worksheet
        Dim nextQuest As XmlElement
        Dim nextAns As XmlElement

        Dim partList As TPReportsOther.ParticipantList
        Dim tempReturn As String

        ' Everything up to the final cleanup runs in this Try. Any exception quits Excel without
        ' prompts, releases the COM objects, restores the culture and is rethrown to the caller.
        Try
        ExcelApp.Workbooks.Add()
        'Set initial worksheet names to match the report
        Dim m_sTabName As String = CheckReportNameLength(Language.DISPLAYTEXT.Item("TabName"))
        ' A new workbook's default sheets are handled by position. The first is renamed to the
        ' report tab name and the second and third are hidden, and no case runs for positions a
        ' workbook does not have.
        For i = 1 To ExcelApp.ActiveWorkbook.Sheets.Count
            Select Case i
                Case 1
                    Dim sName As String = ExcelApp.ActiveWorkbook.Sheets.Item(i).name
                    ExcelApp.ActiveWorkbook.Sheets.Item(sName).Name = m_sTabName
                Case 2
                    Dim s As String = ExcelApp.ActiveWorkbook.Sheets.Item(i).name
                    ExcelApp.ActiveWorkbook.Sheets.Item(s).Visible = False
                Case 3
                    Dim s As String = ExcelApp.ActiveWorkbook.Sheets.Item(i).name
                    ExcelApp.ActiveWorkbook.Sheets.Item(s).Visible = False

            End Select
        Next

        'Compatibility check prevents user from getting prompted every time a file is saved
        'and information is written into a cell such that it cannot be seen.  However, this
        'needs to be turned off for Excel 2003 or below.
        If Val(ExcelApp.Version) > 11 Then
            ' Val reads the leading number of the version string, so "14.0" gives 14 and the
            ' property is set, while "11.0" leaves it untouched.
            ExcelApp.ActiveWorkbook.CheckCompatibility = False
        End If

        'assign the active worksheet to page
        currentWorksheet = ExcelApp.ActiveWorkbook.Sheets(m_sTabName)

        'Set the number format of the entire worksheet
        If Not frmMain.m_bRightToLeft Then
            ' Base alignment follows the main form's right-to-left setting. Columns B:Z are
            ' centered again near the end, so this mainly affects column A.
            currentWorksheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        Else
            currentWorksheet.Cells.HorizontalAlignment = Excel.Constants.xlRight
        End If
        Call SetExcelFontFormat(currentWorksheet)

        'Add a title and insert the session and date info
        tempRange = currentWorksheet.Range("A1:I1")
        ' The title is merged across A1:I1, and row 2 stays empty as a spacer.
        With tempRange
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = Language.DISPLAYTEXT.Item("TabTitle")
            .Font.Bold = True
        End With
        tempRange = Nothing

        tempRange = currentWorksheet.Range("A3:I3")
        With tempRange
            If Not frmMain.m_bRightToLeft Then
                .HorizontalAlignment = Excel.Constants.xlLeft
            Else
                .HorizontalAlignment = Excel.Constants.xlRight
            End If
            .Merge()
            .FormulaR1C1 = Language.DISPLAYTEXT.Item("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With
        tempRange = Nothing

        tempRange = currentWorksheet.Range("A4:I4")
        With tempRange
            If Not frmMain.m_bRightToLeft Then
                .HorizontalAlignment = Excel.Constants.xlLeft
            Else
                .HorizontalAlignment = Excel.Constants.xlRight
            End If
            .Merge()
            ' Date and time use the short patterns of the culture current at this point.
            .FormulaR1C1 = Language.DISPLAYTEXT.Item("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With
        tempRange = Nothing
        'End initial page setup

        'Get all of the ListBox information up to the first question
        If FillDemoInfo(xmlDoc, grpInfo) Then
            If Not partList.HasParticipants Then
                Call FillPartInfo(partList, xmlDoc)
            End If

            'Used as a counter for the row in which data is placed
            qCount = 5

            'Beginning of actual crosstab
            questionNode = CType(xmlDoc.DocumentElement.SelectSingleNode("questions"), XmlElement)
            ' With no questions element, the report keeps only its title rows before the autofit
            ' and page setup.
            If Not questionNode Is Nothing Then
                'ques variable is the question counter
                ques = 0

                ' The progress bar range comes from the count attribute. Val turns a missing
                ' attribute into 0.
                m_frmMain.PBar.Maximum = Val(questionNode.GetAttribute("count"))

                ' Questions with no response children are skipped entirely and do not advance
                ' ques, so they take no number in the report.
                For Each nextQuest In questionNode.ChildNodes

                    'Prepare group counting arrays
                    If nextQuest.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                        'get the crosstab attributes
                        Try
                            ' GetAttribute returns an empty string for a missing attribute.
                            ' Converting that to Boolean throws, and the Catch treats it as False.
                            ' The same pattern covers the next two flags.
                            anonymous = nextQuest.GetAttribute("anonymous")
                        Catch ex As Exception
                            anonymous = False
                        End Try

                        Try
                            numericresponse = nextQuest.GetAttribute("numericresponse")
                        Catch ex As Exception
                            numericresponse = False
                        End Try

                        Try
                            priority = nextQuest.GetAttribute("priorityranking")
                        Catch ex As Exception
                            priority = False
                        End Try

                        'Get text and print it, get type
                        If Not anonymous Then
                            ' Anonymous questions print nothing and do not increment ques, so the
                            ' numbering only counts non-anonymous questions with responses.
                            type = nextQuest.GetAttribute("type")

                            ' An empty or missing zerobased attribute is tested first rather than
                            ' caught, and both mean answers are keyed from 1.
                            If nextQuest.HasAttribute("zerobased") AndAlso nextQuest.GetAttribute("zerobased") <> "" Then
                                zerobased = nextQuest.GetAttribute("zerobased")
                            Else
                                zerobased = False
                            End If

                            If type = "F" Then
                                ' Fill-in keywords are semicolon separated, so "yes;y" yields two
                                ' entries. The split array is reused by the counting loop further
                                ' down.
                                sKeyWords = nextQuest.SelectSingleNode("keywords").InnerText
                                sKeyWordSplit = Split(sKeyWords, ";")
                            End If

                            Try
                                ' Application.DoEvents below lets the UI set m_bCancelReport, and
                                ' it is checked here once per question. Cancelling closes the
                                ' workbook unsaved, quits Excel, releases everything and returns.
                                ' Errors in this block are swallowed so a progress bar failure
                                ' cannot stop the report.
                                If m_bCancelReport Then
                                    ExcelApp.ActiveWorkbook.Close(SaveChanges:=False)
                                    ExcelApp.Quit()
                                    m_frmMain.PBar.Value = 0
                                    ReleaseCOMObjects(tempRange)
                                    ReleaseCOMObjects(currentWorksheet)
                                    ReleaseCOMObjects(ExcelApp)
                                    tempRange = Nothing
                                    currentWorksheet = Nothing
                                    ExcelApp = Nothing
                                    questionNode = Nothing
                                    firstLevNode = Nothing
                                    nextQuest = Nothing
                                    nextAns = Nothing
                                    xmlDoc = Nothing
                                    GC.Collect()
                                    System.Windows.Forms.Cursor.Current = Cursors.Default
                                    If blnReCultured Then
                                        RestoreCulture()
                                    End If
                                    Return

                                Else
                                    ' The bar shows how many numbered questions have been written
                                    ' so far.
                                    m_frmMain.PBar.Value = ques
                                End If
                            Catch ex As Exception
                            End Try

                            'Allows report to be cancelled
                            Application.DoEvents()

                            'Don't print text and type for actual cells
                            questionText = nextQuest.SelectSingleNode("text").InnerText.Replace(Chr(11), "").Replace(vbTab, "  ")
                            ' E, M and W types get only a text row. An empty type writes nothing
                            ' but still consumes a question number. Every other type gets a text
                            ' row, a header row and one count row per group.
                            Select Case type
                                Case "E", "M", "W"
                                    Select Case type
                                        Case "E"
                                            questionText &= " " & Language.DISPLAYTEXT.Item("Essay")
                                        Case "M"
                                            questionText &= " " & Language.DISPLAYTEXT.Item("Moment")
                                        Case "W"
                                            questionText &= " " & Language.DISPLAYTEXT.Item("Wager")
                                    End Select
                                    ' Long text merges extra rows. Assigning the Double quotient
                                    ' to an Integer rounds it, so 200 characters give 200/90 =
                                    ' 2.22, track = 2, and rows qCount to qCount+2 are merged.
                                    ' Short text instead leaves one blank row before its single
                                    ' row.
                                    If Len(questionText) > 90 Then
                                        track = Len(questionText) / 90
                                        tempRange = currentWorksheet.Range("A" & qCount & ":I" & (qCount + track))
                                        qCount += track
                                    Else
                                        qCount += 1
                                        tempRange = currentWorksheet.Range("A" & qCount & ":I" & qCount)
                                    End If

                                    With tempRange
                                        If Not frmMain.m_bRightToLeft Then
                                            .HorizontalAlignment = Excel.Constants.xlLeft
                                        Else
                                            .HorizontalAlignment = Excel.Constants.xlRight
                                        End If
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .Font.Bold = True
                                        .WrapText = True
                                        .MergeCells = False
                                        .Merge()
                                        ' The printed number is ques + 1, so the third numbered
                                        ' question starts with "3.)  ".
                                        .FormulaR1C1 = (ques + 1) & ".)  " & questionText
                                    End With
                                    tempRange = Nothing

                                    ' Leaves a gap row after a text-only question.
                                    qCount += 1

                                ' Questions with an empty type produce no rows at all.
                                Case ""
                                    'invisible
                                Case Else
                                    Select Case type
                                        Case "F"
                                            ' Fill-in questions are labelled as numeric-response
                                            ' or fill-in-the-blank according to the
                                            ' numericresponse flag.
                                            If numericresponse Then
                                                questionText += " " & Language.DISPLAYTEXT.Item("NumericResponse")
                                            Else
                                                questionText &= " " & Language.DISPLAYTEXT.Item("FillBlank")
                                            End If
                                        Case "Q"
                                            ' IIf evaluates both lookups and returns the
                                            ' priority-ranking label or the multiple-choice label.
                                            questionText += " " & IIf(priority, _
                                                                Language.DISPLAYTEXT.Item("PRank"), _
                                                                Language.DISPLAYTEXT.Item("MultChoice"))
                                    End Select

                                    'Print the questions and advance the proper number of rows
                                    If Len(questionText) > 90 Then
                                        track = Len(questionText) / 90
                                        ' Same row-span rule as the text-only branch above.
                                        tempRange = currentWorksheet.Range("A" & qCount & ":I" & (qCount + track))
                                        qCount += track
                                    Else
                                        qCount += 1
                                        tempRange = currentWorksheet.Range("A" & qCount & ":I" & qCount)
                                    End If

                                    With tempRange
                                        If Not frmMain.m_bRightToLeft Then
                                            .HorizontalAlignment = Excel.Constants.xlLeft
                                        Else
                                            .HorizontalAlignment = Excel.Constants.xlRight
                                        End If
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .Font.Bold = True
                                        .WrapText = True
                                        .MergeCells = False
                                        .Merge()
                                        .FormulaR1C1 = (ques + 1) & ".)  " & questionText
                                    End With
                                    tempRange = Nothing
                                    ' Moves to the row that will receive the pasted header.
                                    qCount += 1

                                    'get the header row to be copy-pasted
                                    tempStrC = vbTab

                                    'get the column headers
                                    Select Case type
                                        ' The header starts with a tab so column A stays empty
                                        ' above the group labels. Fill-in headers are one keyword
                                        ' cell, then "other" and total, which matches the two
                                        ' counters grp(0) and grp(1).
                                        Case "F"
                                            If numericresponse Then
                                                tempStrC += ReturnFormattedNumericResponseString(sKeyWordSplit)
                                            Else
                                                tempStrC += sKeyWords.Replace(vbTab, "")
                                            End If

                                            tempStrC += (vbTab & Language.DISPLAYTEXT.Item("RespOther") & vbTab)

                                        Case "H"
                                            ' Matching headers run from count down to 0. With 3
                                            ' answers the columns are 3/3, 2/3, 1/3 and 0/3, which
                                            ' matches the descending print order of grp used
                                            ' later.
                                            z = CInt(nextQuest.SelectSingleNode("answers").Attributes("count").Value)
                                            While z >= 0
                                                tempStrC += (Language.DISPLAYTEXT.Item("ResQuesMatched") & " " & z & "/" & CInt(nextQuest.SelectSingleNode("answers").Attributes("count").Value) & vbTab)
                                                z -= 1
                                            End While
                                        Case Else
                                            ' One header column per answer element in document
                                            ' order. nextAns keeps pointing at the answers element
                                            ' afterwards.
                                            nextAns = nextQuest.SelectSingleNode("answers")
                                            For Each firstLevNode In nextAns
                                                tempStrC &= firstLevNode.SelectSingleNode("text").InnerText.Replace(vbTab, "") & vbTab
                                            Next
                                    End Select 'type

                                    ' The tab-separated header is pasted at column A of the
                                    ' current row, so Excel spreads it across cells. The clipboard
                                    ' is cleared before and after the paste.
                                    Clipboard.SetDataObject("")
                                    Clipboard.SetDataObject(tempStrC & Language.DISPLAYTEXT.Item("Tot"))
                                    'Row text format must be set as text, otherwise characters such as ":" may be misinterpreted
                                    currentWorksheet.Rows(qCount, Missing.Value).numberformat = "@"
                                    currentWorksheet.Rows(qCount, Missing.Value).font.bold = True
                                    currentWorksheet.Cells(qCount, 1).select()

                                    ' The paste targets the active sheet at the cell selected just
                                    ' above, so that selection must come first.
                                    ExcelApp.ActiveSheet.paste

                                    Clipboard.SetDataObject("")
                                    'Advance the counter once more to move past the header
                                    qCount += 1

                                    Try
                                        Crosstab.QuesAnsCount = CLng(Val(nextAns.GetAttribute("count")))
                                    Catch ex As Exception
                                    End Try
                                    ' k ends up as the number of answer columns, and tempStr
                                    ' collects the column letters to shade as correct.
                                    k = 0
                                    tempStr = ""

                                    If type = "F" Then
                                        ' Fill-in uses two counters, matched and other. Column B,
                                        ' the matched column, is always shaded.
                                        ReDim grp(1)
                                        tempStr = "B"
                                    Else
                                        nextAns = nextQuest.SelectSingleNode("answers")
                                        ' Both arrays get count + 1 elements (0 to count).
                                        ' Multiple-choice trims them back to count elements after
                                        ' the loop.
                                        ReDim ques_ans(CInt(nextAns.GetAttribute("count")))
                                        ReDim grp(CInt(nextAns.GetAttribute("count")))
                                        'answer choices
                                        If type = "H" Then
                                            ' Matching labels go from count/count at index count
                                            ' down to 0/count. Column B is shaded because the
                                            ' descending print puts the all-matched count there,
                                            ' and k becomes count + 1 columns.
                                            tempStr = "B"
                                            k = UBound(ques_ans)
                                            While k >= 0
                                                ques_ans(k) = Language.DISPLAYTEXT.Item("ResQuesMatched") & " " & k & "/" & UBound(ques_ans)
                                                k -= 1
                                            End While
                                            k = UBound(ques_ans) + 1
                                        Else
                                            ' Answer k lands in column letter k + 2 of the
                                            ' alphabet, so the first answer is B. An answer is
                                            ' shaded when its value is "correct" or a positive
                                            ' number. With 4 answers where the second is correct,
                                            ' tempStr becomes "C".
                                            For Each firstLevNode In nextAns
                                                If firstLevNode.GetAttribute("value").ToLower = "correct" OrElse _
                                                (IsNumeric(firstLevNode.GetAttribute("value")) AndAlso Val(firstLevNode.GetAttribute("value")) > 0) Then
                                                    tempStr = tempStr & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", k + 2, 1)
                                                End If
                                                ques_ans(k) = firstLevNode.SelectSingleNode("text").InnerText
                                                k += 1
                                            Next
                                            ReDim Preserve ques_ans(UBound(ques_ans) - 1)
                                            ReDim Preserve grp(UBound(grp) - 1)
                                        End If

                                    End If

                                    ' Without group labels no count rows are written, and the
                                    ' question keeps only its text and header.
                                    If Not grpInfo.GroupIndex Is Nothing Then

                                        'Main Loop - cycles through responses and clickers
                                        For grpHolds = 0 To UBound(grpInfo.GroupIndex)
                                            ' The per-group tallies below start from fresh
                                            ' counters for each group.
                                            tempReturn = ""

                                            Select Case type
                                                ' Each group recounts from zero. A response counts
                                                ' only when its trimmed id is both in this group's
                                                ' devices and in DeviceIDList, and it adds to grp(0)
                                                ' when the keyword or numeric check passes,
                                                ' otherwise to grp(1). Errors on a single response
                                                ' are ignored.
                                                Case "F"
                                                    ReDim grp(1)
                                                    nextAns = nextQuest.SelectSingleNode("responses")

                                                    For Each firstLevNode In nextAns
                                                        tempStrR = firstLevNode.InnerText
                                                        tempStrC = LTrimZeros(firstLevNode.GetAttribute("id"))
                                                        Try
                                                            If tempStrC <> "" Then
                                                                i = Array.IndexOf(grpInfo.Groups(grpHolds).Device, tempStrC)
                                                                If i <> -1 Then
                                                                    If grpInfo.DeviceIDList.Contains(tempStrC) Then
                                                                        If numericresponse Then
                                                                            If CheckNumericResponse(tempStrR, sKeyWordSplit) Then
                                                                                grp(0) += 1
                                                                            Else
                                                                                grp(1) += 1
                                                                            End If
                                                                        Else
                                                                            If CheckKeywords(sKeyWordSplit, tempStrR) Then
                                                                                grp(0) += 1
                                                                            Else
                                                                                grp(1) += 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Next

                                                Case "H"
                                                    ' Keyword entries have "10" rewritten as "0" so each
                                                    ' fits one character. Each digit of a response is
                                                    ' compared with the keyword at the same position,
                                                    ' and z counts the hits. With keywords "1;2;3", the
                                                    ' response "132" matches only at position 0, so z is
                                                    ' 1.
                                                    sKeyWordSplit = Split(nextQuest.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")
                                                    ' ReDim without Preserve clears the counts for this
                                                    ' group while keeping count + 1 slots, one per
                                                    ' possible number of matches.
                                                    ReDim grp(UBound(grp))
                                                    nextAns = nextQuest.SelectSingleNode("responses")

                                                    For Each firstLevNode In nextAns
                                                        tempStrR = firstLevNode.InnerText
                                                        tempStrC = LTrimZeros(firstLevNode.GetAttribute("id"))
                                                        z = 0
                                                        For y = 0 To Len(tempStrR) - 1
                                                            tempReturn = tempStrR.Substring(y, 1)
                                                            If IsNumeric(tempReturn) Then
                                                                If tempReturn = sKeyWordSplit(y) Then
                                                                    z += 1
                                                                End If
                                                            End If
                                                        Next

                                                        Try
                                                            i = Array.IndexOf(grpInfo.Groups(grpHolds).Device, tempStrC)
                                                            If i <> -1 Then
                                                                grp(z) += 1
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Next

                                                Case Else
                                                    ' For answer x the expected digit is x + 1, with 10
                                                    ' mapped to 0, or just x when zerobased. Every digit
                                                    ' in a response equal to that key counts once, so
                                                    ' "13" counts toward answers 1 and 3, and a repeated
                                                    ' digit counts twice. All responses are rescanned
                                                    ' for each answer.
                                                    For x = 0 To UBound(ques_ans)
                                                        If Not zerobased Then
                                                            z = x + 1 'reflects question media
                                                            If z = 10 Then 'correct for 0 = 10
                                                                z = 0
                                                            End If
                                                        Else
                                                            z = x
                                                        End If
                                                        grp(x) = 0

                                                        nextAns = nextQuest.SelectSingleNode("responses")

                                                        For Each firstLevNode In nextAns
                                                            tempStrR = firstLevNode.InnerText
                                                            tempStrC = LTrimZeros(firstLevNode.GetAttribute("id"))
                                                            For y = 0 To Len(tempStrR) - 1
                                                                'See if it matches any of the tallied answers on the question, labeled z
                                                                If IsNumeric(tempStrR.Substring(y, 1)) AndAlso CDbl(tempStrR.Substring(y, 1)) = z Then
                                                                    Try
                                                                        i = Array.IndexOf(grpInfo.Groups(grpHolds).Device, tempStrC)
                                                                        If i <> -1 Then
                                                                            grp(x) += 1
                                                                        End If
                                                                    Catch ex As Exception
                                                                    End Try
                                                                End If
                                                            Next
                                                        Next

                                                    Next
                                            End Select

                                            ' i now accumulates the row total. For counts 2, 5 and
                                            ' 1, the string becomes "2, 5, 1, 8", each followed by
                                            ' a tab.
                                            i = 0
                                            tempStrR = ""


                                            Select Case nextQuest.GetAttribute("type")
                                                Case "F"
                                                    For x = 0 To UBound(grp)
                                                        tempStrR = tempStrR & grp(x) & vbTab
                                                        i += grp(x)
                                                    Next
                                                Case "H"
                                                    ' Printed in reverse so the count/count column comes
                                                    ' first, matching the header order.
                                                    For x = UBound(grp) To 0 Step -1
                                                        tempStrR = tempStrR & grp(x) & vbTab
                                                        i += grp(x)
                                                    Next
                                                Case Else
                                                    For x = 0 To UBound(grp)
                                                        tempStrR = tempStrR & grp(x) & vbTab
                                                        i += grp(x)
                                                    Next
                                            End Select

                                            tempStrR = tempStrR & i & vbTab
                                            ' Column A gets the group label as text. Column B
                                            ' receives the whole tab-joined string, and
                                            ' TextToColumns splits it on the tab character across
                                            ' B and the columns after it.
                                            currentWorksheet.Cells(qCount, 1).numberformat = "@"
                                            currentWorksheet.Cells(qCount, 1).font.bold = True
                                            currentWorksheet.Cells(qCount, 1).formulaR1C1 = grpInfo.GroupIndex(grpHolds).Replace(vbTab, "")
                                            currentWorksheet.Cells(qCount, 2).formulaR1C1 = tempStrR
                                            currentWorksheet.Cells(qCount, 2).TextToColumns(DataType:=Excel.XlTextParsingType.xlDelimited, ConsecutiveDelimiter:=False, TAB:=False, Other:=True, OtherChar:=vbTab)

                                            'Shades the appropriate cell for correct questions
                                            If tempStr <> "" Then
                                                ' Each letter in tempStr is one correct column on
                                                ' this row, and that cell gets a fixed font and
                                                ' interior color index with a solid pattern.
                                                For i = 1 To Len(tempStr)
                                                    tempRange = currentWorksheet.Range(Mid(tempStr, i, 1) & qCount & ":" & Mid(tempStr, i, 1) & qCount)
                                                    With tempRange
                                                        .Font.ColorIndex = 2
                                                        With .Interior
                                                            .ColorIndex = 50
                                                            .Pattern = Excel.Constants.xlSolid
                                                            .PatternColorIndex = Excel.Constants.xlAutomatic
                                                        End With
                                                    End With
                                                Next
                                            End If

                                            'File borders (cell borders) and shading
                                            If type = "F" Then
                                                ' Drawing the edges of the growing ranges B:B, B:C,
                                                ' B:D puts a border on every cell of the matched,
                                                ' other and total columns. The Else branch does the
                                                ' same from B to the letter at position k + 2, which
                                                ' covers k answer columns plus the total.
                                                For i = 0 To UBound(grp) + 1
                                                    tempRange = currentWorksheet.Range("B" & qCount & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", i + 2, 1) & qCount)
                                                    With tempRange
                                                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                    End With
                                                Next
                                            Else
                                                For i = 1 To k + 1
                                                    tempRange = currentWorksheet.Range("B" & qCount & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", i + 1, 1) & qCount)
                                                    With tempRange
                                                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                    End With
                                                Next
                                            End If
                                            ' Moves on to the next group's row.
                                            qCount += 1
                                        Next
                                    End If

                            End Select 'type

                            'Increment the question
                            ques += 1
                        End If

                    End If

                Next 'each questionNode

            End If 'questionNode Is Nothing

            'Set autofit
            For x = 1 To 11
                ' Autofits columns A through K after all rows are written.
                currentWorksheet.Columns(x).autofit()
            Next

        Else
            'No demographics to report
            tempRange = currentWorksheet.Range("A7:I7")
            With tempRange
                If Not frmMain.m_bRightToLeft Then
                    .HorizontalAlignment = Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Excel.Constants.xlRight
                End If
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT.Item("TabNoDemo")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
            tempRange = Nothing
        End If

        'finish layout

        'Align everything in center
        currentWorksheet.Columns("B:Z").HorizontalAlignment = Excel.Constants.xlCenter

        ' Selecting A1 leaves the sheet positioned at the top when it is shown or saved.
        currentWorksheet.Cells(1, 1).select()

        'Print a footer

        Try
            ' Page setup failures are ignored so that they cannot abort an otherwise finished
            ' report.
            currentWorksheet.PageSetup.CenterFooter = Language.DISPLAYTEXT.Item("Page")
        Catch ex As Exception
        End Try

        'Set Page orientation to landscape
        Try
            ' Landscape orientation is applied in the same ignore-on-error way.
            currentWorksheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        Catch ex As Exception
        End Try

        ' Text format is applied to the whole sheet after the data is written, so it governs later
        ' edits to the cells.
        currentWorksheet.Columns.NumberFormat = "@"

        '*** Save report to Excel2007 XML format
        ExcelApp.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT.Item("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT.Item("TabName"))
        ' Bundled reports are saved as the bundle number under the user app-data Bundle folder.
        ' Excel before 12 saves .xls in its default format, 12 or later in compatibility mode
        ' saves .xls as xlExcel8, and otherwise .xlsx is used. OrElse means
        ' Excel8CompatibilityMode is only read on 12 or later.
        If Bundled Then
            If Val(ExcelApp.Version) < 12 OrElse ExcelApp.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(ExcelApp.Version) < 12 Then
                    ExcelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                Else
                    ExcelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", FileFormat:=Excel.XlFileFormat.xlExcel8)
                End If
            Else
                ExcelApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
            End If
            ' Only bundled reports close the workbook and quit Excel. Otherwise Excel is made
            ' visible and left running for the user, and only the references are released below.
            ExcelApp.ActiveWorkbook.Close()
            ExcelApp.Quit()
        Else
            ExcelApp.Visible = True
        End If
        '*** End
        Catch
            ' DisplayAlerts is turned off so Quit does not prompt to save the half-built workbook.
            ' A failing Quit is ignored so the cleanup still runs before Throw rethrows the
            ' original exception.
            Try
                ExcelApp.DisplayAlerts = False
                ExcelApp.Quit()
            Catch
            End Try
            m_frmMain.PBar.Value = 0
            ReleaseCOMObjects(tempRange)
            ReleaseCOMObjects(currentWorksheet)
            ReleaseCOMObjects(ExcelApp)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            If blnReCultured Then
                RestoreCulture()
            End If
            Throw
        End Try

        ' Normal completion resets the progress bar, releases the COM objects, drops the remaining
        ' references and forces a collection, then restores the cursor and the culture.
        m_frmMain.PBar.Value = 0

        ReleaseCOMObjects(tempRange)
        ReleaseCOMObjects(currentWorksheet)
        ReleaseCOMObjects(ExcelApp)
        tempRange = Nothing
        currentWorksheet = Nothing
        ExcelApp = Nothing
        questionNode = Nothing
        firstLevNode = Nothing
        nextQuest = Nothing
        nextAns = Nothing
        xmlDoc = Nothing

        GC.Collect()

        System.Windows.Forms.Cursor.Current = Cursors.Default

        If blnReCultured Then
            RestoreCulture()
        End If

    End Sub 'ExcelCrosstab

#End Region
End Module
