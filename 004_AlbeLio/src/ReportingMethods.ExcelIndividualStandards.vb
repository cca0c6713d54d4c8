' Builds an Excel workbook through COM interop that shows, for each participant, how they answered
' the questions tagged with each standard, and the percentage they got correct per standard. It
' loads TPSession.xml from the given folder and makes a first pass over the questions to collect
' the distinct standard names. It then fills participant and response data through FillPartInfo
' and FillReportInfo. For each participant and each standard, it walks the questions again and
' writes question text, answer choices, the participant's response and correctness marks,
' advancing a shared row cursor and keeping per-standard tallies. The finished workbook is either
' saved into the bundle folder or left open in a visible Excel; the load-failure, cancel and
' normal exits each quit or hand off Excel, release the COM objects and restore the culture.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Partial Public Module ReportingMethods

    ''' <summary>
    ''' Path is the folder that must contain TPSession.xml. Bundled chooses between saving the
    ''' workbook into the bundle folder and closing Excel, or showing Excel with the workbook left
    ''' open for the user.
    ''' </summary>
    Sub ExcelIndividualStandards(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim objXLApp As Excel.Application
        Dim objSheet As Excel.Worksheet
        ' lRow is the sheet row cursor shared by every block writer below. Each writer uses it as
        ' its top row and advances it past what it wrote, so the order of the writes is what fixes
        ' the layout.
        Dim i, lRow As Integer
        Dim xQuestion As Xml.XmlElement
        Dim xQuestions As Xml.XmlElement
        Dim objText As Excel.Range
        Dim strTemp As String
        Dim strName As String
        Dim arrAnswer() As String
        Dim strKeywds As String
        Dim bCorrect As Boolean
        Dim bAnon As Boolean
        Dim bNumeric As Boolean
        Dim sType As String
        Dim bOK As Boolean
        Dim MAWA As String
        ' bIsOpenText starts True for each scored question and becomes False only when a response
        ' from this participant is found. A wrong pick sets it True again, so for matching and
        ' choice questions a True value withholds credit.
        Dim bIsOpenText As Boolean
        ' sMQCount counts the scored questions (any type other than E, M, W or blank) tagged with
        ' the current standard. It is the denominator of the percentage and is reset for each
        ' standard.
        Dim sMQCount As Double
        Dim lParts As Integer
        ' iScenario is the choice number being compared against the response. It starts at 0 or 1
        ' according to the zerobased attribute, and matching questions always start it at 0.
        Dim iScenario As Integer
        Dim zeroBased As Boolean
        ' CorrectTotal is the numerator of the per-standard percentage. It is reset together with
        ' sMQCount, so each standard's score covers only its own questions.
        Dim CorrectTotal As Double
        Dim ResponseTotal As Double
        Dim ndxST As Integer
        ' qIndex numbers the questions on the sheet. It is reset for each standard but then grows
        ' for every non-anonymous question that has responses, tagged or not, so the numbers
        ' follow session position. For example, if only the first and third such questions carry a
        ' standard, they print as "1.)" and "3.)".
        Dim qIndex As Integer
        Dim ScoreCount() As Integer

        Dim bMQ As Boolean

        Dim pos As Integer
        Dim iDisplay As Integer
        Dim hTotal As Integer
        Dim ansNodes As Xml.XmlElement
        Dim ansNode As Xml.XmlElement

        Dim Part As TPReportsOther.ParticipantList
        Dim FullResp As TPReportsOther.ReportInfo
        Dim xmlDoc As System.Xml.XmlDocument

        Dim tmpElement As System.Xml.XmlElement
        Dim stdElement As System.Xml.XmlElement

        Dim tmpString As String
        Dim ReportName As String
        Dim WSNAME As String
        Dim ws2 As String
        Dim arrKW() As String
        Dim FR As String 'FullResponse
        ' These hold the standard's header row so the header can be overwritten with the
        ' percentage once all its questions have been written and the tallies are final.
        Dim stdTotalLoc As Integer
        Dim stdTotalEnd As Integer
        Dim wasCultureChanged As Boolean

        ' arrStds holds the distinct standard names in the order first met in the file. That order
        ' becomes the order of standard blocks under every participant.
        Dim arrStds As New Collections.ArrayList
        Dim hStds As Integer
        Dim StdsFound As Boolean
        Dim iStds As Integer

        xmlDoc = New System.Xml.XmlDocument
        objXLApp = New Excel.Application
        ' SetCulture is given Excel's UI language id, and its result records whether the thread
        ' culture was changed. Every exit checks this flag before calling RestoreCulture.
        wasCultureChanged = TPReportsOther.SetCulture(objXLApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))

        hStds = 0

        StdsFound = False

        ' The wait cursor is reset to the default at each exit below.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' A load failure is reported to the user and not rethrown. Excel is then closed, the
        ' culture restored, and the method returns.
        Try
            ' A missing or malformed session file lands in the Catch, which shows the exception
            ' text, quits the Excel instance created above and undoes the culture change.
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            Language.TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            objXLApp.Quit()
            TPReportsOther.ReleaseCOMObjects(objXLApp)
            objXLApp = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If wasCultureChanged Then TPReportsOther.RestoreCulture()
            Exit Sub
        End Try
        ' A fresh workbook becomes ActiveWorkbook, which all later calls address.
        objXLApp.Workbooks.Add()

        ' The report name is passed through CheckReportNameLength before it is used as the sheet
        ' name, and the same value is used to look the sheet up again below.
        ReportName = CheckReportNameLength(Language.DisplayText("IndStdsName"))
        ' Walks the default sheets: the first is renamed to the report name and the second and
        ' third are hidden. If the new workbook has fewer sheets, the cases for the missing ones
        ' simply never run.
        For i = 1 To objXLApp.ActiveWorkbook.Sheets.Count
            Select Case i
                Case 1
                    ws2 = objXLApp.ActiveWorkbook.Sheets(i).name
                    objXLApp.ActiveWorkbook.Sheets(ws2).Name = ReportName
                Case 3
                    WSNAME = objXLApp.ActiveWorkbook.Sheets(i).name
                    objXLApp.ActiveWorkbook.Sheets(WSNAME).Visible = False
                Case 2
                    WSNAME = objXLApp.ActiveWorkbook.Sheets(i).name
                    objXLApp.ActiveWorkbook.Sheets(WSNAME).Visible = False

            End Select

        Next

        ' Val turns the version text into a number, so "12.0" and above switch off the
        ' compatibility checker that would otherwise prompt when saving in the older format.
        If Val(objXLApp.Version) > 11 Then
            objXLApp.ActiveWorkbook.CheckCompatibility = False
        End If
        ' The sheet is fetched by its new name, so the rename in the loop above must happen first.
        objSheet = objXLApp.ActiveWorkbook.Sheets(ReportName)

        objSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        Call SetExcelFontFormat(objSheet)

        objText = objSheet.Range("A1:I1")
        With objText
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = Language.DisplayText("IndStdsTitle")
            .Font.Bold = True
        End With

        objText = objSheet.Range("A3:I3")
        With objText
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = Language.DisplayText("SessName") & ": " & TPReportsOther.m_sSessionName
            .Font.Bold = True
        End With

        objText = objSheet.Range("A4:I4")
        With objText
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = Language.DisplayText("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        lRow = 6

        ' Participant data is loaded from the document only when Part has none yet.
        If Not Part.HasParticipants Then
            Call FillPartInfo(Part, xmlDoc)
        End If

        lParts = 0
        hStds = 0

        ' If the questions element is absent, StdsFound stays False and the sheet gets only the
        ' no-standards message.
        xQuestions = xmlDoc.DocumentElement.SelectSingleNode("questions")

        If Not xQuestions Is Nothing Then

            'need to get horiz count for resp for each std
            Dim rStd As Xml.XmlElement
            ' First pass: only questions that have at least one response contribute. Empty and
            ' duplicate standard texts are skipped. For example, Q1 tagged "A","B" and Q2 tagged
            ' "B","C" give arrStds = A, B, C and hStds = 3.
            For Each xQuestion In xQuestions.ChildNodes
                If xQuestion.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                    rStd = xQuestion.SelectSingleNode("standards")
                    If Not rStd Is Nothing Then
                        For Each tmpElement In rStd.ChildNodes
                            If Not tmpElement.InnerText Is Nothing AndAlso tmpElement.InnerText <> "" Then
                                If Not arrStds.Contains(tmpElement.InnerText) Then
                                    arrStds.Add(tmpElement.InnerText)
                                    hStds += 1
                                    StdsFound = True
                                End If
                            End If
                        Next
                    End If
                End If
            Next

        End If

        'populate the part and their resp 
        TPReportsOther.m_frmMain.PBar.Value = 0
        ' qIndex is reset again at the start of each standard block below.
        qIndex = 0
        ' Per-participant output runs only when at least one standard was found.
        If StdsFound AndAlso Not xQuestions Is Nothing Then
            ' FullResp is used here only for its HasResponses check. The per-question responses
            ' are read straight from xmlDoc further down. The fourth argument comes from the
            ' answer-letters check box on the main form.
            Call FillReportInfo(FullResp, xmlDoc, False, Part, CBool(frmMain.chkAnsLetters.CheckState), False)
            If FullResp.HasResponses Then

                ' The progress bar is 1-based through lParts, reaching Maximum on the last
                ' participant.
                TPReportsOther.m_frmMain.PBar.Maximum = Part.Participant.Length
                lRow = 6
                For ndxST = 0 To UBound(Part.Participant)
                    lParts = lParts + 1
                    TPReportsOther.m_frmMain.PBar.Value = lParts
                    ' DoEvents lets the form process a cancel click. Because the flag is checked
                    ' once per participant, a cancel takes effect only between participants.
                    System.Windows.Forms.Application.DoEvents()
                    If TPReportsOther.m_bCancelReport Then
                        ' The flag is cleared so the next report does not stop at once. The
                        ' workbook is closed without saving, the COM objects are released and the
                        ' culture is restored before leaving.
                        TPReportsOther.m_bCancelReport = False

                        objXLApp.ActiveWorkbook.Close(False)
                        objXLApp.Quit()
                        TPReportsOther.m_frmMain.PBar.Value = 0

                        TPReportsOther.ReleaseCOMObjects(objText)

                        TPReportsOther.ReleaseCOMObjects(objSheet)
                        TPReportsOther.ReleaseCOMObjects(objXLApp)

                        objText = Nothing
                        objSheet = Nothing
                        objXLApp = Nothing

                        xQuestions = Nothing
                        ansNodes = Nothing
                        xQuestion = Nothing
                        stdElement = Nothing

                        xmlDoc = Nothing
                        System.GC.Collect()
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        If wasCultureChanged Then TPReportsOther.RestoreCulture()
                        Exit Sub
                    End If

                    ' tmpString collects first and last name, each preceded by a space.
                    ' HeaderNameHash maps the localized header text to the index of that field in
                    ' Pfields. Missing or empty values are skipped.
                    tmpString = ""
                    If Part.HeaderNameHash.Contains(Language.DisplayText("First Name")) Then
                        If Not Part.Participant(ndxST).Pfields(CInt(Part.HeaderNameHash(Language.DisplayText("First Name")))) Is Nothing Then
                            If Not Part.Participant(ndxST).Pfields(CInt(Part.HeaderNameHash(Language.DisplayText("First Name")))) = "" Then
                                tmpString = tmpString & " " & Part.Participant(ndxST).Pfields(CInt(Part.HeaderNameHash(Language.DisplayText("First Name"))))
                            End If
                        End If
                    End If
                    If Part.HeaderNameHash.Contains(Language.DisplayText("Last Name")) Then
                        If Not Part.Participant(ndxST).Pfields(CInt(Part.HeaderNameHash(Language.DisplayText("Last Name")))) Is Nothing Then
                            If Not Part.Participant(ndxST).Pfields(CInt(Part.HeaderNameHash(Language.DisplayText("Last Name")))) = "" Then
                                tmpString = tmpString & " " & Part.Participant(ndxST).Pfields(CInt(Part.HeaderNameHash(Language.DisplayText("Last Name"))))
                            End If
                        End If
                    End If

                    ' If no name was collected, a numbered label is used. For example, an unnamed
                    ' third participant becomes the "IndStdPart" text followed by " 3".
                    If Replace(tmpString, " ", "") = "" Then tmpString = Language.DisplayText("IndStdPart") & " " & lParts

                    objText = objSheet.Range("A" & lRow & ":" & "I" & lRow)
                    stdTotalLoc = lRow
                    stdTotalEnd = lRow

                    With objText
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = tmpString
                        .Font.Bold = True
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                        .Interior.ColorIndex = 24
                    End With

                    pos = lRow
                    ' Advancing by two leaves a blank row between the participant header and the
                    ' first standard.
                    lRow = lRow + 2

                    ' Each participant gets one block per standard, in arrStds order, whether or
                    ' not they answered any of its questions.
                    For iStds = 0 To arrStds.Count - 1
                        qIndex = 0

                        ' The standard header is first written with the plain name as a
                        ' placeholder. It is rewritten with the percentage after the question
                        ' loop.
                        objText = objSheet.Range("B" & lRow & ":" & "I" & lRow)
                        'save a spot for corr percent totals
                        stdTotalLoc = lRow
                        stdTotalEnd = lRow
                        With objText
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            .FormulaR1C1 = arrStds(iStds)
                            .Font.Bold = True
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = 1
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = 1
                            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = 1
                            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = 1
                        End With

                        lRow = lRow + 1

                        ResponseTotal = 0.0
                        sMQCount = 0
                        CorrectTotal = 0.0

                        ' Second pass over every question for this participant and standard.
                        ' Questions without responses are skipped before anything is counted.
                        For Each xQuestion In xQuestions.ChildNodes
                            If xQuestion.SelectSingleNode("responses").ChildNodes.Count > 0 Then

                                Try
                                    ' CBool throws on a missing or non-boolean attribute, which
                                    ' both Catch blocks treat as False. Anonymous questions are
                                    ' skipped completely and do not advance qIndex.
                                    bAnon = CBool(xQuestion.GetAttribute("anonymous"))
                                Catch ex As Exception
                                    bAnon = False
                                End Try
                                Try
                                    bNumeric = CBool(xQuestion.GetAttribute("numericresponse"))
                                Catch ex As Exception
                                    bNumeric = False
                                End Try

                                If Not bAnon Then

                                    sType = xQuestion.GetAttribute("type")

                                    ' An absent or empty zerobased attribute means choices are
                                    ' numbered from 1.
                                    If xQuestion.HasAttribute("zerobased") AndAlso xQuestion.GetAttribute("zerobased") <> "" Then
                                        zeroBased = CBool(xQuestion.GetAttribute("zerobased"))
                                    Else
                                        zeroBased = False
                                    End If

                                    'reset strkeywds if F type question
                                    If sType = "F" Then
                                        ' arrAnswer and strKeywds are assigned only for fill-in
                                        ' questions and keep their earlier values otherwise. They
                                        ' are read only in the "F" branch below, which runs for
                                        ' the same question.
                                        arrAnswer = Split(xQuestion.SelectSingleNode("keywords").InnerText, ";")
                                        strKeywds = xQuestion.SelectSingleNode("keywords").InnerText
                                    End If

                                    'is the question a member of the standard?  if not just skip to next question
                                    bOK = False

                                    ' A question belongs to the standard if any of its standard
                                    ' entries matches the current name exactly. Otherwise bOK
                                    ' stays False and only qIndex advances.
                                    stdElement = xQuestion.SelectSingleNode("standards")
                                    If Not stdElement Is Nothing Then
                                        For Each tmpElement In stdElement.ChildNodes
                                            If tmpElement.InnerText = arrStds(iStds) Then bOK = True : Exit For
                                        Next
                                    End If
                                    System.Windows.Forms.Application.DoEvents()

                                    If bOK Then
                                        iDisplay = 0
                                        'write the question number to the left and the question text to the doc
                                        strTemp = Replace(xQuestion.SelectSingleNode("text").InnerText, Chr(11) & "", "")
                                        strTemp = Replace(strTemp, Chr(9), "  ")

                                        ' E, M and W questions get a heading row only and are
                                        ' never scored. For E, the label replaces the question
                                        ' text. A blank type writes nothing. Every other type is
                                        ' scored and counts toward sMQCount.
                                        Select Case sType
                                            Case "E", "M", "W"
                                                MAWA = Trim(sType)
                                                Select Case MAWA
                                                    Case "E"
                                                        strTemp = " " & Language.DisplayText("Essay")
                                                    Case "M"
                                                        strTemp = strTemp & " " & Language.DisplayText("Moment")
                                                    Case "W"
                                                        strTemp = strTemp & " " & Language.DisplayText("Wager")
                                                End Select

                                                ' The extra rows are Len/90 rounded to an Integer,
                                                ' using banker's rounding on assignment. 135
                                                ' characters give 1.5, which rounds to 2 extra rows;
                                                ' 100 characters give 1. Because + binds tighter
                                                ' than &, lRow 10 with hTotal 2 yields "B10:I12".
                                                If Len(strTemp) > 90 Then
                                                    hTotal = Len(strTemp) / 90
                                                    objText = objSheet.Range("B" & lRow & ":" & "I" & lRow + hTotal)

                                                    lRow = lRow + hTotal
                                                Else
                                                    objText = objSheet.Range("B" & lRow & ":" & "I" & lRow)
                                                End If
                                                With objText
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .Font.Bold = True
                                                    .WrapText = True
                                                    .MergeCells = False
                                                    .Merge()
                                                    .FormulaR1C1 = qIndex + 1 & ".)  " & strTemp

                                                End With
                                                ' Unscored headings take two rows. GoTo skip
                                                ' bypasses the response rendering and the final row
                                                ' advance below, but still increments qIndex.
                                                lRow = lRow + 2

                                                'this is in case it is a MAWA question.
                                                GoTo skip
                                            Case ""
                                                'this is in case the question type is blank
                                                GoTo skip

                                            Case Else
                                                'this is a question
                                                sMQCount = sMQCount + 1

                                                If sType = "F" Then
                                                    If bNumeric Then
                                                        strTemp += " " & Language.DisplayText("NumericResponse")
                                                    Else
                                                        strTemp += " " & Language.DisplayText("FillBlank")
                                                    End If
                                                ElseIf sType = "H" Then
                                                    strTemp += " " & Language.DisplayText("Matching")
                                                ElseIf sType = "Q" Then
                                                    strTemp += " " & Language.DisplayText("MultChoice")
                                                End If
                                                ' bCorrect records whether the question has any
                                                ' correct answer: a value of "CORRECT" in any case,
                                                ' or a positive number. When it is False, responses
                                                ' are marked with the neutral Webdings "4" instead
                                                ' of a right/wrong mark.
                                                ansNodes = CType(xQuestion.SelectSingleNode("answers"), Xml.XmlElement)
                                                ReDim ScoreCount(Val(CStr(ansNodes.GetAttribute("count"))))

                                                bCorrect = False
                                                For Each ansNode In ansNodes
                                                    If ansNode.GetAttribute("value").ToUpper = "CORRECT" OrElse (IsNumeric(ansNode.GetAttribute("value")) AndAlso CDbl(ansNode.GetAttribute("value")) > 0) Then
                                                        bCorrect = True
                                                        Exit For
                                                    End If

                                                Next

                                                'write the actual question text
                                                FR = ""
                                                bIsOpenText = True

                                                ' Only "response" children are examined. The
                                                ' participant's ID is compared with the id attribute
                                                ' after LTrimZeros is applied, and the first match
                                                ' supplies FR. If there is no match, FR stays empty
                                                ' and bIsOpenText stays True.
                                                For Each ansNode In xQuestion.SelectSingleNode("responses")
                                                    If ansNode.Name = "response" Then
                                                        If Part.Participant(ndxST).ID = TPReportsOther.LTrimZeros(ansNode.GetAttribute("id")) Then
                                                            FR = ansNode.InnerText
                                                            bIsOpenText = False
                                                            Exit For
                                                        End If
                                                    End If
                                                Next

                                                ' The question row uses the same wrap sizing as the
                                                ' unscored headings: 90 characters per extra row
                                                ' across B to I.
                                                If Len(strTemp) > 90 Then
                                                    hTotal = Len(strTemp) / 90
                                                    objText = objSheet.Range("B" & lRow & ":" & "I" & lRow + hTotal)

                                                    lRow = lRow + hTotal

                                                Else

                                                    objText = objSheet.Range("B" & lRow & ":" & "I" & lRow)

                                                End If
                                                With objText
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .Font.Bold = True
                                                    .WrapText = True
                                                    .MergeCells = False
                                                    .Merge()
                                                    .FormulaR1C1 = qIndex + 1 & ".)  " & strTemp

                                                End With

                                                ' Scored questions advance by one row, since the
                                                ' answer rows follow directly.
                                                lRow = lRow + 1
                                        End Select


                                        'write the participant response value
                                        If zeroBased Then
                                            iScenario = 0
                                        Else
                                            'non zerobased questions start w/ 1 instead of 0
                                            iScenario = 1
                                        End If

                                        Select Case sType
                                            Case "F"

                                                ' For fill-in questions, the value attribute on
                                                ' keywords can also mark the question as having a
                                                ' correct answer. It can set bCorrect to True but
                                                ' never back to False.
                                                tmpString = xQuestion.SelectSingleNode("keywords").Attributes("value").Value

                                                If tmpString.ToUpper = "CORRECT" OrElse (IsNumeric(tmpString) AndAlso CDbl(tmpString) > 0) Then
                                                    bCorrect = True
                                                End If
                                                tmpString = ""
                                                ' Responses wrap at 60 characters per extra row and
                                                ' are merged only across B to F.
                                                If Len(FR) > 60 Then
                                                    hTotal = Len(FR) / 60
                                                    objText = objSheet.Range("B" & lRow & ":" & "F" & lRow + hTotal)

                                                    lRow = lRow + hTotal

                                                Else

                                                    objText = objSheet.Range("B" & lRow & ":" & "F" & lRow)

                                                End If
                                                With objText
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()

                                                    .FormulaR1C1 = Language.DisplayText("Resp") & ": " & FR

                                                End With

                                                'add the correct/incorrect mark
                                                If CheckKeywords(arrAnswer, FR) OrElse (bNumeric AndAlso CheckNumericResponse(FR, arrAnswer)) Then

                                                    objText = objSheet.Range("A" & lRow & ":" & "A" & lRow)
                                                    With objText
                                                        .HorizontalAlignment = Excel.Constants.xlRight
                                                        .VerticalAlignment = Excel.Constants.xlBottom
                                                        .MergeCells = False
                                                        .WrapText = True
                                                        .Merge()
                                                        ' The green mark is the Wingdings check character
                                                        ' 252. Questions with no correct answer get the
                                                        ' black Webdings "4".
                                                        If bCorrect Then
                                                            'insert check here if the answer is correct
                                                            .Font.Name = "Wingdings"
                                                            .Font.Size = 14
                                                            .Font.Color = RGB(73, 205, 63)
                                                            .FormulaR1C1 = Chr(252).ToString
                                                        Else
                                                            .Font.Name = "Webdings"
                                                            .Font.Size = 12
                                                            .Font.ColorIndex = 1
                                                            .FormulaR1C1 = "4"

                                                        End If
                                                    End With
                                                    'increment totals
                                                    CorrectTotal += 1

                                                Else
                                                    objText = objSheet.Range("A" & lRow & ":" & "A" & lRow)
                                                    With objText
                                                        .HorizontalAlignment = Excel.Constants.xlRight
                                                        .VerticalAlignment = Excel.Constants.xlBottom
                                                        .MergeCells = False
                                                        .WrapText = True
                                                        .Merge()
                                                        ' A non-matching response on a question with a
                                                        ' correct answer shows the red Wingdings character
                                                        ' 251, but only for participants who attended.
                                                        ' Absent participants get an empty cell with only
                                                        ' the font set.
                                                        If bCorrect Then
                                                            .Font.Name = "Wingdings"
                                                            .Font.Size = 14
                                                            .Font.Color = QBColor(4)

                                                            If Part.Participant(ndxST).Attended Then
                                                                .FormulaR1C1 = Chr(251).ToString
                                                            End If

                                                        Else
                                                            .Font.Name = "Webdings"
                                                            .Font.Size = 12
                                                            .Font.ColorIndex = 1
                                                            .FormulaR1C1 = "4"

                                                        End If
                                                    End With

                                                End If

                                                lRow = lRow + 1

                                                ' The expected answers follow in green bold italic.
                                                ' Numeric questions show
                                                ' ReturnFormattedNumericResponseString2 applied to
                                                ' the ;-separated list, and others show the raw
                                                ' keyword text.
                                                If Len(strKeywds) > 60 Then
                                                    hTotal = Len(strKeywds) / 60
                                                    objText = objSheet.Range("B" & lRow & ":" & "F" & lRow + hTotal)

                                                    lRow = lRow + hTotal

                                                Else

                                                    objText = objSheet.Range("B" & lRow & ":" & "F" & lRow)

                                                End If
                                                With objText
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()
                                                    .Font.Bold = True
                                                    .Font.Italic = True
                                                    .Font.Color = RGB(73, 205, 63)
                                                    If bNumeric Then
                                                        .FormulaR1C1 = ReturnFormattedNumericResponseString2(Split(strKeywds, ";"))
                                                    Else
                                                        .FormulaR1C1 = Language.DisplayText("KeyWds") & ": " & strKeywds
                                                    End If
                                                End With
                                                lRow = lRow + 1

                                            Case "H"
                                                '--To handle if matching answers are over 9
                                                ' Each matching key has to be a single character so
                                                ' it can be compared with one digit of FR, so "10"
                                                ' is stored as "0". For example, "3;10;1" becomes
                                                ' "3;0;1".
                                                arrKW = Split(xQuestion.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")

                                                ' Matching: one row per answer. The response is read
                                                ' as one digit per answer, and the digit at position
                                                ' iScenario must occur first in arrKW at that same
                                                ' index.
                                                iScenario = 0
                                                For Each ansNode In ansNodes
                                                    strName = ansNode.SelectSingleNode("text").InnerText
                                                    If Len(strName) > 60 Then
                                                        hTotal = Len(strName) / 60
                                                        objText = objSheet.Range("B" & lRow & ":" & "F" & lRow + hTotal)

                                                        lRow = lRow + hTotal

                                                    Else

                                                        objText = objSheet.Range("B" & lRow & ":" & "F" & lRow)

                                                    End If
                                                    With objText
                                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                                        .VerticalAlignment = Excel.Constants.xlBottom
                                                        .MergeCells = False
                                                        .WrapText = True
                                                        .Merge()
                                                        .Font.Bold = True
                                                        .Font.Italic = True
                                                        .Font.Color = RGB(73, 205, 63)
                                                        .Cells.NumberFormat = "@"
                                                        .FormulaR1C1 = strName
                                                    End With
                                                    If IsNumeric(FR) Then
                                                        If iScenario < FR.Length Then
                                                            tmpString = FR.Substring(iScenario, 1)
                                                        Else
                                                            tmpString = ""
                                                        End If

                                                        ' For example, with arrKW = {"3","0","1"} and FR
                                                        ' "301": position 0 holds "3", found at index 0, so
                                                        ' it is right. If FR were "031", "0" at position 0
                                                        ' is found at index 1, so it is wrong.
                                                        If System.Array.IndexOf(arrKW, tmpString) = iScenario Then
                                                            bMQ = True
                                                        Else
                                                            bMQ = False
                                                        End If
                                                        objText = objSheet.Range("A" & lRow & ":" & "A" & lRow)
                                                        With objText
                                                            .HorizontalAlignment = Excel.Constants.xlRight
                                                            .VerticalAlignment = Excel.Constants.xlBottom
                                                            .MergeCells = False
                                                            .WrapText = True
                                                            .Merge()
                                                            .Font.Name = "Wingdings"
                                                            .Font.Size = 14
                                                            If bMQ Then
                                                                .Font.Color = RGB(73, 205, 63)
                                                                .FormulaR1C1 = Chr(252).ToString
                                                            Else
                                                                .Font.Color = QBColor(4)
                                                                .FormulaR1C1 = Chr(251).ToString
                                                                ' Any wrong position sets bIsOpenText True, so one
                                                                ' mismatched pair removes the credit. A non-numeric
                                                                ' FR, such as an empty one when no response was
                                                                ' found, leaves column A blank.
                                                                bIsOpenText = True
                                                            End If
                                                        End With
                                                    End If
                                                    lRow = lRow + 1
                                                    iScenario = iScenario + 1
                                                Next

                                                ' The question counts as correct only when the
                                                ' response is numeric, was found, has no mismatched
                                                ' pair, and the participant attended.
                                                If IsNumeric(FR) AndAlso Not bIsOpenText AndAlso Part.Participant(ndxST).Attended Then
                                                    CorrectTotal += 1
                                                End If

                                            Case Else
                                                ' Default branch: every answer gets its own row.
                                                ' Answers valued positive or "CORRECT" are shown in
                                                ' green bold italic, and those with no value are
                                                ' shown plainly.
                                                For Each ansNode In ansNodes
                                                    strName = ansNode.SelectSingleNode("text").InnerText
                                                    'check the value for the answer node.  if it is > 0, then put the check on the left
                                                    If IsNumeric(ansNode.GetAttribute("value")) AndAlso Val(ansNode.GetAttribute("value")) > 0 Then
                                                        bMQ = True
                                                    ElseIf ansNode.GetAttribute("value").ToUpper = "CORRECT" Then
                                                        bMQ = True
                                                    Else
                                                        bMQ = False
                                                    End If
                                                    If Len(strName) > 60 Then
                                                        hTotal = Len(strName) / 60
                                                        objText = objSheet.Range("B" & lRow & ":" & "F" & lRow + hTotal)

                                                        lRow = lRow + hTotal

                                                    Else

                                                        objText = objSheet.Range("B" & lRow & ":" & "F" & lRow)

                                                    End If
                                                    With objText
                                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                                        .VerticalAlignment = Excel.Constants.xlBottom
                                                        .MergeCells = False
                                                        .WrapText = True
                                                        .Merge()
                                                        If bMQ Then
                                                            .Font.Bold = True
                                                            .Font.Italic = True
                                                            .Font.Color = RGB(73, 205, 63)
                                                        End If
                                                        .Cells.NumberFormat = "@"
                                                        .FormulaR1C1 = strName
                                                    End With
                                                    ' A response longer than one character is treated as
                                                    ' a set of chosen digits. FR.Contains(iScenario)
                                                    ' converts the number to text, so with FR "13" and
                                                    ' 1-based choices, choices 1 and 3 are marked.
                                                    ' Choice 10 also matches on a "0" in the response.
                                                    If Len(FR) > 1 Then
                                                        If IsNumeric(FR) Then
                                                            If FR.Contains(iScenario) OrElse (iScenario = 10 AndAlso FR.Contains("0")) Then
                                                                objText = objSheet.Range("A" & lRow & ":" & "A" & lRow)
                                                                With objText
                                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                                    .MergeCells = False
                                                                    .WrapText = True
                                                                    .Merge()
                                                                    If bCorrect Then
                                                                        .Font.Name = "Wingdings"
                                                                        .Font.Size = 14
                                                                        If bMQ Then
                                                                            .Font.Color = RGB(73, 205, 63)
                                                                            .FormulaR1C1 = Chr(252).ToString
                                                                        Else
                                                                            .Font.Color = QBColor(4)
                                                                            .FormulaR1C1 = Chr(251).ToString
                                                                            ' Marking a chosen answer that is not correct sets
                                                                            ' bIsOpenText, which withholds credit for the whole
                                                                            ' question. A correct choice that was not picked
                                                                            ' does not withhold it.
                                                                            bIsOpenText = True
                                                                        End If
                                                                    Else
                                                                        .Font.Name = "Webdings"
                                                                        .Font.Size = 12
                                                                        .Font.ColorIndex = 1
                                                                        .FormulaR1C1 = "4"
                                                                    End If
                                                                End With

                                                            End If

                                                        End If

                                                    Else
                                                        ' A single "-" from an attended participant puts
                                                        ' only an empty formatted mark cell and withholds
                                                        ' credit. Any other single character is compared
                                                        ' with the choice number as a number.
                                                        If FR.Replace(" ", "") = "-" AndAlso Part.Participant(ndxST).Attended Then
                                                            objText = objSheet.Range("A" & lRow & ":" & "A" & lRow)
                                                            With objText
                                                                .HorizontalAlignment = Excel.Constants.xlRight
                                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                                .MergeCells = False
                                                                .WrapText = True
                                                                .Merge()
                                                                bIsOpenText = True
                                                            End With
                                                        Else
                                                            ' For example, for a 1-based question with response
                                                            ' "2", only the second answer row gets a mark. That
                                                            ' mark is green when that answer is valued correct.
                                                            If IsNumeric(FR) AndAlso CDbl(FR) = iScenario Then
                                                                objText = objSheet.Range("A" & lRow & ":" & "A" & lRow)
                                                                With objText
                                                                    .HorizontalAlignment = Excel.Constants.xlRight
                                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                                    .MergeCells = False
                                                                    .WrapText = True
                                                                    .Merge()
                                                                    If bCorrect Then
                                                                        .Font.Name = "Wingdings"
                                                                        .Font.Size = 14
                                                                        If bMQ Then
                                                                            .Font.Color = RGB(73, 205, 63)
                                                                            .FormulaR1C1 = Chr(252).ToString
                                                                        Else
                                                                            .Font.Color = QBColor(4)
                                                                            .FormulaR1C1 = Chr(251).ToString
                                                                            bIsOpenText = True
                                                                        End If
                                                                    Else
                                                                        .Font.Name = "Webdings"
                                                                        .Font.Size = 12
                                                                        .Font.ColorIndex = 1
                                                                        .FormulaR1C1 = "4"
                                                                    End If
                                                                End With
                                                            End If
                                                        End If
                                                    End If
                                                    lRow = lRow + 1
                                                    iScenario = iScenario + 1

                                                Next

                                                ' Credit for choice questions requires a correct
                                                ' answer to exist, a response to have been found, no
                                                ' wrong choice picked, and attendance.
                                                If bCorrect AndAlso Not bIsOpenText AndAlso Part.Participant(ndxST).Attended Then

                                                    CorrectTotal += 1
                                                End If

                                        End Select

                                        ' Each scored question is followed by one blank row.
                                        lRow = lRow + 1

                                    End If
skip:
                                    'increment the qIndex
                                    qIndex = qIndex + 1

                                End If

                            End If
                        Next

                        'render percent corr here.
                        'Insert the previously saved cell.
                        objText = objSheet.Range("B" & stdTotalLoc & ":" & "I" & stdTotalEnd)
                        ' The saved header row is merged again and its placeholder is replaced.
                        ' For example, 2 correct out of 3 scored questions gives "name = 66.67%".
                        ' A standard with no scored questions shows the localized 0% text, and an
                        ' absent participant shows "N/A". Any exception while formatting falls
                        ' back to the 0% text.
                        With objText
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            Try
                                If Part.Participant(ndxST).Attended Then
                                    If sMQCount = 0 Then
                                        .FormulaR1C1 = arrStds(iStds) & " = " & Language.DisplayText("0%")
                                    Else
                                        .FormulaR1C1 = arrStds(iStds) & " = " & Math.Round(CorrectTotal / sMQCount * 100, 2) & "%"
                                    End If
                                Else
                                    .FormulaR1C1 = "N/A"
                                End If
                            Catch
                                .FormulaR1C1 = arrStds(iStds) & " = " & Language.DisplayText("0%")
                            End Try
                            .Font.Bold = True
                        End With

                    Next

                    ' For an absent participant, the whole block from the participant header to
                    ' the last row written is recoloured with palette index 48.
                    If Not Part.Participant(ndxST).Attended Then

                        objSheet.Range("A" & pos & ":" & "I" & lRow - 1).Font.ColorIndex = 48
                    End If

                    'need to check the page break check box (autopagebreak)
                    If TPReportsOther.m_frmMain.ChkPrintPageBreaks.Checked Then
                        ' When the page-break option is checked, a horizontal break is inserted
                        ' before the next free row, so each participant starts a new printed page.
                        objXLApp.ActiveWindow.SelectedSheets.HPageBreaks.Add(Before:=objSheet.Rows(lRow))
                    End If

                Next

            Else
                ' There are standards but FillReportInfo found no responses, so a single message
                ' is written in row 7.
                objText = objSheet.Range("A7:I7")
                With objText
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = Language.DisplayText("NoStds")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If

        Else
            ' Reached when no question with responses carries a standard, or the questions element
            ' is missing.
            objText = objSheet.Range("A7:I7")
            With objText
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DisplayText("NoStds")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If

        ' A failure setting the footer is ignored, so it never stops the save or display below.
        Try
            objSheet.PageSetup.CenterFooter = Language.DisplayText("Page")
        Catch ex As Exception

        End Try

        ' A custom string property named by the localized "TurnRepType" text records the report
        ' type inside the saved workbook.
        objXLApp.ActiveWorkbook.CustomDocumentProperties.Add(Language.DisplayText("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, Language.DisplayText("IndStdsName"))

        objXLApp.ActiveWindow.DisplayGridlines = False

        If Bundled Then
            ' Versions before 12 save as .xls with the default format. Version 12 or later in
            ' compatibility mode saves as .xls with the explicit Excel 8 format. Otherwise the
            ' file is saved as .xlsx. The file name is the current bundle number inside the Bundle
            ' folder under USERAPPDATA.
            If Val(objXLApp.Version) < 12 OrElse objXLApp.ActiveWorkbook.Excel8CompatibilityMode Then

                If Val(objXLApp.Version) < 12 Then
                    objXLApp.ActiveWorkbook.SaveAs(Filename:=TPReportsOther.USERAPPDATA & "\" & "Bundle\" & TPReportsOther.m_iReportBundNum & ".xls")
                Else
                    objXLApp.ActiveWorkbook.SaveAs(Filename:=TPReportsOther.USERAPPDATA & "\" & "Bundle\" & TPReportsOther.m_iReportBundNum & ".xls", FileFormat:=Excel.XlFileFormat.xlExcel8)
                End If

            Else
                objXLApp.ActiveWorkbook.SaveAs(Filename:=TPReportsOther.USERAPPDATA & "\" & "Bundle\" & TPReportsOther.m_iReportBundNum & ".xlsx")
            End If

            ' In bundled mode Excel is closed here; in interactive mode it stays open and visible
            ' for the user, and only the interop references are released.
            objXLApp.ActiveWorkbook.Close()
            objXLApp.Quit()

        Else
            objXLApp.Visible = True
        End If
        ' The progress bar is reset on the normal exit, matching the cancel path.
        TPReportsOther.m_frmMain.PBar.Value = 0

        ' The range, sheet and application references are released explicitly because the interop
        ' objects are not freed promptly otherwise.
        TPReportsOther.ReleaseCOMObjects(objText)

        TPReportsOther.ReleaseCOMObjects(objSheet)
        TPReportsOther.ReleaseCOMObjects(objXLApp)

        objText = Nothing
        objSheet = Nothing
        objXLApp = Nothing

        xQuestions = Nothing
        ansNodes = Nothing
        xQuestion = Nothing
        stdElement = Nothing

        xmlDoc = Nothing
        ' GC.Collect runs after every reference is set to Nothing, so the remaining runtime
        ' wrappers are collected now rather than later.
        System.GC.Collect()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Restoring the culture comes last, after all Excel work that depended on it is finished.
        If wasCultureChanged Then TPReportsOther.RestoreCulture()
    End Sub
End Module
