' Builds an Excel self-assessment report from the session's TPSession.xml file, with one block of
' rows for each participant who has responses. Each block shows the participant's answer to each
' question beside the correct answer and the audience's percent correct, plus the participant's
' score and its distance from the class average. The first answering participant's block is built
' question by question from the XML, and the row of each question is recorded. Every later block
' copies those question rows and then overwrites only the response column and the score cells. The
' load-failure, cancel and normal exits each release the Excel COM objects and restore the culture
' when it was changed.
Imports System.Xml
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports AlbeLio.TPReportsOther
Imports AlbeLio.Language

Partial Public Module ReportingMethods
    Public Sub ExcelSelfAssessmentScoring(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim xlApp As New Excel.Application
        ' bCultureChanged is True when the culture must be put back. Both the cancel exit and the normal
        ' exit check it.
        Dim bCultureChanged As Boolean = SetCulture(xlApp.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI))
        Dim xlSheet As Excel.Worksheet
        Dim xlResultsTbl As Excel.Range
        Dim xlRes As Excel.Range
        Dim bEnd As Boolean
        Dim bAllStudentsAttended As Boolean
        Dim bNameLblWritten As Boolean
        Dim bAnon As Boolean
        Dim bAnsNumerically As Boolean
        Dim n As Integer
        Dim iLatestRow As Integer
        Dim iFinalAllResultsRow As Integer
        Dim iFirstParticipantRow As Integer
        Dim iLoadRow As Integer
        Dim m_iNumParticipantsWhoAnswered As Integer
        Dim x As Integer
        Dim xmlDoc As New XmlDocument
        Dim iQuesCnt As Integer = 0
        Dim xmlQs As XmlElement
        Dim xmlQ As XmlElement
        Dim xmlAs As XmlElement
        Dim xmlA As XmlElement
        Dim bAnsAlpha As Boolean

        Dim m_rowOfQuestionsStartingRow() As Integer

        Dim sKeywords As String
        Dim saKeywords() As String
        Dim sMixedCaseKeywords As String
        Dim bZB As Boolean


        ' The letters option is read once here and is used only when building correct-answer text
        ' for the question types handled by the Case Else branch.
        bAnsAlpha = m_frmMain.chkAnsLetters.Checked

        Cursor.Current = Cursors.WaitCursor
        ' Nothing has been written to Excel yet, so a load failure only needs to quit the
        ' application that was created above.
        Try
            'load the final session xml('TPSession.xml') file 
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch Xe As Exception
            TPMessageBox(Xe.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            xlApp.Quit()
            ReleaseCOMObjects(xlApp)
            Cursor.Current = Cursors.Default
            If bCultureChanged Then RestoreCulture()
            Exit Sub
        End Try

        ' Everything from here to the end of this If reads the loaded session document and writes
        ' to the one new workbook.
        If Not xmlDoc Is Nothing Then

            Try
                'get the 'questions' node from the session xml task pane file
                xmlQs = xmlDoc.DocumentElement.SelectSingleNode("questions")
            Catch
            End Try

            If Not xmlQs Is Nothing Then
                ' GetAttribute returns a string that is implicitly converted to Integer. A missing
                ' or non-numeric count throws and is swallowed, so iQuesCnt stays 0 and the
                ' summary row shows 0 questions.
                Try
                    'get the 'count' attribute of the 'questions' node -> aka 'TotalQuestions'
                    iQuesCnt = xmlQs.GetAttribute("count")

                Catch Xe As Exception

                End Try
            End If

            Dim ParticipantList As New ParticipantList
            ' When the participant list starts out empty, it is filled from the session document.
            ' Whether it has participants after that decides which of the two report layouts below
            ' is written.
            If Not ParticipantList.HasParticipants Then
                FillPartInfo(ParticipantList, xmlDoc)
            End If

            m_frmMain.PBar.Value = 0
            Dim ri As New TPReportsOther.ReportInfo
            ' FillReportInfo fills ri before any participant is processed. Device IDs,
            ' per-participant response strings, correct totals and the graded question count are
            ' all read from ri later.
            FillReportInfo(ri, xmlDoc, True, ParticipantList, frmMain.chkAnsLetters.CheckState <> CheckState.Unchecked, False)

            xlApp.Workbooks.Add()

            'name of the results sheet
            Dim shtName As String = CheckReportNameLength(DISPLAYTEXT("SelfAssName"))

            Dim sSheetName As String

            ' The Select Case covers only sheet positions 1 to 3. Sheets are renamed or hidden by
            ' looking up the name of each position first. The first sheet becomes the report
            ' sheet, and a workbook with fewer sheets simply skips the missing cases.
            For x = 1 To xlApp.ActiveWorkbook.Sheets.Count
                Select Case x
                    Case 1
                        sSheetName = xlApp.ActiveWorkbook.Sheets(x).name
                        xlApp.ActiveWorkbook.Sheets(sSheetName).Name = shtName
                    Case 2
                        sSheetName = xlApp.ActiveWorkbook.Sheets(x).name
                        xlApp.ActiveWorkbook.Sheets(sSheetName).Visible = False
                    Case 3
                        sSheetName = xlApp.ActiveWorkbook.Sheets(x).name
                        xlApp.ActiveWorkbook.Sheets(sSheetName).Visible = False
                End Select
            Next
            ' Val turns a version string such as "12.0" into 12. The compatibility checker is
            ' switched off only on versions above 11, which also keeps it from appearing when the
            ' workbook is later saved in .xls format.
            If Val(xlApp.Version) > 11 Then
                xlApp.ActiveWorkbook.CheckCompatibility = False
            End If

            ' xlSheet is set before the participant check, so both the report branch and the
            ' no-participant message branch below can write to it.
            xlSheet = xlApp.ActiveWorkbook.Sheets(shtName)

            'set the horiz align to left for all cells manually
            xlSheet.Cells.HorizontalAlignment = XlHAlign.xlHAlignLeft
            SetExcelFontFormat(xlSheet)
            'doing this simply so that it display numbers starting with 0 and also letters properly
            With xlSheet.Columns(3)
                .NumberFormat = "@"
            End With

            ' Rows 1, 3 and 4 hold the title, the session name and the creation time, each merged
            ' across columns A to H. Row 2 and row 5 are left empty.
            xlResultsTbl = xlSheet.Range("A1:H1")
            With xlResultsTbl
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("SelfAssTitle")
                .Font.Bold = True
            End With

            xlResultsTbl = xlSheet.Range("A3:H3")
            With xlResultsTbl
                .HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With

            xlResultsTbl = xlSheet.Range("A4:H4")
            With xlResultsTbl
                .HorizontalAlignment = XlHAlign.xlHAlignLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With

            ' iFirstParticipantRow is the running row cursor for the whole sheet, not just the
            ' first block. Every block advances it, and the first block always begins at row 6.
            If ParticipantList.HasParticipants Then
                iFirstParticipantRow = 6
                'set the width of column H
                xlSheet.Columns(8).ColumnWidth = 20

                ' The bar's maximum is the participant count, but the value is the zero-based loop
                ' index, so the bar stops one step short of full.
                m_frmMain.PBar.Maximum = ParticipantList.Participant.Length
                For ctr = 0 To UBound(ParticipantList.Participant)
                    m_frmMain.PBar.Value = ctr
                    ' DoEvents lets a click on the form's cancel control set m_bCancelReport while
                    ' the loop runs. The flag is cleared before exiting so the next report does
                    ' not start out cancelled.
                    System.Windows.Forms.Application.DoEvents()
                    If m_bCancelReport Then
                        m_bCancelReport = False
                        ' Closing with False discards the half-built workbook without asking to
                        ' save.
                        xlApp.ActiveWorkbook.Close(False)
                        xlApp.Quit()
                        m_frmMain.PBar.Value = 0
                        ReleaseCOMObjects(xlResultsTbl)
                        ReleaseCOMObjects(xlSheet)
                        ReleaseCOMObjects(xlApp)
                        xlResultsTbl = Nothing
                        xlSheet = Nothing
                        xlApp = Nothing
                        xmlQs = Nothing
                        xmlAs = Nothing
                        xmlQ = Nothing
                        xmlA = Nothing
                        xmlDoc = Nothing
                        System.GC.Collect()
                        Cursor.Current = Cursors.Default
                        If bCultureChanged Then RestoreCulture()
                        Exit Sub
                    End If
                    ' IndexOf returns -1 for a participant whose device ID is not in the report
                    ' data. That participant, and any participant with an empty response string,
                    ' gets no block and does not advance the row cursor.
                    n = ri.DeviceIDList.IndexOf(ParticipantList.Participant(ctr).ID)
                    If n >= 0 And ri.HasResponses Then
                        If ri.PartResps(n).Responses <> "" Then
                            ' The running count of answering participants numbers the default
                            ' names below. For example, the third participant with responses on an
                            ' anonymous list gets the "Part" label followed by " 3".
                            m_iNumParticipantsWhoAnswered = m_iNumParticipantsWhoAnswered + 1
                            bNameLblWritten = True
                            ' Responses for one participant arrive joined by the delimiter token.
                            ' Turning the token into a tab before the Split keeps the
                            ' escaped-character replacements below from touching it. Each token
                            ' and escape sequence is swapped back to the character it stands for.
                            ri.PartResps(n).Responses = Replace(ri.PartResps(n).Responses, "^/*|_DELIM4_|", vbTab)
                            '** Resolve escaped special chars from import
                            ri.PartResps(n).Responses = Replace(ri.PartResps(n).Responses, "¤", ";")
                            ri.PartResps(n).Responses = Replace(ri.PartResps(n).Responses, "§", ",")
                            ri.PartResps(n).Responses = Replace(ri.PartResps(n).Responses, "¬", "/")

                            ri.PartResps(n).Responses = Replace(ri.PartResps(n).Responses, "|smicln|", ";")
                            ri.PartResps(n).Responses = Replace(ri.PartResps(n).Responses, "|cma|", ",")
                            ri.PartResps(n).Responses = Replace(ri.PartResps(n).Responses, "|slsh|", "/")

                            Dim saResponses() As String = Split(ri.PartResps(n).Responses, vbTab)

                            Dim sPartName As String = ""
                            If Not ParticipantList.Anonymous Then
                                'get and write the name of the scorer
                                If ParticipantList.HeaderNameHash.Contains(DISPLAYTEXT("First Name")) Then
                                    If Not ParticipantList.Participant(ctr).Pfields( _
                                    CInt(ParticipantList.HeaderNameHash.Item(DISPLAYTEXT("First Name")))) _
                                        Is Nothing Then
                                        If ParticipantList.Participant(ctr).Pfields(CInt(ParticipantList.HeaderNameHash.Item(DISPLAYTEXT("First Name")))) <> "" Then

                                            sPartName &= ParticipantList.Participant(ctr).Pfields( _
                                            CInt(ParticipantList.HeaderNameHash.Item(DISPLAYTEXT("First Name"))))

                                        End If
                                    End If
                                End If
                                If ParticipantList.HeaderNameHash.Contains(DISPLAYTEXT("Last Name")) Then
                                    If Not ParticipantList.Participant(ctr).Pfields( _
                                    CInt(ParticipantList.HeaderNameHash.Item( _
                                    DISPLAYTEXT("Last Name")))) Is Nothing Then
                                        If ParticipantList.Participant(ctr).Pfields(CInt(ParticipantList.HeaderNameHash.Item(DISPLAYTEXT("Last Name")))) <> "" Then
                                            sPartName &= " " & ParticipantList.Participant(ctr).Pfields( _
                                            CInt(ParticipantList.HeaderNameHash.Item( _
                                            DISPLAYTEXT("Last Name"))))
                                        End If
                                    End If
                                End If

                                ' A name that is empty or only spaces falls back to the "Part"
                                ' label, then the device ID in parentheses, then the running count
                                ' appended directly after the closing parenthesis.
                                If Replace(sPartName, " ", "") = "" Then
                                    sPartName = DISPLAYTEXT("Part") & " (" & ParticipantList.Participant(ctr).ID & ")" & m_iNumParticipantsWhoAnswered
                                End If
                            Else
                                sPartName = DISPLAYTEXT("Part") & " " & m_iNumParticipantsWhoAnswered
                            End If

                            'create the first line i.e. 'Part 1'
                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            ' The header block uses six rows from the cursor, all bold, shaded
                            ' with ColorIndex 24 and framed left and right. They are the name row
                            ' (top border), a blank row, two label rows, a blank row, and the
                            ' values row (bottom border).
                            With xlResultsTbl
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                                .Font.Bold = True
                                .Interior.ColorIndex = 24
                            End With
                            xlSheet.Cells.Range("A" & iFirstParticipantRow & ":A" & iFirstParticipantRow).FormulaR1C1 = sPartName

                            iFirstParticipantRow = iFirstParticipantRow + 1

                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            With xlResultsTbl
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Font.Bold = True
                                .Interior.ColorIndex = 24
                            End With

                            iFirstParticipantRow = iFirstParticipantRow + 1

                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            With xlResultsTbl
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Font.Bold = True
                                .Interior.ColorIndex = 24
                            End With


                            xlSheet.Cells.Range("A" & iFirstParticipantRow & ":A" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssNumOf")

                            xlSheet.Cells.Range("C" & iFirstParticipantRow & ":C" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssAvg%Cor")
                            xlSheet.Cells.Range("F" & iFirstParticipantRow & ":F" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssUr%")
                            xlSheet.Cells.Range("H" & iFirstParticipantRow & ":H" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssAbovBel")

                            iFirstParticipantRow = iFirstParticipantRow + 1

                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            With xlResultsTbl
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Font.Bold = True
                                .Interior.ColorIndex = 24
                            End With

                            xlSheet.Cells.Range("A" & iFirstParticipantRow & ":A" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("Ques+")
                            xlSheet.Cells.Range("C" & iFirstParticipantRow & ":C" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssAllParts")
                            xlSheet.Cells.Range("F" & iFirstParticipantRow & ":F" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssScore")
                            xlSheet.Cells.Range("H" & iFirstParticipantRow & ":H" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssClAvg")

                            iFirstParticipantRow = iFirstParticipantRow + 1

                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            With xlResultsTbl
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Font.Bold = True
                                .Interior.ColorIndex = 24
                            End With

                            iFirstParticipantRow = iFirstParticipantRow + 1

                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            With xlResultsTbl
                                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                .Font.Bold = True
                                .Interior.ColorIndex = 24
                            End With

                            ' iLoadRow keeps the values row, so the score cells in F and H can be
                            ' filled in after the cursor has moved past the question rows.
                            iLoadRow = iFirstParticipantRow


                            xlSheet.Cells.Range("A" & iFirstParticipantRow & ":A" & iFirstParticipantRow).FormulaR1C1 = CStr(iQuesCnt) '"Num of Qs"
                            ' Column C of the values row shows the class average,
                            ' m_dAvgPerCorrect, as a percentage. For example, 0.5537 becomes
                            ' "55.37%".
                            xlSheet.Cells.Range("C" & iFirstParticipantRow & ":C" & iFirstParticipantRow).FormulaR1C1 = CStr(Round((m_dAvgPerCorrect) * 100, 2)) & "%"

                            ' Skipping two rows leaves a blank line, then two bold column-heading
                            ' rows and a bold blank row, so questions always start ten rows below
                            ' the name row. For the first block that is row 6 + 10 = 16.
                            iFirstParticipantRow = iFirstParticipantRow + 2
                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            With xlResultsTbl
                                .Font.Bold = True
                            End With
                            xlSheet.Cells.Range("A" & iFirstParticipantRow & ":A" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("Ques")
                            xlSheet.Cells.Range("C" & iFirstParticipantRow & ":C" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssUr")
                            xlSheet.Cells.Range("F" & iFirstParticipantRow & ":F" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssCor")
                            xlSheet.Cells.Range("H" & iFirstParticipantRow & ":H" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAss%Aud")


                            iFirstParticipantRow = iFirstParticipantRow + 1


                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            With xlResultsTbl
                                .Font.Bold = True
                            End With

                            xlSheet.Cells.Range("A" & iFirstParticipantRow & ":A" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssNum")
                            xlSheet.Cells.Range("C" & iFirstParticipantRow & ":C" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssAns")
                            xlSheet.Cells.Range("F" & iFirstParticipantRow & ":F" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssAns+")
                            xlSheet.Cells.Range("H" & iFirstParticipantRow & ":H" & iFirstParticipantRow).FormulaR1C1 = DISPLAYTEXT("SelfAssCor")

                            iFirstParticipantRow = iFirstParticipantRow + 1


                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":H" & iFirstParticipantRow)
                            With xlResultsTbl
                                .Font.Bold = True
                            End With

                            iFirstParticipantRow = iFirstParticipantRow + 1

                            ' bEnd is still False only until the first answering participant has
                            ' written a non-anonymous question row. Each participant after that
                            ' takes the copy branch.
                            If bEnd Then
                                ' Here iFinalAllResultsRow marks this block's first question row.
                                ' The block's name row is ten rows above it, which the greying
                                ' below relies on.
                                iFinalAllResultsRow = iFirstParticipantRow
                                xlSheet.Range("C:C").Columns.AutoFit()
                                ' A column width of 0 hides column D in the report.
                                xlSheet.Range("D:D").ColumnWidth = 0
                                xlSheet.Columns("F").AutoFit()
                                xlSheet.Columns("H").AutoFit()
                                ' Rows 16 through iLatestRow are the first block's question rows,
                                ' with their labels, correct answers, audience percentages and the
                                ' first participant's responses. Copying them gives this block the
                                ' same layout, and only column C is then overwritten.
                                xlSheet.Cells.Range("A" & 16 & ":H" & iLatestRow).Copy(xlSheet.Cells.Range("A" & iFirstParticipantRow))

                                ' Answers are written only when the response list has at least one
                                ' entry per listed question, so saResponses(h) cannot run past its end.
                                If UBound(m_rowOfQuestionsStartingRow) <= UBound(saResponses) Then
                                    Dim h As Int32
                                    For h = 0 To UBound(m_rowOfQuestionsStartingRow)
                                        ' Stored row values are the first block's row minus 7, so
                                        ' the first question's stored value is 16 - 7 = 9. Adding
                                        ' this block's start and subtracting 9 gives the matching
                                        ' row here. For example, a question stored as 10, with the
                                        ' block starting at row 40, goes to row 41.
                                        xlSheet.Cells(iFirstParticipantRow + m_rowOfQuestionsStartingRow(h) - 9, 3).FormulaR1C1 = saResponses(h)
                                    Next
                                End If

                                ' Take three questions: iLatestRow is 18, so the cursor moves 18 -
                                ' 14 = 4 rows. That covers the three question rows plus one blank
                                ' row, the same gap the first block leaves.
                                iFirstParticipantRow = iFirstParticipantRow + iLatestRow - 14

                                If ri.GradedQuesCnt <> 0 Then
                                    ' The score is correct answers over graded questions. For
                                    ' example, a CTotal of 7 out of 10 graded questions gives
                                    ' "70%".
                                    xlSheet.Cells.Range("F" & iLoadRow & ":F" & iLoadRow). _
                                    FormulaR1C1 = CStr(Round(ri.PartResps(n).CTotal / ri.GradedQuesCnt * 100, 2)) _
                                                        & "%"
                                End If
                                ' Column H is the participant's fraction correct minus the class
                                ' average, as a percentage. For example, 0.7 - 0.55 gives "15%".
                                xlSheet.Cells.Range("H" & iLoadRow & ":H" & iLoadRow). _
                                FormulaR1C1 = CStr(Round(((ri.PartResps(n).CTotal / ri.GradedQuesCnt) _
                                                         - m_dAvgPerCorrect) * 100, 2)) & "%"

                                ' A block for a participant not marked as attended is greyed
                                ' (ColorIndex 48) from its name row, ten rows above the first
                                ' question, down to its last row.
                                If ParticipantList.Participant(ctr).Attended = CBool("False") Then
                                    xlSheet.Range( _
                                    "A" & iFinalAllResultsRow - 10 & ":H" & iFirstParticipantRow - 1). _
                                    Font.ColorIndex = 48
                                End If
                            Else
                                iFinalAllResultsRow = iFirstParticipantRow
                                'loop through the results and add all of them

                                xmlQs = xmlDoc.DocumentElement.SelectSingleNode("questions")
                                If Not xmlQs Is Nothing Then
                                    Dim k1 = 0
                                    'set size of static array equal to the number of total questions to account for Statements and Essays
                                    ReDim m_rowOfQuestionsStartingRow(CInt(Val(xmlQs.GetAttribute("count")) - 1))
                                    For Each xmlQ In xmlQs.ChildNodes
                                        Try
                                            ' CBool throws on an empty or non-boolean attribute,
                                            ' so a missing "anonymous" flag means the question is
                                            ' treated as not anonymous.
                                            bAnon = CBool(xmlQ.GetAttribute("anonymous"))
                                        Catch Xe2 As Exception
                                            bAnon = False
                                        End Try

                                        Try
                                            ' If this attribute cannot be converted,
                                            ' bAnsNumerically keeps the value it had for the
                                            ' previous question.
                                            bAnsNumerically = CBool(xmlQ.GetAttribute("numericresponse"))
                                        Catch Xe2 As Exception
                                        End Try

                                        If Not bAnon Then

                                            'bZB
                                            If xmlQ.HasAttribute("zerobased") Then

                                                If xmlQ.GetAttribute("zerobased") <> "" Then
                                                    bZB = CBool(xmlQ.GetAttribute("zerobased"))
                                                Else
                                                    bZB = False
                                                End If

                                            Else
                                                bZB = False
                                            End If

                                            'sKeywords
                                            If xmlQ.GetAttribute("type") = "F" Or xmlQ.GetAttribute("type") = "E" Then

                                                Try
                                                    sKeywords = xmlQ.SelectSingleNode("keywords").InnerText
                                                Catch Xe2 As Exception
                                                    sKeywords = ""
                                                End Try

                                                saKeywords = Split(sKeywords, ";")

                                                If sKeywords = "" Then
                                                    sKeywords = "-"
                                                End If
                                            End If

                                            'reset this
                                            sMixedCaseKeywords = ""

                                            xlResultsTbl = xlSheet.Range("A" & iFirstParticipantRow & ":A" & iFirstParticipantRow)
                                            With xlResultsTbl
                                                .HorizontalAlignment = XlHAlign.xlHAlignLeft
                                                .VerticalAlignment = XlVAlign.xlVAlignBottom
                                                .WrapText = True
                                                .MergeCells = False
                                                ' The question number counts only non-anonymous
                                                ' questions, so numbering stays consecutive when
                                                ' anonymous ones are skipped. The localized type
                                                ' name is then appended to the number text.
                                                .FormulaR1C1 = CStr(k1 + 1)

                                                Select Case xmlQ.GetAttribute("type")

                                                    Case "F"
                                                        If Not bAnsNumerically Then
                                                            .FormulaR1C1 += " " & DISPLAYTEXT("FillBlank")
                                                        Else
                                                            .FormulaR1C1 += " " & DISPLAYTEXT("NumericResponse")
                                                        End If
                                                    Case "H"
                                                        .FormulaR1C1 += " " & DISPLAYTEXT("Matching")
                                                    Case "E"
                                                        .FormulaR1C1 += " " & DISPLAYTEXT("Essay")
                                                    Case "W"
                                                        .FormulaR1C1 += " " & DISPLAYTEXT("Wager")
                                                    Case "Q"
                                                        .FormulaR1C1 += " " & DISPLAYTEXT("MultChoice")
                                                End Select


                                            End With


                                            ' The row is stored minus 7. Adding 7 gives back this
                                            ' row for the first participant, and the copy branch
                                            ' subtracts 9 to move it onto later blocks.
                                            m_rowOfQuestionsStartingRow(k1) = iFirstParticipantRow - 7
                                            iFirstParticipantRow = iFirstParticipantRow + 1
                                            Dim sCorAnsCom = ""
                                            Select Case xmlQ.GetAttribute("type")
                                                ' Column F holds the correct answer. Types M and W
                                                ' show "-", F and E show the formatted keyword list,
                                                ' a statement (empty type) leaves the cell blank,
                                                ' and any other type lists the positions of its
                                                ' correct answers.
                                                Case "M", "W"
                                                    xlSheet.Cells(iFirstParticipantRow - 1, 6).FormulaR1C1 = "-"

                                                Case "F", "E"
                                                    ' Setting the cell's number format to text before
                                                    ' writing keeps keyword text such as leading zeros
                                                    ' or number-like values exactly as stored.
                                                    xlSheet.Cells(iFirstParticipantRow - 1, 6).NumberFormat = "@" 'text format must be set first before inserting value
                                                    xlSheet.Cells(iFirstParticipantRow - 1, 6).FormulaR1C1 = ReturnFormattedNumericResponseString(Split(sKeywords, ";"))

                                                Case ""
                                                    'do nothing (i.e. a 'Statement' slide)

                                                Case Else

                                                    Dim i As Int32

                                                    i = 0

                                                    'get what the correct answer to the question is (using the number value, so: 1,2,3,4,5,...)
                                                    Dim iNumericValue As Integer

                                                    ' Answer positions count from 0 for zero-based
                                                    ' questions and from 1 otherwise. Each answer
                                                    ' element, correct or not, moves the position up by
                                                    ' one.
                                                    If bZB Then
                                                        iNumericValue = 0
                                                    Else
                                                        iNumericValue = 1
                                                    End If

                                                    For Each xmlA In xmlQ.SelectSingleNode("answers")
                                                        ' An answer is correct when its value is "correct"
                                                        ' in any case, or a number above 0. For example,
                                                        ' values "0", "correct", "0", "5" give "2;4", or
                                                        ' "1;3" when zero-based.
                                                        If LCase(xmlA.GetAttribute("value")) = "correct" OrElse (IsNumeric(xmlA.GetAttribute("value")) _
                                                        AndAlso Val(xmlA.GetAttribute("value")) > 0) Then

                                                            If i = 0 Then
                                                                sCorAnsCom = sCorAnsCom & iNumericValue
                                                            Else
                                                                sCorAnsCom = sCorAnsCom & ";" & iNumericValue
                                                            End If
                                                            i = i + 1
                                                        End If
                                                        If bAnsAlpha Then
                                                            sCorAnsCom = ReturnAlphabeticResponses(sCorAnsCom, bZB)
                                                        End If
                                                        ' Column F is rewritten after every answer. After
                                                        ' the last answer it holds the full list, or "-"
                                                        ' when no answer was marked correct.
                                                        If i = 0 Then
                                                            xlSheet.Cells(iFirstParticipantRow - 1, 6).FormulaR1C1 = "-"
                                                        Else
                                                            xlSheet.Cells(iFirstParticipantRow - 1, 6).FormulaR1C1 = sCorAnsCom
                                                        End If
                                                        iNumericValue = iNumericValue + 1
                                                    Next
                                            End Select
                                            ' Setting bEnd after the first written question row
                                            ' switches every later participant onto the copy
                                            ' branch.
                                            bEnd = True

                                            k1 = k1 + 1
                                        Else
                                            ' ReDim Preserve keeps the earlier slots and drops the
                                            ' last one. The anonymous question gets no row and no
                                            ' slot.
                                            ReDim Preserve m_rowOfQuestionsStartingRow(UBound(m_rowOfQuestionsStartingRow) - 1)
                                        End If

                                    Next
                                End If


                                'loop through the values and add the % correct info
                                If UBound(m_rowOfQuestionsStartingRow) <= UBound(saResponses) Then
                                    Dim h As Int32
                                    For h = 0 To UBound(m_rowOfQuestionsStartingRow)

                                        Dim bNumeric As Boolean = (saResponses(h).Length <= 3 And Not InStr(saResponses(h), " ") = -1)
                                        Dim bAlpha As Integer
                                        If Not (saResponses(h).EndsWith("i") OrElse saResponses(h).EndsWith("c")) Then
                                            bAlpha = 0
                                        Else
                                            bAlpha = 1
                                        End If

                                        ' Column C on the question's row, found by adding back the
                                        ' 7 subtracted when it was stored, gets the participant's
                                        ' response to that question.
                                        If bNumeric And bAlpha Then
                                            xlSheet.Cells(m_rowOfQuestionsStartingRow(h) + 7, 3).FormulaR1C1 = saResponses(h)
                                        Else
                                            xlSheet.Cells(m_rowOfQuestionsStartingRow(h) + 7, 3).FormulaR1C1 = saResponses(h)
                                        End If
                                        ' A NaN or -1 entry in the per-question percent correct
                                        ' shows as "-". Any other value becomes a percentage
                                        ' rounded to two places, for example 0.4 gives "40%".
                                        If CStr(m_TotPercentCorrect(h)) = "NaN" Then
                                            xlSheet.Cells(m_rowOfQuestionsStartingRow(h) + 7, 8).FormulaR1C1 = "-"
                                        ElseIf m_TotPercentCorrect(h) = -1 Then
                                            xlSheet.Cells(m_rowOfQuestionsStartingRow(h) + 7, 8).FormulaR1C1 = "-"
                                        Else
                                            xlSheet.Cells(m_rowOfQuestionsStartingRow(h) + 7, 8).FormulaR1C1 = CStr(Round(m_TotPercentCorrect(h) * 100, 2)) & "%"
                                        End If
                                    Next
                                End If

                                If ri.GradedQuesCnt <> 0 Then
                                    xlSheet.Cells.Range("F" & iLoadRow & ":F" & iLoadRow). _
                                    FormulaR1C1 = CStr(Round(ri.PartResps(n).CTotal / ri.GradedQuesCnt * 100, 2)) & "%"
                                End If
                                xlSheet.Cells.Range("H" & iLoadRow & ":H" & iLoadRow). _
                                FormulaR1C1 = CStr(Round(((ri.PartResps(n).CTotal / ri.GradedQuesCnt) - m_dAvgPerCorrect) * 100, 2)) & "%"

                                ' This first block is only recorded here and greyed after the
                                ' loop. Later blocks copy rows 16 onward, formatting included, so
                                ' greying it now would also grey every copy.
                                If ParticipantList.Participant(ctr).Attended = CBool("False") Then
                                    xlRes = xlSheet.Range("A6:H" & iFirstParticipantRow - 1)
                                    bAllStudentsAttended = True
                                End If
                                iFirstParticipantRow = iFirstParticipantRow + 1
                                ' After the step above the cursor sits two rows past the last
                                ' question row. That makes iLatestRow the last question row of the
                                ' first block, the end of the range later blocks copy.
                                iLatestRow = iFirstParticipantRow - 2

                            End If
                            ' The page break goes before the row where the next participant's
                            ' block would start, so each block prints on its own page.
                            If m_frmMain.ChkPrintPageBreaks.Checked = True Then
                                xlApp.ActiveWindow.SelectedSheets.HPageBreaks.Add _
                                (Before:=xlSheet.Rows(iFirstParticipantRow))
                            End If
                        End If
                    End If
                Next
                ' Column A is autofitted once, after every block has written its names and
                ' question labels.
                xlSheet.Columns(1).Autofit()

                If bAllStudentsAttended = True Then
                    xlRes.Font.ColorIndex = 48
                End If

                ' bNameLblWritten is set only when some participant had a non-empty response
                ' string. Without one, the report shows just the "no responses" message under the
                ' header.
                If Not bNameLblWritten Then
                    xlResultsTbl = xlSheet.Range("A7:I7")
                    With xlResultsTbl
                        .HorizontalAlignment = XlHAlign.xlHAlignLeft
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("NoRespInPart")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If

                xlSheet.Cells(1, 1).Select()

                ' A custom document property is added, with a localized name and value that tag
                ' the workbook with its report type.
                xlApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("ResByPart"))

                xlApp.ActiveWindow.DisplayGridlines = False


                ' Bundled reports are saved into the Bundle folder under the user's application
                ' data, named by the current bundle number, and Excel is closed. Otherwise Excel
                ' is made visible and the user keeps the open workbook.
                If Bundled = True Then
                    'IT team wants to save Excel 2007 files as normal .xls files
                    If Val(xlApp.Version) < 12 OrElse xlApp.ActiveWorkbook.Excel8CompatibilityMode Then
                        If Val(xlApp.Version) < 12 Then
                            xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                        Else
                            xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                        End If
                    Else
                        'just for 2007 with xlsx format - backwards compatibility with .xls
                        xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                    End If
                    xlApp.ActiveWorkbook.Close()
                    xlApp.Quit()
                Else
                    xlApp.Visible = True
                End If
            Else
                ' With no participants at all, only the header rows and this message are written,
                ' and the workbook is then saved or shown the same way as above.
                xlResultsTbl = xlSheet.Range("A7:I7")
                With xlResultsTbl
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("PListNoPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With

                xlSheet.Cells(1, 1).Select()

                xlApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("ResByPart"))

                xlApp.ActiveWindow.DisplayGridlines = False


                If Bundled = True Then
                    'IT team wants to save Excel 2007 files as normal .xls files
                    If Val(xlApp.Version) < 12 OrElse xlApp.ActiveWorkbook.Excel8CompatibilityMode Then
                        If Val(xlApp.Version) < 12 Then
                            xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                        Else
                            xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                        End If
                    Else
                        'just for 2007 with xlsx format - backwards compatibility with .xls
                        xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                    End If
                    xlApp.ActiveWorkbook.Close()
                    xlApp.Quit()
                Else
                    xlApp.Visible = True
                End If
            End If
        End If

        ' Cleanup on the normal exit matches the cancel path: COM references are released and
        ' cleared before forcing a collection, so the Excel process is not held open by this
        ' method's references.
        m_frmMain.PBar.Value = 0
        ReleaseCOMObjects(xlResultsTbl)
        ReleaseCOMObjects(xlSheet)
        ReleaseCOMObjects(xlApp)
        xlResultsTbl = Nothing
        xlSheet = Nothing
        xlApp = Nothing
        xmlQs = Nothing
        xmlAs = Nothing
        xmlQ = Nothing
        xmlA = Nothing
        xmlDoc = Nothing
        System.GC.Collect()
        Cursor.Current = Cursors.Default

        ' The culture is restored last, after all Excel work that used it is finished.
        If bCultureChanged Then RestoreCulture()
    End Sub

End Module
