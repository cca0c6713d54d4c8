' Builds an Excel report that lists each question of a saved session and, under each scored
' question, the percentage of correct responses for each participant group. The session is read
' from TPSession.xml in the given folder. Group names come from the participant list's header
' items, and group membership and attendance come from each participant entry; questions and
' responses come from the questions node. The method first builds the in-memory group tables, then
' walks the questions in document order, writing rows downward. It finishes by either saving the
' workbook into the bundle folder or leaving Excel visible; the load-failure, cancel and normal
' exits each release the Excel objects they hold and reset the cursor.
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.ControlChars
Imports AlbeLio.TPReportsOther
Imports AlbeLio.Language
Imports AlbeLio.TPError
Imports System.Text.RegularExpressions

Partial Public Module ReportingMethods

    ''' <summary>
    ''' Path is the session folder holding TPSession.xml. Bundled True saves the workbook to the
    ''' bundle folder and quits Excel instead of showing it.
    ''' </summary>
    Public Sub ExcelResultsByGroup(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        'Summary: This method will create a report for results by Group and output to Excel by participant.

        Dim m_xlApp As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.Application
        ' The report text follows the Excel UI language. bCultureChanged records whether a culture
        ' was set, so both exit paths restore it only in that case.
        Dim bCultureChanged As Boolean = SetCulture(m_xlApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

        ' Holds the whole session document; every later lookup of participants, groups, questions
        ' and responses reads from it.
        Dim m_xmlSession As New Xml.XmlDocument
        ' The lookups below rely on these tables staying aligned. GroupIndex(x) names group x and
        ' Groups(x).Device lists that group's device IDs. DeviceIDList and Attended share one slot
        ' per participant with a non-empty ID.
        Dim Groups As New GroupsStruct
        ' Set only when at least one participant belongs to a collected group; it chooses between
        ' the question loop and the no-groups message.
        Dim bHasGroups As Boolean = False
        Dim pl As ParticipantList
        ' First counts participants as their slots are filled, and later is reused as a responding
        ' device's slot in Groups.DeviceIDList.
        Dim CTR As Integer
        Dim iCurrentRow As Integer
        ' Reused three ways: as a group index while building membership, as a row counter in the
        ' border loops, and as the group loop index when writing percentages.
        Dim x As Integer
        ' Zero-based position of the current question; it drives both the progress bar and the
        ' printed question number.
        Dim iCount As Integer
        Dim iGrpCount As Integer

        Groups.Init()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Try
            ' A load failure is reported to the user, then Excel is quit and the method ends.
            m_xmlSession.Load(Path + "\TPSession.xml")
        Catch ex As Exception
            ' The full exception text is shown. Only m_xlApp needs releasing here, since no
            ' workbook or sheet has been created yet.
            TPMessageBox(ex.ToString, "TurningPoint", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1)
            m_xlApp.Quit()
            ReleaseCOMObjects(m_xlApp)
            m_xlApp = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If bCultureChanged Then RestoreCulture()
            Exit Sub
        End Try

        ' Adds the working workbook; every later ActiveWorkbook reference points at it.
        m_xlApp.Workbooks.Add()

        Dim ws_name As String = CheckReportNameLength(DISPLAYTEXT("ResGrpName"))
        Dim sh_cnt As Integer
        ' Renames the first default sheet to the report name and hides the second and third.
        ' Sheets beyond the third are left as they are, and a workbook with fewer sheets simply
        ' skips the missing cases.
        For sh_cnt = 1 To m_xlApp.ActiveWorkbook.Sheets.count
            If sh_cnt = 1 Then
                Dim sh As String = m_xlApp.ActiveWorkbook.Sheets(sh_cnt).name
                m_xlApp.ActiveWorkbook.Sheets(sh).Name = ws_name
            ElseIf sh_cnt = 2 Then
                Dim sh2 As String = m_xlApp.ActiveWorkbook.Sheets(sh_cnt).name
                m_xlApp.ActiveWorkbook.Sheets(sh2).Visible = False
            ElseIf sh_cnt = 3 Then
                Dim sh3 As String = m_xlApp.ActiveWorkbook.Sheets(sh_cnt).name
                m_xlApp.ActiveWorkbook.Sheets(sh3).Visible = False
            End If
        Next

        ' Val reads the leading number of the version string, so "12.0" gives 12. Above 11 the
        ' compatibility checker is turned off, so saving in an older format does not prompt.
        If Val(m_xlApp.Version) > 11 Then
            '2007 or higher
            m_xlApp.ActiveWorkbook.CheckCompatibility = False
        End If

        Dim m_xlSheet As Microsoft.Office.Interop.Excel.Worksheet
        ' The sheet is fetched by its new name, so the renaming loop must run before this line.
        m_xlSheet = m_xlApp.ActiveWorkbook.Sheets(ws_name)
        m_xlSheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
        SetExcelFontFormat(m_xlSheet)

        Dim m_xlRange As Microsoft.Office.Interop.Excel.Range
        Dim oElem As Xml.XmlElement
        Dim oElemAnswers As Xml.XmlElement
        Dim xelemRoot As Xml.XmlElement
        Dim xelemPart As Xml.XmlElement

        ' Rows 1, 3 and 4 hold the merged title, session name and creation time across columns A
        ' to I, with row 2 left empty between them.
        m_xlRange = m_xlSheet.Range("A1:I1")
        With m_xlRange
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("ResGrpTitle")
            .Font.Bold = True
        End With
        m_xlRange = m_xlSheet.Range("A3:I3")
        With m_xlRange
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With
        m_xlRange = m_xlSheet.Range("A4:I4")
        With m_xlRange
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        ' Question output starts at row 6, leaving row 5 blank under the header block.
        iCurrentRow = 6

        ' Group tables are built only when a participants node with children exists. Otherwise
        ' oElem is never moved to the questions node and bHasGroups stays False, which leads to
        ' the no-groups message.
        oElem = m_xmlSession.DocumentElement.SelectSingleNode("participantlist")
        If Not oElem Is Nothing Then
            If Not oElem.SelectSingleNode("participants") Is Nothing Then
                If oElem.SelectSingleNode("participants").HasChildNodes Then
                    ' Participant details are loaded from the session only if pl has none yet; the
                    ' attendance lookup below reads from pl.
                    If pl.HasParticipants = False Then
                        FillPartInfo(pl, m_xmlSession)
                    End If
                    ' First pass: collects distinct group names from header items whose type is
                    ' group. Array.IndexOf keeps duplicates out, so header items A, B, A give
                    ' GroupIndex {A, B}. Groups.Groups grows in the same step, so index x names
                    ' and holds the same group.
                    xelemRoot = oElem.SelectSingleNode("headeritems")
                    For Each xelemPart In xelemRoot.ChildNodes
                        If xelemPart.GetAttribute("type") = "group" Then
                            If Groups.GroupIndex Is Nothing OrElse Array.IndexOf(Groups.GroupIndex, xelemPart.InnerText) = -1 Then
                                If Groups.GroupIndex Is Nothing Then
                                    ReDim Preserve Groups.GroupIndex(0)
                                    Groups.GroupIndex(0) = xelemPart.InnerText
                                    ReDim Preserve Groups.Groups(0)
                                Else
                                    ReDim Preserve Groups.GroupIndex(UBound(Groups.GroupIndex) + 1)
                                    Groups.GroupIndex(UBound(Groups.GroupIndex)) = xelemPart.InnerText
                                    ReDim Preserve Groups.Groups(UBound(Groups.Groups) + 1)
                                End If
                            End If
                        End If
                    Next

                    ' Second pass, over the participants. Attended is sized from the count
                    ' attribute, so a count of 30 gives slots 0 to 29.
                    xelemRoot = oElem.SelectSingleNode("participants")
                    ReDim Groups.Attended(Val(xelemRoot.GetAttribute("count")) - 1)
                    For Each xelemPart In xelemRoot.ChildNodes
                        ' IDs pass through LTrimZeros here and again when responses are read, so
                        ' both sides are compared in the same form. Entries whose ID comes out
                        ' empty are skipped and get no slot.
                        Dim m_sDevID As String = LTrimZeros(xelemPart.GetAttribute("id"))
                        If m_sDevID <> "" Then
                            For Each xGrp As Xml.XmlElement In xelemPart.ChildNodes
                                If xGrp.Name = "group" Then
                                    ' Only group children whose name matches a collected header
                                    ' group count. A participant may join several groups, and each
                                    ' group's Device list ignores repeats of the same ID.
                                    If Array.IndexOf(Groups.GroupIndex, xGrp.GetAttribute("name")) <> -1 Then
                                        bHasGroups = True
                                        x = Array.IndexOf(Groups.GroupIndex, xGrp.GetAttribute("name"))
                                        ' Attendance is copied from pl, found by the device's
                                        ' position in pl.DeviceIDList. It goes into slot CTR,
                                        ' which this participant also takes in
                                        ' Groups.DeviceIDList.
                                        Groups.Attended(CTR) = pl.Participant(pl.DeviceIDList.IndexOf(m_sDevID)).Attended
                                        If Groups.Groups(x).Device Is Nothing Then
                                            ReDim Preserve Groups.Groups(x).Device(0)
                                            Groups.Groups(x).Device(0) = m_sDevID
                                        ElseIf Array.IndexOf(Groups.Groups(x).Device, m_sDevID) = -1 Then
                                            ReDim Preserve Groups.Groups(x).Device(UBound(Groups.Groups(x).Device) + 1)
                                            Groups.Groups(x).Device(UBound(Groups.Groups(x).Device)) = m_sDevID
                                        End If
                                    End If
                                End If
                            Next
                            ' Added once for each participant with a non-empty ID, whether or not
                            ' it matched a group. This keeps positions in Groups.DeviceIDList
                            ' equal to the CTR slots used for Attended.
                            Groups.DeviceIDList.Add(m_sDevID)
                            CTR += 1
                        End If
                    Next
                    ' oElem now points at the questions node, which the question loop below reads.
                    oElem = m_xmlSession.DocumentElement.SelectSingleNode("questions")

                    m_frmMain.PBar.Value = 0
                    iCount = 0
                End If
            End If
        End If
        ' Each child of the questions node becomes one block of rows; the count attribute only
        ' sets the progress bar's maximum.
        If bHasGroups AndAlso Not oElem Is Nothing Then
            iGrpCount = Val(oElem.GetAttribute("count"))
            m_frmMain.PBar.Maximum = iGrpCount
            For Each xelemRoot In oElem.ChildNodes
                Dim m_sType As String = xelemRoot.GetAttribute("type")
                Dim keys() As String
                Dim keystr As String
                Dim bZeroBased As Boolean
                Dim bNumericResponse As Boolean
                ' zerobased decides whether answers are numbered from 0 or from 1. An absent or
                ' empty attribute means numbering from 1.
                If xelemRoot.HasAttribute("zerobased") AndAlso xelemRoot.GetAttribute("zerobased") <> "" Then
                    bZeroBased = CType(xelemRoot.GetAttribute("zerobased"), Boolean)
                Else
                    bZeroBased = False
                End If
                ' A missing numericresponse attribute yields an empty string, which cannot convert
                ' to Boolean, so the catch treats the question as not numeric.
                Try
                    bNumericResponse = CType(xelemRoot.GetAttribute("numericresponse"), Boolean)
                Catch ex As Exception
                    bNumericResponse = False
                End Try
                ' Fill-in questions read their keywords here. keys is the split list and keystr
                ' the raw text; both are used for display and for scoring below. Other types leave
                ' them unset.
                If m_sType = "F" Then
                    keystr = xelemRoot.SelectSingleNode("keywords").InnerText
                    keys = Split(keystr, ";")
                End If
                Try
                    ' The cancel flag is checked once per question, before the question is
                    ' written. On cancel, the flag is reset for the next report and the workbook
                    ' is closed without saving. Excel is then quit and released, and the method
                    ' returns.
                    If m_bCancelReport Then
                        m_bCancelReport = False
                        m_xlApp.ActiveWorkbook.Close(False)
                        m_xlApp.Quit()
                        m_frmMain.PBar.Value = 0
                        ReleaseCOMObjects(m_xlRange)
                        ReleaseCOMObjects(m_xlSheet)
                        ReleaseCOMObjects(m_xlApp)
                        m_xlRange = Nothing
                        m_xlSheet = Nothing
                        m_xlApp = Nothing
                        oElem = Nothing
                        oElemAnswers = Nothing
                        xelemRoot = Nothing
                        xelemPart = Nothing
                        m_xmlSession = Nothing
                        GC.Collect()
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        If bCultureChanged Then
                            RestoreCulture()
                        End If
                        Exit Sub
                    Else
                        ' The bar shows how many questions are finished. Any exception inside this
                        ' Try is ignored, and the question is still processed.
                        m_frmMain.PBar.Value = iCount
                    End If
                Catch
                End Try
                ' Pending window messages are handled between questions. This keeps the form
                ' responsive and lets the cancel flag change while the loop runs.
                System.Windows.Forms.Application.DoEvents()
                Dim i As Integer = 0
                Dim m_iRows As Integer
                ' Vertical-tab characters (Chr 11) are stripped and tabs become two spaces before
                ' the text goes into a merged cell.
                Dim Text As String = Replace(xelemRoot.SelectSingleNode("text").InnerText, Chr(11), "")
                Text = Replace(Text, Chr(9), "  ")
                Select Case m_sType
                    ' Essay, moment and wager questions get only a labelled title row. No answers
                    ' or group percentages are written for them.
                    Case "E", "M", "W"
                        Dim Text1 As String = Trim(m_sType)
                        If Text1 = "E" Then
                            Text = Text & " " & Language.DISPLAYTEXT("Essay")
                        ElseIf Text1 = "M" Then
                            Text = Text & " " & Language.DISPLAYTEXT("Moment")
                        ElseIf Text1 = "W" Then
                            Text = Text & " " & Language.DISPLAYTEXT("Wager")
                        End If
                        ' Long titles get extra rows. Len/90 is stored in an Integer, which rounds
                        ' to the nearest whole number with ties to even. A 200-character title
                        ' gives 2.22, so 2 extra rows and a merged range over 3 rows; 135
                        ' characters gives 1.5, which also rounds to 2.
                        If Len(Text) > 90 Then
                            m_iRows = Len(Text) / 90
                            m_xlRange = m_xlSheet.Range("A" & iCurrentRow & ":I" & iCurrentRow + m_iRows)
                            ' iCurrentRow moves to the last row of the merged range before the
                            ' shared two-row step below.
                            iCurrentRow = iCurrentRow + m_iRows
                        Else
                            m_xlRange = m_xlSheet.Range("A" & iCurrentRow & ":I" & iCurrentRow)
                        End If
                        With m_xlRange
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                            .Font.Bold = True
                            .WrapText = True
                            .MergeCells = False
                            .Merge()
                            ' The number is the question's position plus one, so it follows
                            ' document order rather than the count of questions actually written.
                            .FormulaR1C1 = (iCount + 1) & ".)  " & Text
                        End With
                        ' Leaves one blank row under each title.
                        iCurrentRow = iCurrentRow + 2
                    Case Else
                        ' A question with an empty type writes nothing, but iCount still advances,
                        ' so the next printed number leaves a gap.
                        If m_sType <> "" Then
                            If m_sType = "Q" Then
                                Text += " " & Language.DISPLAYTEXT("MultChoice")
                            ElseIf m_sType = "H" Then
                                Text += " " & Language.DISPLAYTEXT("Matching")
                            ElseIf m_sType = "F" Then
                                If bNumericResponse Then
                                    Text += " " & Language.DISPLAYTEXT("NumericResponse")
                                Else
                                    Text = Text & " " & Language.DISPLAYTEXT("FillBlank")
                                End If
                            End If
                            If Len(Text) > 90 Then
                                m_iRows = Len(Text) / 90
                                m_xlRange = m_xlSheet.Range("A" & iCurrentRow & ":I" & iCurrentRow + m_iRows)
                                iCurrentRow = iCurrentRow + m_iRows
                            Else
                                m_xlRange = m_xlSheet.Range("A" & iCurrentRow & ":I" & iCurrentRow)
                            End If
                            With m_xlRange
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                .Font.Bold = True
                                .WrapText = True
                                .MergeCells = False
                                .Merge()
                                .FormulaR1C1 = (iCount + 1) & ".)  " & Text
                            End With
                            iCurrentRow = iCurrentRow + 2
                            i = 0
                            ' Collects, as text, the answer numbers that count as correct. Element
                            ' 0 is left unset and cannot equal a single character, so it never
                            ' produces a match.
                            Dim corrvals(0) As String
                            oElemAnswers = xelemRoot.SelectSingleNode("answers")
                            ' The answer list and all group percentages sit inside this block. It
                            ' runs when an answers node exists, and for fill-in questions even
                            ' without one.
                            If Not oElemAnswers Is Nothing Or m_sType = "F" Then
                                Select Case m_sType
                                    Case "F"
                                        ' keystr is saved because the numeric display format
                                        ' replaces it. It is restored after the row is written, so
                                        ' the scoring below splits the raw keyword text.
                                        Dim keytemp As String = keystr
                                        If bNumericResponse Then
                                            keystr = ReturnFormattedNumericResponseString(keys)
                                        End If
                                        ' Long text spreads over extra rows using Len/60 with the
                                        ' same rounding; 130 characters gives 2.17, so 2 extra
                                        ' rows. Each spanned row gets border lines on columns H
                                        ' and I, and the text goes into B to G merged over the
                                        ' same rows.
                                        If Len(keystr) > 60 Then
                                            m_iRows = Len(keystr) / 60
                                            For x = iCurrentRow To iCurrentRow + m_iRows
                                                m_xlRange = m_xlSheet.Range("H" & x & ":H" & x)
                                                With m_xlRange
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                End With
                                                m_xlRange = m_xlSheet.Range("I" & x & ":I" & x)
                                                With m_xlRange
                                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                End With
                                            Next
                                            m_xlRange = m_xlSheet.Range("B" & iCurrentRow & ":G" & iCurrentRow + m_iRows)
                                            iCurrentRow = iCurrentRow + m_iRows
                                        Else
                                            m_xlRange = m_xlSheet.Range("B" & iCurrentRow & ":G" & iCurrentRow)
                                        End If
                                        With m_xlRange
                                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                            .MergeCells = False
                                            .WrapText = True
                                            .Merge()
                                            .Font.Bold = True
                                            .Font.Italic = True
                                            .Font.Color = RGB(73, 205, 63)
                                            ' A fill-in question shows its accepted keywords as a
                                            ' single green, bold italic answer numbered 1.
                                            .FormulaR1C1 = i + 1 & ".) " & keystr
                                        End With
                                        iCurrentRow = iCurrentRow + 1
                                        keystr = keytemp
                                    Case "H"
                                        ' Matching answers are numbered from 1 whatever zerobased
                                        ' says, and none is highlighted.
                                        i = 1
                                        For Each xelemAnswers As Xml.XmlElement In oElemAnswers.ChildNodes
                                            Dim AnsStr As String = xelemAnswers.SelectSingleNode("text").InnerText
                                            If Len(AnsStr) > 60 Then
                                                m_iRows = Len(AnsStr) / 60
                                                For x = iCurrentRow To iCurrentRow + m_iRows
                                                    m_xlRange = m_xlSheet.Range("H" & x & ":H" & x)
                                                    With m_xlRange
                                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    End With
                                                    m_xlRange = m_xlSheet.Range("I" & x & ":I" & x)
                                                    With m_xlRange
                                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    End With
                                                Next
                                                m_xlRange = m_xlSheet.Range("B" & iCurrentRow & ":G" & iCurrentRow + m_iRows)
                                                iCurrentRow = iCurrentRow + m_iRows
                                            Else
                                                m_xlRange = m_xlSheet.Range("B" & iCurrentRow & ":G" & iCurrentRow)
                                            End If
                                            With m_xlRange
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                .FormulaR1C1 = i & ".) " & AnsStr
                                            End With
                                            iCurrentRow = iCurrentRow + 1
                                            i += 1
                                        Next
                                    Case Else
                                        If bZeroBased = True Then
                                            i = 0
                                        Else
                                            i = 1
                                        End If
                                        For Each xelemAnswers As Xml.XmlElement In oElemAnswers.ChildNodes
                                            Dim AnsStr As String = xelemAnswers.SelectSingleNode("text").InnerText
                                            Dim bDoStuff As Boolean
                                            ' An answer counts as correct when its value attribute
                                            ' is a number above 0, or the word CORRECT in any
                                            ' letter case. It is then highlighted, and its number
                                            ' is stored in corrvals.
                                            If (IsNumeric(xelemAnswers.GetAttribute("value")) AndAlso Val(xelemAnswers.GetAttribute("value")) > 0) OrElse xelemAnswers.GetAttribute("value").ToUpper = "CORRECT" Then
                                                bDoStuff = True
                                                ReDim Preserve corrvals(UBound(corrvals) + 1)
                                                ' Responses are compared one character at a time, so
                                                ' with numbering from 1 the tenth answer is stored
                                                ' as "0".
                                                If i = 10 Then
                                                    If bZeroBased Then
                                                        corrvals(UBound(corrvals)) = i
                                                    Else
                                                        corrvals(UBound(corrvals)) = "0"
                                                    End If
                                                Else
                                                    corrvals(UBound(corrvals)) = CStr(i)
                                                End If
                                            Else
                                                bDoStuff = False
                                            End If
                                            If Len(AnsStr) > 60 Then
                                                m_iRows = Len(AnsStr) / 60
                                                For x = iCurrentRow To iCurrentRow + m_iRows
                                                    m_xlRange = m_xlSheet.Range("H" & x & ":H" & x)
                                                    With m_xlRange
                                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                                                    End With
                                                    m_xlRange = m_xlSheet.Range("I" & x & ":I" & x)
                                                    With m_xlRange
                                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                                                    End With
                                                Next
                                                m_xlRange = m_xlSheet.Range("B" & iCurrentRow & ":G" & iCurrentRow + m_iRows)
                                                iCurrentRow = iCurrentRow + m_iRows
                                            Else
                                                m_xlRange = m_xlSheet.Range("B" & iCurrentRow & ":G" & iCurrentRow)
                                            End If
                                            With m_xlRange
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                If bDoStuff Then
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.Color = RGB(73, 205, 63)
                                                End If
                                                .FormulaR1C1 = i & ".) " & AnsStr
                                            End With
                                            iCurrentRow = iCurrentRow + 1
                                            i += 1
                                        Next
                                End Select
                                ' One blank row separates the answer list from the group lines.
                                iCurrentRow = iCurrentRow + 1
                                ' Writes one line per group, in GroupIndex order, with that
                                ' group's share of correct responses. The responses node is read
                                ' again for each group.
                                For x = 0 To UBound(Groups.GroupIndex)
                                    Dim intPerc As Double
                                    Dim intCE As Integer = 0
                                    Dim intCDenom As Integer = 0
                                    oElemAnswers = xelemRoot.SelectSingleNode("responses")
                                    If Not oElemAnswers Is Nothing Then
                                        Dim strQD As String
                                        Dim strCorrResps As String
                                        For Each xelemResp As Xml.XmlElement In oElemAnswers
                                            If xelemResp.Name = "response" Then
                                                strQD = LTrimZeros(xelemResp.GetAttribute("id"))
                                                strCorrResps = xelemResp.InnerText
                                                ' The responding device's slot in
                                                ' Groups.DeviceIDList, which is also its slot in
                                                ' Attended.
                                                CTR = Groups.DeviceIDList.IndexOf(strQD)
                                                Select Case m_sType
                                                    ' Fill-in: only members of group x are scored.
                                                    ' Numeric questions use CheckNumericResponse against
                                                    ' the split keywords; others use CheckKeywords. Each
                                                    ' attended member adds one to the denominator.
                                                    Case "F"
                                                        If Not Groups.Groups(x).Device Is Nothing AndAlso Array.IndexOf(Groups.Groups(x).Device, strQD) <> -1 Then
                                                            If Groups.Attended(CTR) = True Then
                                                                intCDenom += 1
                                                            End If
                                                            If bNumericResponse Then
                                                                If CheckNumericResponse(strCorrResps, Split(keystr, ";")) Then
                                                                    intCE += 1
                                                                End If
                                                            ElseIf CheckKeywords(keys, strCorrResps) Then
                                                                intCE += 1
                                                            End If
                                                        End If
                                                    Case "H"
                                                        Dim strCorr As String
                                                        ' The expected answer is the keyword list with
                                                        ' separators removed and 10 shortened to 0. For
                                                        ' example, "3;10;2" becomes "3102" and then "302";
                                                        ' the whole response text must equal it.
                                                        strCorr = xelemRoot.SelectSingleNode("keywords").InnerText.Replace(";", "").Replace("10", "0")
                                                        If Not Groups.Groups(x).Device Is Nothing AndAlso Array.IndexOf(Groups.Groups(x).Device, strQD) <> -1 Then
                                                            If Groups.Attended(CTR) = True Then
                                                                intCDenom += 1
                                                            End If
                                                            If strCorrResps = strCorr Then
                                                                intCE += 1
                                                            End If
                                                        End If
                                                    Case Else
                                                        ' Each character of the response is scored
                                                        ' separately. For a group member who attended, every
                                                        ' character adds one to the denominator, and each
                                                        ' character found in corrvals adds one correct. With
                                                        ' corrvals holding "2", a response of "24" scores 1
                                                        ' of 2.
                                                        For z As Integer = 0 To Len(strCorrResps) - 1
                                                            If Not Groups.Groups(x).Device Is Nothing AndAlso Array.IndexOf(Groups.Groups(x).Device, strQD) <> -1 Then
                                                                If Groups.Attended(CTR) Then
                                                                    intCDenom += 1
                                                                End If
                                                                If Array.IndexOf(corrvals, strCorrResps.Substring(z, 1)) <> -1 Then intCE += 1
                                                            End If
                                                        Next
                                                End Select
                                            End If
                                        Next
                                    End If
                                    Try
                                        ' A group with no attended respondents shows 0% instead of
                                        ' dividing by zero.
                                        If intCDenom = 0 Then
                                            intPerc = 0
                                        Else
                                            ' For example, 2 correct of 3 gives 66.666…, shown as
                                            ' 66.67% after rounding to two places.
                                            intPerc = (intCE / intCDenom) * 100
                                        End If
                                    Catch ex As Exception
                                        intPerc = 0
                                    End Try
                                    m_xlRange = m_xlSheet.Range("B" & iCurrentRow & ":G" & iCurrentRow)
                                    With m_xlRange
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                        .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
                                        .MergeCells = False
                                        .WrapText = True
                                        .Merge()
                                        .Font.ColorIndex = 32
                                        ' The line reads as the group name, an equals sign and the
                                        ' rounded percentage.
                                        .FormulaR1C1 = Groups.GroupIndex(x) & " = " & Round(intPerc, 2) & "%"
                                    End With
                                    iCurrentRow = iCurrentRow + 1
                                Next
                            End If
                            ' Three blank rows separate one scored question from the next.
                            iCurrentRow = iCurrentRow + 3
                        End If
                End Select
                ' Advances for every question child, whatever its type, which keeps the progress
                ' bar and numbering in step with document order.
                iCount += 1
            Next
        Else
            ' Without any group membership, the sheet holds only the header block and a single
            ' message in row 7.
            m_xlRange = m_xlSheet.Range("A7:I7")
            With m_xlRange
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("NoGrps")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If
        Try
            ' A failure to set the footer is ignored, so the rest of the report still completes.
            m_xlSheet.PageSetup.CenterFooter = DISPLAYTEXT("Page")
        Catch ex As Exception

        End Try
        ' Tags the workbook with a custom string property that names the report type.
        m_xlApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("ResByQues"))
        m_xlApp.ActiveWindow.DisplayGridlines = False
        ' Bundled reports are saved under USERAPPDATA\Bundle, named by m_iReportBundNum, and then
        ' the workbook is closed and Excel quit. Otherwise Excel is made visible with the unsaved
        ' workbook left open for the user.
        If Bundled Then
            ' Excel before version 12 saves .xls in its default format. A later version with the
            ' workbook in compatibility mode saves .xls explicitly as the Excel 97-2003 format;
            ' otherwise .xlsx is used.
            If Val(m_xlApp.Version) < 12 OrElse m_xlApp.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(m_xlApp.Version) < 12 Then
                    m_xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                Else
                    m_xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8)
                End If
            Else
                '2007 or higher
                m_xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
            End If
            m_xlApp.ActiveWorkbook.Close()
            m_xlApp.Quit()
        Else
            m_xlApp.Visible = True
        End If

        ' Resets the progress bar for the next operation.
        m_frmMain.PBar.Value = 0

        ' COM references are released and the variables cleared before GC.Collect, so no managed
        ' reference keeps the Excel objects alive after the method returns.
        ReleaseCOMObjects(m_xlRange)
        ReleaseCOMObjects(m_xlSheet)
        ReleaseCOMObjects(m_xlApp)
        m_xlRange = Nothing
        m_xlSheet = Nothing
        m_xlApp = Nothing
        oElem = Nothing
        oElemAnswers = Nothing
        xelemRoot = Nothing
        xelemPart = Nothing
        m_xmlSession = Nothing

        GC.Collect()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If bCultureChanged Then RestoreCulture()

    End Sub

End Module
