' Builds a team-scoring Excel worksheet from a session's TPSession.xml, driving Excel through COM
' interop. Teams come from three places: checked group header items, answers chosen on questions
' marked as team questions, and participant group flags. Each team keeps its devices, responder
' count and initial points. The method then walks the non-anonymous questions, tallying each
' team's choices and points. Each question's header and per-team rows are pasted into the sheet
' through the clipboard, while a running row counter tracks the next free row. Overall team scores
' go in rows reserved under row 6, and the workbook is then shown or saved to the bundle folder
' before the COM objects are released.
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Module ReportingMethods


#Region "Team Scoring"

    '*****************************
    '*****Exceling of Team Scoring
    Public Sub ExcelTeamScoring(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' bResponses holds a question's anonymous flag, bNumericRes its numericresponse flag and
        ' bStartWithZero whether answer digits start at 0 rather than 1; all three are read again
        ' from the XML for every question.
        Dim bResponses, bNumericRes, bStartWithZero As Boolean
        Dim bShowTeamData As Boolean
        Dim bQuesHasCorrectAns As Boolean
        Dim bCorrectAns As Boolean
        ' Holds the points attribute of the response being summed; for multiple-choice responses
        ' it is zeroed after the first selected character, so a response with several characters
        ' adds its points only once.
        Dim iCorrectAnsValue As Double
        Dim ReportAnswerIndex As Integer
        Dim strCorrectAns As String
        Dim strResponse As String
        Dim strMatchKeys As String
        ' Per team, in GroupIndex order, the running sum of raw points over every scored question;
        ' it feeds the overall scores written at the top of the sheet after the loop.
        Dim iGroupAccuracy() As Double
        ' Holds the point value of each answer of the current question; for fill-in-the-blank,
        ' slot 0 holds the correct value and slot 1 the incorrect value.
        Dim tempResArray() As Double
        ' Team-by-column tally for the current question: the row is the team's position in
        ' GroupIndex, and the column is an answer digit, a matched-position count or the
        ' correct/other slot, depending on question type.
        Dim iAnsTots(,) As Integer
        Dim iAccValue As Double
        Dim iDeviceIndex, iGroupIndex As Integer
        Dim rngLoc As Excel.Range
        ' iMaxCharsPerLine is reused as a row count derived from text length, and iRepeatRows
        ' keeps the largest such count so that header cells can be merged over that many extra
        ' rows.
        Dim iMaxCharsPerLine, iRepeatRows As Integer
        Dim i, ii As Integer
        Dim iIndex As Integer
        Dim iAnsCount As Integer
        Dim iCorrectQuesCount As Integer
        ' Collects the tab-separated header labels that are pasted above a question's team rows.
        Dim columnextra As String

        'Initialize Excel
        Dim obj_Excel As New Excel.Application
        Dim ws As Excel.Worksheet
        ' The Excel UI language decides the culture used while the report is built;
        ' bLanguageChanged records whether SetCulture switched it, so the cancel, success and
        ' error paths call RestoreCulture only then.
        Dim bLanguageChanged As Boolean = SetCulture(obj_Excel.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
        ' Everything after Excel starts runs inside this Try, so a failure anywhere can quit a
        ' hidden Excel instance and release it before the exception is rethrown.
        Try

        Dim SessXMLDoc As New XmlDocument
        Dim question As XmlElement
        Dim anstext As XmlElement
        Dim qrespnode As XmlElement
        Dim header As XmlElement
        Dim participants As XmlElement
        Dim answerlist As XmlElement
        Dim answerheader As XmlElement
        Dim colnode As XmlElement
        Dim qnode As XmlElement
        ' Supplies device IDs, attendance and custom fields such as Initial Points; it is filled
        ' from the session XML only when it has no participants yet.
        Dim ParticipantList As TPReportsOther.ParticipantList
        ' qcount is the question count used as the progress bar maximum; itemp is reused as an
        ' answer digit or as an answer position counter.
        Dim qcount, itemp As Integer

        Dim ColStr As String
        Dim hdrstr As String()
        Dim arrAnswerNum As Integer
        Dim ValueString As String
        Dim ResultString As String
        Dim keywords As String()

        Dim AllGroups As TPReportsOther.GroupsStruct
        Dim DataArray As System.Collections.ArrayList

        ' GroupIndex (team names) and Groups (per-team devices, responders, initial points and the
        ' question ordinal at which the team was formed) are kept in matching order, and
        ' DeviceIDList lists every device placed during team discovery.
        AllGroups = New TPReportsOther.GroupsStruct

        ' When the exclude-team-detail box is checked, only each team's per-question average is
        ' written, with no answer columns.
        Dim bShowResp As Boolean = Not frmMain.chkExcludeTeamDetail.Checked

        DataArray = New System.Collections.ArrayList

        ' Maps a 1-based column offset to a column letter starting at C, so Mid(ColStr, 1, 1) is
        ' "C" and Mid(ColStr, 5, 1) is "G"; team names sit in column B and counts start at C.
        ColStr = "CDEFGHIJKLMN"

        ' Reused for each question as the list of column numbers to widen to 30 because their
        ' header text is long.
        Dim membersProcessed As New ArrayList

        'Initialize groups
        AllGroups.Init()

        Cursor.Current = Cursors.WaitCursor
        'grab the session xml
        Try
            ' The session file is expected directly under the given folder; a load failure is
            ' rethrown to the outer handler, which quits Excel.
            SessXMLDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            'did not work
            Throw
        End Try


        'Check XML Load
        If Not SessXMLDoc Is Nothing Then
            obj_Excel.Workbooks.Add()
            Dim WkSht1Str As String
            Dim sheetnam As String
            Dim NewStr As String
            Dim WkSht3Str As String
            Dim sheetnum As Integer
            ' The localized report name after CheckReportNameLength; it is used again below to
            ' find the first sheet by name.
            WkSht1Str = CheckReportNameLength(Language.DISPLAYTEXT("TeamScoringName"))
            For sheetnum = 1 To obj_Excel.ActiveWorkbook.Sheets.Count
                ' Sheet 1 gets the report name, and sheets 2 and 3 are hidden so only the report
                ' sheet shows; any further sheets are left as they are.
                Select Case sheetnum
                    Case 1
                        sheetnam = obj_Excel.ActiveWorkbook.Sheets(sheetnum).name
                        obj_Excel.ActiveWorkbook.Sheets(sheetnam).Name = WkSht1Str
                    Case 2
                        NewStr = obj_Excel.ActiveWorkbook.Sheets(sheetnum).name
                        obj_Excel.ActiveWorkbook.Sheets(NewStr).Visible = False
                    Case 3
                        WkSht3Str = obj_Excel.ActiveWorkbook.Sheets(sheetnum).name
                        obj_Excel.ActiveWorkbook.Sheets(WkSht3Str).Visible = False
                    Case Else

                End Select
            Next

            'This will allow the workbook to be saved as a 2003 workbook when using the 2003 save dilaog without displaying
            'the compatibility error.
            If Val(obj_Excel.Version) > 11 Then obj_Excel.ActiveWorkbook.CheckCompatibility = False

            ws = obj_Excel.ActiveWorkbook.Sheets(WkSht1Str)

            ' Every cell starts left-aligned with width 15, and the ranges set below override this
            ' where needed.
            ws.Cells.HorizontalAlignment = Excel.Constants.xlLeft
            SetExcelFontFormat(ws)
            ws.Columns.ColumnWidth = 15
            '////////Beginning of Formating/////////

            rngLoc = ws.Range("A1:I1")
            ' Rows 1, 3 and 4 hold the title, session name and creation time, each merged across A
            ' to I; row 6 and the rows below it are kept for the overall team scores.
            With rngLoc
                .HorizontalAlignment = Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("TeamScoringTitle")
                .Font.Bold = True
            End With

            rngLoc = ws.Range("A3:I3")
            With rngLoc
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & TPReportsOther.m_sSessionName
                .Font.Bold = True
            End With

            rngLoc = ws.Range("A4:I4")
            With rngLoc
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With

            'mark devices with team name
            header = SessXMLDoc.DocumentElement.SelectSingleNode("participantlist")
            ' Runs only when the participant list has a participants node; checked header items of
            ' type group become teams, in header order.
            If Not header Is Nothing AndAlso Not header.SelectSingleNode("participants") Is Nothing Then
                If Not ParticipantList.HasParticipants Then FillPartInfo(ParticipantList, SessXMLDoc)
                'find groups if any
                participants = header.SelectSingleNode("headeritems")
                For Each colnode In participants.ChildNodes
                    If colnode.GetAttribute("type") = "group" AndAlso colnode.GetAttribute("checked") = "True" Then
                        ' A team name is added only once, and GroupIndex and Groups grow together
                        ' by one slot so that a team's name and its data share an index.
                        If AllGroups.GroupIndex Is Nothing OrElse Array.IndexOf(AllGroups.GroupIndex, colnode.InnerText) = -1 Then
                            If AllGroups.GroupIndex Is Nothing Then
                                ReDim Preserve AllGroups.GroupIndex(0)
                                AllGroups.GroupIndex(0) = colnode.InnerText
                                'now set up for members of group
                                ReDim Preserve AllGroups.Groups(0)
                            Else

                                ReDim Preserve AllGroups.GroupIndex(UBound(AllGroups.GroupIndex) + 1)
                                AllGroups.GroupIndex(UBound(AllGroups.GroupIndex)) = colnode.InnerText
                                ReDim Preserve AllGroups.Groups(UBound(AllGroups.Groups) + 1)
                            End If
                        End If
                    End If
                Next

                'get the participant list to loop through later
                participants = header.SelectSingleNode("participants")
                i = 0
            End If

            'get the questions
            header = SessXMLDoc.SelectSingleNode("session").SelectSingleNode("questions")
            If Not header Is Nothing Then

                'find team column
                'this is for finding which column is which
                For Each qnode In header
                    'Get attributes for reporting variables
                    Try
                        ' Converting the attribute string to Boolean throws for an empty or
                        ' non-Boolean value, and the Catch treats that as False; numericresponse
                        ' is read the same way.
                        bStartWithZero = qnode.GetAttribute("zerobased")
                    Catch ex As Exception
                        bStartWithZero = False
                    End Try
                    Try
                        bNumericRes = qnode.GetAttribute("numericresponse")
                    Catch ex As Exception
                        bNumericRes = False
                    End Try

                    ' itemp is the digit that stands for the first answer: 0 for zero-based
                    ' questions, otherwise 1.
                    If bStartWithZero = True Then
                        itemp = 0
                    Else
                        itemp = 1
                    End If

                    If qnode.GetAttribute("team") = "True" Then
                        ' For each answer, every response of the question is checked for that
                        ' answer's digit, so the responses are scanned once per answer.
                        For Each anstext In qnode.SelectSingleNode("answers")
                            For Each qrespnode In qnode.SelectSingleNode("responses")
                                ' Device IDs are compared without leading zeros here and
                                ' throughout this method, so that two spellings of one number with
                                ' and without leading zeros name the same device.
                                ValueString = LTrimZeros(qrespnode.GetAttribute("id"))

                                ' Every responder to a team question is listed in DeviceIDList,
                                ' even when their answer places them in no team.
                                If Not AllGroups.DeviceIDList.Contains(ValueString) Then
                                    'add new
                                    AllGroups.DeviceIDList.Add(ValueString)
                                End If

                                'now check if the device is in the group
                                strCorrectAns = qrespnode.InnerText
                                ' The digit after 9 is 0, so the tenth answer of a one-based
                                ' question is matched by "0". For example, answers Red and Blue on
                                ' a one-based question map to "1" and "2", and a response of "2"
                                ' puts the device in Blue.
                                If itemp = 10 Then itemp = 0
                                ' Contains tests the whole response, so a response holding several
                                ' digits puts the device in every team whose digit appears in it.
                                If strCorrectAns.Contains(CStr(itemp)) Then
                                    ' When no team exists yet, this answer's text becomes the
                                    ' first team, with this device as its first member and one
                                    ' responder.
                                    If AllGroups.GroupIndex Is Nothing Then
                                        ReDim Preserve AllGroups.GroupIndex(0)
                                        AllGroups.GroupIndex(0) = anstext.SelectSingleNode("text").InnerText
                                        ReDim Preserve AllGroups.Groups(0)
                                        'the restore should be called here
                                        ReDim Preserve AllGroups.Groups(0).Device(0)
                                        AllGroups.Groups(0).Device(0) = ValueString
                                        AllGroups.Groups(0).Responders += 1
                                        'could get the initial point total of the person being entered
                                        If Not ParticipantList.HeaderNameHash Is Nothing AndAlso ParticipantList.HeaderNameHash.Contains("Initial Points") Then
                                            i = ParticipantList.DeviceIDList.IndexOf(ValueString)
                                            If i >= 0 Then AllGroups.Groups(0).TeamInitialPoints += Val(ParticipantList.Participant(i).Pfields(ParticipantList.HeaderNameHash("Initial Points")))
                                        End If
                                    Else
                                        ' iDeviceIndex here holds the team's position in
                                        ' GroupIndex, not a device position.
                                        iDeviceIndex = Array.IndexOf(AllGroups.GroupIndex, anstext.SelectSingleNode("text").InnerText)
                                        If iDeviceIndex >= 0 Then
                                            'make sure the group is not loaded already
                                            If Not AllGroups.Groups(iDeviceIndex).Device Is Nothing Then
                                                ReDim Preserve AllGroups.Groups(iDeviceIndex).Device(UBound(AllGroups.Groups(iDeviceIndex).Device) + 1)
                                            Else
                                                ReDim Preserve AllGroups.Groups(iDeviceIndex).Device(0)
                                            End If
                                            AllGroups.Groups(iDeviceIndex).Device(UBound(AllGroups.Groups(iDeviceIndex).Device)) = ValueString
                                            AllGroups.Groups(iDeviceIndex).Responders += 1
                                            'could get the initial point total of the person being entered
                                            If Not ParticipantList.HeaderNameHash Is Nothing AndAlso ParticipantList.HeaderNameHash.Contains("Initial Points") Then
                                                i = ParticipantList.DeviceIDList.IndexOf(ValueString)
                                                If i >= 0 Then AllGroups.Groups(iDeviceIndex).TeamInitialPoints += Val(ParticipantList.Participant(i).Pfields(ParticipantList.HeaderNameHash("Initial Points")))
                                            End If
                                        Else
                                            'create new group
                                            ReDim Preserve AllGroups.Groups(AllGroups.Groups.Length)
                                            ReDim AllGroups.Groups(UBound(AllGroups.Groups)).Device(0)
                                            AllGroups.Groups(UBound(AllGroups.Groups)).Device(0) = ValueString
                                            'could get the initial point total of the person being entered
                                            If Not ParticipantList.HeaderNameHash Is Nothing AndAlso ParticipantList.HeaderNameHash.Contains("Initial Points") Then
                                                i = ParticipantList.DeviceIDList.IndexOf(ValueString)
                                                If i >= 0 Then AllGroups.Groups(UBound(AllGroups.Groups)).TeamInitialPoints += Val(ParticipantList.Participant(i).Pfields(ParticipantList.HeaderNameHash("Initial Points")))

                                            End If
                                            AllGroups.Groups(UBound(AllGroups.Groups)).Responders += 1
                                            ReDim Preserve AllGroups.GroupIndex(AllGroups.GroupIndex.Length)
                                            AllGroups.GroupIndex(UBound(AllGroups.GroupIndex)) = anstext.SelectSingleNode("text").InnerText
                                        End If
                                    End If
                                    ' The team records ii, the ordinal of this question among
                                    ' non-anonymous questions; in the scoring pass, only questions
                                    ' at or after that ordinal are scored for the team.
                                    AllGroups.Groups(Array.IndexOf(AllGroups.GroupIndex, anstext.SelectSingleNode("text").InnerText)).iQuestionIndex = ii
                                End If
                            Next
                            itemp += 1
                        Next
                    End If
                    Try
                        ' ii counts non-anonymous questions; a missing or unreadable anonymous
                        ' attribute counts as non-anonymous, matching how the scoring pass reads
                        ' the same attribute.
                        If Not CBool(qnode.GetAttribute("anonymous")) Then ii += 1
                    Catch ex As Exception
                        ii += 1
                    End Try
                Next
            End If
            'did not find a group so try the combined report
            If Not AllGroups.GroupIndex Is Nothing Then bShowTeamData = True

            If Not AllGroups.GroupIndex Is Nothing Then
                ' Third source of membership: participants whose group child element reads TRUE
                ' join the team named in that element's name attribute, but only if that team
                ' already exists.
                If Not participants Is Nothing Then
                    ' get the device ID
                    For Each member As XmlElement In participants.ChildNodes
                        For Each colnode In member.ChildNodes
                            If colnode.Name = "group" AndAlso colnode.InnerText.ToUpper = "TRUE" Then
                                'this is for group
                                'add to groups, check if device ID in group
                                'check if device is in a group
                                If Not Array.IndexOf(AllGroups.GroupIndex, colnode.GetAttribute("name")) = -1 Then
                                    bShowTeamData = True
                                    iGroupIndex = Array.IndexOf(AllGroups.GroupIndex, colnode.GetAttribute("name"))
                                    'make sure that the person actually has the correct answer
                                    ValueString = LTrimZeros(member.GetAttribute("id"))

                                    ' Only devices found in the participant list join. A member
                                    ' who did not attend is still listed in the team but adds
                                    ' neither a responder nor initial points.
                                    iDeviceIndex = ParticipantList.DeviceIDList.IndexOf(ValueString)
                                    If iDeviceIndex >= 0 Then
                                        If AllGroups.Groups(iGroupIndex).Device Is Nothing Then
                                            'how much info should we store about a person????
                                            'think this is for the first person being defined, nothing has been entered
                                            ReDim Preserve AllGroups.Groups(iGroupIndex).Device(0)
                                            AllGroups.Groups(iGroupIndex).Device(0) = ValueString
                                            If ParticipantList.Participant(iDeviceIndex).Attended Then
                                                AllGroups.Groups(iGroupIndex).Responders += 1
                                                'could get the initial point total of the person being entered
                                                If ParticipantList.HeaderNameHash.Contains("Initial Points") Then AllGroups.Groups(iGroupIndex).TeamInitialPoints += Val(ParticipantList.Participant(iDeviceIndex).Pfields(ParticipantList.HeaderNameHash("Initial Points")))
                                            End If
                                        Else
                                            'add to group, need to check if device is in group
                                            If Array.IndexOf(AllGroups.Groups(iGroupIndex).Device, ValueString) = -1 Then
                                                ReDim Preserve AllGroups.Groups(iGroupIndex).Device(UBound(AllGroups.Groups(iGroupIndex).Device) + 1)
                                                'does the group member devices exists before????
                                                AllGroups.Groups(iGroupIndex).Device(UBound(AllGroups.Groups(iGroupIndex).Device)) = ValueString
                                                If ParticipantList.Participant(iDeviceIndex).Attended Then
                                                    AllGroups.Groups(iGroupIndex).Responders += 1
                                                    'could get the initial point total of the person being entered
                                                    If ParticipantList.HeaderNameHash.Contains("Initial Points") Then AllGroups.Groups(iGroupIndex).TeamInitialPoints += Val(ParticipantList.Participant(iDeviceIndex).Pfields(ParticipantList.HeaderNameHash("Initial Points")))
                                                End If
                                            End If
                                        End If
                                        ' This may repeat an ID already in DeviceIDList; the list
                                        ' is later used only as a membership test through IndexOf.
                                        AllGroups.DeviceIDList.Add(ValueString)
                                    End If
                                End If
                            End If
                        Next
                        i += 1
                    Next
                End If

                ' Scoring pass: ii restarts at 0 so that its ordinals line up with the
                ' iQuestionIndex values recorded during team discovery.
                header = SessXMLDoc.DocumentElement.SelectSingleNode("questions")
                m_frmMain.PBar.Value = 0
                ii = 0

                If bShowTeamData AndAlso Not header Is Nothing Then
                    ' Rows 7 to 6+n hold the n team scores and one row is left blank, so the first
                    ' question starts at row 8+n. With 3 teams, the scores fill rows 7 to 9 and
                    ' the questions start at row 11.
                    arrAnswerNum = 8 + AllGroups.GroupIndex.Length

                    'For the group points earned
                    ReDim iGroupAccuracy(AllGroups.GroupIndex.Length - 1)
                    'Loop over the questions
                    qcount = Val(header.GetAttribute("count"))
                    m_frmMain.PBar.Maximum = qcount

                    Dim ReportType As String
                    Dim keywordopts As String
                    For Each question In header.ChildNodes
                        ' Set while the answer list is read, then tallied into iCorrectQuesCount
                        ' at the end of each question.
                        bQuesHasCorrectAns = False

                        'Get attributes for Reporting variables
                        Try
                            bResponses = question.GetAttribute("anonymous")
                        Catch ex As Exception
                            bResponses = False
                        End Try
                        ' Anonymous questions are skipped entirely; they get no rows and do not
                        ' advance ii.
                        If Not bResponses Then
                            ReportType = question.GetAttribute("type")
                            iMaxCharsPerLine = 0
                            iRepeatRows = 0
                            ResultString = ""
                            ' zerobased is read only when the attribute is present and non-empty;
                            ' otherwise answers are numbered from 1.
                            If Not question.HasAttribute("zerobased") = Nothing AndAlso Not question.GetAttribute("zerobased") = "" Then
                                bStartWithZero = question.GetAttribute("zerobased")
                            Else
                                bStartWithZero = False
                            End If

                            'Get the keywords for Fill in the blank questions
                            If ReportType = "F" Then
                                keywordopts = question.SelectSingleNode("keywords").InnerText
                                keywords = Split(keywordopts, ";")
                            End If
                            Try
                                bNumericRes = CBool(question.Attributes("numericresponse").Value)
                            Catch ex As Exception
                                bNumericRes = False
                            End Try
                            ' Cancellation is checked once per question. On cancel, the workbook
                            ' is closed unsaved, Excel quits, COM references are released and the
                            ' culture is restored before returning. Any exception inside this
                            ' block is caught and ignored, and the report carries on.
                            Try
                                'Checks to see if the user has requested to stop the report
                                If m_bCancelReport Then
                                    m_bCancelReport = False
                                    obj_Excel.ActiveWorkbook.Close(False)
                                    obj_Excel.Quit()
                                    m_frmMain.PBar.Value = 0
                                    ReleaseCOMObjects(rngLoc)
                                    ReleaseCOMObjects(ws)
                                    ReleaseCOMObjects(obj_Excel)
                                    rngLoc = Nothing
                                    ws = Nothing
                                    obj_Excel = Nothing
                                    header = Nothing
                                    answerheader = Nothing
                                    anstext = Nothing
                                    question = Nothing
                                    qrespnode = Nothing
                                    SessXMLDoc = Nothing
                                    membersProcessed = Nothing
                                    System.GC.Collect()
                                    Cursor.Current = Cursors.Default
                                    If bLanguageChanged Then RestoreCulture()
                                    Return
                                Else
                                    ' The progress bar shows how many non-anonymous questions have
                                    ' been written so far.
                                    m_frmMain.PBar.Value = ii
                                End If
                            Catch
                            End Try
                            ' Lets the form process input, including a cancel request, and repaint
                            ' the progress bar between questions.
                            Application.DoEvents()
                            iAnsCount = 0
                            Dim respstr As String

                            ' Vertical-tab characters are removed and tabs become two spaces
                            ' before the question text is written to its title cell.
                            respstr = Replace(question.SelectSingleNode("text").InnerText, Chr(11), "")

                            respstr = Replace(respstr, vbTab, "  ")
                            'needed to remove the weird sig that is on the front
                            Select Case ReportType
                                ' Essay, moment and wager questions get only a title row with a
                                ' type label; no team table is built for them.
                                Case "E", "M", "W"
                                    Select Case Trim(ReportType)
                                        Case "E"
                                            respstr = respstr & " " & Language.DISPLAYTEXT("Essay")
                                        Case "M"
                                            respstr = respstr & " " & Language.DISPLAYTEXT("Moment")
                                        Case "W"
                                            respstr = respstr & " " & Language.DISPLAYTEXT("Wager")
                                        Case "Q"
                                            respstr += " " & Language.DISPLAYTEXT("MultChoice")
                                    End Select
                                    ' Text over 90 characters spans extra merged rows. Len / 90 is
                                    ' rounded to an Integer, so 200 characters give 2.22, which
                                    ' rounds to 2, for a three-row merge, and arrAnswerNum moves
                                    ' past the extra rows.
                                    If Len(respstr) > 90 Then
                                        iMaxCharsPerLine = Len(respstr) / 90
                                        rngLoc = ws.Range("A" & CStr(arrAnswerNum) & ":" & "I" & CStr(arrAnswerNum + iMaxCharsPerLine))
                                        arrAnswerNum += iMaxCharsPerLine
                                    Else
                                        rngLoc = ws.Range("A" & CStr(arrAnswerNum) & ":" & "I" & CStr(arrAnswerNum))
                                    End If

                                    'Formats the row into a merged, wrapped row with bold font
                                    With rngLoc
                                        .HorizontalAlignment = Excel.Constants.xlLeft
                                        .VerticalAlignment = Excel.Constants.xlBottom
                                        .Font.Bold = True
                                        .WrapText = True
                                        .MergeCells = False
                                        .Merge()
                                        ' The title is numbered from ii + 1, so the numbering
                                        ' counts only non-anonymous questions.
                                        .FormulaR1C1 = CStr(ii + 1) & ".)  " & respstr
                                    End With
                                    ' Two rows follow the title: after this step, arrAnswerNum - 1
                                    ' is the column header row and arrAnswerNum is the first team
                                    ' row.
                                    arrAnswerNum += 2
                                Case Else
                                    ' A question with an empty type gets no rows, but it still
                                    ' advances ii below.
                                    If ReportType = "" Then
                                    Else
                                        If ReportType = "F" Then
                                            If bNumericRes Then
                                                respstr += " " & Language.DISPLAYTEXT("NumericResponse")
                                            Else
                                                respstr = respstr & " " & Language.DISPLAYTEXT("FillBlank")
                                            End If
                                        End If
                                        If ReportType = "H" Then
                                            respstr += " " & Language.DISPLAYTEXT("Matching")
                                        End If
                                        ' Same row-span rule as above: each 90 characters of title
                                        ' text beyond the first line adds one merged row.
                                        If Len(respstr) > 90 Then
                                            iMaxCharsPerLine = Len(respstr) / 90
                                            rngLoc = ws.Range("A" & CStr(arrAnswerNum) & ":" & "I" & CStr(arrAnswerNum + iMaxCharsPerLine))
                                            arrAnswerNum += iMaxCharsPerLine
                                        Else
                                            rngLoc = ws.Range("A" & CStr(arrAnswerNum) & ":" & "I" & CStr(arrAnswerNum))
                                        End If
                                        'Formats the row into a merged, wrapped row with bold font
                                        With rngLoc
                                            .HorizontalAlignment = Excel.Constants.xlLeft
                                            .VerticalAlignment = Excel.Constants.xlBottom
                                            .Font.Bold = True
                                            .WrapText = True
                                            .MergeCells = False
                                            .Merge()
                                            .FormulaR1C1 = CStr(ii + 1) & ".)  " & respstr
                                        End With
                                        arrAnswerNum += 2
                                        ' itemp and hdrstr restart for this question; hdrstr keeps
                                        ' an empty first slot and collects the digits of the
                                        ' correct answers after it.
                                        itemp = 0
                                        ReDim hdrstr(0)
                                        answerlist = question.SelectSingleNode("answers")
                                        ' Fill-in-the-blank questions are tabulated even without
                                        ' an answers node, because their columns come from the
                                        ' keywords element.
                                        If Not answerlist Is Nothing OrElse ReportType = "F" Then
                                            Select Case ReportType
                                                Case "F"
                                                    If bShowResp Then
                                                        If bNumericRes Then
                                                            ' With responses shown, the header is the keyword
                                                            ' text (formatted when numeric), then Other, then
                                                            ' Total, filling columns C to E; without responses,
                                                            ' only Total is written, in C.
                                                            columnextra = ReturnFormattedNumericResponseString(Split(question.SelectSingleNode("keywords").InnerText, ";")) & vbTab & Language.DISPLAYTEXT("RespOther") & vbTab & Language.DISPLAYTEXT("Tot")
                                                        Else
                                                            columnextra = question.SelectSingleNode("keywords").InnerText & vbTab & Language.DISPLAYTEXT("RespOther") & vbTab & Language.DISPLAYTEXT("Tot")
                                                        End If
                                                    Else
                                                        columnextra = Language.DISPLAYTEXT("Tot")
                                                    End If
                                                    ReDim tempResArray(1)
                                                    ' When the formatted keyword text is over 30
                                                    ' characters, column 3 (C) is widened and the header
                                                    ' gets extra rows from the keyword length / 30; 100
                                                    ' characters give 3.33, which rounds to 3 extra
                                                    ' rows.
                                                    If bShowResp AndAlso Len(ReturnFormattedNumericResponseString(Split(question.SelectSingleNode("keywords").InnerText, ";"))) > 30 Then
                                                        membersProcessed = New ArrayList
                                                        membersProcessed.Add(3)
                                                        iMaxCharsPerLine = Len(question.SelectSingleNode("keywords").InnerText) / 30
                                                        If iMaxCharsPerLine > iRepeatRows Then iRepeatRows = iMaxCharsPerLine
                                                    End If
                                                    ' A numeric keywords value is the points for a
                                                    ' correct answer, and ivalue the incorrect points.
                                                    ' The text CORRECT instead takes cvalue and ivalue
                                                    ' when cvalue exists, otherwise 100 and 0.
                                                    If IsNumeric(question.SelectSingleNode("keywords").Attributes("value").Value) Then
                                                        tempResArray(0) = CInt(question.SelectSingleNode("keywords").Attributes("value").Value)
                                                        If tempResArray(0) > 0 Then bQuesHasCorrectAns = True
                                                        If bShowResp Then
                                                            ' Column C of the team rows is colored for the
                                                            ' keyword-match count. The start row adds
                                                            ' iRepeatRows because the team rows are pushed down
                                                            ' by that many rows once the header is merged
                                                            ' further on.
                                                            rngLoc = ws.Range("C" & CStr(arrAnswerNum + iRepeatRows) & ":" & "C" & CStr(arrAnswerNum + iRepeatRows + AllGroups.GroupIndex.Length - 1))
                                                            With rngLoc
                                                                .Font.ColorIndex = 2
                                                                .Interior.ColorIndex = 50
                                                            End With
                                                        End If
                                                        If question.HasAttribute("ivalue") Then
                                                            tempResArray(1) = Val(question.GetAttribute("ivalue"))
                                                        Else
                                                            tempResArray(1) = 0
                                                        End If
                                                    ElseIf question.SelectSingleNode("keywords").Attributes("value").Value.ToString.ToUpper = "CORRECT" Then
                                                        bQuesHasCorrectAns = True
                                                        If bShowResp Then
                                                            rngLoc = ws.Range("C" & CStr(arrAnswerNum + iRepeatRows) & ":" & "C" & CStr(arrAnswerNum + iRepeatRows + AllGroups.GroupIndex.Length - 1))
                                                            With rngLoc
                                                                .Font.ColorIndex = 2
                                                                .Interior.ColorIndex = 50
                                                            End With
                                                        End If
                                                        If question.HasAttribute("cvalue") Then
                                                            tempResArray(0) = Val(question.GetAttribute("cvalue"))
                                                            tempResArray(1) = Val(question.GetAttribute("ivalue"))
                                                        Else
                                                            tempResArray(0) = 100
                                                            tempResArray(1) = 0
                                                        End If
                                                    End If
                                                    ' Column 0 counts team responses that match a
                                                    ' keyword; column 1 counts all other responses.
                                                    ReDim iAnsTots(AllGroups.GroupIndex.Length - 1, 1)
                                                Case "H"
                                                    'matching
                                                    ReDim tempResArray(question.SelectSingleNode("answers").Attributes("count").Value - 1)
                                                    bQuesHasCorrectAns = True
                                                    itemp = 0
                                                    columnextra = ""
                                                    membersProcessed = New ArrayList
                                                    For Each anstext In answerlist.ChildNodes
                                                        tempResArray(itemp) = Val(anstext.GetAttribute("value"))
                                                        If bShowResp Then
                                                            ' The header labels count down: with 3 items they
                                                            ' read 3/3, 2/3 and 1/3, then 0/3 from the line
                                                            ' after the loop, then Total.
                                                            columnextra += Language.DISPLAYTEXT("ResQuesMatched") & " " & (tempResArray.Length - itemp) & "/" & tempResArray.Length & vbTab
                                                        End If
                                                        ' A long label widens column itemp + 3, which is
                                                        ' this label's header column when counting from C.
                                                        If bShowResp AndAlso Len(Language.DISPLAYTEXT("ResByQuesMatched") & " " & (tempResArray.Length - itemp) & "/" & tempResArray.Length) > 30 Then
                                                            membersProcessed.Add(itemp + 3)
                                                            iMaxCharsPerLine = Len(anstext.SelectSingleNode("text").InnerText) / 30
                                                            If iMaxCharsPerLine > iRepeatRows Then iRepeatRows = iMaxCharsPerLine
                                                        End If
                                                        itemp += 1
                                                    Next
                                                    columnextra += Language.DISPLAYTEXT("ResQuesMatched") & " " & "0/" & tempResArray.Length & vbTab
                                                    columnextra += Language.DISPLAYTEXT("Tot")
                                                    ' Columns 0 to count, indexed by how many positions
                                                    ' of a response matched the key.
                                                    ReDim iAnsTots(AllGroups.GroupIndex.Length - 1, Val(question.SelectSingleNode("answers").Attributes("count").Value))
                                                Case Else
                                                    'Gets answers as columns for multiple choice questions
                                                    ReDim tempResArray(CInt(question.SelectSingleNode("answers").Attributes("count").Value))

                                                    If bStartWithZero = True Then
                                                        itemp = 0
                                                    Else
                                                        itemp = 1
                                                    End If
                                                    columnextra = ""
                                                    iIndex = 1
                                                    membersProcessed = New ArrayList
                                                    For Each anstext In answerlist.ChildNodes
                                                        If bShowResp Then
                                                            columnextra &= anstext.SelectSingleNode("text").InnerText & vbTab
                                                        End If
                                                        'Check for correct answer
                                                        If IsNumeric(anstext.GetAttribute("value")) AndAlso Val(anstext.GetAttribute("value")) > 0 OrElse anstext.GetAttribute("value").ToUpper = "CORRECT" Then
                                                            bCorrectAns = True
                                                            bQuesHasCorrectAns = True
                                                            ReDim Preserve hdrstr(UBound(hdrstr) + 1)

                                                            'Get the answer's value
                                                            hdrstr(UBound(hdrstr)) = itemp
                                                            ' A numeric value is the answer's own points;
                                                            ' CORRECT takes the question's cvalue or, without
                                                            ' one, 100. Incorrect answers below take their own
                                                            ' negative value, the question's ivalue, or 0.
                                                            If IsNumeric(anstext.GetAttribute("value")) Then
                                                                tempResArray(itemp) = CInt(anstext.GetAttribute("value"))
                                                            ElseIf question.HasAttribute("cvalue") Then
                                                                tempResArray(itemp) = CInt(question.GetAttribute("cvalue"))
                                                            Else
                                                                tempResArray(itemp) = 100
                                                            End If
                                                            'Check for incorrect answer
                                                        ElseIf IsNumeric(anstext.GetAttribute("value")) AndAlso Val(anstext.GetAttribute("value")) < 0 OrElse anstext.GetAttribute("value").ToUpper = "INCORRECT" Then
                                                            If IsNumeric(anstext.GetAttribute("value")) Then
                                                                tempResArray(itemp) = CInt(anstext.GetAttribute("value"))
                                                            ElseIf question.HasAttribute("ivalue") Then
                                                                tempResArray(itemp) = CInt(question.GetAttribute("ivalue"))
                                                            Else
                                                                tempResArray(itemp) = 0
                                                            End If
                                                            bCorrectAns = False
                                                        Else
                                                            tempResArray(itemp) = 0
                                                        End If
                                                        ' Answer text over 30 characters widens that
                                                        ' answer's column (iIndex + 2, so the first answer
                                                        ' is column 3, C) and raises the header's extra rows
                                                        ' to length / 30.
                                                        If (bShowResp AndAlso Len(anstext.SelectSingleNode("text").InnerText) > 30) Then
                                                            membersProcessed.Add(iIndex + 2)
                                                            iMaxCharsPerLine = Len(anstext.SelectSingleNode("text").InnerText) / 30
                                                            If iMaxCharsPerLine > iRepeatRows Then iRepeatRows = iMaxCharsPerLine
                                                        End If
                                                        itemp += 1
                                                        iIndex += 1
                                                    Next
                                                    columnextra += Language.DISPLAYTEXT("Tot")
                                                    ReDim iAnsTots(AllGroups.GroupIndex.Length - 1, Val(question.SelectSingleNode("answers").Attributes("count").Value))
                                            End Select

                                            ' Builds one line per team: the name, the
                                            ' tab-separated counts, then the average points per
                                            ' responder. Each line ends with a line break, so
                                            ' pasting fills one row per team.
                                            ResultString = ""
                                            For iIndex = 0 To UBound(AllGroups.GroupIndex)
                                                ResultString &= AllGroups.GroupIndex(iIndex) & vbTab
                                                iAccValue = 0
                                                iCorrectAnsValue = 0
                                                ' A team formed by a team question is scored only on
                                                ' that question and later ones; for earlier
                                                ' questions its counts and points stay at 0.
                                                If AllGroups.Groups(iIndex).iQuestionIndex <= ii Then
                                                    Try
                                                        bNumericRes = CBool(question.Attributes("numericresponse").Value)
                                                    Catch ea As Exception
                                                        bNumericRes = False
                                                    End Try
                                                    'Check if the answer has been loaded in, do not want to error out when summing
                                                    answerheader = question.SelectSingleNode("responses")
                                                    ' A response adds its points only when the device is
                                                    ' in DeviceIDList and belongs to the team being
                                                    ' filled; for other devices the response is skipped.
                                                    If Not answerheader Is Nothing Then
                                                        For Each qrespnode In answerheader
                                                            If qrespnode.Name = "response" Then
                                                                iCorrectAnsValue = CDbl(qrespnode.Attributes("points").Value)

                                                                'Find participant
                                                                ValueString = LTrimZeros(qrespnode.GetAttribute("id"))
                                                                iDeviceIndex = AllGroups.DeviceIDList.IndexOf(ValueString)
                                                                strResponse = qrespnode.InnerText
                                                                If iDeviceIndex >= 0 Then
                                                                    Select Case ReportType
                                                                        Case "F"
                                                                            'for the team
                                                                            If Not AllGroups.Groups(iIndex).Device Is Nothing AndAlso Array.IndexOf(AllGroups.Groups(iIndex).Device, ValueString) <> -1 Then
                                                                                ' A response counts as correct when it matches a
                                                                                ' keyword, or, for numeric questions, when
                                                                                ' CheckNumericResponse accepts it; either way the
                                                                                ' response's points are added.
                                                                                If CheckKeywords(keywords, strResponse) OrElse (bNumericRes AndAlso CheckNumericResponse(strResponse, keywords)) Then
                                                                                    iAnsTots(iIndex, 0) += 1
                                                                                Else
                                                                                    iAnsTots(iIndex, 1) += 1
                                                                                End If
                                                                                'add the score to the group if a fill in the blank is selected as a question report
                                                                                iAccValue += iCorrectAnsValue
                                                                            End If
                                                                        Case "H"
                                                                            strMatchKeys = question.SelectSingleNode("keywords").InnerText.Replace(";", "").Replace("10", "0")
                                                                            ReportAnswerIndex = 0

                                                                            'for the team
                                                                            If Not AllGroups.Groups(iIndex).Device Is Nothing AndAlso Array.IndexOf(AllGroups.Groups(iIndex).Device, ValueString) <> -1 Then
                                                                                ' Keywords are split after "10" is changed to "0",
                                                                                ' so each key position is one character. For
                                                                                ' example, with key "2;1;3", response "213" gives 3
                                                                                ' matches and "231" gives 1, raising that team's
                                                                                ' column 3 or column 1.
                                                                                keywords = Split(question.SelectSingleNode("keywords").InnerText.Replace("10", "0"), ";")
                                                                                ' A non-numeric response is not tallied in any
                                                                                ' column, but its points are still added below.
                                                                                If (IsNumeric(strResponse)) Then
                                                                                    'Check the first Character of the selected answer
                                                                                    For jj As Integer = 1 To Len(strResponse)
                                                                                        strCorrectAns = Mid(strResponse, jj, 1)
                                                                                        If strCorrectAns = keywords(jj - 1) Then ReportAnswerIndex += 1
                                                                                    Next
                                                                                    iAnsTots(iIndex, ReportAnswerIndex) += 1
                                                                                End If

                                                                                iAccValue += iCorrectAnsValue
                                                                            End If
                                                                        Case Else
                                                                            ' Each character of the response is a selected
                                                                            ' answer digit and raises that answer's count for
                                                                            ' the team; the response's points are added only at
                                                                            ' the first character, because iCorrectAnsValue is
                                                                            ' zeroed after it.
                                                                            For jj As Integer = 1 To Len(strResponse)
                                                                                If Not AllGroups.Groups(iIndex).Device Is Nothing AndAlso Array.IndexOf(AllGroups.Groups(iIndex).Device, ValueString) <> -1 Then
                                                                                    strCorrectAns = Mid(strResponse, jj, 1)

                                                                                    If IsNumeric(strCorrectAns) Then
                                                                                        ' On a one-based question, "0" is the digit for
                                                                                        ' choosing none of the answers, and it is tallied in
                                                                                        ' column 10.
                                                                                        If Not bStartWithZero AndAlso strCorrectAns = "0" Then
                                                                                            'this is for the NONE answer
                                                                                            iAnsTots(iIndex, 10) += 1
                                                                                        Else
                                                                                            iAnsTots(iIndex, CInt(strCorrectAns)) += 1
                                                                                        End If
                                                                                    End If
                                                                                    iAccValue += iCorrectAnsValue

                                                                                    iCorrectAnsValue = 0
                                                                                End If
                                                                            Next
                                                                    End Select
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                                If bShowResp Then

                                                    Select Case ReportType
                                                        ' Counts are written in answer order: columns 0 to
                                                        ' count-1 for zero-based questions and 1 to count
                                                        ' otherwise, so they line up with the answer header
                                                        ' labels.
                                                        Case "Q", "D"
                                                            If bStartWithZero Then
                                                                'loop starting with 0 as the first choice.  If a 0 choice occurs, the total # of choices = 0 correct + incorrect choices
                                                                For j As Integer = 0 To Val(question.SelectSingleNode("answers").Attributes("count").Value) - 1
                                                                    ResultString &= (iAnsTots(iIndex, j)) & vbTab
                                                                Next
                                                            Else
                                                                For j As Integer = 1 To Val(question.SelectSingleNode("answers").Attributes("count").Value)
                                                                    ResultString &= (iAnsTots(iIndex, j)) & vbTab
                                                                Next
                                                            End If

                                                        Case "H"
                                                            'matching
                                                            For j As Integer = 0 To Val(question.SelectSingleNode("answers").Attributes("count").Value)
                                                                ResultString &= (iAnsTots(iIndex, tempResArray.Length - j)) & vbTab
                                                            Next
                                                        Case Else
                                                            ' Fill-in-the-blank and any other type write the
                                                            ' keyword-match count and the other count.
                                                            For j As Integer = 0 To 1
                                                                ResultString &= (iAnsTots(iIndex, j)) & vbTab
                                                            Next
                                                    End Select
                                                End If

                                                ' Raw points are summed for the overall score, while
                                                ' the value written for each question is the average
                                                ' per responder. For example, 4 responders scoring
                                                ' 100, 100, 0 and 50 give 250, written as 62.5.
                                                iGroupAccuracy(iIndex) += iAccValue

                                                ' A team with no responders gets 0 written instead
                                                ' of a division by zero.
                                                If AllGroups.Groups(iIndex).Responders = 0 Then
                                                    ResultString &= "0" & vbCrLf
                                                Else
                                                    ResultString &= CStr(Math.Round(iAccValue / AllGroups.Groups(iIndex).Responders, 2)) & vbCrLf
                                                End If

                                            Next

                                            ' The header text goes on the clipboard and is pasted
                                            ' at column C of the header row, where Excel splits
                                            ' the tab-separated text into adjacent cells; the
                                            ' anchor cell is set to text format first.
                                            Clipboard.SetDataObject("")
                                            Clipboard.SetDataObject(columnextra)
                                            'Paste:Pastes the contents of the clipboard into the selected range of cells.
                                            ws.Cells(CInt(arrAnswerNum - 1), 3).numberformat = "@"
                                            ws.Cells(CInt(arrAnswerNum - 1), 3).select()
                                            ws.Rows(CInt(arrAnswerNum - 1), System.Reflection.Missing.Value).Entirerow.font.bold = True

                                            ws.Rows(CInt(arrAnswerNum - 1), System.Reflection.Missing.Value).HorizontalAlignment = Excel.Constants.xlCenter
                                            ' The paste lands on the active sheet at the selected
                                            ' cell, so the select call above has to run first.
                                            obj_Excel.ActiveSheet.paste()
                                            Clipboard.SetDataObject("")

                                            If bShowResp Then
                                                ' When the header has extra rows, each header cell
                                                ' is merged downward over them: count + 1 columns
                                                ' from C for Q, D and H questions, and columns C to
                                                ' E otherwise.
                                                If iRepeatRows > 0 Then
                                                    Select Case ReportType
                                                        Case "Q", "D", "H" '*** THE HORIZONTAL REP EXTRA DOT WAS SKIPPING OVER ANSWER TEXT
                                                            'Set the merge line
                                                            For iIndex = 1 To CInt(Val(answerlist.GetAttribute("count")) + 1)
                                                                With ws
                                                                    rngLoc = .Range(Mid(ColStr, iIndex, 1) & CStr(arrAnswerNum - 1) & ":" & Mid(ColStr, iIndex, 1) & CStr(CInt(arrAnswerNum + iRepeatRows - 1)))
                                                                    rngLoc.Merge()
                                                                    rngLoc.WrapText = True
                                                                    rngLoc.HorizontalAlignment = Excel.Constants.xlCenter
                                                                End With
                                                            Next
                                                        Case Else
                                                            For iIndex = 1 To 3
                                                                With ws
                                                                    rngLoc = .Range(Mid(ColStr, iIndex, 1) & CStr(arrAnswerNum - 1) & ":" & Mid(ColStr, iIndex, 1) & CStr(CInt(arrAnswerNum + iRepeatRows - 1)))
                                                                    rngLoc.Merge()
                                                                    rngLoc.WrapText = True
                                                                    rngLoc.HorizontalAlignment = Excel.Constants.xlCenter
                                                                End With
                                                            Next
                                                    End Select
                                                End If

                                                ' Widened columns are set to 30, and only here do
                                                ' the team rows move down by the extra header rows,
                                                ' which is why the fill-in-the-blank coloring above
                                                ' already added iRepeatRows.
                                                If membersProcessed.Count > 0 Then
                                                    For iIndex = 0 To CInt(membersProcessed.Count - 1)
                                                        ws.Columns(membersProcessed.Item(iIndex), System.Reflection.Missing.Value).Columnwidth = 30
                                                    Next
                                                    arrAnswerNum += iRepeatRows
                                                End If
                                            End If

                                            'This is for the combined region changing of fonts to green
                                            iIndex = 1
                                            'Formats the question's Correct answer(s) green font
                                            If Not answerlist Is Nothing Then
                                                For Each anstext In answerlist.ChildNodes
                                                    ' The team-row columns of correct answers get white
                                                    ' text on fill color index 50, using the same
                                                    ' correctness test as when the values were read.
                                                    If IsNumeric(anstext.GetAttribute("value")) AndAlso Val(anstext.GetAttribute("value")) > 0 OrElse anstext.GetAttribute("value").ToUpper = "CORRECT" Then
                                                        If bShowResp Then
                                                            With ws
                                                                rngLoc = .Range(Mid(ColStr, iIndex, 1) & CStr(arrAnswerNum) & ":" & Mid(ColStr, iIndex, 1) & CStr(arrAnswerNum + AllGroups.GroupIndex.Length - 1))

                                                                rngLoc.Font.ColorIndex = 2
                                                                rngLoc.Interior.ColorIndex = 50
                                                            End With
                                                        End If
                                                    End If
                                                    iIndex += 1
                                                Next
                                            End If
                                            'Paste and copy the data
                                            Clipboard.SetDataObject("")
                                            ' The team lines are pasted from column B: each line's
                                            ' name goes to B and its counts from C onward, and
                                            ' each vbCrLf starts the next team row.
                                            Clipboard.SetDataObject(ResultString)
                                            ws.Cells(arrAnswerNum, 2).numberformat = "@"
                                            ws.Cells(arrAnswerNum, 2).select()
                                            obj_Excel.ActiveSheet.paste()
                                            Clipboard.SetDataObject("")

                                            If bShowResp Then
                                                ' The bordered block covers the counts and the
                                                ' average: count + 1 columns for Q and D, count + 2
                                                ' for matching (which has the extra 0/count column),
                                                ' and C to E for the rest; without responses, only
                                                ' column C holds data.
                                                Select Case ReportType
                                                    'Dealing with the question type of response categorization
                                                    Case "Q", "D"
                                                        rngLoc = ws.Range("C" & CStr(arrAnswerNum) & ":" & Mid(ColStr, Val(question.SelectSingleNode("answers").Attributes("count").Value + 1), 1) & CStr(arrAnswerNum + AllGroups.GroupIndex.Length - 1))
                                                    Case "H"
                                                        rngLoc = ws.Range("C" & CStr(arrAnswerNum) & ":" & Mid(ColStr, Val(question.SelectSingleNode("answers").Attributes("count").Value + 2), 1) & CStr(arrAnswerNum + AllGroups.GroupIndex.Length - 1))
                                                    Case Else
                                                        rngLoc = ws.Range("C" & CStr(arrAnswerNum) & ":" & Mid(ColStr, 3, 1) & CStr(arrAnswerNum + AllGroups.GroupIndex.Length - 1))
                                                End Select
                                            Else
                                                rngLoc = ws.Range("C" & CStr(arrAnswerNum) & ":" & "C" & CStr(arrAnswerNum + AllGroups.GroupIndex.Length - 1))
                                            End If


                                            With rngLoc
                                                .HorizontalAlignment = Excel.Constants.xlRight
                                                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                                                .Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin
                                            End With
                                        End If

                                        ' The next question starts one blank row after this
                                        ' question's team rows.
                                        arrAnswerNum += AllGroups.GroupIndex.Length + 1
                                    End If
                            End Select

                            ii += 1
                        End If

                        'tally correct answers for question selected for use
                        If bQuesHasCorrectAns Then
                            iCorrectQuesCount += 1
                        End If
                    Next

                    'Extra Space
                    arrAnswerNum += 1

                    ' formats the OVERALL ACCURACY IS heading
                    rngLoc = ws.Range("A6:G6")
                    With rngLoc
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .VerticalAlignment = Excel.Constants.xlBottom
                        .MergeCells = False
                        .WrapText = True
                        .Font.Bold = True
                        .Merge()
                        .Font.Underline = True
                        .FormulaR1C1 = Language.DISPLAYTEXT("TeamScoringOAllScore")
                    End With

                    'Prints the overall accuracy for each group
                    For iIndex = 0 To AllGroups.GroupIndex.Length - 1
                        rngLoc = ws.Range("B" & CStr(7 + iIndex) & ":" & "G" & CStr(7 + iIndex))
                        With rngLoc
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .VerticalAlignment = Excel.Constants.xlBottom
                            .MergeCells = False
                            .WrapText = True
                            .Merge()
                            .Font.ColorIndex = 32
                            If AllGroups.Groups(iIndex).Device Is Nothing Then
                                .FormulaR1C1 = AllGroups.GroupIndex(iIndex) & " = 0"
                            Else
                                ' The overall score is (sum of raw points over the scored
                                ' questions + team initial points) / responders, rounded to 2
                                ' places; for example, 500 points plus 100 initial points over 4
                                ' responders gives 150. A team with no devices shows 0.
                                .FormulaR1C1 = AllGroups.GroupIndex(iIndex) & " = " & IIf(AllGroups.Groups(iIndex).Responders > 0, CStr(Math.Round((iGroupAccuracy(iIndex) + AllGroups.Groups(iIndex).TeamInitialPoints) / AllGroups.Groups(iIndex).Responders, 2)), 0)
                            End If
                        End With
                    Next
                Else
                    'no groups for team reporting
                    rngLoc = ws.Range("A7:I7")
                    With rngLoc
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("TeamScoringNoTeam")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If
            Else
                'no groups for team reporting
                rngLoc = ws.Range("A7:I7")
                With rngLoc
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = Language.DISPLAYTEXT("TeamScoringNoTeam")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If
        End If
        ' Column B holds the team names, so it is sized to fit them.
        ws.Columns(2, System.Reflection.Missing.Value).AutoFit()
        ws.Cells(1, 1).select()
        Try
            'this will cause trouble for other countries so skip if fails
            ws.PageSetup.CenterFooter = Language.DISPLAYTEXT("Page")
        Catch oex As Exception
        End Try
        ' A custom document property records the localized report type label in the workbook.
        obj_Excel.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("ResByQues"))
        obj_Excel.ActiveWindow.DisplayGridlines = False
        If Bundled Then
            ' Excel before version 12, or a workbook in compatibility mode, is saved in the older
            ' .xls format; later versions save .xlsx. The file is named by the current bundle
            ' number in the user's bundle folder, and Excel is closed after saving.
            If Val(obj_Excel.Version) < 12 OrElse obj_Excel.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(obj_Excel.Version) < 12 Then
                    obj_Excel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                Else
                    obj_Excel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8)
                End If
            Else
                obj_Excel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
            End If
            obj_Excel.ActiveWorkbook.Close()
            obj_Excel.Quit()
        Else
            ' When not bundling, Excel is shown with the unsaved workbook and left open for the
            ' user.
            obj_Excel.Visible = True
        End If
        m_frmMain.PBar.Value = 0

        ' COM references are released and a collection is forced so the Excel process can end; the
        ' cancel path runs the same cleanup.
        ReleaseCOMObjects(rngLoc)
        ReleaseCOMObjects(ws)
        ReleaseCOMObjects(obj_Excel)
        rngLoc = Nothing
        ws = Nothing
        obj_Excel = Nothing
        header = Nothing
        answerheader = Nothing
        anstext = Nothing
        question = Nothing
        qrespnode = Nothing
        SessXMLDoc = Nothing
        membersProcessed = Nothing
        System.GC.Collect()
        Cursor.Current = Cursors.Default
        If bLanguageChanged Then RestoreCulture()
        Catch
            Cursor.Current = Cursors.Default
            If bLanguageChanged Then RestoreCulture()
            If Not obj_Excel Is Nothing Then
                If Not obj_Excel.Visible Then
                    obj_Excel.DisplayAlerts = False
                    obj_Excel.Quit()
                End If
                ReleaseCOMObjects(obj_Excel)
            End If
            Throw
        End Try
    End Sub

#End Region

End Module
