' Builds an Excel worksheet that shows, for each standard tagged on the session's questions, each
' participant group's percentage of correct answers. The session XML is loaded from the given
' folder and the participant list is framed. Group names and each group's device ids are
' collected, and the unique standards are gathered in order of first appearance. Each standard
' then gets a header row and one result row per group that has devices; each row scores the
' answers to every non-demo question tagged with that standard against the group's devices. The
' workbook is then shown, or saved into the bundle folder and closed, and the COM objects, cursor
' and culture are reset on each of the three exits.
#Region "Option Statements"

Option Strict Off
Option Explicit On 

#End Region

#Region "Imports Statements"

Imports System
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports Reports
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.IO
Imports System.Data.OleDb
Imports matrix.Report
Imports AlbeLio.TPFraming.GroupFrameInfo
Imports AlbeLio.TPFraming.ParticipantFrameInfo
Imports AlbeLio.TPFraming.QuestionFrameInfo
Imports AlbeLio.TPFraming.AnswerFrameInfo
Imports AlbeLio.TPFraming.ReportFrameInfo
Imports AlbeLio.TPFraming.AnswerKeys
Imports Reports.TPHelp
Imports Reports.NTSearch
Imports AlbeLio.Framing
Imports AlbeLio.TPReportsOther
Imports AlbeLio.ReportingMethods
#End Region

Partial Public Module ReportingMethods

#Region "UatuToolbar Methods"

    ''' <summary>
    ''' Path is the folder that holds TPSession.xml. When Bundled is False the finished workbook is
    ''' left open and visible to the user. When it is True the workbook is saved under the bundle
    ''' folder, with m_iReportBundNum as the file name, and Excel is quit.
    ''' </summary>
    Public Sub ExcelGroupStandards(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        Dim exAppExcel As New Microsoft.Office.Interop.Excel.Application
        Dim f As Integer
        ' bCultureChanged decides whether RestoreCulture runs. Both the cancel exit and the normal
        ' exit must check it.
        Dim bCultureChanged As Boolean = SetCulture(exAppExcel.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))


        Dim xDoc As XmlDocument = New XmlDocument
        Dim xNode As XmlElement
        Dim xChld As XmlElement
        Dim xCell As XmlElement
        Dim oRange As Range
        Dim CorrectAnswer() As String
        Dim catResponses As XmlElement
        Dim [Type] As String
        Dim sKeywords As String
        Dim oSheet As Worksheet
        Dim category As XmlElement

        Dim IsNumericResponse As Boolean

        ' r is the next worksheet row to write. It starts at 6, below the header rows, and
        ' advances by 2 after each standard header and by 1 after each group row.
        Dim r As Integer
        ' iNumStds first counts the unique standards while they are collected, and is then reused
        ' as the zero-based index of the standard being written.
        Dim iNumStds As Integer             '# of Standards
        Dim iParti As Integer
        Dim sDeviceID As String             'Grouping the devices
        Dim pPartipants As ParticipantList  'contains the framed participants
        Dim lNumParts As Int32              '# of Participants
        Dim GrpRecNum As Integer
        Dim oResponseNums() As Integer
        Dim k As Integer
        Dim i As Integer
        Dim pGrouping As GroupsStruct
        Dim ZeroBased As Boolean
        Dim ValidStandard As Boolean
        Dim StandardsList As New ArrayList
        Dim StdsCnt As Int32
        Dim GrpCount As Int32
        Dim bNumericResponse As Boolean
        Dim bFoundResponse As Boolean
        Dim bHasGrps As Boolean
        ' grpTots holds one correct/total pair per group name, parallel to pGrouping.GroupIndex.
        ' It is re-created for each standard, so each result row covers only that standard's
        ' questions.
        Dim grpTots() As GroupPartTots
        Dim catCurAnswer As XmlElement
        Dim startRange As Integer
        Dim endRange As Integer
        Dim dblPercent As Double
        Dim dblPercentNum As Double
        Dim sResponse As String
        Dim ReportName, sheetVis, blankSheet As String


        GrpRecNum = 0
        pGrouping = New GroupsStruct
        startRange = 6
        iParti = 0

        bHasGrps = False
        bFoundResponse = False
        bHasGrps = False

        Cursor.Current = Cursors.WaitCursor

        ' The session file is loaded before Excel gets a workbook, so on failure only the bare
        ' Excel instance has to be quit and released before the early exit.
        Try
            xDoc.Load(Path & "\" & "TPSession.xml")
        Catch excep As Exception
            TPMessageBox(excep.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            exAppExcel.Quit()
            ReleaseCOMObjects(exAppExcel)
            exAppExcel = Nothing
            xDoc = Nothing
            System.GC.Collect()
            Cursor.Current = Cursors.Default
            If bCultureChanged Then
                RestoreCulture()
            End If
            Exit Sub
        End Try

        ' Add a new workbook
        exAppExcel.Workbooks.Add()

        ReportName = CheckReportNameLength(DISPLAYTEXT("GrpStdsName"))

        ' Only the first three sheets are touched. The first is renamed to the report title and
        ' the second and third are hidden, so the workbook opens on the report sheet.
        For f = 1 To exAppExcel.ActiveWorkbook.Sheets.Count
            Select Case f
                Case 1
                    sheetVis = exAppExcel.ActiveWorkbook.Sheets(f).name
                    exAppExcel.ActiveWorkbook.Sheets(sheetVis).Name = ReportName
                Case 2
                    blankSheet = exAppExcel.ActiveWorkbook.Sheets(f).name
                    exAppExcel.ActiveWorkbook.Sheets(blankSheet).Visible = False
                Case 3
                    blankSheet = exAppExcel.ActiveWorkbook.Sheets(f).name
                    exAppExcel.ActiveWorkbook.Sheets(blankSheet).Visible = False
            End Select
        Next

        ' CheckCompatibility is set only when the version number is above 11; turning it off keeps
        ' the compatibility check from running when the workbook is saved.
        If Val(exAppExcel.Version) > 11 Then
            exAppExcel.ActiveWorkbook.CheckCompatibility = False
        End If

        ' The sheet is looked up by the name just assigned, so this lookup depends on the rename
        ' above having used ReportName.
        oSheet = exAppExcel.ActiveWorkbook.Sheets(ReportName)

        oSheet.Cells.HorizontalAlignment = Constants.xlLeft

        SetExcelFontFormat(oSheet)

        oRange = oSheet.Range("A1:I1")
        With oRange
            .HorizontalAlignment = Constants.xlCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("GrpStdsTitle")
            .Font.Bold = True
        End With

        oRange = oSheet.Range("A3:I3")
        With oRange
            .HorizontalAlignment = Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With


        ' Create the date / time row
        oRange = oSheet.Range("A4:I4")
        With oRange
            .HorizontalAlignment = Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        r = 6 'start

        ' CONSTRUCT PARTICIPANT LIST
        ' ------------------------------------
        xNode = xDoc.DocumentElement.SelectSingleNode("participantlist")
        ' Groups are only built when the session has a participant list with a participant count
        ' above zero. Otherwise bHasGrps stays False and the report falls through to the message
        ' rows.
        If xNode IsNot Nothing AndAlso xNode.SelectSingleNode("participants") IsNot Nothing AndAlso CDbl(xNode.SelectSingleNode("participants").Attributes("count").Value) > 0 Then

            '' its a participant list. so lets frame it.
            If pPartipants.HasParticipants = False Then
                FillPartInfo(pPartipants, xDoc)
            End If

            iParti = 0

            'find ubound(ary)
            lNumParts = UBound(pPartipants.Participant) + 1

            'SETUP GROUP HANDLING
            'Redim a structure containing the group names
            xChld = xNode.SelectSingleNode("headeritems")
            ' Each distinct group heading gets a slot in GroupIndex and a matching slot in Groups,
            ' so a name's position in GroupIndex is also its index into Groups and grpTots. For
            ' example, headings "Class", "Team", "Class" give GroupIndex ("Class", "Team") and two
            ' Groups slots.
            For Each xCell In xChld.ChildNodes
                If xCell.GetAttribute("type") = "group" Then
                    'put the group name into a array and check to make sure
                    'that only one group heading of each type gets imported.
                    If pGrouping.GroupIndex Is Nothing OrElse Array.IndexOf(pGrouping.GroupIndex, xCell.InnerText) = -1 Then
                        If pGrouping.GroupIndex Is Nothing Then
                            ReDim Preserve pGrouping.GroupIndex(0)
                            pGrouping.GroupIndex(0) = xCell.InnerText
                            ReDim Preserve pGrouping.Groups(0)
                        Else
                            ReDim Preserve pGrouping.GroupIndex(UBound(pGrouping.GroupIndex) + 1)
                            pGrouping.GroupIndex(UBound(pGrouping.GroupIndex)) = xCell.InnerText
                            ReDim Preserve pGrouping.Groups(UBound(pGrouping.Groups) + 1)
                        End If
                    End If
                End If
            Next

            'SET UP DEVICE ID MAPPING
            k = 0
            xChld = xNode.SelectSingleNode("participants")
            ' Attended gets one slot per participant declared in the count attribute, and k, the
            ' position of the participant node, indexes it.
            ReDim pGrouping.Attended(Val(xChld.GetAttribute("count")) - 1)
            For Each xCell In xChld.ChildNodes

                'catch changes in id qualifiers (strip them)
                sDeviceID = LTrimZeros(xCell.GetAttribute("id"))

                '' Get the group data for all the participants
                For Each catResponses In xCell.ChildNodes

                    ' A device joins a group's Device list only when its group element names a
                    ' heading already in GroupIndex. The IndexOf check keeps each device at most
                    ' once per group.
                    If catResponses.Name = "group" Then
                        If Array.IndexOf(pGrouping.GroupIndex, catResponses.GetAttribute("name")) <> -1 Then

                            '' We now know that there are groups in the report and this participant does have
                            '' a group ID so lets populate the group array..
                            GrpRecNum = Array.IndexOf(pGrouping.GroupIndex, catResponses.GetAttribute("name"))

                            '' in this loop we are also going to fill the attendence array..
                            Try
                                ' When the device id is not in DeviceIDList the lookup throws, the
                                ' error is ignored, and that Attended slot keeps its default.
                                pGrouping.Attended(k) = pPartipants.Participant(pPartipants.DeviceIDList.IndexOf(sDeviceID)).Attended
                            Catch
                            End Try

                            'Check to see if this device is already recording
                            'in this groupnum
                            If pGrouping.Groups(GrpRecNum).Device Is Nothing Then
                                ReDim Preserve pGrouping.Groups(GrpRecNum).Device(0)

                                pGrouping.Groups(GrpRecNum).Device(0) = sDeviceID

                            ElseIf Array.IndexOf(pGrouping.Groups(GrpRecNum).Device, sDeviceID) = -1 Then
                                ReDim Preserve pGrouping.Groups(GrpRecNum).Device(UBound(pGrouping.Groups(GrpRecNum).Device) + 1)
                                pGrouping.Groups(GrpRecNum).Device(UBound(pGrouping.Groups(GrpRecNum).Device)) = sDeviceID

                            End If

                        End If
                    End If
                Next
                k += 1
            Next

            ' LOADED GROUP MAPPING DATA
            ' ---------------------------------
            ' GET STANDARDS LIST
            xNode = xDoc.DocumentElement.SelectSingleNode("questions")
            If Not xNode Is Nothing Then
                ' Standards are gathered from every question child, keeping each non-empty text
                ' once in first-seen order. That order becomes the order of the report's sections.
                For Each xCell In xNode.ChildNodes
                    xChld = xCell.SelectSingleNode("standards")
                    If Not (xChld Is Nothing) Then
                        For Each category In xChld.ChildNodes
                            If Not (category.InnerText Is Nothing) AndAlso category.InnerText <> "" Then
                                If (StandardsList.Contains(category.InnerText) = False) Then
                                    StandardsList.Add(category.InnerText)
                                    iNumStds += 1
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            ' The progress bar steps once per standard, so its maximum is set to the standard
            ' count.
            If StandardsList.Count > 0 Then
                m_frmMain.PBar.Maximum = StandardsList.Count
            End If

            m_frmMain.PBar.Value = 0

            ' SHOW REPORT DATA
            ' ----------------------

            If Not pGrouping.GroupIndex Is Nothing Then
                ReDim grpTots(UBound(pGrouping.GroupIndex))
                bHasGrps = True
            End If
        End If

        StdsCnt = 0
        ' populate excel data
        If StandardsList.Count > 0 AndAlso bHasGrps <> False AndAlso Not xNode Is Nothing Then

            For iNumStds = 0 To StandardsList.Count - 1

                m_frmMain.PBar.Value = iNumStds + 1
                ' DoEvents lets the UI register a cancel request. When m_bCancelReport is set, the
                ' flag is cleared, the unsaved workbook is closed, and the same cleanup as the
                ' normal exit runs before returning.
                System.Windows.Forms.Application.DoEvents()
                If m_bCancelReport = True Then
                    m_bCancelReport = False
                    exAppExcel.ActiveWorkbook.Close(False)
                    exAppExcel.Quit()
                    m_frmMain.PBar.Value = 0
                    ReleaseCOMObjects(oRange)
                    ReleaseCOMObjects(oSheet)
                    ReleaseCOMObjects(exAppExcel)
                    oRange = Nothing
                    oSheet = Nothing
                    exAppExcel = Nothing
                    xNode = Nothing
                    category = Nothing
                    xChld = Nothing
                    xCell = Nothing
                    xDoc = Nothing
                    System.GC.Collect()
                    Cursor.Current = Cursors.Default
                    If bCultureChanged Then
                        RestoreCulture()
                    End If
                    Exit Sub
                End If

                StdsCnt = 0
                ReDim grpTots(UBound(pGrouping.GroupIndex))

                ' Each standard gets a bordered, shaded header row across A to I, followed by one
                ' blank row before its group rows.
                oRange = oSheet.Range("A" & CType(r, String) & ":I" & CType(r, String))
                startRange = r
                endRange = r
                With oRange
                    .HorizontalAlignment = Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = StandardsList.Item(iNumStds)
                    .Font.Bold = True
                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                    .Interior.ColorIndex = 24
                End With
                r += 2

                For GrpCount = 0 To UBound(pGrouping.GroupIndex)
                    ' Groups with no member devices produce no row, so a standard's section lists
                    ' only groups that have devices.
                    If Not (pGrouping.Groups(GrpCount).Device Is Nothing) Then

                        ' The group name is written first as a placeholder. startRange and
                        ' endRange keep this row, so the result written after the question loop
                        ' overwrites it with the name and percentage.
                        oRange = oSheet.Range("B" & CType(r, String) & ":I" & CType(r, String))
                        startRange = r
                        endRange = r
                        With oRange
                            .HorizontalAlignment = Constants.xlLeft
                            .Merge()
                            .FormulaR1C1 = pGrouping.GroupIndex(GrpCount)
                            .Font.Bold = True
                        End With
                        r += 1

                        dblPercent = 0
                        dblPercentNum = 0

                        '' FOR THE Columns
                        For Each xCell In xNode.ChildNodes
                            [Type] = xCell.GetAttribute("type")

                            bNumericResponse = False

                            ' zerobased decides whether answer keys start at 0 or 1 below. A
                            ' missing or empty attribute means keys start at 1.
                            If xCell.HasAttribute("zerobased") AndAlso xCell.GetAttribute("zerobased") <> "" Then
                                ZeroBased = CType(xCell.GetAttribute("zerobased"), Boolean)
                            Else
                                ZeroBased = False
                            End If

                            ' A missing or non-Boolean numericresponse attribute throws on
                            ' conversion and is treated as False.
                            Try
                                IsNumericResponse = CType(xCell.GetAttribute("numericresponse"), Boolean)
                            Catch ex As Exception
                                IsNumericResponse = False
                            End Try

                            ' store last question info
                            If xCell.Name = "question" AndAlso [Type] = "F" Then

                                '' populate the Correct Answers
                                sKeywords = xCell.SelectSingleNode("keywords").InnerText

                                CorrectAnswer = Split(sKeywords, ";")

                            End If

                            ValidStandard = False

                            xChld = xCell.SelectSingleNode("standards")
                            If Not (xChld Is Nothing) Then
                                For Each category In xChld.ChildNodes
                                    If category.InnerText = StandardsList.Item(iNumStds) Then
                                        ValidStandard = True
                                        Exit For
                                    End If
                                Next
                            End If

                            System.Windows.Forms.Application.DoEvents()

                            ' GetAttribute returns an empty string when demo is missing, so only
                            ' questions whose demo attribute reads TRUE in any letter case are
                            ' skipped.
                            If ValidStandard = True AndAlso xCell.GetAttribute("demo").ToUpper <> "TRUE" Then

                                Select Case [Type]
                                    Case "H", "F"

                                        Select Case Trim([Type])
                                            Case "F"
                                                ' For keyword questions every device in the group
                                                ' adds to the total, whether or not it answered, so
                                                ' a missing response lowers the percentage just like
                                                ' a wrong one.
                                                grpTots(GrpCount).Total += pGrouping.Groups(GrpCount).Device.Length
                                                'keywords
                                                For Each catCurAnswer In xCell.SelectSingleNode("responses")
                                                    If catCurAnswer.Name = "response" Then
                                                        sResponse = catCurAnswer.InnerText

                                                        sDeviceID = LTrimZeros(catCurAnswer.GetAttribute("id"))

                                                        If Not (pGrouping.Groups(GrpCount).Device Is Nothing) Then
                                                            ' A response counts as correct only when it matches
                                                            ' and its device belongs to the current group.
                                                            ' numericresponse decides whether
                                                            ' CheckNumericResponse or CheckKeywords does the
                                                            ' matching.
                                                            If IsNumericResponse Then
                                                                If CheckNumericResponse(sResponse, CorrectAnswer) Then
                                                                    If Array.IndexOf(pGrouping.Groups(GrpCount).Device, sDeviceID) <> -1 Then
                                                                        grpTots(GrpCount).TotCorrect += 1
                                                                    End If
                                                                End If
                                                            Else
                                                                If CheckKeywords(CorrectAnswer, sResponse) Then
                                                                    If Array.IndexOf(pGrouping.Groups(GrpCount).Device, sDeviceID) <> -1 Then
                                                                        grpTots(GrpCount).TotCorrect += 1
                                                                    End If
                                                                End If
                                                            End If
                                                        End If

                                                    End If
                                                Next
                                            Case "H"
                                                'plain text

                                                If (xCell.GetAttribute("type") = "") Then
                                                    Exit Select
                                                End If

                                                ' As with type F, every device in the group adds one
                                                ' attempt to the total for a type H question.
                                                grpTots(GrpCount).Total += pGrouping.Groups(GrpCount).Device.Length

                                                For Each catCurAnswer In xCell.SelectSingleNode("responses")
                                                    If catCurAnswer.Name = "response" Then

                                                        sResponse = catCurAnswer.InnerText
                                                        sDeviceID = LTrimZeros(catCurAnswer.GetAttribute("id"))

                                                        If Not (pGrouping.Groups(GrpCount).Device Is Nothing) Then

                                                            '' if the value matched the corect answer then we need to add correct
                                                            If sResponse = xCell.SelectSingleNode("keywords").InnerText.Replace(";", "").Replace("10", "0") AndAlso Array.IndexOf(pGrouping.Groups(GrpCount).Device, sDeviceID) <> -1 Then

                                                                '' so then lets add to the progress sub total
                                                                grpTots(GrpCount).TotCorrect += 1
                                                            End If

                                                        End If
                                                    End If
                                                Next

                                        End Select

                                    Case ""
                                        '' if blank then skip as nothing is going to be printed out.
                                        Exit Select

                                    Case Else

                                        catResponses = xCell.SelectSingleNode("answers")
                                        ' Answer slots run from index 0 to the "count" value, one
                                        ' more than the answers, so that a 1-based key numbering
                                        ' still fits. Every slot starts at -1, and each answer's
                                        ' slot is filled below with either its own key number or -1.
                                        ReDim oResponseNums(Val(catResponses.GetAttribute("count")))
                                        For i = 0 To UBound(oResponseNums)
                                            oResponseNums(i) = -1
                                        Next
                                        ' Keys are single digits. k starts at 0 or 1 depending on
                                        ' zerobased and wraps from 10 back to 0, so in a 1-based
                                        ' question the tenth answer gets key 0. An answer is
                                        ' correct when its value is a number above 0 or the text
                                        ' CORRECT in any case; only then is its slot set and
                                        ' bNumericResponse raised. Example: four 1-based answers
                                        ' with values 0, 1, 0, 0 give slots (-1, -1, 2, -1, -1),
                                        ' so key 2 is the only correct key.
                                        If ZeroBased = True Then
                                            k = 0
                                        Else
                                            k = 1
                                        End If
                                        For Each catCurAnswer In catResponses
                                            If k = 10 Then
                                                k = 0
                                            End If

                                            If IsNumeric(catCurAnswer.GetAttribute("value")) AndAlso Val(catCurAnswer.GetAttribute("value")) > 0 Then
                                            ElseIf catCurAnswer.GetAttribute("value").ToUpper <> "CORRECT" Then
                                                oResponseNums(k) = -1
                                                k += 1
                                                Continue For
                                            End If

                                            oResponseNums(k) = k
                                            bNumericResponse = True
                                            k += 1
                                        Next

                                        '' load device response counts
                                        For Each catCurAnswer In xCell.SelectSingleNode("responses")
                                            If catCurAnswer.Name = "response" Then

                                                sResponse = catCurAnswer.InnerText
                                                sDeviceID = LTrimZeros(catCurAnswer.GetAttribute("id"))


                                                If Not (pGrouping.Groups(GrpCount).Device Is Nothing) Then

                                                    bFoundResponse = False
                                                    ' Non-numeric responses are never counted as
                                                    ' correct. A multi-digit response is correct only if
                                                    ' each digit is a correct key, and bFoundResponse
                                                    ' marks the first digit that is not. With correct
                                                    ' keys 2 and 4, "24" and "4" count but "23" does
                                                    ' not.
                                                    If IsNumeric(sResponse) Then

                                                        If Array.IndexOf(pGrouping.Groups(GrpCount).Device, sDeviceID) <> -1 Then

                                                            'split the response into chars and compare with the keys
                                                            If sResponse.Length > 1 Then
                                                                For i = 1 To sResponse.Length
                                                                    If Array.IndexOf(oResponseNums, CType(Mid(sResponse, i, 1), Integer)) <> -1 Then
                                                                    Else
                                                                        bFoundResponse = True
                                                                        Exit For
                                                                    End If
                                                                Next
                                                            ElseIf Array.IndexOf(oResponseNums, CType(sResponse, Integer)) <> -1 Then
                                                                bFoundResponse = False
                                                            Else
                                                                bFoundResponse = True
                                                            End If

                                                            '' if we found that all the response chars are in the correctanswer keys
                                                            '' then were add to the subtotals
                                                            If Not bFoundResponse Then
                                                                grpTots(GrpCount).TotCorrect += 1
                                                                Continue For
                                                            End If
                                                        End If

                                                    End If
                                                End If

                                            End If
                                        Next

                                        ' A question adds the group's device count to the total
                                        ' only when at least one of its answers is correct, so a
                                        ' question with no correct answer leaves the percentage
                                        ' unchanged.
                                        If bNumericResponse = True Then
                                            grpTots(GrpCount).Total += pGrouping.Groups(GrpCount).Device.Length
                                        End If
                                End Select

                            End If

                            StdsCnt += 1
                        Next

                        oRange = oSheet.Range("B" & CType(startRange, String) & ":I" & CType(endRange, String))
                        With oRange
                            .HorizontalAlignment = Constants.xlLeft
                            .Merge()
                            Try
                                ' Example: a group of 4 devices and two scored questions give a
                                ' total of 8; with 6 correct responses the row reads the group
                                ' name followed by " = 75%". A zero total shows N/A, and an error
                                ' while building the text falls back to the 0% display text.
                                If grpTots(GrpCount).Total <> 0 Then
                                    .FormulaR1C1 = pGrouping.GroupIndex(GrpCount) & " = " & CType(Math.Round((CType(grpTots(GrpCount).TotCorrect, Double) / CType(grpTots(GrpCount).Total, Double)) * 100, 2), String) & "%"
                                Else
                                    .FormulaR1C1 = pGrouping.GroupIndex(GrpCount) & " = N/A"
                                End If
                            Catch
                                .FormulaR1C1 = pGrouping.GroupIndex(GrpCount) & " = " & DISPLAYTEXT("0%")
                            End Try
                            .Font.Bold = True
                        End With

                    End If

                Next

            Next
        Else

            ' With no report body to write, row 7 carries one message: no standards, no groups, or
            ' neither, depending on which list is empty.
            If StandardsList.Count = 0 Then
                'OR only display "No Standards"
                If bHasGrps Then
                    oRange = oSheet.Range("A7:I7")
                    With orange
                        .HorizontalAlignment = Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = DISPLAYTEXT("NoStds")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If
            End If

            If StandardsList.Count > 0 AndAlso bHasGrps = False Then

                oRange = oSheet.Range("A7:I7")
                With oRange
                    .HorizontalAlignment = Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("NoGrps")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If

            If StandardsList.Count = 0 AndAlso bHasGrps = False Then
                oRange = oSheet.Range("A7:I7")
                With oRange
                    .HorizontalAlignment = Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("GrpStdsNoGrpsOrStds")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If

        End If

        ' An error while setting the footer is ignored, so the report still completes.
        Try
            ' Set the page center footer
            oSheet.PageSetup.CenterFooter = DISPLAYTEXT("Page")

        Catch excep As Exception

        End Try

        ' The workbook gets a custom text property named by the TurnRepType display text, holding
        ' this report's name text.
        exAppExcel.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("GrpStdsName"))

        exAppExcel.ActiveWindow.DisplayGridlines = False

        ' Unbundled reports leave Excel running and visible to the user. Only the bundled path
        ' saves, closes the workbook and quits Excel.
        If Bundled = False Then
            exAppExcel.Visible = True
        Else
            ' save report
            ' only save xlsx format if user excel is 2007 (12) or newer and
            ' the workbook is not.. 8 compatability mode

            If Val(exAppExcel.Version) < 12 OrElse exAppExcel.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(exAppExcel.Version) < 12 Then
                    exAppExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                Else
                    exAppExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", XlFileFormat.xlExcel8)
                End If
            Else
                exAppExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
            End If

            exAppExcel.ActiveWorkbook.Close()
            exAppExcel.Quit()
        End If


        m_frmMain.PBar.Value = 0

        ' The COM references are released and cleared, and a collection then runs so the released
        ' wrappers are finalized promptly. The cursor and culture are restored last, in the same
        ' way as in the cancel and load-failure exits.
        ReleaseCOMObjects(oRange)
        ReleaseCOMObjects(oSheet)
        ReleaseCOMObjects(exAppExcel)

        oRange = Nothing
        oSheet = Nothing
        exAppExcel = Nothing
        xNode = Nothing
        category = Nothing
        xChld = Nothing
        xCell = Nothing
        xDoc = Nothing

        System.GC.Collect()

        Cursor.Current = Cursors.Default

        If bCultureChanged Then
            RestoreCulture()
        End If

    End Sub

#End Region

End Module
