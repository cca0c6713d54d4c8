' Builds an Excel workbook that groups a session's answered questions by standard. For each
' standard it shows per-question response tallies and an overall percent correct. The session is
' read from TPSession.xml under Path, and a load failure shows the exception and returns before
' any sheet is written. A first pass over the questions collects the distinct standard names into
' al. Then, for each name, a second pass tallies every question tagged with it, writes that
' question's rows, and adds to correct and total counts that become the percentage written back
' into the standard's header row. startRow is the one row cursor shared by every block, so blocks
' must be written strictly in order.
Imports Microsoft.Office.Interop

Partial Public Module ReportingMethods

#Region "Excel Create Reports"

    ''' <summary>
    ''' Bundled chooses how the report ends: when True the workbook is saved as a numbered file in
    ''' the Bundle folder and Excel is quit, and when False Excel is made visible and left open for
    ''' the user.
    ''' </summary>
    Public Sub ExcelOverallStandards(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' Creating the Excel instance here means every return path below must release it; the
        ' load-failure branch, the cancel branch and the normal end each do so, and the first two
        ' also quit it.
        Dim xlApp As New Excel.Application

        ' Per-question tally slots, resized for each question: for type F there are two slots
        ' (correct, other), for type H one per possible count of matched positions, and otherwise
        ' one per answer digit.
        Dim NumberOfTrues() As Integer
        ' Runs parallel to NumberOfTrues for choice questions: 1 marks the slot of a correct
        ' answer, -1 an incorrect one, and 0 a slot no answer filled.
        Dim bCorrectArray() As Integer
        Dim bHasStandards As Boolean
        Dim bIsCorrect As Boolean
        Dim bAnonymous As Boolean
        Dim bZeroBased As Boolean
        Dim bNumericResponse, bCultureChanged As Boolean
        Dim oType As String
        Dim iSeparator, iCorrectResponse As Integer
        Dim partInfo As TPReportsOther.ParticipantList
        Dim lList() As String
        ' startRow is the next sheet row to write; every block below reads it and advances it, so
        ' the vertical layout depends on the exact order of writes.
        Dim startRow, rowIncrement, currentIndex, counter, tmpNumResponses, varTimes As Integer
        Dim userIndex, standardRowStart, standardRowEnd, questionCount, correctCount, voteWeight, iWBlockCount2 As Integer
        Dim xKeywords, xBlock, xStandard, tResponse, answer, answers As System.Xml.XmlElement
        Dim docu As System.Xml.XmlDocument
        Dim tempResponse As System.Xml.XmlElement
        Dim textString, userID, uResp, keywords As String
        Dim xlRng As Microsoft.Office.Interop.Excel.Range
        Dim xlSht As Microsoft.Office.Interop.Excel.Worksheet
        Dim standard As System.Xml.XmlElement
        Dim al As System.Collections.ArrayList
        Dim sSheetname, sSheetnamedesc As String
        ' SetCulture is given the language ID of Excel's user interface, and its result is kept so
        ' RestoreCulture runs only when a change was made; all three exit paths check
        ' bCultureChanged.
        bCultureChanged = SetCulture(xlApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
        Dim sStandards As New System.Collections.ArrayList
        al = New System.Collections.ArrayList
        counter = 0
        bHasStandards = False

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        docu = New System.Xml.XmlDocument
        Try
            ' The file name is fixed and only the folder comes from Path; a missing or malformed
            ' file lands in the Catch, which shows the full exception text and unwinds Excel, the
            ' cursor and the culture before returning.
            docu.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            xlApp.Quit()
            ReleaseCOMObjects(xlApp)
            xlApp = Nothing
            docu = Nothing
            GC.Collect()
            Cursor.Current = Cursors.Default
            If bCultureChanged Then RestoreCulture()
            Exit Sub
        End Try

        xlApp.Workbooks.Add()
        sSheetname = CheckReportNameLength(DISPLAYTEXT("OAllName"))
        ' The loop covers every sheet a new workbook starts with: the first is renamed to the
        ' report name, the second and third are hidden when present, and any later sheets are left
        ' as they are.
        For index = 1 To xlApp.ActiveWorkbook.Sheets.count
            Select Case index
                Case 1
                    sSheetnamedesc = xlApp.ActiveWorkbook.Sheets(index).name
                    xlApp.ActiveWorkbook.Sheets(sSheetnamedesc).Name = sSheetname
                Case 2
                    sSheetnamedesc = xlApp.ActiveWorkbook.Sheets(index).name
                    xlApp.ActiveWorkbook.Sheets(sSheetnamedesc).Visible = False
                Case 3
                    sSheetnamedesc = xlApp.ActiveWorkbook.Sheets(index).name
                    xlApp.ActiveWorkbook.Sheets(sSheetnamedesc).Visible = False
                Case Else
            End Select
        Next
        ' For versions after 11 the compatibility checker is switched off so a later save in the
        ' older .xls format does not stop to prompt.
        If Val(xlApp.Version) > 11 Then
            xlApp.ActiveWorkbook.CheckCompatibility = False
        End If
        xlSht = xlApp.ActiveWorkbook.Sheets(sSheetname)
        ' Every cell defaults to left alignment here; the ranges written below set their own
        ' alignment where they need another.
        xlSht.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        SetExcelFontFormat(xlSht)
        ' Rows 1, 3 and 4 hold the title, session name and creation time, each merged across A to
        ' I; rows 2 and 5 stay blank and the first standard block starts at row 6.
        xlRng = xlSht.Range("A1:I1")
        With xlRng
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("OAllTitle")
            .Font.Bold = True
        End With

        xlRng = xlSht.Range("A3:I3")
        With xlRng
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With

        xlRng = xlSht.Range("A4:I4")
        With xlRng
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With
        startRow = 6

        ' Participant data is loaded from the same XML only when partInfo reports none yet; the
        ' response loop later relies on its DeviceIDList, Participant and HeaderNameHash.
        If Not partInfo.HasParticipants Then
            FillPartInfo(partInfo, docu)
        End If

        ' Names under the root standards node only switch bHasStandards on; the header rows
        ' written later come from al, which is filled from the questions themselves.
        tempResponse = docu.DocumentElement.SelectSingleNode("standards")
        If tempResponse IsNot Nothing Then
            For Each xBlock In tempResponse.ChildNodes
                If Not sStandards.Contains(xBlock.InnerText) Then
                    sStandards.Add(xBlock.InnerText)
                    bHasStandards = True
                End If
            Next
        End If

        ' tempResponse now holds the questions node and keeps it for the rest of the method. al
        ' gathers each distinct non-empty standard name, in first-seen order, from questions that
        ' have at least one response.
        tempResponse = docu.DocumentElement.SelectSingleNode("questions")
        If tempResponse IsNot Nothing Then
            For Each xBlock In tempResponse.ChildNodes
                ' Each question must have a responses child; one with no response nodes adds no
                ' standard name here and is skipped again in the second pass.
                If xBlock.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                    standard = xBlock.SelectSingleNode("standards")
                    If standard IsNot Nothing Then
                        For Each xStandard In standard.ChildNodes
                            If xStandard.InnerText IsNot Nothing AndAlso xStandard.InnerText <> "" Then
                                If Not al.Contains(xStandard.InnerText) Then
                                    al.Add(xStandard.InnerText)
                                    counter += 1
                                    bHasStandards = True
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' The progress bar restarts at zero and is driven by currentIndex, which counts only the
        ' questions shown under the current standard.
        m_frmMain.PBar.Value = 0
        currentIndex = 0
        ' When the only standards found are in the root list, al is empty, so this loop writes no
        ' blocks and the NoStds row is not written either.
        If bHasStandards AndAlso tempResponse IsNot Nothing Then
            ' counter, which only counted names in the first pass, becomes the index into al.
            ' correctCount, varTimes and currentIndex restart here, so each standard's percentage
            ' and question numbering stand alone.
            For counter = 0 To al.Count - 1
                correctCount = 0
                varTimes = 0
                currentIndex = 0
                ' The header row gets the bare standard name as a placeholder; standardRowStart
                ' remembers it so the percentage can be written over it once all its questions are
                ' tallied.
                xlRng = xlSht.Range("A" & startRow & ":" & "I" & startRow)
                standardRowStart = startRow
                standardRowEnd = startRow
                xlRng.HorizontalAlignment = Excel.Constants.xlLeft
                xlRng.Merge()
                xlRng.FormulaR1C1 = al(counter)
                xlRng.Font.Bold = True
                xlRng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                xlRng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                xlRng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                xlRng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                xlRng.Interior.ColorIndex = 24
                ' Advancing two rows leaves one blank row between the header and the first
                ' question.
                startRow += 2
                ' The maximum is reset for each standard from the count attribute on the questions
                ' node; a missing attribute gives Val of an empty string, which is zero.
                questionCount = Val(tempResponse.GetAttribute("count"))
                m_frmMain.PBar.Maximum = questionCount
                ' DoEvents lets a cancel click be processed. On cancel the flag is cleared so the
                ' next report is not stopped, the workbook is closed without saving, and
                ' everything is unwound as on the normal exit.
                Application.DoEvents()
                If m_bCancelReport Then
                    m_bCancelReport = False
                    xlApp.ActiveWorkbook.Close(False)
                    xlApp.Quit()
                    m_frmMain.PBar.Value = 0
                    ReleaseCOMObjects(xlRng)
                    ReleaseCOMObjects(xlSht)
                    ReleaseCOMObjects(xlApp)
                    xlRng = Nothing
                    xlSht = Nothing
                    xlApp = Nothing
                    tempResponse = Nothing
                    answers = Nothing
                    xBlock = Nothing
                    standard = Nothing
                    docu = Nothing
                    GC.Collect()
                    Cursor.Current = Cursors.Default
                    If bCultureChanged Then RestoreCulture()
                    Exit Sub
                End If

                ' Every question is revisited for each standard, so a question tagged with two
                ' standards appears, and is tallied, under both.
                For Each xBlock In tempResponse.ChildNodes
                    If xBlock.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                        oType = xBlock.GetAttribute("type")
                        ' zerobased decides whether the first answer maps to slot 0 or slot 1,
                        ' both when marking correct answers and when printing answer rows; a
                        ' missing or empty attribute means slot 1.
                        If xBlock.HasAttribute("zerobased") AndAlso xBlock.GetAttribute("zerobased") <> "" Then
                            bZeroBased = CBool(xBlock.GetAttribute("zerobased"))
                        Else
                            bZeroBased = False
                        End If

                        ' A missing attribute reads as an empty string, which CBool cannot
                        ' convert, so the Catch turns it into False; numericresponse is handled
                        ' the same way.
                        Try
                            bAnonymous = CBool(xBlock.GetAttribute("anonymous"))
                        Catch ex As Exception
                            bAnonymous = False
                        End Try
                        Try
                            bNumericResponse = CBool(xBlock.GetAttribute("numericresponse"))
                        Catch ex As Exception
                            bNumericResponse = False
                        End Try

                        ' For fill-in questions only the text after the last comma of the keywords
                        ' node is kept, then split on semicolons. For "x,a;b" the lists are "a;b"
                        ' and {"a","b"}; with no comma LastIndexOf gives -1, so the whole text is
                        ' kept.
                        If oType = "F" Then
                            xKeywords = xBlock.SelectSingleNode("keywords")
                            keywords = xKeywords.InnerText.Substring(xKeywords.InnerText.LastIndexOf(",") + 1)
                            lList = keywords.Split(CChar(";"))
                        End If
                        Try
                            ' Setting a value outside the bar's range throws, and that exception
                            ' is swallowed so the report carries on.
                            m_frmMain.PBar.Value = currentIndex
                        Catch
                        End Try
                        ' bHasStandards is reused from here on to mean that the current question
                        ' carries the current standard, found by an exact text match against
                        ' al(counter).
                        bHasStandards = False
                        standard = xBlock.SelectSingleNode("standards")
                        If standard IsNot Nothing Then
                            For Each xStandard In standard.ChildNodes
                                If xStandard.InnerText = al(counter) Then
                                    bHasStandards = True
                                    Exit For
                                End If
                            Next
                        End If

                        Application.DoEvents()

                        ' Get Question text and alter if necessary
                        If bHasStandards Then
                            tmpNumResponses = 0
                            ' Vertical tabs are dropped and tabs become two spaces before the text
                            ' goes into a cell.
                            textString = Replace(xBlock.SelectSingleNode("text").InnerText, vbVerticalTab, "")
                            textString = Replace(textString, vbTab, "  ")

                            ' Types E, M and W get only their text row with a type label and no
                            ' tally, so they add nothing to varTimes and do not change the
                            ' standard's percentage.
                            Select Case oType
                                Case "E", "M", "W"
                                    Select Case Trim(oType)
                                        Case "E"
                                            textString = textString & " " & DISPLAYTEXT("Essay")
                                        Case "M"
                                            textString = textString & " " & DISPLAYTEXT("Moment")
                                        Case "W"
                                            textString = textString & " " & DISPLAYTEXT("Wager")
                                        Case "Q"
                                            textString += " " & DISPLAYTEXT("MultChoice")
                                    End Select
                                    ' Text over 90 characters gets extra merged rows, one per 90
                                    ' characters. The Double quotient is rounded on assignment to
                                    ' Integer, so 200 characters give 2.22, rounded to 2, and the
                                    ' range spans three rows.
                                    If Len(textString) > 90 Then
                                        rowIncrement = (Len(textString) / 90)
                                        xlRng = xlSht.Range("B" & startRow & ":" & "I" & startRow + rowIncrement)
                                        startRow += rowIncrement
                                    Else
                                        xlRng = xlSht.Range("B" & startRow & ":" & "I" & startRow)
                                    End If
                                    With xlRng
                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .Font.Bold = True
                                        .WrapText = True
                                        .MergeCells = False
                                        .Merge()
                                        .FormulaR1C1 = (currentIndex + 1) & ".)  " & textString
                                    End With
                                    startRow += 2
                                ' A question with an empty type writes nothing, but currentIndex
                                ' still advances below, so the next question's number skips one.
                                Case ""
                                Case Else
                                    answers = xBlock.SelectSingleNode("answers")
                                    ' Add Response Type to Question Text
                                    If oType = "F" Then
                                        If bNumericResponse Then
                                            textString += " " & DISPLAYTEXT("NumericResponse")
                                        Else
                                            textString = textString & " " & DISPLAYTEXT("FillBlank")
                                        End If
                                        ' Fill-in questions need only two slots: 0 for responses
                                        ' judged correct and 1 for all others.
                                        ReDim NumberOfTrues(1)
                                    Else
                                        If oType = "H" Then
                                            textString += " " & DISPLAYTEXT("Matching")
                                        End If
                                        ' The arrays get one slot more than the answer count, so
                                        ' indexes 0 to count are valid whether answers start at 0
                                        ' or 1.
                                        ReDim NumberOfTrues(Val(answers.GetAttribute("count")))
                                        ReDim bCorrectArray(UBound(NumberOfTrues))
                                        If bZeroBased Then
                                            iSeparator = 0
                                        Else
                                            iSeparator = 1
                                        End If
                                        ' An answer whose value passes the numeric test or reads
                                        ' CORRECT in any case is marked 1, and any other is marked
                                        ' -1, in the slot given by iSeparator.
                                        For Each tResponse In answers
                                            If IsNumeric(tResponse.GetAttribute("value")) AndAlso Val(CDbl(tResponse.GetAttribute("value")) > 0) Then  'Val used to ignore things that start with letters
                                            ElseIf tResponse.GetAttribute("value").ToUpper <> "CORRECT" Then
                                                bCorrectArray(iSeparator) = -1
                                                GoTo skipIsCorrect2
                                            End If
                                            bCorrectArray(iSeparator) = 1
skipIsCorrect2:
                                            iSeparator += 1
                                            ' After index 9 the slot wraps to 0, so with one-based
                                            ' answers a tenth answer is marked in slot 0, the same
                                            ' slot a response digit 0 reaches.
                                            If iSeparator = 10 Then
                                                iSeparator = 0
                                            End If
                                        Next
                                    End If

                                    ' Only nodes named response are tallied. A response counts
                                    ' when the question is anonymous or when the participant found
                                    ' by the id, with leading zeros trimmed, is marked as
                                    ' attended.
                                    For Each tResponse In xBlock.SelectSingleNode("responses")
                                        If tResponse.Name = "response" Then
                                            uResp = tResponse.InnerText
                                            userID = TPReportsOther.LTrimZeros(tResponse.GetAttribute("id"))
                                            userIndex = partInfo.DeviceIDList.IndexOf(userID)
                                            If bAnonymous OrElse partInfo.Participant(userIndex).Attended Then
                                                ' Apart from fill-in questions, non-numeric
                                                ' responses are not tallied; the jump still passes
                                                ' through the slot-10 copy below.
                                                If Not IsNumeric(uResp) AndAlso oType <> "F" Then
                                                    GoTo skipNonnumeric
                                                End If
                                                ' The vote weight comes from the participant's field
                                                ' under the VoteWeight header. Val of "3" gives 3,
                                                ' while an empty or non-numeric field gives 0, which
                                                ' falls back to 1, as does any case with no
                                                ' participant data.
                                                If partInfo.HasParticipants Then
                                                    If userIndex <> -1 Then
                                                        If partInfo.HeaderNameHash.ContainsKey(DISPLAYTEXT("VoteWeight")) Then
                                                            voteWeight = Val(partInfo.Participant(userIndex).Pfields(partInfo.HeaderNameHash(DISPLAYTEXT("VoteWeight"))))
                                                            If voteWeight = 0 Then
                                                                voteWeight = 1
                                                            End If
                                                        Else
                                                            voteWeight = 1
                                                        End If
                                                    Else
                                                        voteWeight = 1
                                                    End If
                                                Else
                                                    voteWeight = 1
                                                End If

                                                Select Case oType
                                                    ' For fill-in questions, a response is correct when
                                                    ' it matches the keyword list or passes the numeric
                                                    ' check. The slots go up by one, while correctCount
                                                    ' and tmpNumResponses add the weight.
                                                    Case "F"
                                                        If bAnonymous OrElse partInfo.Participant(userIndex).Attended Then
                                                            bIsCorrect = CheckKeywords(lList, uResp) OrElse CheckNumericResponse(uResp, lList)
                                                        Else
                                                            bIsCorrect = False
                                                        End If
                                                        If bAnonymous OrElse partInfo.Participant(userIndex).Attended Then
                                                            If bIsCorrect Then
                                                                correctCount += voteWeight
                                                                NumberOfTrues(0) += 1
                                                            Else
                                                                NumberOfTrues(1) += 1
                                                            End If
                                                            tmpNumResponses += voteWeight
                                                        End If

                                                    Case "H"
                                                        iSeparator = 0
                                                        ' Replacing "10" with "0" leaves each key entry a
                                                        ' single character, so it can be compared with one
                                                        ' digit of the response.
                                                        lList = Split(xBlock.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")

                                                        ' Each response digit is compared with the key at
                                                        ' the same position. With keys "2;1;3", "213"
                                                        ' matches all three positions and "231" matches only
                                                        ' the first, so slot 3 or slot 1 goes up by one.
                                                        For iCorrectResponse = 1 To Len(uResp)
                                                            If IsNumeric(uResp) AndAlso lList(iCorrectResponse - 1) = Mid(uResp, iCorrectResponse, 1) Then
                                                                iSeparator += 1
                                                            End If
                                                        Next
                                                        ' Matching responses are counted one each, without
                                                        ' the vote weight, and correctCount is left for the
                                                        ' summary step after the rows are printed.
                                                        If IsNumeric(uResp) Then
                                                            NumberOfTrues(iSeparator) += 1
                                                            tmpNumResponses += 1
                                                        End If
                                                    ' Each digit of the response is a chosen answer. For
                                                    ' "13" at weight 2, slots 1 and 3 each gain 2 and
                                                    ' tmpNumResponses gains 4, and correctCount gains 2
                                                    ' for each digit whose slot is marked correct.
                                                    Case Else
                                                        For iSeparator = 1 To Len(uResp)
                                                            If bAnonymous OrElse partInfo.Participant(userIndex).Attended Then
                                                                NumberOfTrues(Val(Mid(uResp, iSeparator, 1))) = NumberOfTrues(Val(Mid(uResp, iSeparator, 1))) + voteWeight
                                                                If bCorrectArray(CInt(Mid(uResp, iSeparator, 1))) > 0 Then
                                                                    correctCount += voteWeight
                                                                End If
                                                                tmpNumResponses += voteWeight
                                                            End If
                                                        Next
                                                End Select
skipNonnumeric:
                                                ' When there are more than ten slots, slot 10 is
                                                ' kept equal to slot 0 after every response, so a
                                                ' tenth answer read from slot 10 shows the count for
                                                ' digit 0.
                                                If UBound(NumberOfTrues) > 9 Then
                                                    NumberOfTrues(10) = NumberOfTrues(0)
                                                End If
                                            End If
                                        End If
                                    Next

                                    ' The question text is written only after tallying, using the
                                    ' same 90-character row rule as the E, M and W branch.
                                    If Len(textString) > 90 Then
                                        rowIncrement = (Len(textString) / 90)
                                        xlRng = xlSht.Range("B" & startRow & ":" & "I" & startRow + rowIncrement)
                                        startRow += rowIncrement
                                    Else
                                        xlRng = xlSht.Range("B" & startRow & ":" & "I" & startRow)
                                    End If

                                    With xlRng
                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .Font.Bold = True
                                        .WrapText = True
                                        .MergeCells = False
                                        .Merge()
                                        .FormulaR1C1 = (currentIndex + 1) & ".)  " & textString
                                    End With
                                    startRow = startRow + 1

                                    ' The two-row column header sits over H and I: a merged Resps
                                    ' caption, then the percentage caption in H and the count
                                    ' caption in I.
                                    xlRng = xlSht.Range("H" & startRow & ":" & "I" & startRow)
                                    With xlRng
                                        .HorizontalAlignment = Excel.Constants.xlCenter
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .Merge()
                                        .FormulaR1C1 = DISPLAYTEXT("Resps")
                                        .Font.Bold = True
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                                    End With
                                    startRow = startRow + 1
                                    xlRng = xlSht.Range("H" & startRow & ":" & "H" & startRow)
                                    With xlRng
                                        .HorizontalAlignment = Excel.Constants.xlCenter
                                        .FormulaR1C1 = "(" & DISPLAYTEXT("Perc") & ")"
                                        .Font.Bold = True
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                    End With

                                    xlRng = xlSht.Range("I" & startRow & ":" & "I" & startRow)
                                    With xlRng
                                        .HorizontalAlignment = Excel.Constants.xlCenter
                                        .FormulaR1C1 = "(" & DISPLAYTEXT("Cnt") & ")"
                                        .Font.Bold = True
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                    End With
                                    startRow += 1

                                    ' This start index is needed only by the answer-row branch,
                                    ' which reads slots in answer order; the F and H branches set
                                    ' iSeparator in their own loops.
                                    If bZeroBased Then
                                        iSeparator = 0
                                    Else
                                        iSeparator = 1
                                    End If

                                    Select Case oType
                                        Case "F"
                                            For iSeparator = 0 To UBound(NumberOfTrues)
                                                If Len(keywords) > 60 Then
                                                    rowIncrement = (Len(keywords) / 60)
                                                    For iWBlockCount2 = startRow To startRow + rowIncrement
                                                        xlRng = xlSht.Range("H" & iWBlockCount2 & ":" & "H" & iWBlockCount2)
                                                        With xlRng
                                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                        End With
                                                        xlRng = xlSht.Range("I" & iWBlockCount2 & ":" & "I" & iWBlockCount2)
                                                        With xlRng
                                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                        End With
                                                    Next
                                                    xlRng = xlSht.Range("B" & startRow & ":" & "F" & startRow + rowIncrement)
                                                    startRow += rowIncrement
                                                Else
                                                    xlRng = xlSht.Range("B" & startRow & ":" & "F" & startRow)
                                                End If
                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    ' Slot 0 is the correct row and shows either the
                                                    ' formatted numeric answer or the keyword text in
                                                    ' the highlight style; slot 1 is labelled as other
                                                    ' responses.
                                                    If iSeparator = 0 Then
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.Color = RGB(73, 205, 63)
                                                        If bNumericResponse Then
                                                            .FormulaR1C1 = ReturnFormattedNumericResponseString2(lList)
                                                        Else
                                                            .FormulaR1C1 = DISPLAYTEXT("KeyWds") & ": " & keywords
                                                        End If
                                                    Else
                                                        .Font.Color = 4
                                                        .FormulaR1C1 = DISPLAYTEXT("RespOther") & ": "
                                                    End If
                                                End With
                                                xlRng = xlSht.Range("I" & startRow & ":" & "I" & startRow)
                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    If iSeparator = 0 Then
                                                        ' MOD 4.3.5b; and make this .Font.bold, .Font.italic, .Font.Color = rgb(73,205,63)
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.Color = RGB(73, 205, 63)
                                                        .FormulaR1C1 = NumberOfTrues(iSeparator)
                                                    Else
                                                        .Font.Color = 4
                                                        .FormulaR1C1 = NumberOfTrues(iSeparator)
                                                    End If
                                                End With
                                                xlRng = xlSht.Range("H" & startRow & ":" & "H" & startRow)
                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    If iSeparator = 0 Then
                                                        ' MOD 4.3.5b; and make this .Font.bold, .Font.italic, .Font.Color = rgb(73,205,63)
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.Color = RGB(73, 205, 63)
                                                        ' The percentage is the slot count over
                                                        ' tmpNumResponses, rounded to two places; 3 of 4
                                                        ' gives 75%.
                                                        .FormulaR1C1 = Math.Round((NumberOfTrues(iSeparator) / tmpNumResponses) * 100, 2) & "%"
                                                    Else
                                                        .FormulaR1C1 = Math.Round((NumberOfTrues(iSeparator) / tmpNumResponses) * 100, 2) & "%"
                                                    End If
                                                End With
                                                startRow += 1
                                            Next
                                        Case "H"
                                            ' Rows run from full matches down to none, each
                                            ' labelled with matched over total positions, and the
                                            ' full-match row is highlighted.
                                            For iSeparator = UBound(NumberOfTrues) To 0 Step -1
                                                xlRng = xlSht.Range("B" & startRow & ":" & "F" & startRow)
                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    If iSeparator = UBound(NumberOfTrues) Then
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.ColorIndex = 50
                                                    End If
                                                    ' The cell is set to text format so the "n/m" part
                                                    ' stays exactly as written.
                                                    .Cells.NumberFormat = "@"
                                                    .FormulaR1C1 = DISPLAYTEXT("ResQuesMatched") & " " & iSeparator & "/" & UBound(NumberOfTrues)
                                                End With
                                                xlRng = xlSht.Range("I" & startRow & ":" & "I" & startRow)
                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    If iSeparator = UBound(NumberOfTrues) Then
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.ColorIndex = 50
                                                    End If
                                                    .FormulaR1C1 = NumberOfTrues(iSeparator)
                                                End With

                                                xlRng = xlSht.Range("H" & startRow & ":" & "H" & startRow)
                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    If iSeparator = UBound(NumberOfTrues) Then
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.ColorIndex = 50
                                                    End If
                                                    ' Note change from example; added % symbol
                                                    .FormulaR1C1 = Math.Round((NumberOfTrues(iSeparator) / tmpNumResponses) * 100, 2) & "%"
                                                End With
                                                startRow += 1
                                            Next
                                            ' The number of fully matched responses becomes this
                                            ' question's correct count, which is why the H branch
                                            ' of the tally loop leaves correctCount alone.
                                            correctCount = correctCount + NumberOfTrues(UBound(NumberOfTrues))
                                        Case Else
                                            For Each answer In answers
                                                textString = answer.SelectSingleNode("text").InnerText
                                                ' Here a value is correct when Val reads it as
                                                ' positive or it reads CORRECT in any case.
                                                ' bIsCorrect only controls the highlight; the tally
                                                ' for the standard was already taken from
                                                ' bCorrectArray.
                                                If IsNumeric(answer.GetAttribute("value")) AndAlso Val(answer.GetAttribute("value")) > 0 Then    'Val() used to ignore things that start with letters
                                                ElseIf answer.GetAttribute("value").ToUpper <> "CORRECT" Then
                                                    bIsCorrect = False
                                                    GoTo skipIsCorrect
                                                End If
                                                bIsCorrect = True
skipIsCorrect:
                                                If Len(textString) > 60 Then
                                                    rowIncrement = (Len(textString) / 60)
                                                    For iWBlockCount2 = startRow To startRow + rowIncrement
                                                        xlRng = xlSht.Range("H" & iWBlockCount2 & ":" & "H" & iWBlockCount2)
                                                        With xlRng
                                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                        End With
                                                        xlRng = xlSht.Range("I" & iWBlockCount2 & ":" & "I" & iWBlockCount2)
                                                        With xlRng
                                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                        End With
                                                    Next
                                                    xlRng = xlSht.Range("B" & startRow & ":" & "F" & startRow + rowIncrement)
                                                    startRow += rowIncrement
                                                Else
                                                    xlRng = xlSht.Range("B" & startRow & ":" & "F" & startRow)
                                                End If

                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    If bIsCorrect = True Then
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.Color = RGB(73, 205, 63)
                                                    End If
                                                    .Cells.NumberFormat = "@"
                                                    .FormulaR1C1 = textString
                                                End With
                                                xlRng = xlSht.Range("I" & startRow & ":" & "I" & startRow)
                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    If bIsCorrect = True Then
                                                        ' MOD 4.3.5b; and make this .Font.bold, .Font.italic, .Font.Color = rgb(73,205,63)
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.Color = RGB(73, 205, 63)
                                                    End If
                                                    ' iSeparator walks the slots in answer order from
                                                    ' the start set above. Each answer advances it
                                                    ' without wrapping, so a tenth one-based answer
                                                    ' reads slot 10, which mirrors slot 0.
                                                    .FormulaR1C1 = NumberOfTrues(iSeparator)
                                                End With
                                                xlRng = xlSht.Range("H" & startRow & ":" & "H" & startRow)
                                                With xlRng
                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    If bIsCorrect = True Then
                                                        ' MOD 4.3.5b; and make this .Font.bold, .Font.italic, .Font.Color = rgb(73,205,63)
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.Color = RGB(73, 205, 63)
                                                    End If
                                                    ' The percentage comes from the same slot as the
                                                    ' count: 3 of 8 responses gives 37.5%.
                                                    .FormulaR1C1 = Math.Round((NumberOfTrues(iSeparator) / tmpNumResponses) * 100, 2) & "%"
                                                End With
                                                startRow += 1
                                                iSeparator += 1
                                            Next
                                    End Select
                                    ' The totals row puts its caption in G, the response total in
                                    ' I, and the fixed 100% text in H.
                                    xlRng = xlSht.Range("G" & startRow & ":" & "G" & startRow)
                                    With xlRng
                                        .HorizontalAlignment = Excel.Constants.xlCenter
                                        .FormulaR1C1 = DISPLAYTEXT("Tots")
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                        .Font.Bold = True
                                    End With
                                    xlRng = xlSht.Range("I" & startRow & ":" & "I" & startRow)
                                    With xlRng
                                        .HorizontalAlignment = Excel.Constants.xlRight
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                        .FormulaR1C1 = tmpNumResponses
                                    End With

                                    xlRng = xlSht.Range("H" & startRow & ":" & "H" & startRow)
                                    With xlRng
                                        .HorizontalAlignment = Excel.Constants.xlRight
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                                        .FormulaR1C1 = DISPLAYTEXT("100%")
                                    End With

                                    ' Three rows are skipped, leaving two blank rows before the
                                    ' next question.
                                    startRow += 3
                            End Select
                            ' currentIndex numbers the questions and moves the progress bar, and
                            ' varTimes collects each question's response total as the denominator
                            ' of the standard's percentage.
                            currentIndex += 1
                            varTimes += tmpNumResponses
                        End If
                    End If
                Next
                ' standardRowStart and standardRowEnd are the same row, so this overwrites the
                ' placeholder header with the name and percentage; correctCount 6 over varTimes 8
                ' gives "= 75%".
                xlRng = xlSht.Range("A" & standardRowStart & ":" & "I" & standardRowEnd)
                With xlRng
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    Try
                        ' When no counted responses were gathered, the zero-percent text is
                        ' written instead of dividing; any failure while building the text also
                        ' falls back to it.
                        If varTimes = 0 Then
                            .FormulaR1C1 = al(counter) & " = " & DISPLAYTEXT("0%")
                        Else
                            .FormulaR1C1 = al(counter) & " = " & Math.Round((correctCount / varTimes) * 100, 2) & "%"
                        End If
                    Catch
                        .FormulaR1C1 = DISPLAYTEXT("0%")
                    End Try
                    .Font.Bold = True
                End With
            Next
        Else
            ' Row 7 carries the no-standards notice, one row below where the first standard block
            ' would have started.
            xlRng = xlSht.Range("A7:I7")
            With xlRng
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("NoStds")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If


        ' A failure setting the footer is ignored so the report is still saved or shown.
        Try
            xlSht.PageSetup.CenterFooter = DISPLAYTEXT("Page")
        Catch ex As Exception
        End Try

        ' The report type is recorded as a custom document property named by the TurnRepType text,
        ' with the report name as its value.
        xlApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("OAllName"))
        xlApp.ActiveWindow.DisplayGridlines = False
        ' The bundle file is named by m_iReportBundNum under USERAPPDATA\Bundle, and the workbook
        ' is then closed and Excel quit, since no user sees this instance.
        If Bundled Then
            ' Excel before version 12 saves in its default .xls format. A newer Excel in
            ' compatibility mode saves as .xls in the xlExcel8 format, and otherwise the file is
            ' .xlsx.
            If Val(xlApp.Version) < 12 OrElse xlApp.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(xlApp.Version) < 12 Then
                    xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSaveAsAccessMode.xlNoChange)
                Else
                    xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSaveAsAccessMode.xlNoChange)
                End If
            Else
                xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSaveAsAccessMode.xlNoChange)
            End If
            xlApp.ActiveWorkbook.Close()
            xlApp.Quit()
        Else
            xlApp.Visible = True
        End If
        ' Cleanup runs on both endings. When the report was shown, Excel stays open for the user,
        ' and only this method's references to it are released.
        m_frmMain.PBar.Value = 0
        ReleaseCOMObjects(xlRng)
        ReleaseCOMObjects(xlSht)
        ReleaseCOMObjects(xlApp)
        xlRng = Nothing
        xlSht = Nothing
        xlApp = Nothing
        tempResponse = Nothing
        answers = Nothing
        xBlock = Nothing
        standard = Nothing
        docu = Nothing
        ' Dropping the references and forcing a collection lets the runtime free the COM wrappers,
        ' so no managed reference keeps the Excel process alive.
        GC.Collect()
        Cursor.Current = Cursors.Default
        If bCultureChanged Then RestoreCulture()
    End Sub

#End Region


End Module
