' Builds an Excel worksheet that shows, question by question, how a session's responses were
' spread across the answers. The session is read from TPSession.xml in the given folder.
' ExcelResByQues drives one Excel instance through COM. It adds a workbook and writes a header
' block. Then, for each question that has responses, it adds weighted tallies into an array and
' writes the question text, one row per answer with a percentage and a count, and a totals row.
' State shared with the rest of the program is read during the loop: the cancel flag, the progress
' bar, the right-to-left flag and the participant list. The workbook is either saved into the
' bundle folder and closed, or left open in Excel, and every exit path restores the culture and
' resets the cursor.
Imports System.Data.OleDb
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports AlbeLio.TPReportsOther
Imports System.Runtime.InteropServices

Partial Public Module ReportingMethods

#Region "Excel Bundling Methods"

#Region "Individual Reports"

    Public Sub ExcelResByQues(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim iRowNum, i, iExtraRows, iNumResps As Integer
        Dim xlApp As New Microsoft.Office.Interop.Excel.Application
        ' SetCulture receives Excel's UI language ID, and its Boolean result decides whether
        ' RestoreCulture must run. Each of the three exit paths (XML load failure, user cancel,
        ' normal end) checks this flag, so a new exit path must do the same.
        Dim bCultureChanged As Boolean = SetCulture(xlApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
        Dim pList As TPReportsOther.ParticipantList
        Dim xmlSession As New Xml.XmlDocument
        ' lngIDs is the per-question tally array, resized for each question type further down.
        ' strArray holds the split priority weights and is only refilled when a question has
        ' priority ranking switched on.
        Dim lngIDs() As Long, strArray(0) As String
        ' The wait cursor stays on for the whole build and is reset to Default on every exit path.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            ' If the load fails, the exception text is shown in a message box, Excel is quit and
            ' the method returns.
            xmlSession.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            ' On a load failure nothing has been written yet, so the unused Excel instance is shut
            ' down and released here before the early return.
            Language.TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            xlApp.Quit()
            ReleaseCOMObjects(xlApp)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If bCultureChanged = True Then RestoreCulture()
            Exit Sub
        End Try

        Dim shtname, shtnumname, shtmapname As String
        Dim iBorderRow As Integer
        Dim reportTermSeries As String
        With xlApp
            ' The new workbook's default sheets are adjusted next: the first is renamed to the
            ' report name and the second and third are hidden, so only the report sheet shows.
            .Workbooks.Add()

            reportTermSeries = CheckReportNameLength(Language.DISPLAYTEXT("ResByQues"))

            ' The loop only touches as many sheets as the new workbook actually has. If Excel
            ' creates a single sheet, cases 2 and 3 never run and shtnumname and shtmapname stay
            ' unset.
            For i = 1 To .ActiveWorkbook.Sheets.Count
                Select Case i
                    Case 1
                        shtname = CStr(.ActiveWorkbook.Sheets(i).name)
                        .ActiveWorkbook.Sheets(shtname).Name = reportTermSeries
                    Case 2
                        shtnumname = CStr(.ActiveWorkbook.Sheets(i).name)
                        .ActiveWorkbook.Sheets(shtnumname).Visible = False
                    Case 3
                        shtmapname = CStr(.ActiveWorkbook.Sheets(i).name)
                        .ActiveWorkbook.Sheets(shtmapname).Visible = False
                End Select
            Next
            ' Val reads the leading number of the version string, for example "16.0" gives 16.
            ' Only versions above 11 have the CheckCompatibility property, and turning it off
            ' stops the compatibility checker from prompting when the workbook is saved in the
            ' older .xls format.
            If Val(.Version) > 11 Then .ActiveWorkbook.CheckCompatibility = False
        End With
        Dim xls As Excel.Worksheet = xlApp.ActiveWorkbook.Sheets(reportTermSeries)

        ' Sets the default alignment of every cell on the sheet from the right-to-left flag; later
        ' ranges override it where needed.
        If frmMain.m_bRightToLeft = False Then
            xls.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        Else
            xls.Cells.HorizontalAlignment = Excel.Constants.xlRight
        End If
        ' SetExcelFontFormat is applied to the whole sheet before any text is written, so later
        ' per-range font settings such as bold take priority over it.
        SetExcelFontFormat(xls)
        Dim rg As Excel.Range
        With xls

            ' The title goes across A1:I1, the full width of the report's columns, so it is
            ' centered over the whole table.
            rg = xls.Range("A1:I1")
            With rg
                .HorizontalAlignment = Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("ResQuesTitle")
                .Font.Bold = True
            End With

            rg = xls.Range("A3:I3")
            With rg
                If frmMain.m_bRightToLeft = False Then
                    .HorizontalAlignment = Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Excel.Constants.xlRight
                End If
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With

            rg = xls.Range("A4:I4")
            With rg
                If frmMain.m_bRightToLeft = False Then
                    .HorizontalAlignment = Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Excel.Constants.xlRight
                End If
                .Merge()
                ' The Created line uses the local machine's short date and time formats, which
                ' follow the culture active at this point.
                .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With
            ' Row 5 is left empty, and every question block starts at row 6 or below.
            iRowNum = 6
        End With

        ' The participant list is filled from the session XML only when it has no participants
        ' yet; it supplies the VoteWeight values looked up for each response below.
        If pList.HasParticipants = False Then
            FillPartInfo(pList, xmlSession)
        End If

        ' When the session has no questions element, the loop is skipped and the workbook keeps
        ' only the header block.
        Dim cNode As XmlElement = xmlSession.DocumentElement.SelectSingleNode("questions")
        Dim elem, resp, hdr As XmlElement, tval As String
        Dim iResps As Long, tweight As Long
        Dim elementval As String
        m_frmMain.PBar.Value = 0
        Dim iQuesCount As Integer = 0
        Dim dblWeight As Double, iStartRepNum As Integer, k As Integer
        Dim strResp As String
        Dim bCorrect, bZeroBased, bNumericResp, DoWeights As Boolean

        Dim m_arrKeyValues() As String
        Dim strKeywords As String
        If Not cNode Is Nothing Then
            ' The count attribute sets the progress bar's maximum. The bar is then advanced by
            ' iQuesCount, which counts only questions that have responses, so the bar may not
            ' reach its maximum.
            iNumResps = Val(cNode.GetAttribute("count"))
            m_frmMain.PBar.Maximum = iNumResps
            For Each elem In cNode.ChildNodes
                ' Questions with no response children produce no output and do not advance the
                ' question number.
                If elem.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                    ' A missing or empty zerobased attribute means answer numbers start at 1.
                    ' Otherwise CBool parses it, so a value CBool cannot parse raises an exception
                    ' here.
                    If elem.HasAttribute("zerobased") Then
                        If elem.GetAttribute("zerobased") = "" Then
                            bZeroBased = False
                        Else
                            bZeroBased = CBool(elem.GetAttribute("zerobased"))
                        End If
                    Else
                        bZeroBased = False
                    End If


                    ' GetAttribute returns an empty string for a missing attribute, and CBool of
                    ' an empty string throws, so a missing priorityranking or numericresponse
                    ' attribute ends up as False through the Catch blocks.
                    Try
                        DoWeights = CBool(elem.GetAttribute("priorityranking"))

                        If DoWeights = True Then
                            ' The weights are kept as strings in order of rank position; entry k -
                            ' 1 is later applied to the k-th digit of the reversed response.
                            strArray = Split(elem.GetAttribute("priorityweights"), ",")
                        End If

                    Catch ex As Exception
                        DoWeights = False
                    End Try
                    Try
                        bNumericResp = CBool(elem.GetAttribute("numericresponse"))
                    Catch ex As Exception
                        bNumericResp = False
                    End Try
                    Try
                        ' The cancel flag is checked once per question, before that question is
                        ' written. On cancel the flag is reset for the next report, the workbook
                        ' is closed without saving and Excel is quit. Objects are released and the
                        ' culture is restored as on the normal path. Any exception inside this
                        ' block is swallowed by the empty Catch.
                        If m_bCancelReport = True Then
                            m_bCancelReport = False

                            xlApp.ActiveWorkbook.Close(False)
                            xlApp.Quit()

                            m_frmMain.PBar.Value = 0
                            ReleaseCOMObjects(rg)
                            ReleaseCOMObjects(xls)
                            ReleaseCOMObjects(xlApp)
                            rg = Nothing
                            xls = Nothing
                            xlApp = Nothing
                            cNode = Nothing
                            hdr = Nothing
                            elem = Nothing
                            resp = Nothing
                            xmlSession = Nothing

                            GC.Collect()
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            If bCultureChanged = True Then
                                RestoreCulture()
                            End If

                            Exit Sub
                        Else

                            m_frmMain.PBar.Value = iQuesCount
                        End If
                    Catch

                    End Try
                    ' Lets the form repaint and handle input between questions. A cancel made
                    ' during this call is acted on at the next question's check.
                    System.Windows.Forms.Application.DoEvents()
                    iResps = 0

                    Dim strv As String
                    ' Vertical-tab characters are stripped from the question text and tabs become
                    ' two spaces before the text goes into a cell.
                    strv = Replace(elem.SelectSingleNode("text").InnerText, ChrW(&HB) & "", "")
                    strv = Replace(strv, ChrW(&H9) & "", "  ")

                    Dim sType As String
                    sType = Trim(elem.GetAttribute("type"))
                    ' The type attribute picks the layout. E, M and W get only a numbered title
                    ' with no tally table. An empty type writes nothing but still uses up a
                    ' question number. Every other type gets a title, an answer table and a totals
                    ' row.
                    Select Case sType
                        Case "E", "M", "W"
                            Select Case sType
                                Case "E"
                                    strv &= " " & Language.DISPLAYTEXT("Essay")
                                Case "M"
                                    strv &= " " & Language.DISPLAYTEXT("Moment")
                                Case "W"
                                    strv &= " " & Language.DISPLAYTEXT("Wager")
                            End Select


                            ' Set question text:
                            If Len(strv) > 90 Then
                                ' Assigning a Double to an Integer rounds to the nearest even
                                ' number. So 100 characters give 100 / 90 = 1.11, which rounds to
                                ' 1 extra row, and the title spans A6:I7 when iRowNum is 6. At 135
                                ' characters, 1.5 rounds to 2.
                                iExtraRows = Len(strv) / 90
                                rg = xls.Range("A" & iRowNum & ":I" & iRowNum + iExtraRows)
                                iRowNum += iExtraRows
                            Else
                                rg = xls.Range("A" & iRowNum & ":I" & iRowNum)
                            End If

                            With rg
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                End If

                                .VerticalAlignment = Excel.Constants.xlBottom
                                .Font.Bold = True
                                .WrapText = True
                                ' Unmerging first means Merge acts on exactly this range, even if
                                ' it overlaps cells merged earlier.
                                .MergeCells = False
                                .Merge()
                                ' The title is numbered from iQuesCount, for example "3.)  text"
                                ' for the third question with responses.
                                .FormulaR1C1 = iQuesCount + 1 & ".)  " & strv
                            End With

                            ' Moves past the title and leaves one blank row before the next
                            ' question, since these types have no table.
                            iRowNum += 2
                        Case ""

                        Case Else
                            Select Case sType
                                Case "F"

                                    If bNumericResp Then

                                        strv &= " " & Language.DISPLAYTEXT("NumericResponse")
                                        hdr = elem.SelectSingleNode("keywords")
                                        m_arrKeyValues = Nothing
                                        ' For fill-in questions, slot 1 collects responses judged
                                        ' correct (or every response when no keywords exist) and
                                        ' slot 2 collects the rest. Slot 0 stays unused when
                                        ' answers are one-based.
                                        ReDim lngIDs(2)

                                        If hdr IsNot Nothing Then
                                            m_arrKeyValues = Split(hdr.InnerText, ";")
                                            strKeywords = hdr.InnerText
                                        End If

                                        For Each resp In elem.SelectSingleNode("responses")
                                            If resp.Name = "response" Then
                                                strResp = resp.InnerText
                                                ' Leading zeros are trimmed from the response's
                                                ' device id so it can be matched against
                                                ' DeviceIDList.
                                                tval = LTrimZeros(resp.GetAttribute("id"))
                                                If pList.HasParticipants Then
                                                    i = pList.DeviceIDList.IndexOf(tval)
                                                    If i <> -1 Then
                                                        If pList.HeaderNameHash.ContainsKey(Language.DISPLAYTEXT("VoteWeight")) Then
                                                            ' The weight is read from the participant field
                                                            ' whose column index is stored under the localized
                                                            ' VoteWeight header. Val of an empty or non-numeric
                                                            ' field gives 0, and a 0 weight becomes 1. So every
                                                            ' response found weighs at least 1 unless its field
                                                            ' is negative.
                                                            tweight = CLng(Val(pList.Participant(i).Pfields(pList.HeaderNameHash.Item(Language.DISPLAYTEXT("VoteWeight")))))
                                                            If tweight = 0 Then tweight = 1
                                                        Else
                                                            tweight = 1
                                                        End If
                                                    Else
                                                        tweight = 1
                                                    End If
                                                Else
                                                    tweight = 1
                                                End If
                                                ' iResps totals the weights of all responses to this
                                                ' question and is the divisor for every percentage
                                                ' shown.
                                                iResps += tweight
                                                If m_arrKeyValues Is Nothing = False Then
                                                    ' CheckNumericResponse decides whether the response
                                                    ' matches the numeric keys, and the response's full
                                                    ' weight goes to slot 1 or slot 2.
                                                    If CheckNumericResponse(strResp, m_arrKeyValues) = True Then
                                                        lngIDs(1) += tweight
                                                    Else
                                                        lngIDs(2) += tweight
                                                    End If
                                                Else
                                                    lngIDs(1) += tweight
                                                End If
                                                If UBound(lngIDs) > 9 Then lngIDs(10) = lngIDs(0)
                                            End If
                                        Next
                                    Else
                                        strv &= " " & Language.DISPLAYTEXT("FillBlank")
                                        ReDim lngIDs(2)

                                        hdr = elem.SelectSingleNode("keywords")
                                        m_arrKeyValues = Nothing
                                        If hdr IsNot Nothing Then
                                            m_arrKeyValues = Split(hdr.InnerText, ";")
                                            strKeywords = hdr.InnerText
                                        End If

                                        For Each resp In elem.SelectSingleNode("responses")
                                            If resp.Name = "response" Then
                                                strResp = resp.InnerText
                                                tval = LTrimZeros(resp.GetAttribute("id"))
                                                If pList.HasParticipants Then
                                                    i = pList.DeviceIDList.IndexOf(tval)
                                                    If i <> -1 Then
                                                        If pList.HeaderNameHash.ContainsKey(Language.DISPLAYTEXT("VoteWeight")) Then
                                                            tweight = CLng(Val(pList.Participant(i).Pfields(pList.HeaderNameHash.Item(Language.DISPLAYTEXT("VoteWeight")))))
                                                            If tweight = 0 Then tweight = 1
                                                        Else
                                                            tweight = 1
                                                        End If
                                                    Else
                                                        tweight = 1
                                                    End If
                                                Else
                                                    tweight = 1
                                                End If
                                                iResps += tweight
                                                If m_arrKeyValues Is Nothing = False Then
                                                    ' The free-text branch works like the numeric one,
                                                    ' but CheckKeywords does the matching against the
                                                    ' semicolon-separated keyword list.
                                                    If CheckKeywords(m_arrKeyValues, strResp) = True Then
                                                        lngIDs(1) += tweight
                                                    Else
                                                        lngIDs(2) += tweight
                                                    End If
                                                Else
                                                    lngIDs(1) += tweight
                                                End If
                                                If UBound(lngIDs) > 9 Then lngIDs(10) = lngIDs(0)
                                            End If
                                        Next
                                    End If
                                Case "H"

                                    Dim iInd As Int32, strMatchKeys() As String
                                    ' Each keyword is the expected answer digit for one item, in
                                    ' item order. Every "10" is turned into "0", so a key of 10 is
                                    ' compared with a response digit of 0, since responses are
                                    ' read one character per item.
                                    strMatchKeys = Split(elem.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")
                                    strv &= " " & Language.DISPLAYTEXT("Matching")
                                    hdr = elem.SelectSingleNode("answers")
                                    ' Sizing with count gives count + 1 slots, indexed by how many
                                    ' items were matched (0 to count). For example, 3 answers give
                                    ' slots 0 to 3.
                                    ReDim lngIDs(Val(hdr.GetAttribute("count")))
                                    For Each resp In elem.SelectSingleNode("responses")
                                        If resp.Name = "response" Then
                                            tval = LTrimZeros(resp.GetAttribute("id"))

                                            iInd = 0
                                            strResp = resp.InnerText

                                            ' Non-numeric responses are skipped before weighting,
                                            ' so they are counted neither in a slot nor in the
                                            ' total.
                                            If IsNumeric(strResp) = False Then
                                                Continue For
                                            End If

                                            If pList.HasParticipants Then
                                                i = pList.DeviceIDList.IndexOf(tval)
                                                If i <> -1 Then
                                                    If pList.HeaderNameHash.ContainsKey(Language.DISPLAYTEXT("VoteWeight")) Then
                                                        tweight = CLng(Val(pList.Participant(i).Pfields(pList.HeaderNameHash.Item(Language.DISPLAYTEXT("VoteWeight")))))
                                                        If tweight = 0 Then tweight = 1
                                                    Else
                                                        tweight = 1
                                                    End If
                                                Else
                                                    tweight = 1
                                                End If
                                            Else
                                                tweight = 1
                                            End If
                                            ' Character k of the response is compared numerically
                                            ' with key k - 1, and iInd counts the hits. With keys
                                            ' "2;1;3", the response "213" gives 3 hits and "231"
                                            ' gives 1, and the participant's weight is added to
                                            ' that slot.
                                            For k = 1 To Len(strResp)

                                                If Val(Mid(strResp, k, 1)) = Val(strMatchKeys(k - 1)) Then iInd = iInd + 1

                                            Next
                                            lngIDs(iInd) += tweight
                                            iResps += tweight
                                        Else
                                            Continue For
                                        End If
                                    Next
                                Case Else
                                    hdr = elem.SelectSingleNode("answers")
                                    strv &= " " & IIf(DoWeights, Language.DISPLAYTEXT("PRank"), Language.DISPLAYTEXT("MultChoice"))
                                    If bZeroBased = True Then
                                        ' Zero-based answers use slots 0 to count - 1. Otherwise
                                        ' slots 0 to count are made and answer n uses slot n, so 4
                                        ' answers give 0 to 4 with slot 0 unused unless a response
                                        ' contains the digit 0.
                                        ReDim lngIDs(Val(hdr.GetAttribute("count")) - 1)
                                    Else
                                        ReDim lngIDs(Val(hdr.GetAttribute("count")))
                                    End If

                                    For Each resp In elem.SelectSingleNode("responses")
                                        If resp.Name = "response" Then

                                            ' For priority ranking, the response digits are
                                            ' reversed before scoring, so position k in the
                                            ' reversed string is paired with weight k - 1.
                                            strResp = IIf(DoWeights, ReverseString(resp.InnerText), resp.InnerText)
                                            tval = LTrimZeros(resp.GetAttribute("id"))

                                            ' Non-numeric responses are skipped, which also keeps
                                            ' Val of each character meaningful as a slot index.
                                            If IsNumeric(strResp) = False Then
                                                Continue For
                                            End If

                                            If pList.HasParticipants Then
                                                i = pList.DeviceIDList.IndexOf(tval)

                                                If i <> -1 Then
                                                    If pList.HeaderNameHash.ContainsKey(Language.DISPLAYTEXT("VoteWeight")) Then
                                                        tweight = CLng(Val(pList.Participant(i).Pfields(pList.HeaderNameHash.Item(Language.DISPLAYTEXT("VoteWeight")))))
                                                        If tweight = 0 Then tweight = 1
                                                    Else
                                                        tweight = 1
                                                    End If
                                                Else
                                                    tweight = 1
                                                End If
                                            Else
                                                tweight = 1
                                            End If
                                            dblWeight = 0.0
                                            ' Each digit is one chosen answer. In plain mode, the
                                            ' response "13" with weight 2 adds 2 to answers 1 and
                                            ' 3 and adds 4 to iResps, so percentages are shares of
                                            ' all selections rather than of respondents.
                                            For k = 1 To Len(strResp)

                                                If DoWeights = True Then
                                                    ' The rank weight is multiplied by the voter's
                                                    ' weight and clamped at 0. With weights "3,2,1" and
                                                    ' the response "12", the reversed string is "21", so
                                                    ' answer 2 gains 3 and answer 1 gains 2 for a voter
                                                    ' weighted 1, and iResps grows by 5.
                                                    dblWeight = Val(strArray(k - 1)) * tweight

                                                    If dblWeight < 0 Then
                                                        dblWeight = 0
                                                    End If
                                                    ' CLng rounds the sum back to a whole count after
                                                    ' the Double weight is added.
                                                    lngIDs(Val(Mid(strResp, k, 1))) = CLng(lngIDs(Val(Mid(strResp, k, 1))) + dblWeight)
                                                    iResps = CLng(iResps + dblWeight)
                                                Else
                                                    lngIDs(Val(Mid(strResp, k, 1))) = lngIDs(Val(Mid(strResp, k, 1))) + tweight
                                                    iResps += tweight
                                                End If

                                            Next

                                            If UBound(lngIDs) > 9 Then lngIDs(10) = lngIDs(0)
                                        End If
                                    Next
                            End Select

                            ' These types get their title only after tallying, because the
                            ' type-specific suffix (such as the multiple-choice or matching label)
                            ' is appended to strv during the tally. The row span uses the same
                            ' 90-character rounding as above.
                            If Len(strv) > 90 Then
                                iExtraRows = Len(strv) / 90
                                rg = xls.Range("A" & iRowNum & ":I" & iRowNum + iExtraRows)
                                iRowNum += iExtraRows
                            Else
                                rg = xls.Range("A" & iRowNum & ":I" & iRowNum)
                            End If
                            With rg
                                If frmMain.m_bRightToLeft = False Then
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                Else
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                End If
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .Font.Bold = True
                                .WrapText = True
                                .MergeCells = False
                                .Merge()
                                .FormulaR1C1 = iQuesCount + 1 & ".)  " & strv
                            End With
                            iRowNum += 1

                            rg = xls.Range("H" & iRowNum & ":" & "I" & iRowNum)
                            With rg
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .Merge()
                                If sType = "H" Then
                                    .FormulaR1C1 = Language.DISPLAYTEXT("ResQuesMatches")
                                Else
                                    .FormulaR1C1 = Language.DISPLAYTEXT("Resps")
                                End If

                                .Font.Bold = True
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                            End With
                            iRowNum += 1
                            rg = xls.Range("H" & iRowNum & ":" & "H" & iRowNum)
                            With rg
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .FormulaR1C1 = "(" & Language.DISPLAYTEXT("Perc") & ")"
                                .Font.Bold = True
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                            End With
                            rg = xls.Range("I" & iRowNum & ":" & "I" & iRowNum)
                            With rg
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .FormulaR1C1 = "(" & Language.DISPLAYTEXT("Cnt") & ")"
                                .Font.Bold = True
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                            End With
                            iRowNum += 1

                            ' iStartRepNum is the lngIDs slot of the first answer row. The answer
                            ' rows are written in the same order as the slots, so the n-th row
                            ' reads slot iStartRepNum + n - 1.
                            If bZeroBased = True Then
                                iStartRepNum = 0
                            Else
                                iStartRepNum = 1
                            End If
                            Select Case sType
                                Case "F"
                                    ' Fill-in questions always get two rows: the keyword or
                                    ' numeric-key description with slot 1, then the "other" row
                                    ' with slot 2.
                                    For i = 1 To 2
                                        If bNumericResp Then
                                            If i = 1 Then
                                                elementval = ReturnFormattedNumericResponseString2(m_arrKeyValues)
                                            Else
                                                elementval = Language.DISPLAYTEXT("RespOther") & ": "
                                            End If
                                        Else
                                            If i = 1 Then
                                                elementval = Language.DISPLAYTEXT("KeyWds") & ": " & strKeywords
                                            Else
                                                elementval = Language.DISPLAYTEXT("RespOther") & ": "
                                            End If
                                        End If
                                        ' Only the first row can be marked correct. That needs a
                                        ' keywords node whose value attribute is a positive number
                                        ' or "CORRECT" in any case, and keyword text that is not
                                        ' empty.
                                        If i = 1 Then
                                            If elem.SelectSingleNode("keywords") IsNot Nothing Then
                                                tval = elem.SelectSingleNode("keywords").Attributes("value").Value
                                                If strKeywords = "" Then
                                                    bCorrect = False
                                                Else
                                                    If (IsNumeric(tval) AndAlso CDbl(tval) > 0) OrElse tval.ToUpper = "CORRECT" Then
                                                        bCorrect = True
                                                    Else
                                                        bCorrect = False
                                                    End If

                                                End If
                                            Else
                                                bCorrect = False
                                            End If
                                        Else
                                            bCorrect = False
                                        End If

                                        ' add the response and other here...
                                        If Len(elementval) > 60 Then
                                            iExtraRows = Len(elementval) / 60
                                            For iBorderRow = iRowNum To iRowNum + iExtraRows
                                                rg = xls.Range("H" & iBorderRow & ":" & "H" & iBorderRow)
                                                With rg

                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous

                                                End With
                                                rg = xls.Range("I" & iBorderRow & ":" & "I" & iBorderRow)
                                                With rg

                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                End With
                                            Next iBorderRow
                                            rg = xls.Range("A" & iRowNum & ":" & "F" & iRowNum + iExtraRows)
                                            iRowNum += iExtraRows
                                        Else
                                            rg = xls.Range("A" & iRowNum & ":" & "F" & iRowNum)
                                        End If
                                        With rg
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            ' Correct answers are shown bold italic in ColorIndex
                                            ' 50, and the same styling is repeated on the count
                                            ' and percentage cells of that row.
                                            If bCorrect Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            ' The "@" text format keeps Excel from turning answer
                                            ' text that looks like a number or date into a value.
                                            .Cells.NumberFormat = "@"
                                            .FormulaR1C1 = elementval
                                        End With
                                        rg = xls.Range("I" & iRowNum & ":" & "I" & iRowNum)
                                        With rg
                                            If Not frmMain.m_bRightToLeft Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If bCorrect Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If

                                            .NumberFormat = "0"
                                            .FormulaR1C1 = lngIDs(iStartRepNum)
                                        End With
                                        rg = xls.Range("H" & iRowNum & ":" & "H" & iRowNum)
                                        With rg
                                            If Not frmMain.m_bRightToLeft Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If bCorrect Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If

                                            ' The percentage is the slot's share of iResps rounded
                                            ' to two places, so 3 of 8 shows as "37.5%".
                                            .FormulaR1C1 = Math.Round(((lngIDs(iStartRepNum) / iResps) * 100), 2) & "%"
                                        End With
                                        iRowNum += 1
                                        iStartRepNum += 1
                                    Next
                                Case "H"
                                    ' Matching rows run from a full match down to zero matches.
                                    ' For 3 items this gives "3/3" (highlighted as the correct
                                    ' row), "2/3", "1/3" and "0/3".
                                    For i = UBound(lngIDs) To 0 Step -1
                                        rg = xls.Range("A" & iRowNum & ":" & "F" & iRowNum)
                                        With rg
                                            If frmMain.m_bRightToLeft = False Then
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            If i = UBound(lngIDs) Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .Cells.NumberFormat = "@"
                                            .FormulaR1C1 = Language.DISPLAYTEXT("ResQuesMatched") & " " & i & "/" & UBound(lngIDs)
                                        End With
                                        rg = xls.Range("I" & iRowNum & ":" & "I" & iRowNum)
                                        With rg
                                            If Not frmMain.m_bRightToLeft Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If i = UBound(lngIDs) Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .NumberFormat = "0"
                                            .FormulaR1C1 = lngIDs(i)
                                        End With
                                        rg = xls.Range("H" & iRowNum & ":" & "H" & iRowNum)
                                        With rg
                                            If Not frmMain.m_bRightToLeft Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If i = UBound(lngIDs) Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .FormulaR1C1 = Math.Round(((lngIDs(i) / iResps) * 100), 2) & "%"
                                        End With
                                        iRowNum += 1
                                    Next
                                Case Else
                                    ' hdr still holds the answers element selected during
                                    ' tallying, so one row is written per answer node in document
                                    ' order.
                                    For Each resp In hdr
                                        ' A non-empty alias is shown in place of the answer's
                                        ' text.
                                        If resp.SelectSingleNode("alias") IsNot Nothing AndAlso resp.SelectSingleNode("alias").InnerText IsNot Nothing AndAlso resp.SelectSingleNode("alias").InnerText <> "" Then
                                            elementval = resp.SelectSingleNode("alias").InnerText
                                        Else
                                            elementval = resp.SelectSingleNode("text").InnerText
                                        End If

                                        ' An answer is marked correct when its value attribute is
                                        ' a positive number or "CORRECT" in any case.
                                        If (IsNumeric(resp.GetAttribute("value")) AndAlso CDbl(resp.GetAttribute("value")) > 0) OrElse resp.GetAttribute("value").ToUpper = "CORRECT" Then
                                            bCorrect = True
                                        Else
                                            bCorrect = False
                                        End If

                                        If Len(elementval) > 60 Then
                                            iExtraRows = Len(elementval) / 60
                                            For iBorderRow = iRowNum To iRowNum + iExtraRows
                                                rg = xls.Range("H" & iBorderRow & ":" & "H" & iBorderRow)
                                                With rg

                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous

                                                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                                End With
                                                rg = xls.Range("I" & iBorderRow & ":" & "I" & iBorderRow)
                                                With rg
                                                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                                End With

                                            Next iBorderRow
                                            rg = xls.Range("A" & iRowNum & ":" & "F" & iRowNum + iExtraRows)
                                            iRowNum += iExtraRows
                                        Else
                                            rg = xls.Range("A" & iRowNum & ":" & "F" & iRowNum)
                                        End If
                                        ' add the response and other here...
                                        With rg
                                            If Not frmMain.m_bRightToLeft Then
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            End If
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
                                            .FormulaR1C1 = elementval
                                        End With
                                        rg = xls.Range("I" & iRowNum & ":" & "I" & iRowNum)
                                        With rg
                                            If Not frmMain.m_bRightToLeft Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If bCorrect Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .NumberFormat = "0"
                                            .FormulaR1C1 = lngIDs(iStartRepNum)
                                        End With
                                        rg = xls.Range("H" & iRowNum & ":" & "H" & iRowNum)
                                        With rg
                                            If Not frmMain.m_bRightToLeft Then
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                            Else
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                            End If
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                            If bCorrect Then
                                                .Font.Bold = True
                                                .Font.Italic = True
                                                .Font.ColorIndex = 50
                                            End If
                                            .FormulaR1C1 = Math.Round(((lngIDs(iStartRepNum) / iResps) * 100), 2) & "%"
                                        End With
                                        iRowNum += 1
                                        iStartRepNum += 1
                                    Next
                            End Select
                            rg = xls.Range("G" & iRowNum & ":" & "G" & iRowNum)
                            With rg

                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .FormulaR1C1 = Language.DISPLAYTEXT("Tots")
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Font.Bold = True
                            End With
                            rg = xls.Range("I" & iRowNum & ":" & "I" & iRowNum)
                            With rg
                                If Not frmMain.m_bRightToLeft Then
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                Else
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                End If
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                .NumberFormat = "0"
                                .FormulaR1C1 = iResps
                            End With
                            rg = xls.Range("H" & iRowNum & ":" & "H" & iRowNum)
                            With rg
                                If Not frmMain.m_bRightToLeft Then
                                    .HorizontalAlignment = Excel.Constants.xlRight
                                Else
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                End If
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .MergeCells = False
                                .WrapText = True
                                .Merge()
                                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                .FormulaR1C1 = Language.DISPLAYTEXT("100%")
                            End With
                            ' Leaves two blank rows before the next question block.
                            iRowNum += 3
                    End Select
                    ' Counts every question that had responses, including untyped ones, so the
                    ' numbering and the progress bar move past questions that print nothing.
                    iQuesCount += 1
                End If
            Next
        End If
        xls.Range("I:I").Columns.AutoFit()
        ' Any error from setting the footer is ignored, so the report is still saved or shown.
        Try
            xls.PageSetup.CenterFooter = Language.DISPLAYTEXT("Page")
        Catch

        End Try
        ' Tags the workbook with a custom string property holding the localized report type name.
        xlApp.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("ResByQues"))
        xlApp.ActiveWindow.DisplayGridlines = False
        If Bundled Then
            ' Versions before 12 save .xls with the default format. Newer versions running in
            ' compatibility mode save .xls with the Excel 8 format named explicitly. Otherwise the
            ' file is saved as .xlsx. The file name is m_iReportBundNum in the Bundle folder.
            If Val(xlApp.Version) < 12 OrElse xlApp.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(xlApp.Version) < 12 Then
                    xlApp.ActiveWorkbook.SaveAs(filename:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                Else
                    xlApp.ActiveWorkbook.SaveAs(filename:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", FileFormat:=Excel.XlFileFormat.xlExcel8)
                End If
            Else
                xlApp.ActiveWorkbook.SaveAs(filename:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
            End If
            xlApp.ActiveWorkbook.Close()
            xlApp.Quit()
        Else
            ' When not bundled, Excel is shown and left running with the workbook open; only this
            ' method's references to it are released below.
            xlApp.Visible = True
        End If
        ' The cleanup is the same as on the cancel path: the progress bar is reset, the COM
        ' references are passed to ReleaseCOMObjects and the variables are cleared. Then
        ' GC.Collect runs so the remaining COM wrappers can be finalized.
        m_frmMain.PBar.Value = 0
        ReleaseCOMObjects(rg)
        ReleaseCOMObjects(xls)
        ReleaseCOMObjects(xlApp)
        rg = Nothing
        xls = Nothing
        xlApp = Nothing
        cNode = Nothing
        hdr = Nothing
        elem = Nothing
        resp = Nothing
        xmlSession = Nothing

        GC.Collect()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If bCultureChanged = True Then
            RestoreCulture()
        End If
    End Sub

#End Region

#End Region

End Module
