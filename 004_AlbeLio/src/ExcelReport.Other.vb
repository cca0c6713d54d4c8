' Builds an Excel workbook that reports, question by question, how the weighted responses of a
' saved session split across the answers, followed by a block of index values for each question.
' ExcelIndexesReport loads the session XML and starts Excel. It writes a title block, then walks
' the questions node, tallying each question's responses into aResponseCount and liTotalResponses
' before writing them as label, percent and count rows. Vote weights come from the participant
' list that FillPartInfo fills. The index rows come from ReportInfo through helpers such as GetNH,
' GetNL and GetT. The culture change and the COM references are undone on each of the three exits:
' load failure, user cancel and normal completion.
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Partial Public Module ReportingMethods
#Region "IndexesReport"
    ''' <summary>
    ''' Path is the session folder. When Bundled is True the finished workbook is saved under
    ''' USERAPPDATA\Bundle and Excel is closed; otherwise Excel is made visible with the report
    ''' open.
    ''' </summary>
    Public Sub ExcelIndexesReport(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' A new Excel instance is started for this report alone. Each exit path either quits or
        ' shows it and then passes it to ReleaseCOMObjects.
        Dim oXL As New Excel.Application
        Dim range As Excel.Range
        Dim oSheet As Excel.Worksheet
        Dim scopeNode, responseNode, qaNode As Xml.XmlElement
        ' x is the next worksheet row to write and k is the zero-based position of the current
        ' question among those with responses. n is the answer slot being written and l the extra
        ' rows a long text needs. m holds first the question count and later a per-response match
        ' count.
        Dim i, k, l, m, x, n As Integer
        ' Per-question tally of weighted responses, resized with ReDim for each question. What
        ' each slot means depends on the question type, as set where the array is sized.
        Dim aResponseCount() As Int64
        Dim sQuestionText As String
        Dim sQuestionType As String
        Dim xmlR As Xml.XmlDocument
        Dim ReportInfo As New ReportInfo
        Dim particDoc As New TPReportsOther.ParticipantList
        Dim NumericResponse As Boolean
        Dim PriortyRanking As Boolean
        Dim saKeywords() As String
        Dim sKeywords As String
        Dim cnt As Integer
        Dim bCultureChanged As Boolean
        Dim IsZeroBased As Boolean

        ' SetCulture receives Excel's user-interface language ID, and its result records whether
        ' RestoreCulture must be called. Every exit below checks this flag.
        bCultureChanged = SetCulture(oXL.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

        xmlR = New Xml.XmlDocument

        ' The wait cursor set here is reset to the default on each of the three exits.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            ' Path is the session folder holding TPSession.xml. A load failure is shown in a
            ' message, then Excel is closed and the method returns.
            xmlR.Load(Path & "\" & "TPSession.xml")
        Catch ex As Exception
            ' Nothing has been written to a workbook yet, so the cleanup only quits Excel,
            ' releases it, restores the cursor and undoes the culture change.
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            oXL.Quit()
            ReleaseCOMObjects(oXL)
            oXL = Nothing
            xmlR = Nothing
            GC.Collect()
            Cursor.Current = Cursors.Default
            If bCultureChanged = True Then
                RestoreCulture()
            End If
            Exit Sub
        End Try

        ' A single workbook is added. Its default sheets are then adjusted so that only the report
        ' sheet stays visible.
        oXL.Workbooks.Add()

        'Change the name of Report Sheet
        Dim sIndexes As String = CheckReportNameLength(DISPLAYTEXT("IndexesTab"))
        ' The first sheet is renamed to the indexes tab text, and the second and third are hidden.
        ' A workbook that starts with more sheets keeps the rest visible; with fewer sheets, the
        ' missing cases are simply never reached.
        For i = 1 To oXL.ActiveWorkbook.Sheets.Count
            Select Case i
                Case 1
                    Dim sSheet As String = oXL.ActiveWorkbook.Sheets(i).name
                    oXL.ActiveWorkbook.Sheets(sSheet).Name = sIndexes
                Case 2
                    Dim sSheet As String = oXL.ActiveWorkbook.Sheets(i).name
                    oXL.ActiveWorkbook.Sheets(sSheet).Visible = False
                Case 3
                    Dim sSheet As String = oXL.ActiveWorkbook.Sheets(i).name
                    oXL.ActiveWorkbook.Sheets(sSheet).Visible = False
            End Select
        Next
        ' Val turns a version string such as "12.0" into 12. Above 11, CheckCompatibility is
        ' switched off so Excel does not run its compatibility check when the bundled report is
        ' saved as .xls below.
        If Val(oXL.Version) > 11 Then
            oXL.ActiveWorkbook.CheckCompatibility = False
        End If

        ' The sheet is fetched by the name assigned in the loop above, so both places must use the
        ' same sIndexes value.
        oSheet = CType(oXL.ActiveWorkbook.Sheets(sIndexes), Excel.Worksheet)
        ' All cells get a base alignment from the reading direction. Later ranges override it, for
        ' example counts and percents, which sit on the opposite side.
        If frmMain.m_bRightToLeft = False Then
            oSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        Else
            oSheet.Cells.HorizontalAlignment = Excel.Constants.xlRight
        End If
        SetExcelFontFormat(oSheet)

        'Header Configuration
        range = oSheet.Range("A1:I1")
        ' The title is merged across A to I, the same nine columns that the question blocks use.
        With range
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = CStr(DISPLAYTEXT("IndexesTitle"))
            .Font.Bold = True
        End With

        'Session Name - To display the Current Session Name
        range = oSheet.Range("A3:I3")
        With range
            If frmMain.m_bRightToLeft = False Then
                .HorizontalAlignment = Excel.Constants.xlLeft
            Else
                .HorizontalAlignment = Excel.Constants.xlRight
            End If
            .Merge()
            ' The session name comes from the module-level m_sSessionName rather than from the
            ' loaded XML.
            .FormulaR1C1 = CStr(DISPLAYTEXT("SessName")) + ": " + m_sSessionName
            .Font.Bold = True
        End With

        'DateTime - To display report generated DateTime
        range = oSheet.Range("A4:I4")
        With range
            If frmMain.m_bRightToLeft = False Then
                .HorizontalAlignment = Excel.Constants.xlLeft
            Else
                .HorizontalAlignment = Excel.Constants.xlRight
            End If
            .Merge()
            ' The creation stamp uses the short date and time formats of the culture in effect
            ' after SetCulture.
            .FormulaR1C1 = CStr(DISPLAYTEXT("Created")) + ": " + Now.ToShortDateString + " " + Now.ToShortTimeString
            .Font.Bold = True
        End With

        'Assignment of the Row increment by "6" so as to print the data from this row
        x = 6

        ' Load Participant File to get Participant Info for proper breakdown
        If Not particDoc.HasParticipants Then
            ' The participant list is filled from the session only when it holds no participants
            ' yet. With no participants, every response below gets weight 1.
            FillPartInfo(particDoc, xmlR)
        End If

        'Collection of questions from the Session stored in xml file
        qaNode = xmlR.DocumentElement.SelectSingleNode("questions")
        ' The bar is reset here. Its value is later set to k, the number of questions already
        ' written.
        m_frmMain.PBar.Value = 0
        k = 0

        ' Without a questions node no question blocks are written, but the workbook is still
        ' finished, then saved or shown.
        If Not qaNode Is Nothing Then
            ' ReportInfo is filled once, before the loop. The index helpers only read it
            ' afterwards, keyed by the question position k.
            FillReportInfo(ReportInfo, xmlR, True, particDoc, False, False)
            ' Val gives 0 for a missing count attribute. m is then reused as a match counter for
            ' matching questions.
            m = Val(qaNode.GetAttribute("count"))
            m_frmMain.PBar.Maximum = m

            ' Each child of questions is one question. Only those with at least one child under
            ' responses are written and counted in k, so the printed numbering skips questions
            ' with no responses.
            For Each scopeNode In qaNode.ChildNodes
                Dim sAnonymous As Boolean
                Try
                    ' GetAttribute returns an empty string for a missing attribute, and converting
                    ' that to Boolean throws. The Catch therefore turns a missing anonymous flag
                    ' into False; the numericresponse and priorityranking reads below use the same
                    ' pattern.
                    sAnonymous = scopeNode.GetAttribute("anonymous")
                Catch ex As Exception
                    sAnonymous = False
                End Try

                If scopeNode.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                    ' Set 0 based indicator
                    If scopeNode.HasAttribute("zerobased") _
                       AndAlso scopeNode.GetAttribute("zerobased") <> "" Then
                        ' Zero-based is read only when the attribute exists and is non-empty, so
                        ' the empty-string conversion failure never arises here.
                        IsZeroBased = scopeNode.GetAttribute("zerobased")
                    Else
                        IsZeroBased = False
                    End If
                    Try
                        NumericResponse = scopeNode.GetAttribute("numericresponse")
                    Catch ex As Exception
                        NumericResponse = False
                    End Try

                    Try
                        PriortyRanking = scopeNode.GetAttribute("priorityranking")
                    Catch ex As Exception
                        PriortyRanking = False
                    End Try

                    Try
                        ' Cancel is checked once per question, before any of its rows are written.
                        ' The workbook is closed without saving, and the flag is reset so the next
                        ' report starts uncancelled.
                        If m_bCancelReport = True Then
                            m_bCancelReport = False
                            oXL.ActiveWorkbook.Close(False)
                            oXL.Quit()
                            m_frmMain.PBar.Value = 0
                            ReleaseCOMObjects(range)
                            ReleaseCOMObjects(oSheet)
                            ReleaseCOMObjects(oXL)
                            range = Nothing
                            oSheet = Nothing
                            oXL = Nothing
                            qaNode = Nothing
                            qaNode = Nothing
                            scopeNode = Nothing
                            responseNode = Nothing
                            xmlR = Nothing
                            GC.Collect()
                            Cursor.Current = Cursors.Default
                            If bCultureChanged = True Then
                                RestoreCulture()
                            End If
                            Exit Sub
                        Else
                            ' An exception in this block, such as a progress value outside the
                            ' bar's range, is swallowed by the empty Catch and the question is
                            ' still written.
                            m_frmMain.PBar.Value = k
                        End If
                    Catch ex As Exception
                    End Try

                    ' Pending window messages run here, such as repainting the bar and any handler
                    ' that sets m_bCancelReport, before this question is tallied.
                    System.Windows.Forms.Application.DoEvents()
                    ' The total restarts at zero for each question, and every percent in this
                    ' question's table is divided by it.
                    Dim liTotalResponses As Int64 = 0
                    ' Vertical tab characters are removed and tabs become two spaces before the
                    ' text goes into a merged, wrapped cell.
                    sQuestionText = Replace(scopeNode.SelectSingleNode("text").InnerText, Chr(11), "")
                    sQuestionText = Replace(sQuestionText, Chr(9), "  ")
                    sQuestionType = Trim(scopeNode.GetAttribute("type"))
                    ' E, M and W get only a numbered heading and "" gets nothing. F is fill-in,
                    ' checked numerically or by keywords, and H is matching. Any other code is
                    ' treated as a list of answers, either multiple choice or priority ranking.
                    Select Case sQuestionType
                        ' No response table is written for these types. The heading is followed by
                        ' x advancing two rows, which leaves one blank row.
                        Case "E", "M", "W"
                            Select Case sQuestionType
                                Case "E"
                                    sQuestionText = sQuestionText + " " + CStr(DISPLAYTEXT("Essay"))
                                Case "M"
                                    sQuestionText = sQuestionText + " " + CStr(DISPLAYTEXT("Moment"))
                                Case "W"
                                    sQuestionText = sQuestionText + " " + CStr(DISPLAYTEXT("Wager"))
                            End Select
                            ' Text longer than 90 characters gets extra rows. Assigning Len/90 to
                            ' the Integer l rounds to nearest: 100 characters gives 1.11, so l is
                            ' 1 and the merged block covers rows x and x+1. 135 characters gives
                            ' 1.5, which banker's rounding turns into 2.
                            If Len(sQuestionText) > 90 Then
                                l = Len(sQuestionText) / 90
                                range = oSheet.Range("A" & CStr(x) & ":" & "I" & CStr(x + l))
                                x = x + l
                            Else
                                range = oSheet.Range("A" & CStr(x) & ":" & "I" & CStr(x))
                            End If
                            With range
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                End If
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .Font.Bold = True
                                .WrapText = True
                                .MergeCells = False
                                .Merge()
                                ' k is zero-based, so the first question written is numbered
                                ' "1.)".
                                .FormulaR1C1 = CStr(k + 1) & ".)  " & sQuestionText
                            End With
                            x = x + 2
                        ' A question with an empty type writes no rows, but k still increases
                        ' after the Select, so its number is used up.
                        Case ""
                        Case Else
                            ' Numeric fill-in uses slot 1 for responses that meet the keyword
                            ' criteria and slot 2 for the rest. The keywords text is split on ";"
                            ' into the criteria given to CheckNumericResponse.
                            If sQuestionType = "F" AndAlso NumericResponse = True Then
                                sQuestionText = sQuestionText + " " + CStr(DISPLAYTEXT("NumericResponse"))
                                responseNode = scopeNode.SelectSingleNode("keywords")
                                saKeywords = Nothing
                                ' ReDim to 2 gives slots 0 to 2, so the later UBound > 9 check
                                ' never holds for fill-in questions.
                                ReDim aResponseCount(2)
                                If Not responseNode Is Nothing Then
                                    saKeywords = Split(responseNode.InnerText, ";")
                                    sKeywords = responseNode.InnerText
                                End If
                                Dim weight As Int64

                                For Each qaNode In scopeNode.SelectSingleNode("responses")
                                    If qaNode.Name = "response" Then
                                        Dim RespAttr As String = qaNode.InnerText
                                        ' The device id passes through LTrimZeros before the
                                        ' lookup, so it must take the same form as the entries in
                                        ' DeviceIDList.
                                        Dim DeviceAttr As String = LTrimZeros(qaNode.GetAttribute("id"))
                                        If particDoc.HasParticipants = True Then
                                            ' A device not in the list weighs 1, as does any
                                            ' device when the list has no VoteWeight column.
                                            ' Otherwise the field's Val is used, and 0 becomes 1.
                                            ' For example, "3" weighs 3, while "" or "abc" give
                                            ' Val 0 and so weigh 1.
                                            Dim loc As Integer = particDoc.DeviceIDList.IndexOf(DeviceAttr)
                                            If Not loc = -1 Then
                                                If particDoc.HeaderNameHash.ContainsKey(DISPLAYTEXT("VoteWeight")) = True Then
                                                    weight = Val(particDoc.Participant(loc).Pfields(CInt(particDoc.HeaderNameHash(DISPLAYTEXT("VoteWeight")))))
                                                    If weight = 0 Then weight = 1
                                                Else
                                                    weight = 1
                                                End If
                                            Else
                                                weight = 1
                                            End If
                                        Else
                                            weight = 1
                                        End If
                                        ' Each response adds its weight once to the total and once
                                        ' to exactly one of slots 1 and 2. The two rows therefore
                                        ' sum to the total shown.
                                        liTotalResponses = liTotalResponses + weight
                                        ' With no keywords node, saKeywords stays Nothing and every
                                        ' response counts as accepted.
                                        If saKeywords Is Nothing OrElse CheckNumericResponse(RespAttr, saKeywords) = True Then
                                            aResponseCount(1) = aResponseCount(1) + weight
                                        Else
                                            aResponseCount(2) = aResponseCount(2) + weight
                                        End If
                                        ' When the array reaches index 10, slot 10 is given the
                                        ' count held in slot 0.
                                        If UBound(aResponseCount) > 9 Then
                                            aResponseCount(10) = aResponseCount(0)
                                        End If
                                    End If
                                Next
                            ElseIf sQuestionType = "F" Then
                                sQuestionText = sQuestionText + " " + CStr(DISPLAYTEXT("FillBlank"))
                                ReDim aResponseCount(2)
                                responseNode = scopeNode.SelectSingleNode("keywords")
                                saKeywords = Nothing
                                If Not responseNode Is Nothing Then
                                    saKeywords = Split(responseNode.InnerText, ";")
                                    sKeywords = responseNode.InnerText
                                End If
                                Dim weight As Int64
                                For Each qaNode In scopeNode.SelectSingleNode("responses")
                                    If qaNode.Name = "response" Then
                                        Dim RespAttr As String = qaNode.InnerText
                                        Dim DeviceAttr As String = LTrimZeros(qaNode.GetAttribute("id"))
                                        If particDoc.HasParticipants = True Then
                                            Dim loc As Integer = particDoc.DeviceIDList.IndexOf(DeviceAttr)
                                            If Not loc = -1 Then
                                                If particDoc.HeaderNameHash.ContainsKey(DISPLAYTEXT("VoteWeight")) = True Then
                                                    weight = Val(particDoc.Participant(loc).Pfields(CInt(particDoc.HeaderNameHash(DISPLAYTEXT("VoteWeight")))))
                                                    If weight = 0 Then weight = 1
                                                Else
                                                    weight = 1
                                                End If
                                            Else
                                                weight = 1
                                            End If
                                        Else
                                            weight = 1
                                        End If
                                        liTotalResponses = liTotalResponses + weight
                                        If saKeywords Is Nothing OrElse CheckKeywords(saKeywords, RespAttr) = True Then
                                            aResponseCount(1) = aResponseCount(1) + weight
                                        Else
                                            aResponseCount(2) = aResponseCount(2) + weight
                                        End If
                                        If UBound(aResponseCount) > 9 Then
                                            aResponseCount(10) = aResponseCount(0)
                                        End If
                                    End If
                                Next
                            ElseIf sQuestionType = "H" Then
                                Dim saMatchKeys() As String
                                ' Replacing "10" with "0" makes a key of 10 compare equal to a
                                ' response digit 0, since the response is compared one character
                                ' per pair. The replacement acts on the whole keywords text before
                                ' it is split on ";".
                                saMatchKeys = Split(scopeNode.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")
                                sQuestionText = sQuestionText & " " & CStr(DISPLAYTEXT("Matching"))
                                responseNode = scopeNode.SelectSingleNode("answers")
                                ' Slots run from 0 to the answer count, one per possible number of
                                ' correct pairs. For example, four pairs give slots 0 to 4.
                                ReDim aResponseCount(Val(responseNode.GetAttribute("count")))
                                For Each qaNode In scopeNode.SelectSingleNode("responses")
                                    If qaNode.Name = "response" Then
                                        Dim DeviceAttr As String = LTrimZeros(qaNode.GetAttribute("id"))
                                        m = 0
                                        Dim sResp As String = qaNode.InnerText
                                        ' A non-numeric response is skipped entirely: it adds
                                        ' nothing to any slot or to the total.
                                        If IsNumeric(sResp) Then
                                            Dim weight As Int64

                                            If particDoc.HasParticipants = True Then
                                                Dim loc As Integer = particDoc.DeviceIDList.IndexOf(DeviceAttr)
                                                If Not loc = -1 Then
                                                    If particDoc.HeaderNameHash.ContainsKey(DISPLAYTEXT("VoteWeight")) = True Then
                                                        weight = Val(particDoc.Participant(loc).Pfields(CInt(particDoc.HeaderNameHash(DISPLAYTEXT("VoteWeight")))))
                                                        If weight = 0 Then weight = 1
                                                    Else
                                                        weight = 1
                                                    End If
                                                Else
                                                    weight = 1
                                                End If
                                            Else
                                                weight = 1
                                            End If

                                            ' Character i of the response is compared with key i.
                                            ' With keys "2;3;1", response "213" matches only the
                                            ' first pair, so m is 1 and the weight goes to slot 1;
                                            ' response "231" gives m = 3.
                                            For length As Integer = 1 To Len(sResp)
                                                If Val(Mid(sResp, length, 1)) = Val(saMatchKeys(length - 1)) Then
                                                    m = m + 1
                                                End If
                                            Next
                                            aResponseCount(m) = aResponseCount(m) + weight
                                            ' Each numeric response adds its weight once here and
                                            ' once to a single slot, so the match rows sum to the
                                            ' total.
                                            liTotalResponses = liTotalResponses + weight
                                        End If
                                    End If
                                Next
                            Else
                                ' The answers node is kept in responseNode, whose children later
                                ' become the table rows.
                                responseNode = scopeNode.SelectSingleNode("answers")
                                ' Priority ranking and ordinary multiple choice share this tally
                                ' and differ only in the label added to the heading.
                                sQuestionText = sQuestionText + " " + IIf(PriortyRanking, CStr(DISPLAYTEXT("PRank")), CStr(DISPLAYTEXT("MultChoice")))
                                ' If Zero Based, there is 1 extra response for the zero 
                                If (IsZeroBased) Then
                                    ' With four answers, zero-based sizing gives slots 0 to 3 for
                                    ' digits 0 to 3. One-based sizing gives slots 0 to 4; answers
                                    ' use digits 1 to 4, and slot 0 receives any "0" digit.
                                    ReDim aResponseCount(Val(responseNode.GetAttribute("count")) - 1)
                                Else
                                    ReDim aResponseCount(Val(responseNode.GetAttribute("count")))
                                End If

                                For Each qaNode In scopeNode.SelectSingleNode("responses")
                                    If qaNode.Name = "response" Then
                                        Dim sResp As String = qaNode.InnerText
                                        Dim DeviceAttr As String = LTrimZeros(qaNode.GetAttribute("id"))
                                        If IsNumeric(sResp) Then
                                            Dim weight As Int64
                                            If particDoc.HasParticipants = True Then
                                                Dim loc As Integer = particDoc.DeviceIDList.IndexOf(DeviceAttr)
                                                If Not loc = -1 Then
                                                    If particDoc.HeaderNameHash.ContainsKey(DISPLAYTEXT("VoteWeight")) = True Then
                                                        weight = Val(particDoc.Participant(loc).Pfields(CInt(particDoc.HeaderNameHash(DISPLAYTEXT("VoteWeight")))))
                                                        If weight = 0 Then weight = 1
                                                    Else
                                                        weight = 1
                                                    End If
                                                Else
                                                    weight = 1
                                                End If
                                            Else
                                                weight = 1
                                            End If

                                            ' Every character of the response counts as a separate
                                            ' choice. "13" with weight 2 adds 2 to slots 1 and 3
                                            ' and 4 to the total, so percents are shares of
                                            ' choices made, not of responding devices.
                                            For length As Integer = 1 To Len(sResp)
                                                Try
                                                    ' A digit outside the array's range raises an
                                                    ' exception that the empty Catch discards, leaving
                                                    ' the slots unchanged.
                                                    aResponseCount(Val(Mid(sResp, length, 1))) = aResponseCount(Val(Mid(sResp, length, 1))) + weight
                                                Catch ex As Exception
                                                End Try
                                                liTotalResponses = liTotalResponses + weight
                                            Next
                                            ' In a one-based list, the tenth answer row reads slot
                                            ' 10. That slot is given the count that the digit 0
                                            ' built up in slot 0.
                                            If UBound(aResponseCount) > 9 Then
                                                aResponseCount(10) = aResponseCount(0)
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                            ' The heading height follows the same 90-character rule as the
                            ' heading-only types.
                            If Len(sQuestionText) > 90 Then
                                l = Len(sQuestionText) / 90
                                range = oSheet.Range("A" & CStr(x) & ":" & "I" & CStr(x + l))
                                x = x + l
                            Else
                                range = oSheet.Range("A" & CStr(x) & ":" & "I" & CStr(x))
                            End If

                            With range
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                End If
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .Font.Bold = True
                                .WrapText = True
                                .MergeCells = False
                                .Merge()
                                .FormulaR1C1 = CStr(k + 1) & ".)  " & sQuestionText
                            End With

                            ' A single step past the heading here, unlike the two steps for
                            ' heading-only types, because the table header follows directly.
                            x = x + 1

                            'To display "Response"
                            range = oSheet.Range("H" & CStr(x) & ":" & "I" & CStr(x))
                            With range
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .Merge()
                                If sQuestionType = "H" Then
                                    .FormulaR1C1 = CStr(DISPLAYTEXT("ResQuesMatches"))
                                Else
                                    .FormulaR1C1 = CStr(DISPLAYTEXT("Resps"))
                                End If
                                .Font.Bold = True
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                            End With

                            x = x + 1

                            'To display "(Perc)"
                            range = oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x))
                            With range
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .FormulaR1C1 = "(" & CStr(DISPLAYTEXT("Perc")) & ")"
                                .Font.Bold = True
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                            End With

                            'To display "(Cnt)"
                            range = oSheet.Range("I" & CStr(x) & ":" & "I" & CStr(x))
                            With range
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .FormulaR1C1 = "(" & CStr(DISPLAYTEXT("Cnt")) & ")"
                                .Font.Bold = True
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                            End With
                            x = x + 1

                            'To avoid the 0 value assigned to the Variable "i" in 0-based report, set the value of "n" based on the condition

                            If IsZeroBased Then
                                n = 0
                            Else
                                n = 1
                            End If
                            Select Case sQuestionType
                                Case "F"
                                    ' Fill-in tables always have two rows, the accepted responses
                                    ' first and then the rest. For a one-based question they read
                                    ' slots 1 and 2.
                                    For i = 1 To 2
                                        If NumericResponse = True Then
                                            If i = 1 Then
                                                ' The first row's label is the formatted numeric
                                                ' criteria or the keyword text. The second row is
                                                ' labelled as other responses.
                                                sQuestionText = ReturnFormattedNumericResponseString2(saKeywords)
                                            Else
                                                sQuestionText = CStr(DISPLAYTEXT("RespOther")) + ": "
                                            End If
                                        Else
                                            If i = 1 Then
                                                sQuestionText = CStr(DISPLAYTEXT("KeyWds")) + ": " + sKeywords
                                            Else
                                                sQuestionText = CStr(DISPLAYTEXT("RespOther")) + ": "
                                            End If
                                        End If
                                        Dim bGood As Boolean
                                        ' Only the first row can be highlighted. It needs a
                                        ' keywords node, non-empty keyword text, and a value
                                        ' attribute that is a positive number or "CORRECT" in any
                                        ' letter case. For example, "10" highlights while "0" does
                                        ' not.
                                        If i = 1 Then
                                            If Not scopeNode.SelectSingleNode("keywords") Is Nothing Then
                                                Dim keywordValue As String = scopeNode.SelectSingleNode("keywords").Attributes("value").Value
                                                If Not sKeywords = "" Then
                                                    If IsNumeric(keywordValue) AndAlso keywordValue > 0 Then
                                                        bGood = True
                                                    ElseIf keywordValue.ToUpper = "CORRECT" Then
                                                        bGood = True
                                                    Else
                                                        bGood = False
                                                    End If
                                                Else
                                                    bGood = False
                                                End If
                                            Else
                                                bGood = False
                                            End If
                                        Else
                                            bGood = False
                                        End If
                                        If Len(sQuestionText) > 60 Then
                                            l = Len(sQuestionText) / 60
                                            For cnt = x To x + l
                                                range = oSheet.Range("H" & CStr(cnt) & ":" & "H" & CStr(cnt))
                                                With range
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                                End With
                                                range = oSheet.Range("I" & CStr(cnt) & ":" & "I" & CStr(cnt))
                                                With range
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                End With
                                            Next
                                            range = oSheet.Range("A" & CStr(x) & ":" & "F" & CStr(x + l))
                                            x = x + l
                                        Else
                                            range = oSheet.Range("A" & CStr(x) & ":" & "F" & CStr(x))
                                        End If
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            If bGood Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            ' Text format is set before the value so that labels
                                            ' such as numeric criteria stay as text instead of
                                            ' being converted to numbers or dates.
                                            .Cells.NumberFormat = "@"
                                            .FormulaR1C1 = sQuestionText
                                        End With
                                        range = oSheet.Range("I" & CStr(x) & ":" & "I" & CStr(x))
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If bGood Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .NumberFormat = "0"
                                            .FormulaR1C1 = aResponseCount(n)
                                        End With
                                        range = oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x))
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If bGood Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            ' The percent is written as text rounded to two
                                            ' places. A count of 3 out of a total of 8 gives 37.5
                                            ' and is shown as "37.5%".
                                            .FormulaR1C1 = CStr(Math.Round(aResponseCount(n) / liTotalResponses * 100, 2)) & "%"
                                        End With
                                        x = x + 1
                                        n = n + 1
                                    Next
                                Case "H"
                                    ' Matching rows run from the most pairs matched down to none.
                                    ' With three pairs they read 3/3, 2/3, 1/3 and 0/3, and only
                                    ' the first row is highlighted.
                                    For i = UBound(aResponseCount) To 0 Step -1
                                        range = oSheet.Range("A" & CStr(x) & ":" & "F" & CStr(x))
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            If i = UBound(aResponseCount) Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .Cells.NumberFormat = "@"
                                            ' i is the number of pairs matched and UBound the
                                            ' number of pairs, as sized from the answers count.
                                            .FormulaR1C1 = CStr(DISPLAYTEXT("ResQuesMatched")) & " " & i & "/" & UBound(aResponseCount)
                                        End With
                                        range = oSheet.Range("I" & CStr(x) & ":" & "I" & CStr(x))
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If i = UBound(aResponseCount) Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .NumberFormat = "0"
                                            .FormulaR1C1 = aResponseCount(i)
                                        End With
                                        range = oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x))
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If i = UBound(aResponseCount) Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            ' The share is of weighted numeric responses, each
                                            ' counted once, so the rows add up to about 100%.
                                            .FormulaR1C1 = CStr(Math.Round(aResponseCount(i) / liTotalResponses * 100, 2)) & "%"
                                        End With

                                        x = x + 1
                                    Next
                                Case Else
                                    ' One row per child of the answers node, in document order,
                                    ' paired with slot n. Response digits must therefore number
                                    ' the answers in the same order as the XML lists them.
                                    For Each qaNode In responseNode
                                        ' A non-empty alias takes precedence over the answer text
                                        ' as the row label.
                                        If Not qaNode.SelectSingleNode("alias") Is Nothing AndAlso Not qaNode.SelectSingleNode("alias").InnerText Is Nothing AndAlso qaNode.SelectSingleNode("alias").InnerText <> "" Then
                                            sQuestionText = qaNode.SelectSingleNode("alias").InnerText
                                        Else
                                            sQuestionText = qaNode.SelectSingleNode("text").InnerText
                                        End If
                                        Dim bGood As Boolean
                                        ' An answer is highlighted when its value attribute is a
                                        ' positive number or "CORRECT" in any case. For example,
                                        ' "100" highlights while "0" or a missing value does not.
                                        If IsNumeric(qaNode.GetAttribute("value")) AndAlso qaNode.GetAttribute("value") > 0 Then
                                            bGood = True
                                        ElseIf qaNode.GetAttribute("value").ToUpper = "CORRECT" Then
                                            bGood = True
                                        Else
                                            bGood = False
                                        End If
                                        If Len(sQuestionText) > 60 Then
                                            l = Len(sQuestionText) / 60
                                            For cnt = x To x + l
                                                range = oSheet.Range("H" & CStr(cnt) & ":" & "H" & CStr(cnt))
                                                With range
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                                End With
                                                range = oSheet.Range("I" & CStr(cnt) & ":" & "I" & CStr(cnt))
                                                With range
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                End With
                                            Next
                                            range = oSheet.Range("A" & CStr(x) & ":" & "F" & CStr(x + l))
                                            x = x + l
                                        Else
                                            range = oSheet.Range("A" & CStr(x) & ":" & "F" & CStr(x))
                                        End If
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            If bGood Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .Cells.NumberFormat = "@"
                                            .FormulaR1C1 = sQuestionText
                                        End With
                                        range = oSheet.Range("I" & CStr(x) & ":" & "I" & CStr(x))
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If bGood Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .NumberFormat = "0"
                                            ' Slot n pairs with this answer because n started at 0
                                            ' or 1 to match the zero-based setting.
                                            .FormulaR1C1 = aResponseCount(n)
                                        End With
                                        range = oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x))
                                        With range
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlCenter
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If bGood Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .FormulaR1C1 = CStr(Math.Round(aResponseCount(n) / liTotalResponses * 100, 2)) & "%"
                                        End With
                                        x = x + 1
                                        n = n + 1
                                    Next
                            End Select

                            'Calculating total vote count and Percentage of response
                            range = oSheet.Range("G" & CStr(x) & ":" & "G" & CStr(x))
                            With range
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .FormulaR1C1 = CStr(DISPLAYTEXT("Tots"))
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Font.Bold = True
                            End With

                            range = oSheet.Range("I" & CStr(x) & ":" & "I" & CStr(x))
                            With range
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                Else
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                End If
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                .NumberFormat = "0"
                                .FormulaR1C1 = liTotalResponses
                            End With

                            range = oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x))
                            With range
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                Else
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                End If
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                .FormulaR1C1 = CStr(DISPLAYTEXT("100%"))
                            End With
                            ' One blank row separates the response table from the index block.
                            x = x + 2

                            Dim iNL As Integer
                            Dim iNH As Integer
                            Dim iN27 As Integer
                            ' For an anonymous question the helpers are not called and each index
                            ' cell shows the anonymous label instead. Otherwise iN27 from
                            ' ReportInfo, together with k, feeds GetNH and GetNL.
                            If Not sAnonymous Then
                                iN27 = Get27PercentOfAttendees(ReportInfo)
                                iNH = GetNH(ReportInfo, k, iN27)
                                iNL = GetNL(ReportInfo, k, iN27)
                            End If
                            ' Right alignment covers columns A to H of the five index rows, so
                            ' both the labels and the values line up on the right.
                            oSheet.Range("A" & CStr(x) & ":" & "H" & CStr(x + 4)).HorizontalAlignment = Excel.Constants.xlRight
                            range = oSheet.Range("A" & CStr(x) & ":" & "G" & CStr(x))
                            With range
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .FormulaR1C1 = CStr(DISPLAYTEXT("IndexesTop"))
                            End With
                            ' Only one of the two values reaches the cell: the anonymous label or
                            ' the iNH already computed above.
                            oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x)).FormulaR1C1 = IIf(sAnonymous, CStr(DISPLAYTEXT("(Anonymous)")), iNH)

                            x = x + 1

                            range = oSheet.Range("A" & CStr(x) & ":" & "G" & CStr(x))
                            With range
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .FormulaR1C1 = CStr(DISPLAYTEXT("IndexesBottom"))
                            End With
                            oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x)).FormulaR1C1 = IIf(sAnonymous, CStr(DISPLAYTEXT("(Anonymous)")), iNL)

                            x = x + 1

                            range = oSheet.Range("A" & CStr(x) & ":" & "G" & CStr(x))
                            With range
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .FormulaR1C1 = CStr(DISPLAYTEXT("IndexesTotal"))
                            End With

                            If sAnonymous Then
                                oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x)).FormulaR1C1 = CStr(DISPLAYTEXT("(Anonymous)"))
                            Else
                                ' GetT is called with the same iN27, k and ReportInfo here and
                                ' again for the difficulty and discrimination rows.
                                oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x)).FormulaR1C1 = GetT(iN27, k, ReportInfo)
                            End If

                            x = x + 1

                            range = oSheet.Range("A" & CStr(x) & ":" & "G" & CStr(x))
                            With range
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .FormulaR1C1 = CStr(DISPLAYTEXT("IndexesDiff"))
                            End With

                            If sAnonymous Then
                                oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x)).FormulaR1C1 = CStr(DISPLAYTEXT("(Anonymous)"))
                            Else
                                ' The difficulty value is derived from iNH, iNL and a fresh GetT
                                ' result for the same question.
                                oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x)).FormulaR1C1 = GetDifficultyIndex(iNH, iNL, GetT(iN27, k, ReportInfo))
                            End If

                            x = x + 1

                            range = oSheet.Range("A" & CStr(x) & ":" & "G" & CStr(x))
                            With range
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .FormulaR1C1 = CStr(DISPLAYTEXT("IndexesDisc"))
                            End With

                            If sAnonymous Then
                                oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x)).FormulaR1C1 = CStr(DISPLAYTEXT("(Anonymous)"))
                            Else
                                ' The discrimination value takes the same three inputs as the
                                ' difficulty row.
                                oSheet.Range("H" & CStr(x) & ":" & "H" & CStr(x)).FormulaR1C1 = GetDiscriminationIndex(iNH, iNL, GetT(iN27, k, ReportInfo))
                            End If

                            ' Three steps leave two blank rows before the next question's heading.
                            x = x + 3
                    End Select
                    ' k advances for every question that has responses, including those whose type
                    ' wrote nothing. This keeps the numbering and the helpers' question index in
                    ' step.
                    k = k + 1
                End If
            Next
        End If

        oSheet.Range("H:I").Columns.AutoFit()
        'TO display page at CentreFooter
        Try
            ' A failure while setting the footer is ignored so that the report still completes.
            oSheet.PageSetup.CenterFooter = CStr(DISPLAYTEXT("Page"))
        Catch
        End Try

        ' A custom document property records the report type text in the workbook.
        oXL.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("ResByQues"))
        ' Gridlines are hidden in the active window so that only the drawn borders frame the
        ' tables.
        oXL.ActiveWindow.DisplayGridlines = False
        'Saving the File when it is bundled Report
        If Bundled Then
            ' The .xls format is used when Excel is older than version 12 or the workbook is in
            ' compatibility mode; otherwise it is saved as .xlsx. The file name is the bundle
            ' number m_iReportBundNum.
            If Val(oXL.Version) < 12 OrElse oXL.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(oXL.Version) < 12 Then
                    ' Older Excel saves .xls by default, so no file format argument is passed.
                    oXL.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                Else
                    ' Newer Excel in compatibility mode is told the older format explicitly so the
                    ' file matches the .xls extension.
                    oXL.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                End If
            Else
                oXL.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
            End If
            ' The workbook is closed and Excel quits here. The Excel references are released below.
            oXL.ActiveWorkbook.Close()
            oXL.Quit()
        Else
            ' Excel stays open for the user, and releasing the references below does not close it.
            oXL.Visible = True 'Displaying the report
        End If

        m_frmMain.PBar.Value = 0

        ' The range, sheet and application references are released, set to Nothing and followed by
        ' GC.Collect, so the runtime's COM wrappers are cleaned up before the method returns.
        ReleaseCOMObjects(range)
        ReleaseCOMObjects(oSheet)
        ReleaseCOMObjects(oXL)

        range = Nothing
        oSheet = Nothing
        oXL = Nothing
        qaNode = Nothing
        scopeNode = Nothing
        responseNode = Nothing
        xmlR = Nothing

        GC.Collect()
        Cursor.Current = Cursors.Default
        ' The culture is restored last, after all cell text has been written.
        If bCultureChanged = True Then
            RestoreCulture()
        End If
    End Sub
#End Region
End Module
