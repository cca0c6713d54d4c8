' Builds an Excel workbook that reports, for each question in a saved session, a table of weighted
' response counts and percentages, with an exploded 3D pie chart beside it. ExcelResByQuesChart
' loads TPSession.xml from the given folder and walks each question node that has responses. It
' tallies per-answer totals into the datasets array according to the question type, then writes
' label, count and percentage rows and charts them; the row cursor i moves down the sheet as each
' block is written. The process culture, the progress bar on m_frmMain and the m_bCancelReport
' flag are shared with the rest of the application, and each of the three exits (load failure,
' cancellation, normal end) resets the cursor, releases Excel and restores the culture if it was
' changed.
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Xml
Imports AlbeLio.TPReportsOther

Partial Public Module ReportingMethods


    ''' <summary>
    ''' Path must be a folder holding TPSession.xml. When Bundled is True the finished workbook is
    ''' saved into the bundle folder and Excel is closed; when False, Excel is made visible with the
    ''' workbook open. Nothing is returned; the workbook itself is the result.
    ''' </summary>
    Public Sub ExcelResByQuesChart(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' A new Excel instance is started on every call. SetCulture is then given Excel's UI
        ' language, and its result records whether the culture was changed, so only then is
        ' RestoreCulture called on the way out.
        Dim objExcel As New Excel.Application

        'set culture
        Dim bCultureChanged As Boolean = SetCulture(objExcel.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

        Dim responsenode As XmlElement
        Dim questionnode As XmlElement
        ' Per-rank weights split from the priorityweights attribute of a priority-ranking
        ' question; entry j-1 is applied to the j-th digit of a response.
        Dim PriorityArray() As String
        ' Tallies for the current question, resized for each question. For multiple choice the
        ' index is the answer number, for matching it is the number of correct matches, and for
        ' fill-in-the-blank slot 1 holds matching responses and slot 2 the rest. Values are sums
        ' of voter weights, not head counts.
        Dim datasets() As Long
        Dim CurrAnswerNode As XmlElement
        ' Row just above the current question block, kept so the block can be padded to at least
        ' 17 rows once its chart is placed.
        Dim TempMaxNumRow As Integer
        Dim TempNumCols As Integer
        Dim QuestionTypeResolved As String
        ' Sum of every weight added to datasets for the current question; it is the denominator of
        ' each percentage and the figure on the totals row.
        Dim TotalMCResp As Long
        ' 1-based ordinal of questions that have responses. It drives the progress bar and is
        ' printed as the "N.)" prefix of each question title.
        Dim PBarCheck As Integer
        Dim TotalResps As Integer
        Dim z As Integer
        Dim k As Integer
        Dim j As Integer
        Dim bCorrect As Boolean
        Dim DevState As Integer
        Dim TempMultChoiceAnswerNode As XmlElement
        Dim ReportSheetName As String
        Dim TempString As String
        Dim RespValueTemp As String
        Dim TurningChartObject As Excel.ChartObject
        Dim TurningSeries As Excel.Series
        Dim WeightValue As Long
        Dim TurnParticipants As TPReportsOther.ParticipantList
        Dim DeviceIDIndex As Integer
        Dim DeviceIDString As String
        Dim strKeywords() As String
        Dim strKeywordsRespType As String
        Dim strKeywordsText As String
        Dim bZeroBased As Boolean
        ' Sheet row of each answer row written for the current question, indexed like datasets
        ' except for matching questions, where it runs in reverse; the percentage pass and the
        ' chart ranges read it.
        Dim CommonRowIndex() As Integer
        ' Parallel to CommonRowIndex: holds the row number when that answer is marked correct and
        ' -1 otherwise, so the percentage cell can be styled like its label and count cells.
        Dim TempRowIndex() As Integer
        Dim bMCPriorityRanking As Boolean
        Dim bNumericResponse As Boolean
        Dim CurrSheetName As String
        Dim graphString As String
        Dim TempRangeString As String
        Dim QuestionTextString As String
        ' Top edge of the chart in points, taken from the row where the question title starts.
        Dim intChartImageTop As Integer

        Dim objXML As New System.Xml.XmlDocument
        ' PriorityArray starts as a one-element array, so it is not Nothing before any
        ' priority-ranking question assigns it.
        ReDim PriorityArray(0)
        ' The wait cursor stays until one of the exits sets it back to the default.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'load the session information
        Try
            ' Path is a folder and the session file name is appended to it. If the file is missing
            ' or cannot be parsed, the exception text is shown and the method leaves before any
            ' workbook exists.
            objXML.Load(Path & "\TPSession.xml")
        Catch e As Exception
            Language.TPMessageBox(e.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ' Only objExcel has been created at this point, so it is the only COM object quit and
            ' released on this exit.
            objExcel.Quit()
            ReleaseCOMObjects(objExcel)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            If bCultureChanged Then RestoreCulture()
            Exit Sub
        End Try
        ' The new workbook's sheet count depends on Excel's settings, so the loop below checks
        ' each sheet it actually has and touches at most the first three.
        objExcel.Workbooks.Add()

        ReportSheetName = CheckReportNameLength(Language.DISPLAYTEXT.Item("ResQuesChartName"))

        Dim s As Integer
        ' The first sheet is renamed to the report name and is the only one written to; the second
        ' and third, if present, are hidden. With a single default sheet only Case 1 runs.
        For s = 1 To objExcel.ActiveWorkbook.Sheets.Count
            Select Case s
                Case 1
                    CurrSheetName = objExcel.ActiveWorkbook.Sheets(s).name
                    objExcel.ActiveWorkbook.Sheets(CurrSheetName).Name = ReportSheetName
                Case 2
                    graphString = objExcel.ActiveWorkbook.Sheets(s).name
                    objExcel.ActiveWorkbook.Sheets(graphString).Visible = False
                Case 3
                    TempRangeString = objExcel.ActiveWorkbook.Sheets(s).name
                    objExcel.ActiveWorkbook.Sheets(TempRangeString).Visible = False
            End Select

        Next

        ' CheckCompatibility is set only on versions above 11, where it exists; turning it off
        ' keeps Excel from running its compatibility check when the workbook is later saved in the
        ' older .xls format.
        If Val(objExcel.Version) > 11 Then objExcel.ActiveWorkbook.CheckCompatibility = False
        Dim objSheet As Excel.Worksheet
        objSheet = objExcel.ActiveWorkbook.Sheets(ReportSheetName)
        Dim objRange As Excel.Range

        ' Every cell starts left-aligned; the blocks below set their own alignment where they need
        ' something else.
        objSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft

        ' SetExcelFontFormat is applied before any text is written, so all later cells share its
        ' font settings.
        SetExcelFontFormat(objSheet)

        With objSheet

            ' Rows 1, 3 and 4 hold the title, the session name and the creation time, each merged
            ' across A:I. Rows 2 and 5 stay blank, and question output starts at row 6.
            objRange = .Range("A1:I1")
            With objRange
                .HorizontalAlignment = Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT.Item("ResQuesChartTitle")
                .Font.Bold = True
            End With

            objRange = .Range("A3:I3")

            With objRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT.Item("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With

            objRange = .Range("A4:I4")

            With objRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                ' The timestamp uses the current culture's short date and time formats, which
                ' follow the culture SetCulture may have set.
                .FormulaR1C1 = Language.DISPLAYTEXT.Item("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With

            Dim i As Integer
            Dim CorrectResp As Integer
            ' i is the next free sheet row; each block writes at i and advances it.
            i = 6
            ' Participant data is read from the session XML only if TurnParticipants has none yet;
            ' it is what per-voter VoteWeight values are looked up in.
            If Not TurnParticipants.HasParticipants Then FillPartInfo(TurnParticipants, objXML)
            questionnode = objXML.DocumentElement.SelectSingleNode("questions")
            If Not questionnode Is Nothing Then
                PBarCheck = 1
                ' The count attribute becomes the progress bar maximum, while PBarCheck advances
                ' only for questions that have responses.
                TotalResps = Val(questionnode.GetAttribute("count"))
                m_frmMain.PBar.Maximum = TotalResps
                For Each responsenode In questionnode.ChildNodes
                    ' Questions with no response children produce no output and do not advance
                    ' PBarCheck, so the numbering printed in the sheet passes over them.
                    If responsenode.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                        ' A missing or empty zerobased attribute means answers are numbered from
                        ' 1.
                        If responsenode.HasAttribute("zerobased") AndAlso responsenode.GetAttribute("zerobased") <> "" Then
                            bZeroBased = CBool((responsenode.GetAttribute("zerobased")))
                        Else
                            bZeroBased = 0
                        End If

                        Try
                            ' GetAttribute returns an empty string for a missing attribute and
                            ' CBool of an empty string throws, so a question without
                            ' priorityranking lands in the catch and is handled as ordinary
                            ' multiple choice. In that case PriorityArray keeps whatever it held
                            ' before.
                            bMCPriorityRanking = CBool((responsenode.GetAttribute("priorityranking")))
                            PriorityArray = Split(responsenode.GetAttribute("priorityweights"), ",")

                        Catch exc As Exception
                            bMCPriorityRanking = 0
                        End Try

                        Try
                            ' Same pattern as above: a missing numericresponse attribute throws
                            ' inside CBool and leaves the question as a text fill-in-the-blank.
                            bNumericResponse = CBool((responsenode.GetAttribute("numericresponse")))

                        Catch exc As Exception
                            bNumericResponse = 0
                        End Try

                        ' Any exception from updating the progress bar or from the cancel path is
                        ' swallowed, so the report carries on with the current question.
                        Try
                            m_frmMain.PBar.Value = PBarCheck
                            ' DoEvents processes pending window messages here, so the progress bar
                            ' repaints and m_bCancelReport can change before it is read.
                            System.Windows.Forms.Application.DoEvents()
                            ' On cancel the flag is cleared so the next report starts uncancelled.
                            ' The workbook is closed without saving, and the same release and
                            ' restore steps as the normal end run before leaving.
                            If m_bCancelReport Then
                                m_bCancelReport = False
                                objExcel.ActiveWorkbook.Close(False)
                                objExcel.Quit()
                                m_frmMain.PBar.Value = 0
                                ReleaseCOMObjects(TurningSeries)
                                ReleaseCOMObjects(TurningChartObject)
                                ReleaseCOMObjects(objRange)
                                ReleaseCOMObjects(objSheet)
                                ReleaseCOMObjects(objExcel)
                                TurningSeries = Nothing
                                TurningChartObject = Nothing
                                objRange = Nothing
                                objSheet = Nothing
                                objExcel = Nothing
                                objXML = Nothing
                                questionnode = Nothing
                                TempMultChoiceAnswerNode = Nothing
                                responsenode = Nothing
                                CurrAnswerNode = Nothing
                                GC.Collect()

                                Cursor.Current = Cursors.Default
                                If bCultureChanged Then
                                    RestoreCulture()
                                End If

                                Exit Sub

                            End If

                        Catch
                        End Try

                        ' Gives the UI another chance to process messages before the question is
                        ' formatted.
                        Application.DoEvents()

                        ' Vertical-tab characters are removed and tabs become two spaces, so the
                        ' title lays out as plain wrapped text in its merged cell.
                        QuestionTextString = Replace(responsenode.SelectSingleNode("text").InnerText, Chr(11), "")

                        QuestionTextString = Replace(QuestionTextString, vbTab, "  ")


                        'question type
                        QuestionTypeResolved = Trim(responsenode.GetAttribute("type"))
                        ' E, M and W questions get only a title with no table or chart. An empty
                        ' type writes nothing but still uses up a question number. Every other
                        ' type is tallied, tabulated and charted.
                        Select Case QuestionTypeResolved
                            Case "E", "M", "W"
                                Select Case QuestionTypeResolved
                                    Case "E"
                                        QuestionTextString = QuestionTextString & " " & Language.DISPLAYTEXT.Item("Essay")
                                    Case "M"
                                        QuestionTextString = QuestionTextString & " " & Language.DISPLAYTEXT.Item("Moment")
                                    Case "W"
                                        QuestionTextString = QuestionTextString & " " & Language.DISPLAYTEXT.Item("Wager")
                                End Select
                                TempMaxNumRow = i - 1
                                ' Titles longer than 35 characters get one extra merged row for
                                ' about every 35 characters. The Double from the division is
                                ' rounded when stored in the Integer: an 80-character title gives
                                ' 80/35 ≈ 2.29, so 2, and with i = 6 the range A6:E8 is merged and
                                ' i moves to 8.
                                If Len(QuestionTextString) > 35 Then
                                    TempNumCols = Len(QuestionTextString) / 35
                                    objRange = .range("A" & i & ":E" & i + TempNumCols)
                                    i = i + TempNumCols
                                Else
                                    objRange = .range("A" & i & ":E" & i)

                                End If
                                With objRange
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .WrapText = True
                                    .MergeCells = False
                                    .Merge()
                                    .Font.Bold = True
                                    ' The title is prefixed with the question ordinal, for example
                                    ' "3.)  " followed by the text and its type label.
                                    .FormulaR1C1 = CStr(PBarCheck) & ".)  " & QuestionTextString
                                End With
                                'add extra couple rows for formatting
                                i = i + 2
                            Case ""
                            Case Else
                                ' The denominator is reset for each charted question; every branch
                                ' below adds to it exactly what it adds to datasets.
                                TotalMCResp = 0
                                Select Case QuestionTypeResolved
                                    Case "F"
                                        'fill in the blank
                                        If bNumericResponse Then
                                            QuestionTextString = QuestionTextString & " " & Language.DISPLAYTEXT.Item("NumericResponse")

                                            'determine if they are numeric answers
                                            TempMultChoiceAnswerNode = responsenode.SelectSingleNode("keywords")
                                            strKeywords = Nothing
                                            ' Slot 1 counts responses accepted as numeric answers
                                            ' and slot 2 the rest; slot 0 is not filled here.
                                            ReDim datasets(2)
                                            If Not TempMultChoiceAnswerNode Is Nothing Then
                                                ' The keyword list is split on ";" for matching, and
                                                ' the whole text is kept for the row label written
                                                ' later.
                                                strKeywords = Split(TempMultChoiceAnswerNode.InnerText, ";")
                                                strKeywordsText = TempMultChoiceAnswerNode.InnerText
                                            End If

                                            ' Only child elements named "response" are tallied;
                                            ' any other children of the responses node are passed
                                            ' over.
                                            For Each CurrAnswerNode In responsenode.SelectSingleNode("responses")
                                                If CurrAnswerNode.Name = "response" Then
                                                    RespValueTemp = CurrAnswerNode.InnerText
                                                    ' The voter id is trimmed by LTrimZeros before it is
                                                    ' looked up in DeviceIDList.
                                                    DeviceIDString = LTrimZeros(CurrAnswerNode.GetAttribute("id"))
                                                    'get info from devicelist
                                                    If TurnParticipants.HasParticipants Then

                                                        ' Weight rule shared by every question type: a voter
                                                        ' found in DeviceIDList, in a participant list that
                                                        ' has a VoteWeight column, gets Val of that field. A
                                                        ' voter not in the list, a list without the column,
                                                        ' or a value that evaluates to 0 (including
                                                        ' non-numeric text) counts as 1. A field of "3"
                                                        ' therefore adds 3 to the tally and to TotalMCResp.
                                                        DeviceIDIndex = TurnParticipants.DeviceIDList.IndexOf(DeviceIDString)


                                                        If DeviceIDIndex <> -1 Then
                                                            If TurnParticipants.HeaderNameHash.ContainsKey(Language.DISPLAYTEXT.Item("VoteWeight")) Then
                                                                WeightValue = Val(TurnParticipants.Participant(DeviceIDIndex).Pfields(TurnParticipants.HeaderNameHash.Item(Language.DISPLAYTEXT.Item("VoteWeight"))))

                                                                If WeightValue = 0 Then
                                                                    WeightValue = 1
                                                                End If
                                                            Else
                                                                WeightValue = 1
                                                            End If
                                                        Else
                                                            WeightValue = 1
                                                        End If
                                                    Else
                                                        WeightValue = 1
                                                    End If

                                                    ' Every response is counted in the total whichever
                                                    ' slot it lands in, so slots 1 and 2 add up to
                                                    ' TotalMCResp.
                                                    TotalMCResp = TotalMCResp + WeightValue
                                                    'Check if they are numeric answers
                                                    If strKeywords Is Nothing OrElse CheckNumericResponse(RespValueTemp, strKeywords) Then
                                                        datasets(1) += WeightValue
                                                    Else
                                                        datasets(2) += WeightValue
                                                    End If

                                                    If UBound(datasets, 1) > 9 Then
                                                        datasets(10) = datasets(0)
                                                    End If

                                                End If
                                            Next
                                        Else
                                            ' Text fill-in-the-blank: same two-slot tally as the
                                            ' numeric case, but CheckKeywords decides which slot a
                                            ' response goes to.
                                            QuestionTextString = QuestionTextString & " " & Language.DISPLAYTEXT.Item("FillBlank")
                                            ReDim datasets(2)
                                            TempMultChoiceAnswerNode = responsenode.SelectSingleNode("keywords")
                                            strKeywords = Nothing
                                            z = 0
                                            If Not TempMultChoiceAnswerNode Is Nothing Then
                                                strKeywords = Split(TempMultChoiceAnswerNode.InnerText, ";")
                                                strKeywordsText = TempMultChoiceAnswerNode.InnerText
                                                Try
                                                    If IsNumeric(TempMultChoiceAnswerNode.GetAttribute("value")) Then
                                                        z = Val(TempMultChoiceAnswerNode.GetAttribute("value"))
                                                    ElseIf TempMultChoiceAnswerNode.GetAttribute("value") = "Correct" Then
                                                        z = 100
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            ' Each "response" element is weighted with the same
                                            ' rule as above and added to the total.
                                            For Each CurrAnswerNode In responsenode.SelectSingleNode("responses")
                                                If CurrAnswerNode.Name = "response" Then
                                                    RespValueTemp = CurrAnswerNode.InnerText
                                                    DeviceIDString = LTrimZeros(CurrAnswerNode.GetAttribute("id"))
                                                    'get info from devicelist
                                                    If TurnParticipants.HasParticipants And Not DevState = -1 Then
                                                        DeviceIDIndex = TurnParticipants.DeviceIDList.IndexOf(DeviceIDString)

                                                        If DeviceIDIndex <> -1 Then
                                                            If TurnParticipants.HeaderNameHash.ContainsKey(Language.DISPLAYTEXT.Item("VoteWeight")) Then
                                                                WeightValue = Val(TurnParticipants.Participant(DeviceIDIndex).Pfields(TurnParticipants.HeaderNameHash.Item(Language.DISPLAYTEXT.Item("VoteWeight"))))

                                                                If WeightValue = 0 Then
                                                                    WeightValue = 1
                                                                End If
                                                            Else
                                                                WeightValue = 1
                                                            End If
                                                        Else
                                                            WeightValue = 1
                                                        End If
                                                    Else
                                                        WeightValue = 1
                                                    End If
                                                    TotalMCResp = TotalMCResp + WeightValue

                                                    ' No keywords node means every response counts as a
                                                    ' match; otherwise CheckKeywords decides.
                                                    If strKeywords Is Nothing OrElse CheckKeywords(strKeywords, RespValueTemp) Then
                                                        datasets(1) = datasets(1) + WeightValue
                                                    Else
                                                        datasets(2) = datasets(2) + WeightValue
                                                    End If

                                                    If UBound(datasets, 1) > 9 Then
                                                        datasets(10) = datasets(0)
                                                    End If
                                                End If
                                            Next
                                        End If
                                    ' Matching questions are tallied by how many positions of a
                                    ' response agree with the answer key, not by which answers
                                    ' were picked.
                                    Case "H"
                                        Dim strAnswers As String()
                                        ' The key is split on ";" after "10" becomes "0", because
                                        ' each response position is a single digit. A key of
                                        ' "3;1;10;2" becomes "3;1;0;2", so the response "3102"
                                        ' agrees in all four places.
                                        strAnswers = Split(responsenode.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")

                                        QuestionTextString += " " & Language.DISPLAYTEXT.Item("Matching")
                                        TempMultChoiceAnswerNode = responsenode.SelectSingleNode("answers")
                                        ' Slots 0 through count hold the number of responses with
                                        ' that many correct matches; for 4 answers there are five
                                        ' slots, 0 to 4.
                                        ReDim datasets(CInt(Val(TempMultChoiceAnswerNode.GetAttribute("count"))))
                                        For Each CurrAnswerNode In responsenode.SelectSingleNode("responses")
                                            If CurrAnswerNode.Name = "response" Then
                                                Dim matches As Integer = 0

                                                RespValueTemp = CurrAnswerNode.InnerText
                                                DeviceIDString = LTrimZeros(CurrAnswerNode.GetAttribute("id"))

                                                ' Responses that are not numeric are left out
                                                ' entirely, neither tallied nor added to the total.
                                                If IsNumeric(RespValueTemp) Then
                                                    'get info from devicelist
                                                    If TurnParticipants.HasParticipants Then

                                                        DeviceIDIndex = TurnParticipants.DeviceIDList.IndexOf(DeviceIDString)

                                                        If DeviceIDIndex <> -1 Then
                                                            If TurnParticipants.HeaderNameHash.ContainsKey(Language.DISPLAYTEXT.Item("VoteWeight")) Then
                                                                WeightValue = Val(TurnParticipants.Participant(DeviceIDIndex).Pfields(TurnParticipants.HeaderNameHash.Item(Language.DISPLAYTEXT.Item("VoteWeight"))))

                                                                If WeightValue = 0 Then
                                                                    WeightValue = 1
                                                                End If
                                                            Else
                                                                WeightValue = 1
                                                            End If


                                                        Else
                                                            WeightValue = 1
                                                        End If

                                                    Else
                                                        WeightValue = 1
                                                    End If

                                                    ' Each digit j is compared with key entry j-1. With
                                                    ' key "2;1;3" the response "213" matches 3 times,
                                                    ' while "231" matches once.
                                                    For j = 1 To Len(RespValueTemp)
                                                        If Val(Mid(RespValueTemp, j, 1)) = Val(strAnswers(j - 1)) Then
                                                            matches += 1
                                                        End If
                                                    Next

                                                    ' One weighted tally per response, at its match
                                                    ' count, so the slots sum to TotalMCResp.
                                                    datasets(matches) += WeightValue

                                                    TotalMCResp = TotalMCResp + WeightValue

                                                End If

                                            End If

                                        Next

                                    ' Multiple choice and priority ranking: each digit of a
                                    ' response is an answer number that gets credit.
                                    Case Else
                                        TempMultChoiceAnswerNode = responsenode.SelectSingleNode("answers")

                                        ' The title is labelled as a priority ranking or as
                                        ' multiple choice according to the priorityranking
                                        ' attribute.
                                        QuestionTextString += " " & IIf(bMCPriorityRanking, Language.DISPLAYTEXT.Item("PRank"), Language.DISPLAYTEXT.Item("MultChoice"))


                                        ' Zero-based answers use slots 0 to count-1. Otherwise
                                        ' slots 0 to count are allocated, answers use 1 to count,
                                        ' and slot 0 is never shown in the table.
                                        If bZeroBased Then
                                            ReDim datasets(Val(TempMultChoiceAnswerNode.GetAttribute("count")) - 1)
                                        Else
                                            ReDim datasets(CInt(Val(TempMultChoiceAnswerNode.GetAttribute("count"))))
                                        End If
                                        For Each CurrAnswerNode In responsenode.SelectSingleNode("responses")


                                            If CurrAnswerNode.Name = "response" Then
                                                ' For priority ranking the response text is passed
                                                ' through ReverseString before its digits are read,
                                                ' which decides which digit is paired with which
                                                ' priority weight.
                                                RespValueTemp = IIf(bMCPriorityRanking, ReverseString(CurrAnswerNode.InnerText), CurrAnswerNode.InnerText)

                                                DeviceIDString = LTrimZeros(CurrAnswerNode.GetAttribute("id"))
                                                ' Responses that are not numeric are not tallied and
                                                ' add nothing to the total.
                                                If IsNumeric(RespValueTemp) Then

                                                    'get info from devicelist
                                                    If TurnParticipants.HasParticipants And Not DevState = -1 Then

                                                        DeviceIDIndex = TurnParticipants.DeviceIDList.IndexOf(DeviceIDString)

                                                        If DeviceIDIndex <> -1 Then
                                                            If TurnParticipants.HeaderNameHash.ContainsKey(Language.DISPLAYTEXT.Item("VoteWeight")) Then
                                                                WeightValue = Val(TurnParticipants.Participant(DeviceIDIndex).Pfields(TurnParticipants.HeaderNameHash.Item(Language.DISPLAYTEXT.Item("VoteWeight"))))

                                                                If WeightValue = 0 Then
                                                                    WeightValue = 1
                                                                End If
                                                            Else
                                                                WeightValue = 1
                                                            End If
                                                        Else
                                                            WeightValue = 1
                                                        End If
                                                    Else
                                                        WeightValue = 1
                                                    End If

                                                    Dim WeightArrayElement As Double

                                                    WeightArrayElement = 0
                                                    ' Each digit credits one answer, so a multi-answer
                                                    ' response such as "13" adds its weight to slots 1
                                                    ' and 3 and adds twice the weight to TotalMCResp;
                                                    ' the total therefore counts selections, not voters.
                                                    For j = 1 To Len(RespValueTemp)
                                                        If bMCPriorityRanking Then
                                                            ' Digit j gets priority weight j-1 times the voter's
                                                            ' weight, with negative products raised to 0. With
                                                            ' weights "5,3,1", weight 1 and text "213", slot 2
                                                            ' gains 5, slot 1 gains 3 and slot 3 gains 1, and
                                                            ' the total rises by 9. Storing into the Long slots
                                                            ' and total rounds fractional products.
                                                            WeightArrayElement = Val(PriorityArray(j - 1)) * WeightValue

                                                            If WeightArrayElement < 0 Then
                                                                WeightArrayElement = 0
                                                            End If

                                                            datasets(Val(Mid(RespValueTemp, j, 1))) = datasets(Val(Mid(RespValueTemp, j, 1))) + WeightArrayElement

                                                            TotalMCResp = TotalMCResp + WeightArrayElement

                                                        Else
                                                            datasets(Val(Mid(RespValueTemp, j, 1))) = datasets(Val(Mid(RespValueTemp, j, 1))) + WeightValue
                                                            TotalMCResp = TotalMCResp + WeightValue
                                                        End If
                                                    Next


                                                    If UBound(datasets, 1) > 9 Then
                                                        datasets(10) = datasets(0)
                                                    End If
                                                End If

                                            End If

                                        Next

                                End Select


                                ' Layout of a charted question starts here; TempMaxNumRow marks
                                ' the row before its block.
                                TempMaxNumRow = i - 1
                                ' Rows are taken as 12.75 points high, so i = 30 puts the chart
                                ' top at 382.5 points. The value is captured before a long title
                                ' pushes i further down.
                                intChartImageTop = i * 12.75
                                ' Same title wrapping as above: about one extra merged row for
                                ' every 35 characters.
                                If Len(QuestionTextString) > 35 Then
                                    TempNumCols = Len(QuestionTextString) / 35
                                    objRange = .range("A" & i & ":E" & i + TempNumCols)
                                    i = i + TempNumCols
                                Else
                                    objRange = .range("A" & i & ":E" & i)

                                End If
                                With objRange
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .WrapText = True
                                    .MergeCells = False
                                    .Merge()
                                    .Font.Bold = True
                                    ' The bottom border uses line style -4119, the same as the
                                    ' count header beside it, so the title and header form one
                                    ' underlined band.
                                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = -4119
                                    .FormulaR1C1 = CStr(PBarCheck) & ".)  " & QuestionTextString
                                End With

                                ' The header over the count and percentage columns reads "matches"
                                ' for matching questions and "responses" for every other type.
                                objRange = .Range("F" & i & ":G" & i)
                                With objRange
                                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = -4119
                                    .HorizontalAlignment = Excel.Constants.xlCenter
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .Merge()
                                    If QuestionTypeResolved = "H" Then
                                        .FormulaR1C1 = Language.DISPLAYTEXT.Item("ResQuesMatches")
                                    Else
                                        .FormulaR1C1 = Language.DISPLAYTEXT.Item("Resps")
                                    End If

                                    .Font.Bold = True
                                End With
                                'add extra couple rows for formatting
                                i = i + 2

                                ' CorrectResp is the datasets index of the next answer row: 0 for
                                ' zero-based answers and 1 otherwise, so slot 0 of a 1-based tally
                                ' never gets a row.
                                If bZeroBased Then
                                    CorrectResp = 0
                                Else
                                    CorrectResp = 1
                                End If
                                Select Case QuestionTypeResolved
                                    Case "F"

                                        ' Two rows are written: k = 1 for responses that matched
                                        ' the keywords or numeric rule, and k = 2 for all others.
                                        For k = 1 To 2

                                            ReDim Preserve CommonRowIndex(CorrectResp)
                                            ReDim Preserve TempRowIndex(CorrectResp)

                                            If bNumericResponse Then
                                                If k = 1 Then
                                                    ' The numeric match row is labelled by
                                                    ' ReturnFormattedNumericResponseString2 from the
                                                    ' keyword list; the other row is just the "other"
                                                    ' label.
                                                    strKeywordsRespType = ReturnFormattedNumericResponseString2(strKeywords)
                                                Else
                                                    strKeywordsRespType = Language.DISPLAYTEXT.Item("RespOther") & ": "
                                                End If

                                            Else
                                                If k = 1 Then
                                                    strKeywordsRespType = Language.DISPLAYTEXT.Item("KeyWds") & ": " & strKeywordsText
                                                Else
                                                    strKeywordsRespType = Language.DISPLAYTEXT.Item("RespOther") & ": "
                                                End If
                                            End If


                                            ReDim Preserve CommonRowIndex(2)

                                            If k = 1 Then
                                                ' Only the match row can be marked correct, and only
                                                ' when a keywords node with non-empty text exists
                                                ' and its value attribute is a positive number or
                                                ' "Correct" in any letter case.
                                                If Not responsenode.SelectSingleNode("keywords") Is Nothing Then
                                                    TempString = responsenode.SelectSingleNode("keywords").Attributes("value").Value

                                                    If strKeywordsText <> "" Then
                                                        If (IsNumeric(TempString) AndAlso CDbl(TempString) > 0) OrElse TempString.ToUpper = "CORRECT" Then

                                                            bCorrect = True
                                                        Else
                                                            bCorrect = False
                                                        End If
                                                    Else
                                                        bCorrect = False
                                                    End If
                                                Else
                                                    bCorrect = False
                                                End If
                                            Else
                                                bCorrect = False
                                            End If

                                            ' Labels over 45 characters are cut to 45 and given
                                            ' "...", so a 60-character label becomes 48
                                            ' characters.
                                            If Len(strKeywordsRespType) > 45 Then
                                                strKeywordsRespType = strKeywordsRespType.Substring(0, 45) & "..."
                                            End If

                                            objRange = .range("A" & i & ":E" & i)

                                            With objRange
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                ' Correct rows use bold italic with font ColorIndex
                                                ' 50 in both the label and count cells, and
                                                ' TempRowIndex keeps the row so the percentage cell
                                                ' matches.
                                                If bCorrect Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50
                                                End If
                                                ' The "@" text format keeps Excel from parsing a
                                                ' label as a number, date or formula, so a keyword
                                                ' such as "1/2" stays as typed.
                                                .Cells.NumberFormat = "@"
                                                .FormulaR1C1 = strKeywordsRespType
                                            End With

                                            objRange = .range("F" & i & ":F" & i)
                                            With objRange
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                If bCorrect Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50
                                                    TempRowIndex(CorrectResp) = i
                                                Else
                                                    TempRowIndex(CorrectResp) = -1
                                                End If
                                                .NumberFormat = "0"
                                                ' The weighted count for this slot goes in column F
                                                ' with whole-number format.
                                                .FormulaR1C1 = datasets(CorrectResp)
                                            End With
                                            ' The row is recorded so the percentage pass and the
                                            ' chart can find it again.
                                            CommonRowIndex(CorrectResp) = i

                                            'add extra couple rows for formatting
                                            i = i + 1
                                            CorrectResp = CorrectResp + 1

                                        Next
                                    Case "H"
                                        ' Both index arrays get one entry per possible match
                                        ' count, 0 to count.
                                        ReDim CommonRowIndex(UBound(datasets, 1))

                                        ReDim TempRowIndex(UBound(datasets, 1))
                                        CorrectResp = 0

                                        ' Rows run from a full match down to no matches. Because
                                        ' CorrectResp counts up as k counts down,
                                        ' CommonRowIndex(n) is the row for count-n matches: with 3
                                        ' answers, entries 0 to 3 hold the rows for 3, 2, 1 and 0
                                        ' matches.
                                        For k = UBound(datasets, 1) To 0 Step -1
                                            If Len(strKeywordsRespType) > 45 Then
                                                strKeywordsRespType = strKeywordsRespType.Substring(0, 45) & "..."
                                            End If
                                            objRange = .range("A" & i & ":E" & i)
                                            With objRange
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()

                                                ' Only the full-match row is highlighted, in both
                                                ' its label and count cells.
                                                If k = UBound(datasets, 1) Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50
                                                End If

                                                .Cells.NumberFormat = "@"
                                                ' Labels read like "Matched 2/3": the match count
                                                ' over the number of answers.
                                                .FormulaR1C1 = Language.DISPLAYTEXT.Item("ResQuesMatched") & " " & k & "/" & UBound(datasets, 1)
                                            End With
                                            objRange = .range("F" & i & ":F" & i)

                                            With objRange
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                If k = UBound(datasets, 1) Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50
                                                End If
                                                .NumberFormat = "0"
                                                .FormulaR1C1 = datasets(k)

                                            End With 'add extra couple rows for formatting
                                            CommonRowIndex(CorrectResp) = i
                                            ' TempRowIndex(0), the full-match row, is the only
                                            ' entry not set to -1, so only its percentage cell is
                                            ' highlighted.
                                            If CorrectResp = 0 Then
                                                TempRowIndex(0) = i
                                            Else
                                                TempRowIndex(CorrectResp) = -1
                                            End If

                                            CorrectResp = CorrectResp + 1
                                            i = i + 1
                                        Next


                                    ' Answer nodes are read in document order, and the n-th one is
                                    ' paired with datasets slot n (zero-based) or n+1 (1-based),
                                    ' so the XML order must match the answer numbers used in
                                    ' responses.
                                    Case Else

                                        For Each CurrAnswerNode In TempMultChoiceAnswerNode
                                            ReDim Preserve CommonRowIndex(CorrectResp)
                                            ReDim Preserve TempRowIndex(CorrectResp)
                                            ' A non-empty alias is shown in place of the answer
                                            ' text.
                                            If Not CurrAnswerNode.SelectSingleNode("alias") Is Nothing AndAlso Not CurrAnswerNode.SelectSingleNode("alias").InnerText Is Nothing AndAlso CurrAnswerNode.SelectSingleNode("alias").InnerText <> "" Then
                                                strKeywordsRespType = CurrAnswerNode.SelectSingleNode("alias").InnerText
                                            Else
                                                strKeywordsRespType = CurrAnswerNode.SelectSingleNode("text").InnerText
                                            End If
                                            ' An answer is marked correct when its value attribute
                                            ' is a positive number or "Correct" in any letter
                                            ' case.
                                            If (IsNumeric(CurrAnswerNode.GetAttribute("value")) AndAlso CDbl(CurrAnswerNode.GetAttribute("value")) > 0) OrElse CurrAnswerNode.GetAttribute("value").ToUpper = "CORRECT" Then

                                                bCorrect = True
                                            Else

                                                bCorrect = False
                                            End If

                                            If Len(strKeywordsRespType) > 45 Then
                                                strKeywordsRespType = strKeywordsRespType.Substring(0, 45) & "..."
                                            End If


                                            objRange = .range("A" & i & ":E" & i)

                                            With objRange
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                If bCorrect Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50
                                                End If
                                                .Cells.NumberFormat = "@"
                                                .FormulaR1C1 = strKeywordsRespType
                                            End With
                                            objRange = .range("F" & i & ":F" & i)

                                            With objRange
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                If bCorrect Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.ColorIndex = 50

                                                    TempRowIndex(CorrectResp) = i
                                                Else
                                                    TempRowIndex(CorrectResp) = -1
                                                End If
                                                .NumberFormat = "0"
                                                .FormulaR1C1 = datasets(CorrectResp)

                                            End With
                                            CommonRowIndex(CorrectResp) = i

                                            'add extra couple rows for formatting
                                            i = i + 1
                                            CorrectResp = CorrectResp + 1

                                        Next
                                End Select

                                ' Totals row: the label in column A and the weighted total in
                                ' column F, directly under the last answer row.
                                objRange = .range("A" & i & ":A" & i)

                                With objRange
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .FormulaR1C1 = Language.DISPLAYTEXT.Item("Tots")
                                    .Font.Bold = True
                                End With

                                objRange = .range("F" & i & ":F" & i)

                                With objRange
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .MergeCells = False
                                    .Font.Bold = True
                                    .NumberFormat = "0"
                                    .FormulaR1C1 = TotalMCResp
                                End With

                                ' TotalPctCorrect sums the fractions shown on the answer rows; it
                                ' comes to 100% when every tallied weight lands in a slot that has
                                ' a row.
                                Dim TotalPctCorrect As Double
                                TotalPctCorrect = 0
                                If QuestionTypeResolved = "H" Then
                                    ' Matching rows start at index 0, so bZeroBased is set here to
                                    ' make the chart ranges below begin at CommonRowIndex(0); the
                                    ' next question reads the attribute again.
                                    bZeroBased = True
                                    For z = 0 To UBound(CommonRowIndex, 1)
                                        ' Row z shows slot UBound - z because the rows were
                                        ' written in descending order. With 3 answers, z = 0 reads
                                        ' datasets(3), the full-match count.
                                        TotalPctCorrect = TotalPctCorrect + (datasets(UBound(CommonRowIndex, 1) - z) / TotalMCResp)

                                        objRange = .range("G" & CommonRowIndex(z) & ":G" & CommonRowIndex(z))

                                        With objRange
                                            .HorizontalAlignment = Excel.Constants.xlRight
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            If TempRowIndex(z) <> -1 Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            ' Writes text such as "33.33%", which Excel parses
                                            ' into the fraction 0.3333 shown as a percentage; the
                                            ' chart values and data labels below read these
                                            ' fractions.
                                            .FormulaR1C1 = Round(datasets(UBound(CommonRowIndex, 1) - z) / TotalMCResp * 100, 2) & "%"
                                        End With
                                    Next
                                Else
                                    ' Start at the first slot that has a row: 0 for zero-based
                                    ' answers, 1 otherwise.
                                    If bZeroBased Then
                                        z = 0
                                    Else
                                        z = 1
                                    End If
                                    ' When the loop ends z is one past the last row index; the
                                    ' chart code reads CommonRowIndex(z - 1) as the last answer
                                    ' row, as it does after the matching For loop.
                                    Do Until z > UBound(CommonRowIndex, 1)
                                        TotalPctCorrect = TotalPctCorrect + (datasets(z) / TotalMCResp)

                                        objRange = .range("G" & CommonRowIndex(z) & ":G" & CommonRowIndex(z))

                                        With objRange
                                            .HorizontalAlignment = Excel.Constants.xlRight
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            If TempRowIndex(z) <> -1 Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .FormulaR1C1 = Round(datasets(z) / TotalMCResp * 100, 2) & "%"
                                        End With
                                        z += 1
                                    Loop
                                End If

                                ' The summed percentage goes on the totals row beside the weighted
                                ' total.
                                objRange = .range("G" & i & ":G" & i)
                                With objRange
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .MergeCells = False
                                    .Font.Bold = True
                                    .FormulaR1C1 = Round((TotalPctCorrect * 100), 2) & "%"
                                End With

                                i = i + 1

                                ' Chart at a fixed left offset of 425 points, top at
                                ' intChartImageTop, 270 points wide and 150 high.
                                TurningChartObject = .ChartObjects.Add(425, intChartImageTop, 270, 150)
                                With TurningChartObject
                                    ' Set the chart type and add data.
                                    .Chart.ChartType = Excel.XlChartType.xl3DPieExploded
                                    If Not bZeroBased Then
                                        ' The source covers the answer-label cells in A:E from the
                                        ' first answer row to the last. With four 1-based answers
                                        ' that is CommonRowIndex(1) to CommonRowIndex(4).
                                        .Chart.SetSourceData(objSheet.Range("A" & CommonRowIndex(1) & ":E" & CommonRowIndex(z - 1)), Excel.XlRowCol.xlColumns)
                                    Else
                                        .Chart.SetSourceData(objSheet.Range("A" & CommonRowIndex(0) & ":E" & CommonRowIndex(z - 1)), Excel.XlRowCol.xlColumns)
                                    End If
                                    ' The first series' values are then pointed at the percentage
                                    ' cells in column G over the same rows, so slices are sized by
                                    ' those fractions.
                                    TurningSeries = .Chart.SeriesCollection(1)
                                    If Not bZeroBased Then
                                        objRange = objSheet.Range("G" & CommonRowIndex(1) & ":G" & CommonRowIndex(z - 1))
                                    Else
                                        objRange = objSheet.Range("G" & CommonRowIndex(0) & ":G" & CommonRowIndex(z - 1))
                                    End If
                                    TurningSeries.Values = objRange
                                    .Chart.HasLegend = True
                                    .Chart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                                    TurningSeries.HasDataLabels = True
                                    'format values
                                    Dim objLabel As Excel.DataLabel
                                    Dim objLabels As Excel.DataLabels = TurningSeries.DataLabels
                                    Dim NumberOfValues As Integer = 1
                                    Dim TempResults As Double
                                    ' Each data label is rewritten from the series values in
                                    ' order; Values is indexed from 1, so a value of 0.4567
                                    ' becomes the label "45.7%".
                                    For Each objLabel In objLabels

                                        TempResults = Math.Round(TurningSeries.Values(NumberOfValues) * 100, 1)
                                        objLabel.Text = TempResults & "%"
                                        objLabel.Type = 3
                                        objLabel.ShowLegendKey = False
                                        NumberOfValues = NumberOfValues + 1
                                    Next

                                    ' Chart area gets a two-color horizontal gradient, and the
                                    ' plot area's border and interior are set to -4142.
                                    .Chart.ChartArea.Fill.TwoColorGradient(style:=Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, variant:=2)
                                    .Chart.ChartArea.Fill.Visible = True
                                    .Chart.ChartArea.Fill.ForeColor.SchemeColor = 15
                                    .Chart.ChartArea.Fill.BackColor.SchemeColor = 33
                                    .Chart.PlotArea.Border.LineStyle = -4142
                                    .Chart.PlotArea.Interior.ColorIndex = -4142
                                End With

                                ' A block shorter than 17 rows is padded to 17 so the 150-point
                                ' chart, about 12 rows, does not overlap the next question. With
                                ' TempMaxNumRow = 5 and i = 15, i becomes 22, then 24 after the
                                ' two spacer rows.
                                If i - TempMaxNumRow < 17 Then
                                    i = i + 17 - (i - TempMaxNumRow)

                                End If

                                i = i + 2
                        End Select
                        ' The ordinal advances for every question that had responses, including
                        ' those with an empty type that wrote nothing.
                        PBarCheck = PBarCheck + 1
                    End If
                Next
            End If

        End With

        With objSheet
            ' Column F is sized to the widest count or header after every question is written.
            .Range("F:F").Columns.AutoFit()

            'add rounded corners and a shadow to each object
            Dim ShapeIndex As Integer
            ' Every drawing object on the report sheet, here the charts, gets rounded corners and
            ' a shadow.
            For ShapeIndex = 1 To objSheet.DrawingObjects.Count

                objSheet.DrawingObjects(ShapeIndex).RoundedCorners = True
                objSheet.DrawingObjects(ShapeIndex).Shadow = True

            Next

        End With

        Try
            ' Footer and page setup failures are ignored, so the report is still produced if Excel
            ' refuses them.
            objSheet.PageSetup.CenterFooter = Language.DISPLAYTEXT.Item("Page")
        Catch
        End Try

        ' A custom document property named by the localized TurnRepType text stores the localized
        ' report name, marking the workbook's report type.
        objExcel.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT.Item("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT.Item("ResQuesChartName"))

        ' Gridlines are hidden in the active window, which shows the report sheet.
        objExcel.ActiveWindow.DisplayGridlines = False

        Try

            objSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape

        Catch

        End Try

        ' Bundled output is saved as <m_iReportBundNum> under USERAPPDATA\Bundle: .xls for
        ' versions below 12 or a workbook in compatibility mode, otherwise .xlsx.
        If Bundled Then
            If Val(objExcel.Version) < 12 OrElse (objExcel.ActiveWorkbook.Excel8CompatibilityMode) Then
                If Val(objExcel.Version) < 12 Then
                    objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")

                Else
                    ' On version 12 and later, xlExcel8 is passed explicitly so the saved format
                    ' agrees with the .xls extension.
                    objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8)

                End If

            Else
                objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
            End If

            ' After saving, the workbook is closed and Excel is quit, since no user will see it.
            objExcel.ActiveWorkbook.Close()
            objExcel.Quit()
        Else
            ' Not bundled: Excel is left running and visible with the report open for the user.
            objExcel.Visible = True
        End If


        ' Progress is reset for the next report.
        m_frmMain.PBar.Value = 0

        ' COM wrappers are released, and the references cleared, in the same order as the cancel
        ' path.
        ReleaseCOMObjects(TurningSeries)
        ReleaseCOMObjects(TurningChartObject)
        ReleaseCOMObjects(objRange)
        ReleaseCOMObjects(objSheet)
        ReleaseCOMObjects(objExcel)
        TurningSeries = Nothing
        TurningChartObject = Nothing
        objRange = Nothing
        objSheet = Nothing
        objExcel = Nothing
        objXML = Nothing
        questionnode = Nothing
        TempMultChoiceAnswerNode = Nothing
        responsenode = Nothing
        CurrAnswerNode = Nothing
        ' A forced collection lets the runtime finalize any COM wrappers still held, so the Excel
        ' instance is not kept alive by them.
        GC.Collect()

        ' Cursor and culture are put back last, after Excel has been released; the culture is
        ' restored only when SetCulture reported a change.
        Cursor.Current = Cursors.Default
        If bCultureChanged Then
            RestoreCulture()
        End If

    End Sub


End Module
