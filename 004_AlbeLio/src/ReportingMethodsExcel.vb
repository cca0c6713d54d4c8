' Builds a demographic cross-tab report in Excel through COM interop from a session folder's
' TPSession.xml. Each non-anonymous question that has responses gets a numbered header. Choice,
' fill-in and matching questions also get a row of answer labels. When demographic groups exist,
' they then get one row of percentages per group and a 3D column chart of those rows. A single row
' cursor, FoundLoc, carries the layout from one block to the next, while StartLine numbers the
' questions and drives the progress bar. The cancel flag is polled once per question, and every
' exit path releases the COM objects and restores the culture changed at the start.
Option Compare Binary
Option Explicit On
Option Strict Off

Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Reflection

Partial Public Module ReportingMethods
#Region "Create Excel Tabular Chart Report"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a tabular chart demographics report in excel format
    ''' </summary>
    ''' 
    ''' <param name="Path">
    ''' Path of TurningPoint Session files (TPSession.xml).
    ''' </param>
    ''' -----------------------------------------------------------------------------
    Public Sub ExcelCrosstabChart(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ''''''''''''''''''''''
        ' Excel Variables
        Dim Excel As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.ApplicationClass
        ' Chart added for the current question; the variable is overwritten for each question, and
        ' only its last value is released at the end.
        Dim chtObj As Microsoft.Office.Interop.Excel.ChartObject
        Dim Series1 As Microsoft.Office.Interop.Excel.Series
        Dim CellRange As Microsoft.Office.Interop.Excel.Range
        Dim Sheet As Microsoft.Office.Interop.Excel.Worksheet
        ' Result of Array.IndexOf on a group's device array; -1 means the responding device is not
        ' in that group.
        Dim iDeviceIndex As Integer
        Dim Newstr As String
        ''''''''''''''''''''''
        ' XML Variables
        Dim XMLd As XmlDocument
        Dim XMLQuestions As XmlElement
        Dim XMLQElement, XMLS As XmlElement
        Dim XMLSAnswers As XmlElement
        Dim m_bDSameAnswerSet As Boolean
        ''''''''''''''''''''''
        ' Array Variables
        Dim Arr() As String
        Dim ArrLetter() As Integer
        Dim CurrentPartList As TPReportsOther.ParticipantList
        ''''''''''''''''''''''
        ' Counters
        Dim a, i As Integer
        ' Row of the answer-label header for the current question, which is the row just above the
        ' first group row.
        Dim QANum As Integer
        ' Row cursor for the sheet, the next row to write. It starts at 5, just under the title,
        ' session name and creation date in rows 1, 3 and 4.
        Dim FoundLoc As Integer
        ' Number of questions processed so far. It gives the printed number (StartLine + 1) and
        ' the progress-bar value.
        Dim StartLine As Integer
        ' First holds the question count from the XML, which becomes the progress-bar maximum. It
        ' is later reused as a character index when scanning response strings.
        Dim CurCount As Integer
        ' Reused as the answer count for matching headers, as the matched-pair count per response,
        ' and as the digit being searched for in choice answers.
        Dim Count As Integer
        ''''''''''''''''''''''
        ' Strings
        Dim Text As String
        Dim Anonymous, NR, PR, ZB As Boolean
        ' AnswerText builds tab-separated rows for pasting and splitting into columns. RText
        ' collects the column letters of correct answers, which are shaded later.
        Dim AnswerKeywords, AnswerText, RText, ResponseText As String
        Dim ResponseKeywords() As String
        ' AnswerLength is the 1-based index of the last answer column (A = 1), turned into a
        ' letter with Mid on the alphabet string. elevations is the number of extra rows a long
        ' question header spans.
        Dim AnswerLength, elevations As Integer
        ' Tells each of the three exit paths whether RestoreCulture must be called.
        Dim bCultureChanged As Boolean

        '' This was added to preserve culture using the system ' inside the xml file. User and locale setting do not matter
        bCultureChanged = TPReportsOther.SetCulture(Excel.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

        XMLd = New XmlDocument
        Cursor.Current = Cursors.WaitCursor

        Try
            ' TPSession.xml is a fixed file name and Path is the folder that holds it. On any load
            ' error the exception text is shown, Excel is quit and released, and the sub returns
            ' before any workbook exists.
            XMLd.Load(Path & "\TPSession.xml")
        Catch VarEx As Exception
            Language.TPMessageBox(VarEx.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Excel.Quit()
            TPReportsOther.ReleaseCOMObjects(Excel)
            Excel = Nothing
            XMLd = Nothing
            GC.Collect()
            Cursor.Current = Cursors.Default
            If bCultureChanged Then TPReportsOther.RestoreCulture()
            Exit Sub
        End Try
        With Excel
            .Workbooks.Add()
            Dim SheetName As String = CheckReportNameLength(CStr(Language.DISPLAYTEXT("TabChartName")))
            With .ActiveWorkbook.Sheets
                Dim oldSheet As String
                ' Of the new workbook's default sheets, the first is renamed to the report name
                ' and the second and third are hidden. Any further sheets are left as they are.
                For counter As Integer = 1 To .Count Step 1
                    Select Case counter
                        Case 1
                            oldSheet = CStr(.Item(counter).name)
                            .Item(oldSheet).Name = SheetName
                        Case 2
                            oldSheet = CStr(.Item(counter).name)
                            .Item(oldSheet).Visible = False
                        Case 3
                            oldSheet = CStr(.Item(counter).name)
                            .Item(oldSheet).Visible = False
                    End Select
                Next counter
            End With
            'Check to see if version of excel is greater than 97-2003
            If Val(.Version) > 11 Then
                ' Version "12.0" gives Val 12, so this runs on Excel 2007 and later. It turns off
                ' the compatibility checker that Excel would otherwise show when saving in an
                ' older format.
                .ActiveWorkbook.CheckCompatibility = False
            End If
            ' The lookup by SheetName works only because the first sheet was renamed above.
            Sheet = CType(.ActiveWorkbook.Sheets(SheetName), Microsoft.Office.Interop.Excel.Worksheet)

            If Not My.Forms.frmMain.m_bRightToLeft Then
                Sheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            Else
                Sheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            End If
            ' Column A holds the group names, so it is wider than the answer columns B through K.
            Sheet.Columns(1).ColumnWidth = 18
            SetExcelFontFormat(Sheet)
            For x As Integer = 2 To 11
                Sheet.Columns(x).ColumnWidth = 15 'Set the width of Column 
            Next x

            '''Puts the title on the page
            CellRange = Sheet.Range("A1:G1")
            With CellRange
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("TabChartTitle") ' Sets Page Title 
                .Font.Bold = True
            End With
            CellRange = Sheet.Range("A3:G3")
            With CellRange
                If Not My.Forms.frmMain.m_bRightToLeft Then
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                End If
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & TPReportsOther.m_sSessionName ' Sets SessionName
                .Font.Bold = True
            End With
            CellRange = Sheet.Range("A4:G4")
            With CellRange
                If Not My.Forms.frmMain.m_bRightToLeft Then
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                Else
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                End If
                .Merge() 'Used to set the date/time string, makes a merge
                .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With
            Dim Struct As TPReportsOther.GroupsStruct
            ' FillDemoInfo decides between the report body and the no-demographics notice in the
            ' Else branch. The code below reads Struct.GroupIndex, Struct.Groups and
            ' Struct.DeviceIDList after this call.
            If FillDemoInfo(XMLd, Struct) Then
                If Not (CurrentPartList.HasParticipants) Then
                    FillPartInfo(CurrentPartList, XMLd)
                End If
                Dim CI As CrossInfo
                FoundLoc = 5
                XMLQuestions = CType(XMLd.DocumentElement.SelectSingleNode("questions"), XmlElement)
                If Not XMLQuestions Is Nothing Then '' This makes it so that reports can be printed even with no questions/answers asked/recorded.
                    StartLine = 0
                    ' Val returns 0 when the count attribute is missing, which leaves the progress
                    ' bar with a maximum of 0.
                    CurCount = CInt(Val(XMLQuestions.GetAttribute("count")))
                    TPReportsOther.m_frmMain.PBar.Maximum = CurCount
                    For Each XMLQElement In XMLQuestions.ChildNodes
                        ' Questions with no recorded responses are skipped entirely. They take no
                        ' number and do not advance the progress bar.
                        If XMLQElement.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                            Try
                                ' A missing attribute yields an empty string, which CBool rejects,
                                ' and the Catch turns that into False. The next two flags follow
                                ' the same pattern.
                                Anonymous = CBool(XMLQElement.GetAttribute("anonymous"))
                            Catch VarEx As Exception
                                Anonymous = False
                            End Try
                            Try
                                NR = CBool(XMLQElement.GetAttribute("numericresponse"))
                            Catch VarEx As Exception
                                NR = False
                            End Try
                            Try
                                PR = CBool(XMLQElement.GetAttribute("priorityranking"))
                            Catch VarEx As Exception
                                PR = False
                            End Try
                            ' Anonymous questions are left out of the report and take no number.
                            If Not Anonymous Then
                                Text = XMLQElement.GetAttribute("type")
                                ' zerobased is read only when it is present and non-empty, so
                                ' CBool never sees an empty string here. It later decides whether
                                ' the first answer is keyed by digit 0 or digit 1.
                                If XMLQElement.HasAttribute("zerobased") AndAlso Not XMLQElement.GetAttribute("zerobased") = "" Then
                                    ZB = CBool(XMLQElement.GetAttribute("zerobased"))
                                Else
                                    ZB = False
                                End If
                                If Text = "F" Then
                                    ' For fill-in questions, the semicolon-separated keyword text
                                    ' becomes the label in column B. The split list is what each
                                    ' response is checked against.
                                    AnswerKeywords = XMLQElement.SelectSingleNode("keywords").InnerText
                                    ResponseKeywords = Split(AnswerKeywords, ";")
                                End If
                                Try 'Handles user canceling report.
                                    ' On cancel, the workbook is closed without saving, Excel is
                                    ' quit and released, and the culture is restored. The partly
                                    ' built report is discarded.
                                    If TPReportsOther.m_bCancelReport = True Then
                                        TPReportsOther.m_bCancelReport = False
                                        .ActiveWorkbook.Close(False)
                                        .Quit()
                                        TPReportsOther.m_frmMain.PBar.Value = 0
                                        TPReportsOther.ReleaseCOMObjects(chtObj)
                                        TPReportsOther.ReleaseCOMObjects(CellRange)
                                        TPReportsOther.ReleaseCOMObjects(Sheet)
                                        TPReportsOther.ReleaseCOMObjects(Excel)
                                        chtObj = Nothing
                                        CellRange = Nothing
                                        Sheet = Nothing
                                        Excel = Nothing
                                        XMLQuestions = Nothing
                                        XMLSAnswers = Nothing
                                        XMLQElement = Nothing
                                        XMLS = Nothing
                                        XMLd = Nothing
                                        GC.Collect()
                                        Cursor.Current = Cursors.Default
                                        If bCultureChanged Then TPReportsOther.RestoreCulture()
                                        Exit Sub
                                    End If
                                    ' Errors from the cancel handling or the progress update are
                                    ' swallowed so that the report carries on.
                                    TPReportsOther.m_frmMain.PBar.Value = StartLine
                                Catch
                                End Try

                                ' Lets the window repaint the progress bar and handle clicks. This
                                ' is how a cancel request can set the flag that is checked at the
                                ' next question.
                                System.Windows.Forms.Application.DoEvents()

                                Newstr = XMLQElement.SelectSingleNode("text").InnerText.Replace(vbVerticalTab, "").Replace(vbTab, "  ")

                                ' Essay, moment and wager questions get only a labelled header.
                                ' They have no answer row, group rows or chart.
                                Select Case Text
                                    Case "E", "M", "W"
                                        Select Case Text
                                            Case "E"
                                                Newstr = String.Concat(Newstr, " ", CStr(Language.DISPLAYTEXT("Essay")))
                                            Case "M"
                                                Newstr = String.Concat(Newstr, " ", CStr(Language.DISPLAYTEXT("Moment")))
                                            Case "W"
                                                Newstr = String.Concat(Newstr, " ", CStr(Language.DISPLAYTEXT("Wager")))
                                        End Select
                                        If Len(Newstr) > 90 Then
                                            ' Long headers span extra rows. CInt rounds Len/90 to
                                            ' the nearest whole number, with halves going to even.
                                            ' A 200-character header gives 2.22 → 2 extra rows
                                            ' (FoundLoc to FoundLoc+2); 135 characters gives 1.5 →
                                            ' 2, and 225 characters gives 2.5 → 2.
                                            elevations = CInt(Len(Newstr) / 90)
                                            CellRange = Sheet.Range("A" & CStr(FoundLoc) & ":I" & CStr(FoundLoc + elevations))
                                            FoundLoc = FoundLoc + elevations
                                        Else
                                            ' A short header first advances the cursor, which
                                            ' leaves a blank row above it. The long-header branch
                                            ' starts on the current row instead.
                                            FoundLoc = FoundLoc + 1
                                            CellRange = Sheet.Range("A" & CStr(FoundLoc) & ":G" & CStr(FoundLoc))
                                        End If

                                        With CellRange
                                            If Not My.Forms.frmMain.m_bRightToLeft Then
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                            Else
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                            End If
                                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                            .WrapText = True
                                            .MergeCells = False
                                            .Merge()
                                            .Font.Bold = True
                                            ' StartLine starts at 0, so the first reported
                                            ' question is labelled "1.)".
                                            .FormulaR1C1 = CStr(StartLine + 1) & ".)  " & Newstr
                                        End With
                                        ' Moves the cursor past the header's last row.
                                        FoundLoc = FoundLoc + 1
                                    Case Else
                                        If Text = "" Then
                                            ''This case ignores answers without questions
                                        Else
                                            If Text = "F" Then
                                                If NR Then
                                                    Newstr = Newstr & " " & Language.DISPLAYTEXT("NumericResponse")
                                                Else
                                                    Newstr = String.Concat(Newstr, " ", CStr(Language.DISPLAYTEXT("FillBlank")))
                                                End If
                                            ElseIf Text = "Q" Then
                                                ' Priority-ranking questions are labelled
                                                ' differently from plain multiple choice, but both
                                                ' are counted the same way further down.
                                                Newstr = Newstr & " " & CStr(IIf(PR, Language.DISPLAYTEXT("PRank"), Language.DISPLAYTEXT("MultChoice")))
                                            End If
                                            If Text = "H" Then
                                                Newstr = String.Concat(Newstr, " ", CStr(Language.DISPLAYTEXT("Matching")))
                                            End If

                                            ' Row where this question's block begins, taken before
                                            ' the header moves the cursor.
                                            Dim SavedFoundLoc As Integer = FoundLoc
                                            If Len(Newstr) > 90 Then
                                                elevations = CInt(Len(Newstr) / 90)
                                                CellRange = Sheet.Range("A" & CStr(FoundLoc) & ":G" & CStr(FoundLoc + elevations))
                                                FoundLoc = FoundLoc + elevations
                                            Else
                                                FoundLoc = FoundLoc + 1
                                                CellRange = Sheet.Range("A" & CStr(FoundLoc) & ":G" & CStr(FoundLoc))
                                            End If

                                            With CellRange
                                                If Not My.Forms.frmMain.m_bRightToLeft Then
                                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                                Else
                                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                                End If
                                                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                                .WrapText = True
                                                .MergeCells = False
                                                .Merge()
                                                .Font.Bold = True
                                                .FormulaR1C1 = CStr(StartLine + 1) & ".)  " & Newstr
                                            End With
                                            FoundLoc = FoundLoc + 1
                                            ' AnswerLength 1 stands for column A. AnswerText
                                            ' begins with a tab so that, when pasted at column A,
                                            ' the first label lands in B and A stays empty.
                                            AnswerLength = 1
                                            AnswerText = vbTab
                                            RText = ""

                                            Select Case Text
                                                Case "F"
                                                    ' Fill-in questions use two tallies: index 0 for
                                                    ' responses the keyword or numeric check accepts,
                                                    ' and index 1 for the rest. Column B holds the
                                                    ' keyword label and is the column shaded as correct.
                                                    ReDim ArrLetter(1)
                                                    RText = "B"
                                                    If NR Then
                                                        AnswerText = AnswerText & ReturnFormattedNumericResponseString(ResponseKeywords)
                                                    Else
                                                        AnswerText = AnswerText & AnswerKeywords.Replace(vbTab, "")
                                                    End If
                                                    AnswerText = AnswerText & vbTab & CStr(Language.DISPLAYTEXT("RespOther")) & vbTab
                                                    ' AnswerLength becomes 3, so the last answer column
                                                    ' is C, with keywords in B and other in C.
                                                    AnswerLength = AnswerLength + 2
                                                Case "H"
                                                    Count = CInt(XMLQElement.SelectSingleNode("answers").Attributes("count").Value)
                                                    ' Labels run from full to none. With 3 answers the
                                                    ' header reads "3/3", "2/3", "1/3", "0/3" in columns
                                                    ' B to E, and AnswerLength = 3 + 2 = 5 gives last
                                                    ' column E. Column B, the full-match column, is the
                                                    ' one shaded.
                                                    While Count >= 0
                                                        AnswerText = AnswerText & CStr(Language.DISPLAYTEXT("ResQuesMatched") & " " & Count & "/" & CInt(XMLQElement.SelectSingleNode("answers").Attributes("count").Value) & vbTab)
                                                        Count = Count - 1
                                                    End While
                                                    RText = "B"
                                                    AnswerLength = CInt(XMLQElement.SelectSingleNode("answers").Attributes("count").Value) + 2
                                                Case Else
                                                    XMLSAnswers = CType(XMLQElement.SelectSingleNode("answers"), XmlElement)
                                                    ' Each choice answer adds one label column. An
                                                    ' answer counts as correct when its value is
                                                    ' "correct" in any case, or a number above zero. The
                                                    ' letter is taken at AnswerLength + 1 before the
                                                    ' increment, so the first answer maps to B and the
                                                    ' second to C. After k answers, AnswerLength is k +
                                                    ' 1.
                                                    For Each XMLS In XMLSAnswers
                                                        AnswerText = AnswerText & XMLS.SelectSingleNode("text").InnerText.Replace(vbTab, "") & vbTab
                                                        If XMLS.GetAttribute("value").ToLower = "correct" OrElse (IsNumeric(Expression:=XMLS.GetAttribute("value")) AndAlso Val(XMLS.GetAttribute("value")) > 0) Then
                                                            RText = RText & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", AnswerLength + 1, 1)
                                                        End If
                                                        AnswerLength = AnswerLength + 1
                                                    Next 'loop
                                            End Select
                                            '''set text in the clipboard then paste
                                            Clipboard.SetDataObject("")
                                            Clipboard.SetDataObject(AnswerText)
                                            Sheet.Cells(FoundLoc, 1).Select()
                                            Sheet.Rows(FoundLoc).Numberformat = "@"
                                            .ActiveSheet.Paste()
                                            Clipboard.SetDataObject("")
                                            ' Bolds the header row from column A to the last
                                            ' answer column.
                                            Sheet.Range("A" & CStr(FoundLoc) & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", AnswerLength, 1) & CStr(FoundLoc)).Font.Bold = True

                                            ''Code to put the Answer Header into the page
                                            QANum = FoundLoc
                                            ' QANum keeps the label header row, and the cursor
                                            ' moves to the first group row.
                                            FoundLoc = FoundLoc + 1
                                            m_bDSameAnswerSet = True

                                            If Text <> "F" Then

                                                CI.QuesAnsCount = CLng(Val(XMLQElement.SelectSingleNode("answers").Attributes("count").Value))

                                            End If
                                            ' Group rows and a chart are produced only when
                                            ' FillDemoInfo supplied group names. Otherwise the
                                            ' question gets just its header and label row.
                                            If Struct.GroupIndex IsNot Nothing Then
                                                ' MULTIPLE GROUP REPORTING
                                                If Not m_bDSameAnswerSet Then
                                                    Sheet.Cells.Range("A" & CStr(SavedFoundLoc) & ":M" & CStr(QANum)).Copy()
                                                    Sheet.Cells(FoundLoc, 1).Select()
                                                    .ActiveSheet.Paste()
                                                    Clipboard.SetDataObject("")
                                                    FoundLoc = FoundLoc + (QANum - SavedFoundLoc + 1)
                                                End If
                                                ' Despite its name, this holds the first group row;
                                                ' LastColumn - 1 is the label header row.
                                                Dim LastColumn As Integer = FoundLoc
                                                If XMLQElement.GetAttribute("type") <> "F" Then
                                                    ' Both arrays are sized from the answers count
                                                    ' attribute with count + 1 slots, indexes 0 to
                                                    ' count.
                                                    ReDim Arr(CInt(XMLQElement.SelectSingleNode("answers").Attributes("count").Value))
                                                    ReDim ArrLetter(CInt(XMLQElement.SelectSingleNode("answers").Attributes("count").Value))
                                                    If XMLQElement.GetAttribute("type") = "H" Then 'Fill Array and Letter Array
                                                        ' Matching questions keep all count + 1 slots, one
                                                        ' for each possible number of matched pairs from 0
                                                        ' to count.
                                                        For i = UBound(Arr) To 0 Step -1
                                                            Arr(i) = CStr(Language.DISPLAYTEXT("ResQuesMatched") & " " & i & "/" & UBound(Arr))
                                                        Next 'loop
                                                        i = UBound(Arr) + 1
                                                    Else
                                                        Try

                                                            XMLSAnswers = CType(XMLQElement.SelectSingleNode("answers"), XmlElement)
                                                            i = 0
                                                            For Each XMLS In XMLSAnswers
                                                                Arr(i) = XMLS.SelectSingleNode("text").InnerText
                                                                i = i + 1
                                                            Next 'loop

                                                        Catch
                                                        End Try
                                                        ' Choice questions drop the extra slot, leaving one
                                                        ' entry per answer at indexes 0 to count - 1.
                                                        ' Fill-in questions skip this block and keep the
                                                        ' two-slot ArrLetter set above.
                                                        ReDim Preserve Arr(UBound(Arr) - 1)
                                                        ReDim Preserve ArrLetter(UBound(ArrLetter) - 1)
                                                    End If
                                                End If

                                                ' Writes one sheet row per demographic group, and
                                                ' the tallies are recounted for each group.
                                                For a = 0 To UBound(Struct.GroupIndex)
                                                    AnswerText = ""
                                                    Select Case Text
                                                        Case "F"
                                                            For v As Integer = 0 To UBound(ArrLetter) Step 1
                                                                ArrLetter(v) = 0
                                                            Next
                                                            XMLSAnswers = CType(XMLQElement.SelectSingleNode("responses"), XmlElement)
                                                            For Each XMLS In XMLSAnswers 'for each response that has at least one keyword answer
                                                                ResponseText = XMLS.InnerText
                                                                ' Device ids are compared after LTrimZeros against
                                                                ' the group's device array. A response counts for
                                                                ' the group only when its device is found there.
                                                                AnswerKeywords = TPReportsOther.LTrimZeros(XMLS.GetAttribute("id"))
                                                                Try
                                                                    If Not AnswerKeywords = "" Then
                                                                        iDeviceIndex = Array.IndexOf(Struct.Groups(a).Device, AnswerKeywords)
                                                                        If Not iDeviceIndex = -1 Then
                                                                            ' Fill-in questions also require the device to be in
                                                                            ' DeviceIDList. Accepted responses go to slot 0 and
                                                                            ' others to slot 1.
                                                                            If Struct.DeviceIDList.Contains(AnswerKeywords) Then
                                                                                If NR Then
                                                                                    If CheckNumericResponse(ResponseText, ResponseKeywords) Then
                                                                                        ArrLetter(0) += 1
                                                                                    Else
                                                                                        ArrLetter(1) += 1
                                                                                    End If
                                                                                ElseIf CheckKeywords(ResponseKeywords, ResponseText) Then
                                                                                    ArrLetter(0) += 1
                                                                                Else
                                                                                    ArrLetter(1) += 1
                                                                                End If

                                                                            End If
                                                                        End If
                                                                    End If
                                                                Catch
                                                                End Try
                                                            Next 'loop
                                                        Case "H"
                                                            'We probably don't need this, though it is a basic listing
                                                            ResponseKeywords = Split(XMLQElement.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")
                                                            ' ReDim without Preserve keeps the size but zeroes
                                                            ' every slot for this group.
                                                            ReDim ArrLetter(UBound(ArrLetter))
                                                            XMLSAnswers = CType(XMLQElement.SelectSingleNode("responses"), XmlElement)
                                                            For Each XMLS In XMLSAnswers
                                                                ResponseText = XMLS.InnerText
                                                                AnswerKeywords = TPReportsOther.LTrimZeros(XMLS.GetAttribute("id"))
                                                                Count = 0
                                                                For CurCount = 0 To Len(ResponseText) - 1
                                                                    AnswerText = ResponseText.Substring(CurCount, 1)
                                                                    If IsNumeric(AnswerText) Then
                                                                        If AnswerText = ResponseKeywords(CurCount) Then
                                                                            Count = Count + 1
                                                                        End If
                                                                    End If
                                                                Next 'Loop
                                                                Try
                                                                    iDeviceIndex = Array.IndexOf(Struct.Groups(a).Device, AnswerKeywords)
                                                                    If Not iDeviceIndex = -1 Then
                                                                        ' Each response in the group adds one to the slot
                                                                        ' for its number of correctly matched pairs.
                                                                        ArrLetter(Count) += 1
                                                                    End If
                                                                Catch
                                                                End Try
                                                            Next 'loop
                                                        Case Else
                                                            For i = 0 To UBound(Arr)
                                                                ' This is the digit searched for answer i. It is
                                                                ' one-based by default, with the tenth answer (i = 9
                                                                ' → 10) keyed as 0; zero-based questions use i
                                                                ' directly.
                                                                If Not ZB Then
                                                                    Count = i + 1
                                                                    If Count = 10 Then
                                                                        Count = 0
                                                                    End If
                                                                Else
                                                                    Count = i
                                                                End If
                                                                ArrLetter(i) = 0
                                                                XMLSAnswers = CType(XMLQElement.SelectSingleNode("responses"), XmlElement)
                                                                For Each XMLS In XMLSAnswers
                                                                    ResponseText = XMLS.InnerText
                                                                    AnswerKeywords = TPReportsOther.LTrimZeros(XMLS.GetAttribute("id"))
                                                                    For CurCount = 0 To Len(ResponseText) - 1
                                                                        ' Every character of a response is checked. Without
                                                                        ' zerobased, a response "13" adds to both the first
                                                                        ' and the third answer.
                                                                        If IsNumeric(ResponseText.Substring(CurCount, 1)) AndAlso CDbl(ResponseText.Substring(CurCount, 1)) = Count Then
                                                                            Try
                                                                                iDeviceIndex = Array.IndexOf(Struct.Groups(a).Device, AnswerKeywords)
                                                                                If Not iDeviceIndex = -1 Then
                                                                                    ArrLetter(i) += 1
                                                                                End If
                                                                            Catch
                                                                            End Try
                                                                        End If
                                                                    Next 'Loop
                                                                Next 'loop
                                                            Next
                                                    End Select

                                                    ' demographic variable
                                                    ' Write the demographic responses to the spreadsheet followed by the answers
                                                    Dim TotalRespondents As Integer = 0    ' total respondents for this cycle
                                                    ' TotalRespondents is the sum of the tallies, so for
                                                    ' choice questions it counts selections. A group
                                                    ' with tallies 3 and 1 gives 4, and the cells show
                                                    ' 0.75 and 0.25 as percentages.
                                                    AnswerText = ""
                                                    For i = 0 To UBound(ArrLetter)
                                                        TotalRespondents = TotalRespondents + ArrLetter(i)
                                                    Next

                                                    If Text = "H" Then

                                                        ' Written from the last slot down so the values line
                                                        ' up with the header, which lists full matches
                                                        ' first.
                                                        For i = UBound(ArrLetter) To 0 Step -1
                                                            Newstr = FormatPercent(ArrLetter(i) / CDbl(TotalRespondents))
                                                            ' With no counted responses the division is 0 / 0.0,
                                                            ' a Double NaN, and the text "NaN" is replaced with
                                                            ' "0.00%".
                                                            If Newstr = "NaN" Then
                                                                Newstr = "0.00%"
                                                            End If
                                                            AnswerText = AnswerText & Newstr & vbTab
                                                        Next 'loop

                                                    Else
                                                        For i = 0 To UBound(ArrLetter)
                                                            Newstr = FormatPercent(ArrLetter(i) / CDbl(TotalRespondents))
                                                            If Newstr = "NaN" Then
                                                                Newstr = "0.00%"
                                                            End If
                                                            AnswerText = AnswerText & Newstr & vbTab
                                                        Next 'loop
                                                    End If

                                                    ' Column A uses text format so the group name is
                                                    ' stored as written.
                                                    Sheet.Cells(FoundLoc, 1).NumberFormat = "@"

                                                    Sheet.Cells(FoundLoc, 1).Font.Bold = True

                                                    '''Set DemoText
                                                    Sheet.Cells(FoundLoc, 1).FormulaR1C1 = Struct.GroupIndex(a).Replace(vbTab, "")

                                                    '''Set AnswerText
                                                    Sheet.Cells(FoundLoc, 2).FormulaR1C1 = AnswerText
                                                    ' This gets the data into columns not one cell
                                                    Sheet.Cells(FoundLoc, 2).TextToColumns(DataType:=Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited, ConsecutiveDelimiter:=False, TAB:=False, Other:=True, OtherChar:=vbTab)
                                                    FoundLoc = FoundLoc + 1
                                                Next 'for each demo value (Structure.GroupIndex(a))

                                                ' Set formatting for answerlines histogram lines
                                                CellRange = Sheet.Range("B" & CStr(LastColumn) & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", AnswerLength, 1) & CStr(FoundLoc - 1))
                                                With CellRange
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                                    ' Inner horizontal lines are drawn only when there
                                                    ' is more than one group row.
                                                    If LastColumn <> FoundLoc - 1 Then
                                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                                    End If
                                                    ' The inner vertical line is set inside a Try so
                                                    ' that an error there does not stop the report.
                                                    Try
                                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                                    Catch
                                                    End Try
                                                End With

                                                ''' Set Colors of the Letters for the BarGraphs
                                                If RText <> "" Then
                                                    For i = 1 To Len(RText)
                                                        ' Format cells in the specified range
                                                        CellRange = Sheet.Range(Mid(RText, i, 1) & CStr(LastColumn) & ":" & Mid(RText, i, 1) & CStr(FoundLoc - 1))
                                                        CellRange.Font.ColorIndex = 2                    ' font color is white
                                                        With CellRange.Interior                          ' interior formatting goes here
                                                            .ColorIndex = 50                    ' the ColorIndex value to use
                                                            .Pattern = Microsoft.Office.Interop.Excel.Constants.xlSolid
                                                            .PatternColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                                                        End With
                                                    Next 'Loop
                                                End If
                                                m_bDSameAnswerSet = False

                                                'Add the Cross Tab Chart
                                                chtObj = CType(Sheet.ChartObjects(System.Reflection.Missing.Value).Add(10, FoundLoc * 12.75, 595, 225), Microsoft.Office.Interop.Excel.ChartObject)
                                                ' Set the chart application type
                                                chtObj.Chart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DColumnClustered
                                                ' The source includes column A so that group names
                                                ' become series names. PlotBy 1 (xlRows) makes each
                                                ' group row one series. The label header row is
                                                ' outside the range.
                                                chtObj.Chart.SetSourceData(Sheet.Range("A" & CStr(LastColumn) & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", AnswerLength, 1) & CStr(FoundLoc - 1)), 1)

                                                ' Set the x-axis data series
                                                For i = 1 To UBound(Struct.GroupIndex) + 1
                                                    CellRange = Sheet.Range("B" & CStr(LastColumn - 1) & ":" & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", AnswerLength, 1) & CStr(LastColumn - 1))
                                                    Try
                                                        Series1 = CType(chtObj.Chart.SeriesCollection(i), Microsoft.Office.Interop.Excel.Series)
                                                        Series1.XValues = CellRange
                                                    Catch
                                                    End Try
                                                Next 'Loop

                                                ' Value-axis steps of 0.1, which is 10% for the
                                                ' percentage cells.
                                                chtObj.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MajorUnit = 0.1
                                                chtObj.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MinorUnit = 0.1
                                                chtObj.Chart.ChartArea.Fill.PresetTextured(Microsoft.Office.Core.MsoPresetTexture.msoTextureCanvas)
                                                With chtObj.Chart
                                                    .Elevation = 15
                                                    .Perspective = 30
                                                    .Rotation = 20
                                                    .RightAngleAxes = True
                                                    .HeightPercent = 100
                                                    .AutoScaling = True
                                                End With

                                                ' Increment the counter so that the next chart starts below the prior chart with some extra space
                                                FoundLoc = FoundLoc + 20
                                                If TPReportsOther.m_frmMain.ChkPrintPageBreaks.Checked = True Then
                                                    ' Adds an optional page break under each chart,
                                                    ' controlled by the checkbox on the main form.
                                                    .ActiveWindow.SelectedSheets.HPageBreaks.Add(Sheet.Rows(FoundLoc))
                                                End If
                                            End If
                                        End If
                                End Select
                                ' Counts every non-anonymous question that has responses,
                                ' including essay-type and empty-type ones, so numbering and
                                ' progress advance for them too.
                                StartLine = StartLine + 1
                            End If
                        End If
                    Next
                End If


                'Drawing properties
                For i = 1 To CInt(Sheet.DrawingObjects.Count())
                    Sheet.DrawingObjects(i).RoundedCorners = True
                    Sheet.DrawingObjects(i).Shadow = True
                Next

            Else
                '' This part is for when there is no demographics
                CellRange = Sheet.Range("A7:I7")
                With CellRange
                    If Not My.Forms.frmMain.m_bRightToLeft Then
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    Else
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                    End If
                    .Merge()
                    .FormulaR1C1 = Language.DISPLAYTEXT("TabNoDemo")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If

            'Send user to upper left of page
            Sheet.Cells(1, 1).select()


            ' Centres all answer and percentage columns.
            Sheet.Columns("B:Z").HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter

            Try
                ' The page setup calls sit in Try blocks so that an error there does not stop the
                ' report.
                Sheet.PageSetup.CenterFooter = CStr(Language.DISPLAYTEXT("Page")) 'Builds page number in center footer
            Catch VarEx As Exception
            End Try
            Try
                '' Sets the page orientation to Landscape
                Sheet.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
            Catch
            End Try

            'Add custom document property for the report type (for purposes of how this report can be used in PP InfoCal)
            .ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("TabChartName"))
        End With
        If Bundled Then
            ''saves file in the user\bundle folder as the reportbundnum
            If Val(Excel.Version) < 12 OrElse Excel.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(Excel.Version) < 12 Then
                    Excel.ActiveWorkbook.SaveAs(TPReportsOther.USERAPPDATA & "\Bundle\" & CStr(TPReportsOther.m_iReportBundNum) & ".xls", , , , , , Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)
                Else
                    Excel.ActiveWorkbook.SaveAs(TPReportsOther.USERAPPDATA & "\Bundle\" & CStr(TPReportsOther.m_iReportBundNum) & ".xls", Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8, , , , , Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)
                End If
            Else
                Excel.ActiveWorkbook.SaveAs(TPReportsOther.USERAPPDATA & "\Bundle\" & CStr(TPReportsOther.m_iReportBundNum) & ".xlsx", , , , , , Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)
            End If
            'Closes the saved Excel workbook
            Excel.ActiveWorkbook.Close()
            Excel.Quit()
        Else
            ' Unbundled reports are left open for the user: Excel is made visible and is not quit.
            Excel.Visible = True
        End If

        TPReportsOther.m_frmMain.PBar.Value = 0

        'Releases ComObjects
        TPReportsOther.ReleaseCOMObjects(chtObj)
        TPReportsOther.ReleaseCOMObjects(CellRange)
        TPReportsOther.ReleaseCOMObjects(Sheet)
        TPReportsOther.ReleaseCOMObjects(Excel)

        chtObj = Nothing
        CellRange = Nothing
        Sheet = Nothing
        Excel = Nothing
        XMLQuestions = Nothing
        XMLSAnswers = Nothing
        XMLQElement = Nothing
        XMLS = Nothing
        XMLd = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default
        ' restore any culture change made
        If bCultureChanged Then TPReportsOther.RestoreCulture()
    End Sub

#End Region
End Module
