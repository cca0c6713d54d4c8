Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Module ReportingMethods
#Region "Churn Report Methods"


    ''' <summary>
    ''' Graded picks between a plain and a graded report. For the sheet name ShowPoints is tested
    ''' before ShowRatio, while for the total column and its values ShowRatio is tested first.
    ''' Bundled saves and closes the workbook instead of leaving Excel open for the user.
    ''' </summary>
    Public Sub ExcelPartResults(ByVal Path As String, ByVal Graded As Boolean, ByVal ShowPoints As Boolean, ByVal ShowRatio As Boolean, _
                                Optional ByVal Bundled As Boolean = False)
        ' This Excel instance is released at each of the three ways out of the Sub: the
        ' no-questions exit, the cancel exit and the normal end.
        Dim oApp As Excel.Application = New Excel.ApplicationClass
        Dim oSheet As Excel.Worksheet
        Dim oRng As Excel.Range
        Dim WriteString As String
        Dim CurrChar As Integer
        Dim CellTxt As String

        Dim DisplayInColumns As Integer
        Dim aResponses() As Boolean
        Dim bCultureChanged As Boolean


        ' Matches the thread culture to Excel's UI language. The returned flag records whether a
        ' change was made, so RestoreCulture runs only when something needs undoing.
        bCultureChanged = SetCulture(oApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

        ' aResponses gets one slot per participant row written, since each written row adds one at
        ' the end. The last slot always belongs to the current row, so a non-attendee flag lands
        ' at that row's index.
        ReDim aResponses(0)

        Dim oXML As New Xml.XmlDocument
        Dim oQuestions As Xml.XmlElement
        Dim oQuestion As Xml.XmlElement
        Dim oHeader1 As Xml.XmlElement
        Dim oUserRow As Xml.XmlElement
        Dim bAnon As Boolean
        Dim bParticipantHasResponses As Boolean

        ' Checkbox states are read once here, so the header and the rows below are built from the
        ' same settings even if the user changes them mid-run.
        Dim ShowTimesPResults As Boolean = m_frmMain.chkShowTimesPResults.Checked
        Dim ExcludeQues As Boolean = m_frmMain.chkExcludeQues.Checked

        'Progress bar
        m_frmMain.PBar.Value = 0

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' If the XML cannot be loaded, oXML becomes Nothing and Excel is quit. The whole report
        ' body is then skipped, but the cleanup at the end of the Sub still runs.
        Try
            oXML.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            oXML = Nothing
            oApp.Quit()
        End Try


        If oXML Is Nothing = False Then

            Dim ParticipantInfo As ParticipantList
            ' ParticipantInfo is filled from the session XML only when it does not already report
            ' participants.
            If ParticipantInfo.HasParticipants = False Then
                FillPartInfo(ParticipantInfo, oXML)
            End If

            ' Sheets are walked from last to first. Sheet 1 is renamed to the report name and
            ' becomes oSheet, and sheets 2 and 3 are hidden. In a default three-sheet workbook
            ' that means sheet 3 hidden, sheet 2 hidden, then sheet 1 renamed.
            oApp.Workbooks.Add()
            Dim SheetNum As Integer = oApp.ActiveWorkbook.Sheets.Count
            Dim SheetName As String
            Dim ReportName As String
            While SheetNum >= 1
                Select Case SheetNum
                    Case 1
                        SheetName = CType(oApp.ActiveWorkbook.Sheets(SheetNum).name, String)
                        ' Ungraded reports use the plain name. Graded ones are named for points
                        ' first, then ratio, and otherwise the percent-correct name.
                        If Graded <> True Then
                            ReportName = CheckReportNameLength(DISPLAYTEXT("PResName"))
                        ElseIf ShowPoints = True Then
                            ReportName = CheckReportNameLength(DISPLAYTEXT("PResPts"))
                        ElseIf ShowRatio = True Then
                            ReportName = CheckReportNameLength(DISPLAYTEXT("PResRatio"))
                        Else
                            ReportName = CheckReportNameLength(DISPLAYTEXT("PResCI"))
                        End If
                        oApp.ActiveWorkbook.Sheets(SheetName).Name = ReportName
                        oSheet = CType(oApp.ActiveWorkbook.Sheets(ReportName), Excel.Worksheet)

                    Case 2
                        SheetName = CType(oApp.ActiveWorkbook.Sheets(SheetNum).name, String)
                        oApp.ActiveWorkbook.Sheets(SheetName).Visible = False
                    Case 3
                        SheetName = CType(oApp.ActiveWorkbook.Sheets(SheetNum).name, String)
                        oApp.ActiveWorkbook.Sheets(SheetName).Visible = False
                End Select
                SheetNum -= 1
            End While


            ' The compatibility checker is switched off for versions above 11, so a later save to
            ' the older .xls format runs without an interactive prompt.
            If Val(oApp.Version) > 11 Then
                oApp.ActiveWorkbook.CheckCompatibility = False
            End If

            ' The text number format on every column stops Excel converting pasted values, such as
            ' IDs with leading zeros, into numbers.
            oSheet.Columns.NumberFormat = "@"
            If frmMain.m_bRightToLeft = False Then
                oSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
            Else
                oSheet.Cells.HorizontalAlignment = Excel.Constants.xlRight
            End If
            SetExcelFontFormat(oSheet)
            oRng = oSheet.Range("A1:I1")
            With oRng
                .HorizontalAlignment = Excel.Constants.xlCenter
                .Merge()
                If Graded <> True Then
                    .FormulaR1C1 = DISPLAYTEXT("PResTitle")
                Else
                    .FormulaR1C1 = DISPLAYTEXT("PResGradedTitle")
                End If
                .Font.Bold = True
            End With

            oRng = oSheet.Range("A3:I3")
            With oRng
                If frmMain.m_bRightToLeft = False Then
                    .HorizontalAlignment = Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Excel.Constants.xlRight
                End If
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With

            oRng = oSheet.Range("A4:I4")
            With oRng
                If frmMain.m_bRightToLeft = False Then
                    .HorizontalAlignment = Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Excel.Constants.xlRight
                End If
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With

            'Get details of Participants
            If ParticipantInfo.HasParticipants = True Then
                Dim ReportInfo As ReportInfo
                ' ReportInfo supplies what the rows use later: HasResponses, DeviceIDList,
                ' PartResps with each participant's response text and totals, and GradedQuesCnt.
                FillReportInfo(ReportInfo, oXML, Graded, ParticipantInfo, CBool(frmMain.chkAnsLetters.CheckState), ShowTimesPResults)

                ' One identity column is written per participant header field, and CurrChar counts
                ' them. With no header fields, a single Device ID column is used instead.
                ' DisplayInColumns keeps that count so the width loop can tell identity columns
                ' from question columns.
                For z As Integer = 0 To ParticipantInfo.HeaderIndex.Count - 1
                    WriteString = WriteString & ParticipantInfo.HeaderIndex.Item(z) & vbTab
                    CurrChar += 1
                Next z
                If CurrChar = 0 Then
                    WriteString = WriteString & DISPLAYTEXT("Device ID") & vbTab
                    CurrChar = 1
                End If

                DisplayInColumns = CurrChar

                oQuestions = CType(oXML.DocumentElement.SelectSingleNode("questions"), Xml.XmlElement)

                ' Only questions that have at least one response and are not anonymous get a
                ' column. qCnt numbers only those questions, so if question 2 of three has no
                ' responses, the headers read "1) ..." and "2) ...".
                If oQuestions Is Nothing = False AndAlso CType(oQuestions.GetAttribute("count"), Double) > 0 Then
                    Dim qCnt As Integer = 1
                    For Each oQuestion In oQuestions.ChildNodes
                        If oQuestion.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                            Try
                                ' A missing or unparsable anonymous attribute makes the conversion
                                ' throw, and the question is then treated as not anonymous.
                                bAnon = CType(oQuestion.GetAttribute("anonymous"), Boolean)
                            Catch ex As Exception
                                bAnon = False
                            End Try
                            If bAnon = False Then

                                ' Type "M" questions get a fixed label in place of their text.
                                If oQuestion.GetAttribute("type") = "M" Then
                                    CellTxt = CType(DISPLAYTEXT("Moment"), String)
                                Else
                                    ' Vertical tabs are removed and tabs become spaces, because a
                                    ' tab would otherwise split the header into extra cells when
                                    ' pasted.
                                    CellTxt = Replace(oQuestion.SelectSingleNode("text").InnerText, Chr(11), "")
                                    CellTxt = Replace(CellTxt, Chr(9), "  ")
                                    CellTxt = Replace(CellTxt, Chr(9), " ")
                                    RemoveVBChars(CellTxt)

                                    'Remove the Question delimeter from the question text
                                    'Replace any vbtabs in the question with spaces. 
                                    'Question contains the delimeter in the file
                                End If

                                ' CurrChar rises by one per included question whether or not
                                ' ExcludeQues is set. It rises by one more only when a time column
                                ' header is actually written.
                                If ExcludeQues = False Then
                                    WriteString = WriteString & qCnt & ") " & CellTxt & Chr(9)
                                End If

                                If ShowTimesPResults = True And ExcludeQues = False Then
                                    WriteString = WriteString + (DISPLAYTEXT("Times") & vbTab)
                                    CurrChar += 1
                                End If

                                qCnt += 1

                                CurrChar += 1
                            End If
                        End If
                    Next
                Else
                    'no questions in file!!
                    oRng = oSheet.Range("A6:I6")
                    ' This branch ends the report early with a no-data message and always makes
                    ' Excel visible, whatever Bundled is. It therefore repeats the release and
                    ' culture restore from the end of the Sub before returning.
                    With oRng
                        'UI fails to display in correct direction
                        If frmMain.m_bRightToLeft = False Then
                            .HorizontalAlignment = Excel.Constants.xlLeft
                        Else
                            .HorizontalAlignment = Excel.Constants.xlRight
                        End If
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("ChgStepNoData")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                    oSheet.Cells(1, 1).Select()


                    oApp.ActiveWindow.DisplayGridlines = False


                    Try
                        oSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                    Catch
                    End Try
                    Try
                        oSheet.PageSetup.CenterFooter = CType(DISPLAYTEXT("Page"), String)

                    Catch ex As Exception
                    End Try
                    oApp.Visible = True
                    m_frmMain.PBar.Value = 0
                    ReleaseCOMObjects(oRng)
                    ReleaseCOMObjects(oSheet)
                    ReleaseCOMObjects(oApp)

                    oRng = Nothing
                    oSheet = Nothing
                    oApp = Nothing
                    oQuestions = Nothing
                    oHeader1 = Nothing
                    oQuestion = Nothing
                    oUserRow = Nothing
                    oXML = Nothing
                    GC.Collect()
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    If bCultureChanged = True Then
                        RestoreCulture()
                    End If
                    Exit Sub
                End If

                'Fill in the heading for responses and times
                If Graded = True Then
                    ' A graded header ends with one total column labelled for ratio, points or
                    ' percent correct, in that order of precedence. A response-time total column
                    ' follows when times are shown, and vbCrLf closes the header row.
                    If ShowRatio = True Then
                        WriteString = WriteString & DISPLAYTEXT("Tot") & IIf(ShowTimesPResults = True, vbTab & DISPLAYTEXT("TotRespTime") & vbCrLf, vbCrLf)
                    ElseIf ShowPoints = True Then
                        WriteString = WriteString & DISPLAYTEXT("TotPts") & IIf(ShowTimesPResults = True, vbTab & DISPLAYTEXT("TotRespTime") & vbCrLf, vbCrLf)
                    Else
                        WriteString = WriteString & DISPLAYTEXT("Tot%Cor") & IIf(ShowTimesPResults = True, vbTab & DISPLAYTEXT("TotRespTime") & vbCrLf, vbCrLf)
                    End If
                Else
                    ' An ungraded header has no total column, so the leading tab places
                    ' TotRespTime after the last question column.
                    WriteString = WriteString & IIf(ShowTimesPResults = True, vbTab & DISPLAYTEXT("TotRespTime") & vbCrLf, vbCrLf)
                End If
                If ShowTimesPResults = True Then
                    ' The two columns counted here feed the width loop below.
                    CurrChar += 2
                End If


                ' The progress bar counts every participant, including those that end up with no
                ' row.
                m_frmMain.PBar.Maximum = UBound(ParticipantInfo.Participant, 1) + 1

                Dim iProgress As Integer = 0
                ' DoEvents lets the UI set m_bCancelReport during the loop. When it is set, the
                ' flag is reset, the workbook is closed unsaved, Excel is quit, and the same
                ' cleanup as the normal end runs before returning. Errors raised around the
                ' progress update are ignored.
                For inte As Integer = 0 To UBound(ParticipantInfo.Participant, 1)
                    iProgress += 1
                    Try
                        m_frmMain.PBar.Value = iProgress
                        Application.DoEvents()
                        If m_bCancelReport = True Then
                            m_bCancelReport = False
                            oApp.ActiveWorkbook.Close(False)
                            oApp.Quit()
                            m_frmMain.PBar.Value = 0
                            ReleaseCOMObjects(oRng)
                            ReleaseCOMObjects(oSheet)
                            ReleaseCOMObjects(oApp)

                            oRng = Nothing
                            oSheet = Nothing
                            oApp = Nothing
                            oQuestions = Nothing
                            oHeader1 = Nothing
                            oQuestion = Nothing
                            oUserRow = Nothing
                            oXML = Nothing
                            GC.Collect()
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            If bCultureChanged = True Then
                                RestoreCulture()
                            End If
                            Exit Sub
                        End If

                    Catch
                    End Try

                    Application.DoEvents()
                    ' A participant gets a row only if their ID is in DeviceIDList and their
                    ' Responses text is not empty. Others are skipped, so rows can be fewer than
                    ' participants. IndexOf returns -1 for an unknown ID.
                    If ReportInfo.HasResponses = True Then

                        Dim iRespIndex As Integer = ReportInfo.DeviceIDList.IndexOf(ParticipantInfo.Participant(inte).ID)
                        If iRespIndex >= 0 AndAlso Not ReportInfo.PartResps(iRespIndex).Responses = "" Then

                            bParticipantHasResponses = True
                            ' Flagging here, before the row is finished, puts the mark in the slot
                            ' for this row so it can be recoloured after the paste.
                            If ParticipantInfo.Participant(inte).Attended = CType("False", Boolean) Then
                                aResponses(UBound(aResponses)) = True
                            End If

                            ' Each header field is mapped through HeaderNameHash to its index in
                            ' Pfields. A VoteWeight value is written only when Val gives more than
                            ' zero, so "0" or non-numeric text leaves an empty cell. With no
                            ' header fields, only the participant ID is written.
                            If ParticipantInfo.HeaderIndex.Count > 0 Then
                                For z As Integer = 0 To ParticipantInfo.HeaderIndex.Count - 1
                                    If ParticipantInfo.HeaderIndex.Item(z) = DISPLAYTEXT("VoteWeight") Then
                                        WriteString = WriteString & IIf(Val(ParticipantInfo.Participant(inte).Pfields(CInt(ParticipantInfo.HeaderNameHash(ParticipantInfo.HeaderIndex.Item(z))))) > 0, ParticipantInfo.Participant(inte).Pfields(CInt(ParticipantInfo.HeaderNameHash(ParticipantInfo.HeaderIndex.Item(z)))) & vbTab, vbTab)

                                    Else
                                        WriteString = WriteString & ParticipantInfo.Participant(inte).Pfields(CInt(ParticipantInfo.HeaderNameHash(ParticipantInfo.HeaderIndex.Item(z)))) & vbTab
                                    End If
                                Next z
                            Else
                                WriteString = WriteString & ParticipantInfo.Participant(inte).ID & vbTab
                            End If


                            If ExcludeQues = False Then
                                If ShowTimesPResults = True Then
                                    ReportInfo.PartResps(iRespIndex).ResponsesAndTimes = Replace(ReportInfo.PartResps(iRespIndex).ResponsesAndTimes, "^/*|_DELIM4_|", vbTab)
                                    ReportInfo.PartResps(iRespIndex).ResponsesAndTimes = Replace(ReportInfo.PartResps(iRespIndex).ResponsesAndTimes, "¤", ";")
                                    ReportInfo.PartResps(iRespIndex).ResponsesAndTimes = Replace(ReportInfo.PartResps(iRespIndex).ResponsesAndTimes, "§", ",")
                                    ReportInfo.PartResps(iRespIndex).ResponsesAndTimes = Replace(ReportInfo.PartResps(iRespIndex).ResponsesAndTimes, "¬", "/")
                                    ReportInfo.PartResps(iRespIndex).ResponsesAndTimes = Replace(ReportInfo.PartResps(iRespIndex).ResponsesAndTimes, "|smicln|", ";")
                                    ReportInfo.PartResps(iRespIndex).ResponsesAndTimes = Replace(ReportInfo.PartResps(iRespIndex).ResponsesAndTimes, "|cma|", ",")
                                    ReportInfo.PartResps(iRespIndex).ResponsesAndTimes = Replace(ReportInfo.PartResps(iRespIndex).ResponsesAndTimes, "|slsh|", "/")
                                    WriteString = WriteString + Replace(ReportInfo.PartResps(iRespIndex).ResponsesAndTimes, vbCrLf, "")
                                Else
                                    ReportInfo.PartResps(iRespIndex).Responses = Replace(ReportInfo.PartResps(iRespIndex).Responses, "^/*|_DELIM4_|", vbTab)
                                    ReportInfo.PartResps(iRespIndex).Responses = Replace(ReportInfo.PartResps(iRespIndex).Responses, "¤", ";")
                                    ReportInfo.PartResps(iRespIndex).Responses = Replace(ReportInfo.PartResps(iRespIndex).Responses, "§", ",")
                                    ReportInfo.PartResps(iRespIndex).Responses = Replace(ReportInfo.PartResps(iRespIndex).Responses, "¬", "/")
                                    ReportInfo.PartResps(iRespIndex).Responses = Replace(ReportInfo.PartResps(iRespIndex).Responses, "|smicln|", ";")
                                    ReportInfo.PartResps(iRespIndex).Responses = Replace(ReportInfo.PartResps(iRespIndex).Responses, "|cma|", ",")
                                    ReportInfo.PartResps(iRespIndex).Responses = Replace(ReportInfo.PartResps(iRespIndex).Responses, "|slsh|", "/")
                                    WriteString = WriteString + Replace(ReportInfo.PartResps(iRespIndex).Responses, vbCrLf, "")
                                End If
                            End If

                            ' For example, with CTotal 3 and GradedQuesCnt 4, ratio mode writes "3
                            ' / 4" and percent mode writes 3 / 4 * 100 = "75%". Points are rounded
                            ' to two places, so 7.456 becomes 7.46. A GradedQuesCnt of 0 writes "0
                            ' / 0" or the 0% display text, which avoids dividing by zero.
                            If Graded = True Then
                                If ShowRatio Then
                                    If ReportInfo.GradedQuesCnt <> 0 Then
                                        WriteString = WriteString & CStr(ReportInfo.PartResps(iRespIndex).CTotal) & " / " & CStr(ReportInfo.GradedQuesCnt)
                                    Else
                                        WriteString = WriteString + "0 / 0"
                                    End If
                                ElseIf ShowPoints Then
                                    WriteString = WriteString + CStr(Math.Round(ReportInfo.PartResps(iRespIndex).PTotal, 2))
                                Else
                                    If ReportInfo.GradedQuesCnt <> 0 Then
                                        WriteString = WriteString & CStr(Math.Round(CDbl(ReportInfo.PartResps(iRespIndex).CTotal) / CDbl(ReportInfo.GradedQuesCnt) * 100, 2)) & "%"
                                    Else
                                        WriteString = WriteString & DISPLAYTEXT("0%")
                                    End If
                                End If
                            End If

                            If ShowTimesPResults = True Then
                                ' The response time is rounded to two places and placed after a
                                ' tab, under the TotRespTime header.
                                WriteString = WriteString & vbTab & CStr(Math.Round(ReportInfo.PartResps(iRespIndex).TotalRespTime, 2))
                            End If

                            ' Growing aResponses after each written row makes the new last slot
                            ' belong to the next row, which keeps slot n matched to sheet row 7 +
                            ' n.
                            WriteString = WriteString + vbCrLf
                            ReDim Preserve aResponses(UBound(aResponses) + 1)
                        End If
                    End If
                Next

                'Vote Weight needs to be set to text so ID starting with 0's are not messed up.
                If bParticipantHasResponses = True Then
                    oSheet.Columns(3, System.Reflection.Missing.Value).NumberFormat = "@"

                    'Clear clipboard to get rid of rich text header issue


                    System.Windows.Forms.Clipboard.SetDataObject("")

                    ' Pasting plain text at A6 lets Excel split tabs into cells and line breaks
                    ' into rows. The header lands in row 6 and participants start at row 7.
                    System.Windows.Forms.Clipboard.SetDataObject(WriteString)
                    oSheet.Cells(6, 1).Select
                    oApp.ActiveSheet.Paste()


                    'Clear clipboard to get rid of rich text header issue
                    System.Windows.Forms.Clipboard.SetDataObject("")

                    ' The header row is made bold and narrowed to width 5 as a starting point
                    ' before each column is sized below.
                    oSheet.Cells(6, 1).entirerow.font.bold = True
                    oSheet.Cells(6, 1).entirerow.columnwidth = 5

                    'Column width
                    Dim ColLetter As Integer = 1
                    Dim ColPrefix As Integer = 0

                    ' Each counted column's data below the header is copied to the clipboard and
                    ' read back as text. A column with no text is hidden. Because A1 is used,
                    ' UsedRange.Rows.Count equals the last used row number.
                    For col As Integer = 1 To CurrChar
                        ' Columns 1 to 21 take their letter straight from the alphabet string.
                        ' Beyond that, only the final counted column is examined, using the
                        ' ColPrefix and ColLetter pair.
                        If col <= 21 Then
                            WriteString = CStr(Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", col, 1))
                            oSheet.Columns.Range(WriteString & 7 & ":" & WriteString & oSheet.UsedRange.Rows.Count).Copy()
                            WriteString = Trim(CType(System.Windows.Forms.Clipboard.GetDataObject.GetData("System.String", True), String))
                            WriteString = Replace(WriteString, vbCrLf, "")

                            If WriteString = "" Then
                                oSheet.Columns(col, System.Reflection.Missing.Value).Hidden = True

                            Else
                                'Modified 01/09/2010 - Handles the size of the question column needs to be major
                                If oSheet.Columns(col, System.Reflection.Missing.Value).columnwidth < 15 AndAlso col <= DisplayInColumns Then
                                    oSheet.Columns(col, System.Reflection.Missing.Value).columnwidth = 15
                                ElseIf col <= DisplayInColumns Then
                                    oSheet.Columns(col, System.Reflection.Missing.Value).AutoFit()
                                ElseIf col > DisplayInColumns Then
                                    If frmMain.chkAutosize.Checked AndAlso col > DisplayInColumns Then
                                        oSheet.Columns(col, System.Reflection.Missing.Value).AutoFit()
                                    Else
                                        oSheet.Columns(col, System.Reflection.Missing.Value).columnwidth = 15
                                    End If
                                End If
                            End If

                            WriteString = ""
                            System.Windows.Forms.Clipboard.SetDataObject("")

                        End If

                        ' ColLetter and ColPrefix advance on every column. After column 26,
                        ' ColLetter wraps to 1 and ColPrefix becomes 1, so column 27 yields "AA"
                        ' and column 28 yields "AB".
                        If col > 21 And col = CurrChar Then
                            If ColPrefix = 0 Then
                                WriteString = CStr(Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", ColLetter, 1))
                            Else
                                WriteString = CStr(Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", ColPrefix, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", ColLetter, 1))
                            End If


                            oSheet.Columns.Range(WriteString & 7 & ":" & WriteString & oSheet.UsedRange.Rows.Count).Copy()
                            WriteString = Trim(CType(System.Windows.Forms.Clipboard.GetDataObject.GetData("System.String", True), String))
                            WriteString = Replace(WriteString, vbCrLf, "")


                            ' Errors while hiding or sizing this last column are ignored. Exit Try
                            ' skips the sizing once the column is hidden.
                            Try

                                If WriteString = "" Then
                                    oSheet.Columns(col, System.Reflection.Missing.Value).Hidden = True

                                    Exit Try
                                    'Modified 01/09/2010 - Handles the size of the question column needs to be major
                                ElseIf oSheet.Columns(col, System.Reflection.Missing.Value).columnwidth < 15 AndAlso col <= DisplayInColumns Then
                                    oSheet.Columns(col, System.Reflection.Missing.Value).columnwidth = 15
                                ElseIf col <= DisplayInColumns Then
                                    oSheet.Columns(col, System.Reflection.Missing.Value).AutoFit()
                                ElseIf col > DisplayInColumns Then
                                    If frmMain.chkAutosize.Checked AndAlso col > DisplayInColumns Then
                                        oSheet.Columns(col, System.Reflection.Missing.Value).AutoFit()
                                    Else
                                        oSheet.Columns(col, System.Reflection.Missing.Value).columnwidth = 15
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                            WriteString = ""
                            System.Windows.Forms.Clipboard.SetDataObject("")
                        End If

                        ColLetter += 1
                        If ColLetter = 27 Then
                            ColLetter = 1
                            ColPrefix += 1
                        End If

                    Next

                    ' Slot ctr maps to sheet row 7 + ctr. The last slot is the empty one added
                    ' after the final row, so it is skipped. With three rows written there are
                    ' four slots, and rows 7 to 9 are checked.
                    For ctr As Integer = 0 To UBound(aResponses) - 1
                        If aResponses(ctr) = True Then
                            oSheet.Rows(7 + ctr, System.Reflection.Missing.Value).font.colorindex = 48
                        End If
                    Next

                Else
                    ' When no participant produced a row, row 6 shows the no-responses message and
                    ' the first two columns are widened to 25 so it is readable.
                    oRng = oSheet.Range("A6:I6")
                    With oRng
                        'UI fails to display in correct direction
                        If frmMain.m_bRightToLeft = False Then
                            .HorizontalAlignment = Excel.Constants.xlLeft
                        Else
                            .HorizontalAlignment = Excel.Constants.xlRight
                        End If
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("PResNoResp")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                    oSheet.Columns(1, System.Reflection.Missing.Value).ColumnWidth = 25
                    oSheet.Columns(2, System.Reflection.Missing.Value).ColumnWidth = 25
                End If
                ' Selecting A1 and hiding gridlines set the view the user sees. Page setup
                ' failures are ignored so the report is still delivered.
                oSheet.Cells(1, 1).Select()

                oApp.ActiveWindow.DisplayGridlines = False

                Try
                    oSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                Catch
                End Try

                Try
                    oSheet.PageSetup.CenterFooter = CType(DISPLAYTEXT("Page"), String)
                Catch ex As Exception
                End Try

                ' The bundle file is named from m_iReportBundNum under USERAPPDATA\Bundle.
                ' Versions before 12 save .xls in the default format, and later versions in
                ' compatibility mode save explicitly as xlExcel8 .xls. Otherwise the file is
                ' .xlsx. Excel is then closed and quit rather than shown.
                If Bundled = True Then
                    If Val(oApp.Version) < 12 OrElse oApp.ActiveWorkbook.Excel8CompatibilityMode() = True Then
                        If Val(oApp.Version) < 12 Then
                            oApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", _
                            System.Type.Missing, System.Type.Missing, System.Type.Missing, _
                            System.Type.Missing, System.Type.Missing, _
                            Excel.XlSaveAsAccessMode.xlNoChange, System.Type.Missing, _
                            System.Type.Missing, System.Type.Missing, System.Type.Missing, _
                            System.Type.Missing)
                        Else
                            oApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", _
                            Excel.XlFileFormat.xlExcel8, System.Type.Missing, System.Type.Missing, _
                            System.Type.Missing, System.Type.Missing, _
                            Excel.XlSaveAsAccessMode.xlNoChange, System.Type.Missing, _
                            System.Type.Missing, System.Type.Missing, System.Type.Missing, _
                            System.Type.Missing)
                        End If
                    Else
                        oApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xlsx", , , , , , _
                         Excel.XlSaveAsAccessMode.xlNoChange, , , , , )
                    End If

                    oApp.ActiveWorkbook.Close()
                    oApp.Quit()
                Else
                    oApp.Visible = True
                End If

            Else
                ' With no participants, row 6 carries the no-participants message. The same page
                ' setup and the same bundle-save-or-show choice as above follow.
                oRng = oSheet.Range("A6:I6")
                With oRng
                    'UI fails to display in correct direction
                    If frmMain.m_bRightToLeft = False Then
                        .HorizontalAlignment = Excel.Constants.xlLeft
                    Else
                        .HorizontalAlignment = Excel.Constants.xlRight
                    End If
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("PResNoPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
                oSheet.Columns(1, System.Reflection.Missing.Value).ColumnWidth = 25
                oSheet.Columns(2, System.Reflection.Missing.Value).ColumnWidth = 25
                oApp.ActiveWindow.DisplayGridlines = False

                Try
                    oSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                Catch
                End Try

                Try
                    oSheet.PageSetup.CenterFooter = CType(DISPLAYTEXT("Page"), String)
                Catch ex As Exception
                End Try

                If Bundled = True Then
                    If Val(oApp.Version) < 12 OrElse oApp.ActiveWorkbook.Excel8CompatibilityMode() = True Then
                        If Val(oApp.Version) < 12 Then
                            oApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", _
                            System.Type.Missing, System.Type.Missing, System.Type.Missing, _
                            System.Type.Missing, System.Type.Missing, _
                            Excel.XlSaveAsAccessMode.xlNoChange, System.Type.Missing, _
                            System.Type.Missing, System.Type.Missing, System.Type.Missing, _
                            System.Type.Missing)
                        Else
                            oApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", _
                            Excel.XlFileFormat.xlExcel8, System.Type.Missing, System.Type.Missing, _
                            System.Type.Missing, System.Type.Missing, _
                            Excel.XlSaveAsAccessMode.xlNoChange, System.Type.Missing, _
                            System.Type.Missing, System.Type.Missing, System.Type.Missing, _
                            System.Type.Missing)
                        End If
                    Else
                        oApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xlsx", , , , , , _
                         Excel.XlSaveAsAccessMode.xlNoChange, , , , , )
                    End If

                    oApp.ActiveWorkbook.Close()
                    oApp.Quit()
                Else
                    oApp.Visible = True
                End If
            End If

        End If

        ' Every COM reference is released and set to Nothing, and GC.Collect runs, so the Excel
        ' process is not kept alive by this code. The cursor is reset and the culture is restored
        ' only if SetCulture changed it.
        m_frmMain.PBar.Value = 0
        ReleaseCOMObjects(oRng)
        ReleaseCOMObjects(oSheet)
        ReleaseCOMObjects(oApp)

        oRng = Nothing
        oSheet = Nothing
        oApp = Nothing
        oQuestions = Nothing
        oHeader1 = Nothing
        oQuestion = Nothing
        oUserRow = Nothing
        oXML = Nothing
        GC.Collect()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If bCultureChanged = True Then
            RestoreCulture()
        End If

    End Sub


#End Region


End Module
