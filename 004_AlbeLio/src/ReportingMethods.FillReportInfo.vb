' Fills a ReportInfo with each participant's answers, points and correctness from a session XML
' document, and records per-question and overall percent-correct figures in the module fields
' m_TotPercentCorrect and m_dAvgPerCorrect. It first builds participant slots, either from the
' document's participantlist element or, when that is absent or empty, from the device IDs in the
' supplied ParticipantList, keeping CurInfo.DeviceIDList and CurInfo.PartResps as parallel arrays.
' It then walks the question elements, turns each answer key into a list of markers, and appends
' one delimited entry per question to each participant's Responses string, with optional time
' entries in ResponsesAndTimes. Participants who did not answer a processed question get a "-"
' entry, so the participants' strings stay aligned question by question. The module fields are
' reset at the start, so each call replaces the figures left by the previous call.
#Region "Imports statements"
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Xml
Imports AlbeLio.TPReportsOther
#End Region
Partial Public Module ReportingMethods

    ''' <summary>
    ''' The single Return statement gives True; an exception from an unguarded step, such as a
    ''' question with no responses element or a response with no time attribute, reaches the caller
    ''' instead. Graded turns on the " c" and " i" correctness suffixes, UseAlphaResponses turns
    ''' choice numbers into letters, and AddTimesToResponses fills ResponsesAndTimes with a response
    ''' entry followed by a time entry. PartList is only read, never changed.
    ''' </summary>
    Public Function FillReportInfo(ByRef CurInfo As ReportInfo, ByRef XMLDoc As XmlDocument, ByVal Graded As Boolean, ByRef PartList As ParticipantList, _
            Optional ByVal UseAlphaResponses As Boolean = False, Optional ByVal AddTimesToResponses As Boolean = False) As Boolean

        ''------------------------------------------------------------
        '' Purpose: This procedure collects the participant data and places it in the CurInfo class.
        ''  Parameters: CurInfo - Report information
        ''              XMLDoc - The XMLDoc containing the session data
        ''              Graded - Is this a graded report?
        ''              PartList - The Class containing the device ID and attendee name information from the database.
        ''------------------------------------------------------------

        Dim QType As String
        ' Answer-key markers for the current question, one per answer element in document order,
        ' so marker k describes choice k+1; for example answer values correct, incorrect, 2 give
        ' {"C","I","2"}.
        Dim CorrectResp() As String
        Dim TotalRespTime As Long
        ' Flags for choice numbers already picked within one multi-digit response. Only slots 1 to
        ' 10 are used, because a single digit always maps to a choice from 1 to 10.
        Dim UniqueResp(50) As Boolean
        Dim Anonymous As Boolean
        Dim NumericResponse As Boolean
        ' Set when the current question has some notion of a right answer: a correct, incorrect or
        ' numeric answer value, usable keywords, or the hotspot type. It gates correctness
        ' counting and decides whether the question gets a real percent-correct figure or -1. The
        ' brackets are needed because Like is a Visual Basic operator keyword.
        Dim [Like] As Boolean
        Dim AllowDuplicates As Boolean
        ' Device IDs of participants judged correct on the current question; a fresh list is made
        ' per question element and appended to CurInfo.QCorrectList when that element is finished,
        ' so list i belongs to question i.
        Dim QCorrect As Collections.Generic.List(Of String)
        Dim Pts As Double
        Dim CorrectCount As Integer = 0
        Dim GradesArr() As Integer
        Dim k As Integer
        Dim ResponseLetter As String
        Dim ZeroBased As Boolean
        ' Despite its name, holds the 1-based choice number: with ZeroBased the digit 0 becomes 1
        ' and 3 becomes 4; without it the digit 3 stays 3 and 0 becomes 10. It indexes CorrectResp
        ' after subtracting 1 and indexes UniqueResp directly.
        Dim ZeroBasedResp As Integer
        Dim NumParticipants As Integer
        Dim TotalParticipants As Integer = 0
        ' Separate from CurInfo.TotalCorrectResponses: this local sums each graded question's
        ' CorrectCount and feeds only the overall average computed at the end.
        Dim TotalCorrectResponses As Integer = 0
        Dim Index As Integer
        Dim Index1 As Integer
        ' Position of the current question element among the children of questions; it indexes
        ' m_TotPercentCorrect and advances for every element, whether or not the element was
        ' processed.
        Dim IndexResponse As Integer
        Dim ParticipantEl As XmlElement
        Dim RespEl As XmlElement
        Dim QuesEl As XmlElement
        Dim PartsEl As XmlElement
        ' Holds the device IDs still owed an entry for the current question. It is refilled from
        ' CurInfo.DeviceIDList per question, responders are removed as their responses are read,
        ' and whoever remains gets a "-" entry.
        Dim PartsRespArray As New ArrayList
        Dim ConvStr() As String
        Dim KeywordsEl As XmlElement
        Dim KeywordValue As String
        Dim CurResp As String
        Dim Speed As Boolean
        Dim CurRtxt As String
        Dim CurDeviceID As String
        Dim CurChar As String
        Dim CharIndex As Integer

        ' Resets the module-level results so nothing from an earlier call survives; ReDim to 0
        ' leaves a single slot holding 0.
        ReDim m_TotPercentCorrect(0)
        ' Stays 0 unless at least one graded question has a nonzero attendance, since the average
        ' is only computed in that case.
        m_dAvgPerCorrect = 0

        'Determine if this file has a participant list, if it does then read it in
        Try
            ' When the participantlist element is missing, the first SelectSingleNode returns
            ' Nothing and the chained call throws; the empty Catch leaves PartsEl as Nothing,
            ' which sends control to the ParticipantList branch below.
            PartsEl = XMLDoc.DocumentElement.SelectSingleNode("participantlist").SelectSingleNode("participants")
        Catch
            'No participant list tag exists, so ignore the error.
        End Try

        'First clear out the CurInfo data structure
        CurInfo.Init()

        'if there is a participantlist and it has more than 0 participants, then act accordingly
        If (Not PartsEl Is Nothing) AndAlso Val(PartsEl.GetAttribute("count")) > 0 Then

            'Ensure that the PartResps array is sized appropriately
            ReDim Preserve CurInfo.PartResps(0 To PartList.DeviceIDList.Count - 1)

            ' Slots were first sized to the ParticipantList's count and grow below when the
            ' document lists more IDs. Each id is normalized with LTrimZeros, the same call
            ' applied to response ids later, so the IndexOf lookups compare like with like.
            For Each ParticipantEl In PartsEl
                'Get response device id and adjust for possible leading zeros
                CurDeviceID = LTrimZeros(ParticipantEl.GetAttribute("id"))
                ' -1 means no new slot was made for this element, so the initial points step below
                ' is skipped for it.
                Index = -1

                'Skip participant if already in list
                If CurDeviceID <> "" Then
                    ' A repeated ID keeps its first slot and Index stays -1, so a duplicate's
                    ' initialpoints value never overwrites the first one.
                    If Not CurInfo.DeviceIDList.Contains(CurDeviceID) Then
                        CurInfo.DeviceIDList.Add(CurDeviceID)
                        ' The new ID's position in DeviceIDList is its slot in PartResps. Later
                        ' code finds a participant by IndexOf on DeviceIDList and indexes
                        ' PartResps with the result, so the two arrays must stay in step.
                        Index = CurInfo.DeviceIDList.Count - 1
                        ' Grows the array one slot at a time when the document lists more
                        ' participants than the ParticipantList; for example a ParticipantList of
                        ' 3 and a fourth new ID give Index 3 and a resize to 0 To 3.
                        If Index > UBound(CurInfo.PartResps) Then
                            ReDim Preserve CurInfo.PartResps(0 To Index)
                        End If
                        CurInfo.PartResps(Index).DeviceID = CurDeviceID
                    End If

                    'If we are using the participantlist in the db to update their info then do that now, otherwise don't worry.
                ElseIf PartList.HasParticipants Then
                    ' Reached when the element's id is empty and the ParticipantList has
                    ' participants. The element then takes the next ParticipantList ID by
                    ' position: with two IDs already listed it adds PartList.DeviceIDList(2).
                    If Not CurInfo.DeviceIDList.Contains(CurDeviceID) Then
                        CurInfo.DeviceIDList.Add(PartList.DeviceIDList(CurInfo.DeviceIDList.Count))
                        Index = CurInfo.DeviceIDList.Count - 1
                        CurInfo.PartResps(Index).DeviceID = PartList.DeviceIDList(Index)
                    End If

                End If
                If Index >= 0 Then
                    Try
                        ' Seeds the participant's point total from initialpoints, rounded to two
                        ' places, so 3.456 becomes 3.46; response points are added to it later. A
                        ' missing node or non-numeric text throws, and the Catch starts the total
                        ' at 0.
                        CurInfo.PartResps(Index).PTotal = Math.Round(CDbl(ParticipantEl.SelectSingleNode("initialpoints").InnerText), 2)
                    Catch
                        CurInfo.PartResps(Index).PTotal = 0
                    End Try
                End If
            Next ParticipantEl

        Else 'If the response file does not have a participant list, then do it the original way
            ' No usable participantlist: each ParticipantList ID is taken in its order and gets
            ' one slot, so slot k belongs to PartList.DeviceIDList(k).
            CurInfo.DeviceIDList.InsertRange(0, PartList.DeviceIDList)

            ' An empty ParticipantList gives a zero-length array (0 To -1), and the loop below
            ' then does not run.
            ReDim CurInfo.PartResps(0 To CurInfo.DeviceIDList.Count - 1)
            For k = 0 To CurInfo.PartResps.Length - 1
                CurInfo.AttendanceCount = CurInfo.AttendanceCount + 1
                CurInfo.PartResps(k).DeviceID = CurInfo.DeviceIDList(k)
            Next k
        End If
        ' In both branches the attendance that later divides each question's correct count comes
        ' from the ParticipantList, not from the number of slots built above.
        CurInfo.AttendanceCount = PartList.AttendanceCount
        'For each Question/Skip in file process responses
        PartsEl = Nothing
        ParticipantEl = Nothing

        'check skip element existence
        Dim Elem As XmlElement = XMLDoc.DocumentElement.SelectSingleNode("questions")
        ' Without a questions element no question is processed, QCorrectList stays empty,
        ' m_TotPercentCorrect keeps its single 0, and the function still returns True.
        If Not IsNothing(Elem) Then

            ' Each child of questions is bound to an XmlElement variable, so every child must be
            ' an element; a comment or text node would fail the cast.
            For Each QuesEl In Elem.ChildNodes

                '-----------------------------
                'loop through all response elems (numeric/text)
                QCorrect = New List(Of String)
                ' A question with no responses child throws here, because SelectSingleNode returns
                ' Nothing. A question whose responses element is empty adds nothing to any
                ' participant's strings, yet still advances IndexResponse and gets an empty entry
                ' in QCorrectList.
                If QuesEl.SelectSingleNode("responses").ChildNodes.Count > 0 Then
                    Try
                        ' A missing or unparsable attribute makes CBool throw and the Catch treats
                        ' it as False; numericresponse and allowduplicates are read the same way.
                        Anonymous = CBool(QuesEl.GetAttribute("anonymous"))
                    Catch Excep As Exception
                        Anonymous = False
                    End Try
                    Try
                        NumericResponse = CBool(QuesEl.GetAttribute("numericresponse"))
                    Catch Excep As Exception
                        NumericResponse = False
                    End Try
                    Try
                        AllowDuplicates = CBool(QuesEl.GetAttribute("allowduplicates"))
                    Catch Excep As Exception
                        AllowDuplicates = False
                    End Try
                    'skip anonymous skips
                    'this used to be a slew of if then elseif statements
                    'due to multiple checks, need to nest it all to cut down on repeated checking
                    If Not Anonymous Then
                        'Reset the participant array for each question.
                        PartsRespArray.Clear()
                        ' Runs only for non-anonymous questions, so an anonymous question adds no
                        ' entry, not even "-", to any participant's strings. Refilling here marks
                        ' every known participant as not yet answered.
                        PartsRespArray.InsertRange(0, CurInfo.DeviceIDList)

                        'get qorsr (question or survey)
                        'qtype is "F, M, or N"
                        'F is Shortanswer
                        'M is Multiple Choice
                        'N is Numeric Response
                        QType = QuesEl.GetAttribute("type")
                        ' Reset per question so nothing from the previous question's key or
                        ' keywords carries into this question's grading.
                        [Like] = False
                        CorrectCount = 0
                        Speed = False
                        KeywordValue = Nothing

                        ' Type M skips all response reading; because nobody is removed from
                        ' PartsRespArray, each participant then gets "-" for it, and Like stays
                        ' False so its percent figure is -1.
                        If QType <> "M" Then
                            'Get if this question is zero based

                            If QuesEl.HasAttribute("zerobased") AndAlso QuesEl.GetAttribute("zerobased") <> "" Then
                                ' A missing or empty zerobased attribute means digit 0 stands for
                                ' choice 10. A non-empty value goes to CBool without a guard, so
                                ' it must be a value CBool accepts.
                                ZeroBased = CBool(QuesEl.GetAttribute("zerobased"))
                            Else
                                ZeroBased = False
                            End If

                            If QType = "F" Then ' if it's a fill in the blank, get the keywords
                                If Not QuesEl.SelectSingleNode("keywords") Is Nothing Then
                                    ' Keyword list for fill-in questions, split on semicolons, so
                                    ' "red;blue" gives {"red","blue"}; the list is handed to
                                    ' CheckKeywords or CheckNumericResponse for each response.
                                    ConvStr = Split(QuesEl.SelectSingleNode("keywords").InnerText, ";")
                                    KeywordsEl = CType(QuesEl.SelectSingleNode("keywords"), Xml.XmlElement)
                                    KeywordValue = KeywordsEl.GetAttribute("value")
                                    ' A value attribute that is empty, "incorrect" or "no value"
                                    ' in any letter case leaves Like unset here; the answer loop
                                    ' below can still set it.
                                    If (KeywordValue <> "") AndAlso (KeywordValue.ToUpper() <> "INCORRECT") AndAlso (KeywordValue.ToUpper() <> "NO VALUE") Then
                                        'Has Keywords, so we'll check that they are Correct/Mostly_Correct
                                        [Like] = True
                                    End If
                                End If
                            End If

                            'PartsRespArray is for tracking participants who did not respond

                            'Now get the Speed attribute which is boolean to display it or not in the graded reports
                            Try
                                Speed = CBool(QuesEl.GetAttribute("speed"))
                            Catch Excep As Exception
                                Speed = False
                            End Try

                            'Response format for objective/short answer and correct answers as well
                            '.Value is for the correct response chosen by the user
                            'Old way - <response id="1" value="1" points="0" S="True" />
                            'New way - <response id="8" points="-0.50" value="2" R="1,2,3" />

                            'No corrects are returned as C
                            'All data is continuous (EVEN "INCORRECT" NEEDS TO STAY IN THE ORDER OF ANSWER LIST

                            Dim AnswerEl As XmlElement
                            Dim AnswerValue As String
                            ' The answers element carries the answer key; its children are read in
                            ' document order because each marker's position is its choice number.
                            RespEl = QuesEl.SelectSingleNode("answers")
                            If Not RespEl Is Nothing Then

                                ReDim GradesArr(Val(RespEl.GetAttribute("count")) - 1)
                                ' The marker string is built space-separated, for example "C I 2 N
                                ' ", and later split into CorrectResp.
                                CurResp = ""

                                'Loop through the answers.
                                'This constructs the CurResp string which is a space separated list of correct, incorrect, and numeric responses.
                                For Each AnswerEl In RespEl
                                    'Add answer value and ordinal position
                                    AnswerValue = LCase(AnswerEl.GetAttribute("value"))

                                    Select Case AnswerValue
                                        Case "incorrect"
                                            CurResp &= "I" & " "
                                            [Like] = True
                                        Case "correct"
                                            CurResp &= "C" & " "
                                            [Like] = True
                                        Case Else
                                            ' Numeric values are copied as written, for example
                                            ' "2" or "-0.5"; in the single-choice grading below
                                            ' such a marker means the response's own points decide
                                            ' correctness.
                                            If IsNumeric(AnswerEl.GetAttribute("value")) Then
                                                CurResp = CurResp & AnswerEl.GetAttribute("value") & " "
                                                [Like] = True
                                            Else
                                                If AnswerEl.GetAttribute("value") <> "" Then
                                                    If LCase(AnswerEl.GetAttribute("value")) = "no value" Then
                                                        CurResp &= "N" & " "
                                                        Continue For
                                                    ElseIf LCase(AnswerEl.GetAttribute("value")) = "" Then
                                                        CurResp &= "N" & " "
                                                        Continue For
                                                    Else
                                                        ' Any other non-empty text becomes the marker 0,
                                                        ' which the grading below shows as incorrect but
                                                        ' which does not set Like on its own.
                                                        CurResp &= "0" & " "
                                                    End If
                                                Else
                                                    ' An empty value becomes N, shown later without a
                                                    ' correctness suffix; Continue For simply moves on
                                                    ' to the next answer.
                                                    CurResp &= "N" & " "
                                                    Continue For
                                                End If
                                            End If
                                    End Select
                                Next
                            End If
                            'Check if the response type is a special 'Hot Spots' response type IF SO - set LIKE to true
                            If QType = "H" Then
                                ' Hotspot questions are treated as graded whatever their answers
                                ' say.
                                [Like] = True
                            End If
                            'Create an array of all of the possible answers so we know which ones are
                            '  potentially correct and which ones are incorrect
                            CorrectResp = Split(RTrim(CurResp), " ")
                            ' Counted here, before the multi-digit grading below can also set
                            ' Like, so GradedQuesCnt reflects the answer key and keywords only;
                            ' type E is never counted.
                            If [Like] AndAlso QType <> "E" Then
                                CurInfo.GradedQuesCnt += 1
                            End If
                            ' Each response element is one device's submission; its id is
                            ' normalized the same way as participant ids so the lookup matches.
                            For Each AnswerEl In QuesEl.SelectSingleNode("responses")
                                CurDeviceID = LTrimZeros(AnswerEl.GetAttribute("id"))
                                'find the index of the participant corresponding to this response
                                'find accounts for devices != participants
                                Index = CurInfo.DeviceIDList.IndexOf(CurDeviceID)
                                ' Responses from devices that have no slot are ignored entirely,
                                ' including their points and times.
                                If Index >= 0 Then
                                    'Setting the attendance to true for that device.
                                    CurInfo.PartResps(Index).Attended = True
                                    ' A time entry is appended for each response element from a
                                    ' known device, so a device that submitted twice gets two
                                    ' ResponseTimes entries while its Responses string gets one. A
                                    ' response without a time attribute throws here.
                                    CurInfo.PartResps(Index).ResponseTimes &= AnswerEl.Attributes("time").Value & "^/*|_DELIM4_|"

                                    ' Only the first response from a device is recorded; later
                                    ' ones for the same question fail this test. Every copy of the
                                    ' ID is removed because ArrayList.Remove deletes only the
                                    ' first match and the list may hold an ID more than once.
                                    If PartsRespArray.Contains(CurDeviceID) Then
                                        'Remove ALL instances of that device's ID from the participant array
                                        Do While PartsRespArray.Contains(CurDeviceID)
                                            PartsRespArray.Remove(CurDeviceID)
                                        Loop

                                        'Setting the actual responses now
                                        CurRtxt = AnswerEl.InnerText.Replace(ControlChars.CrLf, " ").Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ")
                                        'reverse responses here for speakers noted
                                        If (QType = "Q" Or QType = "U" Or QType = "T") Then
                                            ' Line breaks in the text have already become spaces;
                                            ' types Q, U and T then pass the text through
                                            ' ReverseResponseString before it is stored.
                                            ReverseResponseString(CurRtxt)
                                        End If

                                        'Add the points of this response to the participant's total
                                        Pts = CDbl(Val(AnswerEl.GetAttribute("points")))
                                        ' Val yields 0 for a missing or non-numeric points
                                        ' attribute and reads "-0.50" as -0.5. Pts also decides
                                        ' single-digit answers whose key marker is numeric.
                                        CurInfo.PartResps(Index).PTotal += Pts
                                        ' The question contains a responses element, so this test
                                        ' passes whenever it is reached; HasResponses is set once
                                        ' any known device answers any processed question.
                                        If QuesEl.HasChildNodes Then
                                            CurInfo.HasResponses = True
                                        End If
                                        'Put the individual response in the correct array place (i.e. based on which person
                                        '  is answering) and the value is the ResponseLetter (what alpha char.)
                                        'The other persons will get a - in that place indicating that they did not answer
                                        '  that question.
                                        Select Case QType
                                            ' Free-text types: stored as typed and never graded.
                                            Case "E", "W" ' obj/short ans
                                                CurInfo.PartResps(Index).Responses &= CurRtxt & "^/*|_DELIM4_|"
                                                If AddTimesToResponses Then
                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & "^/*|_DELIM4_|"
                                                End If
                                            ' Fill-in entries end in " c" for correct, " i" for
                                            ' incorrect, or no suffix; CurResp is reused here as
                                            ' the entry being built.
                                            Case "F" 'Fill in the blank
                                                CurResp = ""
                                                ' Ungraded reports store the text unchanged, with no
                                                ' keyword checks.
                                                If Graded Then

                                                    'Check if has keywords - if not then just treat it as a like thing - taking into account multiple correct answers
                                                    'If it has keywords check them and code accordingly!!

                                                    'Validate the keywords here
                                                    If KeywordValue Is Nothing OrElse KeywordValue.ToUpper = "NO VALUE" OrElse KeywordValue.ToUpper = "INCORRECT" Then
                                                        'if incorrect, don't find keywords, just tack it on
                                                        CurResp = CurRtxt & "^/*|_DELIM4_|"
                                                    Else
                                                        'if the question has no keywords, treat it like it's always been treated
                                                        If QuesEl.SelectSingleNode("keywords").InnerText = "" Then 'No Keywords

                                                            ' A keywords element that is present but empty: each
                                                            ' response counts as correct when Like is set, so
                                                            ' "blue" becomes "blue c".
                                                            If [Like] Then
                                                                ' The four counters move together for each correct
                                                                ' answer: CorrectCount for this question's percent,
                                                                ' CTotal for the participant, QCorrect for the
                                                                ' question's list of correct devices, and
                                                                ' CurInfo.TotalCorrectResponses for the report.
                                                                CorrectCount = CorrectCount + 1
                                                                'Increment number correct for this participiant - this is for question summary aggregation
                                                                CurInfo.PartResps(Index).CTotal += 1
                                                                'Putting the participant id into the array that holds those participants who have correct answers
                                                                QCorrect.Add(CurInfo.DeviceIDList(Index))
                                                                CurInfo.TotalCorrectResponses += 1
                                                                CurResp = CurRtxt & " c" & "^/*|_DELIM4_|"
                                                            Else
                                                                CurResp = CurRtxt & " " & "^/*|_DELIM4_|"
                                                            End If


                                                        ElseIf NumericResponse Then

                                                            'Its a numeric response type, so check it similar to how they do for multiple choice by comparing it to 
                                                            '  the keywords of the question.
                                                            If CheckNumericResponse(CurRtxt, ConvStr) Then
                                                                ' CheckNumericResponse matched the text against the
                                                                ' keywords; the answer counts as correct only when
                                                                ' Like is also set.
                                                                If [Like] Then
                                                                    CorrectCount = CorrectCount + 1
                                                                    'Increment number correct for this participiant - this is for question summary aggregation
                                                                    CurInfo.PartResps(Index).CTotal += 1
                                                                    'Putting the participant id into the array that holds those participants who have correct answers
                                                                    QCorrect.Add(CurInfo.DeviceIDList(Index))
                                                                    CurInfo.TotalCorrectResponses += 1
                                                                    CurResp = CurRtxt & " c" & "^/*|_DELIM4_|"
                                                                Else
                                                                    CurResp = CurRtxt & " " & "^/*|_DELIM4_|"
                                                                End If
                                                            Else
                                                                If [Like] Then
                                                                    ' Attended was set for this device when its response
                                                                    ' was found, so on this path the entry is the text
                                                                    ' followed by " i".
                                                                    If CurInfo.PartResps(Index).Attended Then
                                                                        CurResp = CurRtxt & " i" & "^/*|_DELIM4_|"
                                                                    Else
                                                                        CurResp = "- " & "^/*|_DELIM4_|"
                                                                    End If
                                                                Else 'Not like and not validate on a survey, so place the response
                                                                    CurResp = CurRtxt & "^/*|_DELIM4_|"
                                                                End If
                                                            End If
                                                            'Do they have the answer, not the numeric, and is it WORDS that are the response
                                                        ElseIf CheckKeywords(ConvStr, CurRtxt) Then

                                                            If [Like] Then
                                                                CorrectCount = CorrectCount + 1
                                                                'Increment number correct for this participiant - this is for question summary aggregation
                                                                CurInfo.PartResps(Index).CTotal += 1
                                                                'Putting the participant id into the array that holds those participants who have correct answers
                                                                QCorrect.Add(CurInfo.DeviceIDList(Index))
                                                                CurInfo.TotalCorrectResponses += 1
                                                                CurResp = CurRtxt & " c" & "^/*|_DELIM4_|"
                                                            Else
                                                                CurResp = CurRtxt & " " & "^/*|_DELIM4_|"
                                                            End If
                                                        ElseIf [Like] Then
                                                            If CurInfo.PartResps(Index).Attended Then
                                                                CurResp = CurRtxt & " i" & "^/*|_DELIM4_|"
                                                            Else
                                                                CurResp = "- " & "^/*|_DELIM4_|"
                                                            End If
                                                        Else
                                                            CurResp = CurRtxt & "^/*|_DELIM4_|"
                                                        End If
                                                    End If
                                                    ' Exactly one entry is appended per recorded fill-in
                                                    ' response, whichever branch built it.
                                                    CurInfo.PartResps(Index).Responses &= CurResp
                                                    If AddTimesToResponses Then
                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= CurResp
                                                    End If
                                                Else
                                                    CurInfo.PartResps(Index).Responses &= CurRtxt & "^/*|_DELIM4_|"
                                                    If AddTimesToResponses Then
                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & "^/*|_DELIM4_|"
                                                    End If
                                                End If
                                            ' Hotspot key: the keyword text with each "10"
                                            ' replaced by "0", then split on semicolons, so
                                            ' "1;3;10" becomes {"1","3","0"} and each key value is
                                            ' one character to compare with one character of the
                                            ' response. A hotspot question without a keywords
                                            ' element throws here.
                                            Case "H"
                                                CharIndex = 0
                                                CurResp = QuesEl.SelectSingleNode("keywords").InnerText.Replace("10", "0")
                                                ConvStr = Split(CurResp, ";")
                                                ' Non-numeric hotspot text, including empty text, is
                                                ' stored as "-".
                                                If IsNumeric(CurRtxt) Then
                                                    ' A key made only of semicolons, or empty, stores
                                                    ' the digits without grading.
                                                    If CurResp.Replace(";", "") <> "" Then
                                                        'Need to check multiple values for this participant
                                                        CurResp = ""
                                                        For CharIndex = 1 To Len(CurRtxt)
                                                            If Graded Then
                                                                CurChar = CurRtxt.Substring(CharIndex - 1, 1)
                                                                ' Characters are compared by position: with key
                                                                ' {"1","3","0"}, response "130" gives "1 c,3 c,0 c,"
                                                                ' and "310" gives "3 i,1 i,0 c,". Characters beyond
                                                                ' the end of the key are marked incorrect.
                                                                If CharIndex - 1 <= UBound(ConvStr) AndAlso CurChar = ConvStr(CharIndex - 1) Then
                                                                    CurResp = CurResp & CurChar & " c"
                                                                Else
                                                                    CurResp = CurResp & CurChar & " i"
                                                                End If
                                                                CurResp = CurResp & ","
                                                            Else
                                                                CurResp = CurResp & CurRtxt.Substring(CharIndex - 1, 1) & ","
                                                            End If
                                                        Next CharIndex
                                                        'If graded, like, and no incorrect part, then add to correctcount
                                                        If Graded And [Like] Then
                                                            ' The built string holds only digits, commas and the
                                                            ' c and i suffixes, so finding no "i" means every
                                                            ' position matched.
                                                            If InStr(CurResp, "i") = 0 Then
                                                                CorrectCount = CorrectCount + 1
                                                                'Increment number correct for this participiant - this is for question summary aggregation
                                                                CurInfo.PartResps(Index).CTotal += 1
                                                                'Putting the participant id into the array that holds those participants who have correct answers
                                                                QCorrect.Add(CurInfo.DeviceIDList(Index))
                                                                CurInfo.TotalCorrectResponses += 1
                                                            End If
                                                        End If
                                                    Else
                                                        'Need to check multiple values for this participant
                                                        CurResp = ""
                                                        ' Digits are listed with commas and no suffix, so
                                                        ' "42" becomes "4,2,".
                                                        For CharIndex = 1 To Len(CurRtxt)
                                                            CurResp = CurResp & CurRtxt.Substring(CharIndex - 1, 1) & ","
                                                        Next CharIndex
                                                    End If
                                                    ' Drops the trailing comma; CurRtxt passed
                                                    ' IsNumeric, so it is not empty and CurResp has at
                                                    ' least one character to trim.
                                                    CurResp = Left(CurResp, Len(CurResp) - 1)
                                                    If UseAlphaResponses Then
                                                        ' ReturnAlphabeticResponses receives the comma list
                                                        ' together with the ZeroBased flag.
                                                        CurResp = ReturnAlphabeticResponses(CurResp, ZeroBased)
                                                    End If
                                                    CurInfo.PartResps(Index).Responses &= CurResp & "^/*|_DELIM4_|"
                                                    If AddTimesToResponses Then
                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= CurResp & "^/*|_DELIM4_|"
                                                    End If
                                                Else
                                                    If Graded AndAlso CurInfo.PartResps(Index).Attended Then
                                                        CurResp = CurResp & " i"
                                                    End If
                                                    ' A non-numeric hotspot response is shown as "-".
                                                    CurInfo.PartResps(Index).Responses &= "-" & "^/*|_DELIM4_|"
                                                    If AddTimesToResponses Then
                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= "-" & "^/*|_DELIM4_|"
                                                    End If
                                                End If

                                            ' Remaining types are numbered choices: a single digit
                                            ' is one choice, several digits are several choices.
                                            Case Else
                                                ' Non-numeric text, including empty text, ends in
                                                ' the "-" branch at the bottom.
                                                If IsNumeric(CurRtxt) Then
                                                    'Obtain the numeric value from the Response but make sure that the number is not too great
                                                    If Len(CurRtxt) = 1 Then
                                                        ' CurRtxt is one character that passed IsNumeric, so
                                                        ' it is a digit from 0 to 9, which maps to a choice
                                                        ' from 1 to 10.
                                                        ZeroBasedResp = CLng(CurRtxt)
                                                        If Not ZeroBased Then
                                                            If ZeroBasedResp = 0 Then
                                                                ZeroBasedResp = 10
                                                            End If
                                                        Else
                                                            ZeroBasedResp += 1
                                                        End If
                                                        ' Ungraded entries get no suffix. Letters come from
                                                        ' "ABCDEFGHIJ": zero-based digit 0 gives A and 3
                                                        ' gives D; otherwise 1 gives A and 0 gives J.
                                                        ' Without letters, zero-based keeps the digit and
                                                        ' non-zero-based writes the choice number 1 to 10.
                                                        If Not Graded Then
                                                            If ZeroBased Then
                                                                'Check here to see if it's a test or a survey...if a test then 
                                                                '  it's multiple choice numeric else it's alphabetic
                                                                If UseAlphaResponses Then
                                                                    CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & "^/*|_DELIM4_|"
                                                                    If AddTimesToResponses Then
                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & "^/*|_DELIM4_|"
                                                                    End If
                                                                Else
                                                                    CurInfo.PartResps(Index).Responses &= CurRtxt & "^/*|_DELIM4_|"
                                                                    If AddTimesToResponses Then
                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & "^/*|_DELIM4_|"
                                                                    End If
                                                                End If
                                                            Else
                                                                If UseAlphaResponses Then
                                                                    CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & "^/*|_DELIM4_|"
                                                                    If AddTimesToResponses Then
                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & "^/*|_DELIM4_|"
                                                                    End If
                                                                Else
                                                                    CurInfo.PartResps(Index).Responses &= ZeroBasedResp & "^/*|_DELIM4_|"
                                                                    If AddTimesToResponses Then
                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= ZeroBasedResp & "^/*|_DELIM4_|"
                                                                    End If
                                                                End If
                                                            End If
                                                        Else

                                                            ' Choices past the key are invalid: with four
                                                            ' markers (UBound 3), a non-zero-based "5" gives 5 -
                                                            ' 1 = 4, which is over 3, so the entry becomes the
                                                            ' invalid-response text.
                                                            If ZeroBasedResp - 1 <= UBound(CorrectResp) Then ' Check the number of correct responses
                                                                'Provide more information to the pointsbook which response was correct/incorrect/blank
                                                                Select Case CorrectResp(ZeroBasedResp - 1)

                                                                    Case "I" ' Incorrect ZeroBasedResp
                                                                        If ZeroBased Then
                                                                            'Check here to see if it's a test or a survey...if a test then 
                                                                            '  it's multiple choice numeric else it's alphabetic
                                                                            If UseAlphaResponses Then
                                                                                CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " i^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " i^/*|_DELIM4_|"
                                                                                End If
                                                                            Else
                                                                                CurInfo.PartResps(Index).Responses &= CurRtxt & " i^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & " i^/*|_DELIM4_|"
                                                                                End If
                                                                            End If

                                                                        Else
                                                                            If UseAlphaResponses Then
                                                                                CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " i^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " i^/*|_DELIM4_|"
                                                                                End If
                                                                            Else
                                                                                CurInfo.PartResps(Index).Responses &= ZeroBasedResp & " i^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= ZeroBasedResp & " i^/*|_DELIM4_|"
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    ' The 0 marker, from an answer value that was
                                                                    ' neither a keyword nor a number, is shown the same
                                                                    ' way as I.
                                                                    Case "0" ' If they didn't answer the question...send the zero back as the answer with an incorrect in the string
                                                                        If ZeroBased Then
                                                                            'Check here to see if it's a test or a survey...if a test then 
                                                                            '  it's multiple choice numeric else it's alphabetic
                                                                            If UseAlphaResponses Then
                                                                                CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " i^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " i^/*|_DELIM4_|"
                                                                                End If
                                                                            Else
                                                                                CurInfo.PartResps(Index).Responses &= CurRtxt & " i^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & " i^/*|_DELIM4_|"
                                                                                End If
                                                                            End If

                                                                        Else
                                                                            If UseAlphaResponses Then
                                                                                CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " i^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " i^/*|_DELIM4_|"
                                                                                End If
                                                                            Else
                                                                                CurInfo.PartResps(Index).Responses &= ZeroBasedResp & "  i^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= ZeroBasedResp & "  i^/*|_DELIM4_|"
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    ' N marker: the choice is shown with no suffix and
                                                                    ' counted neither way.
                                                                    Case "N" 'No Response as opposed to No Answer Provided
                                                                        If ZeroBased Then
                                                                            'Check here to see if it's a test or a survey...if a test then 
                                                                            '  it's multiple choice numeric else it's alphabetic
                                                                            If UseAlphaResponses Then
                                                                                CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & "^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & "^/*|_DELIM4_|"
                                                                                End If
                                                                            Else
                                                                                CurInfo.PartResps(Index).Responses &= CurRtxt & "^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & "^/*|_DELIM4_|"
                                                                                End If
                                                                            End If
                                                                        Else
                                                                            If UseAlphaResponses Then
                                                                                CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & "^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & "^/*|_DELIM4_|"
                                                                                End If
                                                                            Else
                                                                                CurInfo.PartResps(Index).Responses &= ZeroBasedResp & "^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= ZeroBasedResp & "^/*|_DELIM4_|"
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    ' C marker: counted correct whatever points the
                                                                    ' response carries.
                                                                    Case "C" 'Will be 'C' when choosing multiple correct options
                                                                        CorrectCount = CorrectCount + 1 'Add one to number of correct responses by the participant
                                                                        If ZeroBased Then
                                                                            'Check here to see if it's a test or a survey...if a test then 
                                                                            '  it's multiple choice numeric else it's alphabetic
                                                                            If UseAlphaResponses Then
                                                                                CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " c^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " c^/*|_DELIM4_|"
                                                                                End If
                                                                            Else
                                                                                CurInfo.PartResps(Index).Responses &= CurRtxt & " c^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & " c^/*|_DELIM4_|"
                                                                                End If
                                                                            End If
                                                                        Else
                                                                            If UseAlphaResponses Then
                                                                                CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " c^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " c^/*|_DELIM4_|"
                                                                                End If
                                                                            Else
                                                                                CurInfo.PartResps(Index).Responses &= ZeroBasedResp & " c^/*|_DELIM4_|"
                                                                                If AddTimesToResponses Then
                                                                                    CurInfo.PartResps(Index).ResponsesAndTimes &= ZeroBasedResp & " c^/*|_DELIM4_|"
                                                                                End If
                                                                            End If
                                                                        End If
                                                                        'Will add to the Number of Correct Responses on each question
                                                                        CurInfo.PartResps(Index).CTotal += 1
                                                                        QCorrect.Add(CurInfo.DeviceIDList(Index))
                                                                        CurInfo.TotalCorrectResponses += 1
                                                                    ' A numeric marker defers to the response's own
                                                                    ' points: points="1" gives " c" and a count,
                                                                    ' points="-0.50" gives " i", and 0 or missing points
                                                                    ' give the bare choice.
                                                                    Case Else ' Correct ZeroBasedResp
                                                                        If Pts > 0 Then 'There are no other incorrect answers to worry about
                                                                            CorrectCount = CorrectCount + 1
                                                                            'Increment number correct for this participiant - this is for question summary aggregation
                                                                            CurInfo.PartResps(Index).CTotal += 1
                                                                            'Putting the participant id into the array that holds those participants who have correct answers
                                                                            QCorrect.Add(CurInfo.DeviceIDList(Index))
                                                                            CurInfo.TotalCorrectResponses += 1
                                                                            If ZeroBased Then
                                                                                'Check here to see if it's a test or a survey...if a test then 
                                                                                '  it's multiple choice numeric else it's alphabetic
                                                                                If UseAlphaResponses Then
                                                                                    CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " c^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " c^/*|_DELIM4_|"
                                                                                    End If
                                                                                Else
                                                                                    CurInfo.PartResps(Index).Responses &= CurRtxt & " c^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & " c^/*|_DELIM4_|"
                                                                                    End If
                                                                                End If
                                                                            Else
                                                                                If UseAlphaResponses Then
                                                                                    CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " c^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " c^/*|_DELIM4_|"
                                                                                    End If
                                                                                Else
                                                                                    CurInfo.PartResps(Index).Responses &= ZeroBasedResp & " c^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= ZeroBasedResp & " c^/*|_DELIM4_|"
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        ElseIf Pts < 0 Then
                                                                            'Incorrect Responses
                                                                            ' - responses are simply indicated as "i" i.e. incorrect
                                                                            If ZeroBased Then
                                                                                'Check here to see if it's a test or a survey...if a test then 
                                                                                '  it's multiple choice numeric else it's alphabetic
                                                                                If UseAlphaResponses Then
                                                                                    CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " i^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & " i^/*|_DELIM4_|"
                                                                                    End If
                                                                                Else
                                                                                    CurInfo.PartResps(Index).Responses &= CurRtxt & " i^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & " i^/*|_DELIM4_|"
                                                                                    End If
                                                                                End If

                                                                            Else
                                                                                If UseAlphaResponses Then
                                                                                    CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " i^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & " i^/*|_DELIM4_|"
                                                                                    End If
                                                                                Else
                                                                                    CurInfo.PartResps(Index).Responses &= ZeroBasedResp & " i^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= ZeroBasedResp & " i^/*|_DELIM4_|"
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        Else
                                                                            'No actual points given, so leave the response as the answer given.
                                                                            If ZeroBased Then
                                                                                'Check here to see if it's a test or a survey...if a test then 
                                                                                '  it's multiple choice numeric else it's alphabetic
                                                                                If UseAlphaResponses Then
                                                                                    CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & "^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & "^/*|_DELIM4_|"
                                                                                    End If
                                                                                Else
                                                                                    CurInfo.PartResps(Index).Responses &= CurRtxt & "^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= CurRtxt & "^/*|_DELIM4_|"
                                                                                    End If
                                                                                End If

                                                                            Else
                                                                                If UseAlphaResponses Then
                                                                                    CurInfo.PartResps(Index).Responses &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & "^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & "^/*|_DELIM4_|"
                                                                                    End If
                                                                                Else
                                                                                    CurInfo.PartResps(Index).Responses &= ZeroBasedResp & "^/*|_DELIM4_|"
                                                                                    If AddTimesToResponses Then
                                                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= ZeroBasedResp & "^/*|_DELIM4_|"
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                End Select

                                                            Else
                                                                'The response is outside the list of answers, so mark it as an invalid response
                                                                If ZeroBased Then
                                                                    'Check here to see if it's a test or a survey...if a test then 
                                                                    '  it's multiple choice numeric else it's alphabetic
                                                                    If UseAlphaResponses Then
                                                                        ' Invalid choices use the localized "InvResp" text
                                                                        ' followed by the choice in brackets and a space,
                                                                        ' for example that text then " [E] ". The += on
                                                                        ' strings concatenates the same as &=.
                                                                        CurInfo.PartResps(Index).Responses += Language.DISPLAYTEXT("InvResp") & " [" & Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & "] " & "^/*|_DELIM4_|"
                                                                        If AddTimesToResponses Then
                                                                            CurInfo.PartResps(Index).ResponsesAndTimes += Language.DISPLAYTEXT("InvResp") & " [" & Mid("ABCDEFGHIJ", CInt(CDbl(CurRtxt) + 1), 1) & "] " & "^/*|_DELIM4_|"
                                                                        End If
                                                                    Else
                                                                        CurInfo.PartResps(Index).Responses += Language.DISPLAYTEXT("InvResp") & " [" & CurRtxt & "] " & "^/*|_DELIM4_|"
                                                                        If AddTimesToResponses Then
                                                                            CurInfo.PartResps(Index).ResponsesAndTimes += Language.DISPLAYTEXT("InvResp") & " [" & CurRtxt & "] " & "^/*|_DELIM4_|"
                                                                        End If
                                                                    End If

                                                                Else
                                                                    If UseAlphaResponses Then
                                                                        CurInfo.PartResps(Index).Responses += Language.DISPLAYTEXT("InvResp") & " [" & Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & "] " & "^/*|_DELIM4_|"
                                                                        If AddTimesToResponses Then
                                                                            CurInfo.PartResps(Index).ResponsesAndTimes += Language.DISPLAYTEXT("InvResp") & " [" & Mid("ABCDEFGHIJ", ZeroBasedResp, 1) & "] " & "^/*|_DELIM4_|"
                                                                        End If
                                                                    Else
                                                                        CurInfo.PartResps(Index).Responses += Language.DISPLAYTEXT("InvResp") & " [" & ZeroBasedResp & "] " & "^/*|_DELIM4_|"
                                                                        If AddTimesToResponses Then
                                                                            CurInfo.PartResps(Index).ResponsesAndTimes += Language.DISPLAYTEXT("InvResp") & " [" & ZeroBasedResp & "] " & "^/*|_DELIM4_|"
                                                                        End If
                                                                    End If
                                                                End If

                                                            End If
                                                        End If
                                                    Else
                                                        ' multiple answer
                                                        CurResp = ""
                                                        ' Several digits: each is a separate choice, so "13"
                                                        ' means choices 1 and 3. The flags are cleared per
                                                        ' response so picks by one participant never affect
                                                        ' another.
                                                        For Index1 = 1 To 50
                                                            'Reset the unique response array.
                                                            UniqueResp(Index1) = False
                                                        Next Index1
                                                        'Need to check multiple responses here

                                                        For Index1 = 1 To Len(CurRtxt)
                                                            ' Val of one character yields its digit; a non-digit
                                                            ' character such as "." gives 0.
                                                            ZeroBasedResp = Val(Mid(CurRtxt, Index1, 1))
                                                            'Assign 10 to the Response of 0 if the question is not zero based.
                                                            If Not ZeroBased Then
                                                                If ZeroBasedResp = 0 Then
                                                                    ZeroBasedResp = 10
                                                                End If
                                                            Else
                                                                ' ResponseLetter is taken only in the zero-based
                                                                ' path, where the raw digit is what gets shown.
                                                                ResponseLetter = Mid(CurRtxt, Index1, 1)
                                                                ZeroBasedResp += 1
                                                            End If
                                                            ' Ungraded entries form a comma list: zero-based
                                                            ' "03" gives "0,3," and non-zero-based "03" gives
                                                            ' "10,3,".
                                                            If Not Graded Then
                                                                If ZeroBased Then
                                                                    CurResp = CurResp & ResponseLetter & ","
                                                                Else
                                                                    CurResp = CurResp & ZeroBasedResp & ","
                                                                End If

                                                            Else
                                                                ' Digits beyond the key are left out of the entry
                                                                ' altogether, so with four answers "15" keeps only
                                                                ' choice 1.
                                                                If ZeroBasedResp - 1 <= UBound(CorrectResp) Then
                                                                    'the zerobasedresp minus one is used because text is 0 based while response letters are 1 based
                                                                    Select Case CorrectResp(ZeroBasedResp - 1)

                                                                        Case "I"   ' Incorrect ZeroBasedResp
                                                                            [Like] = True
                                                                            If ZeroBased Then
                                                                                CurResp = CurResp & ResponseLetter & " i,"
                                                                            Else
                                                                                CurResp = CurResp & ZeroBasedResp & " i,"
                                                                            End If
                                                                        Case "0"    ' 0 needs the same processing as 'I' or Incorrect.
                                                                            [Like] = True
                                                                            If ZeroBased Then
                                                                                CurResp = CurResp & ResponseLetter & " i,"
                                                                            Else
                                                                                CurResp = CurResp & ZeroBasedResp & " i,"
                                                                            End If
                                                                        ' N mark: listed without a suffix; it does not stop
                                                                        ' the response counting as correct.
                                                                        Case "N"    'No Response - if they didn't put a respone then indicate this in the pointsbook string
                                                                            If ZeroBased Then
                                                                                CurResp = CurResp & ResponseLetter & ","
                                                                            Else
                                                                                CurResp = CurResp & ZeroBasedResp & ","
                                                                            End If
                                                                        ' Picking the same correct choice twice marks the
                                                                        ' repeat incorrect unless duplicates are allowed:
                                                                        ' "22" with choice 2 correct gives "2 c,2 i,", which
                                                                        ' is then not counted correct.
                                                                        Case "C"    'If the question response is correct add the value to relay that on the pointsbook response area
                                                                            [Like] = True
                                                                            If Not UniqueResp(ZeroBasedResp) Then
                                                                                If ZeroBased Then
                                                                                    CurResp = CurResp & ResponseLetter & " c,"
                                                                                Else
                                                                                    CurResp = CurResp & ZeroBasedResp & " c,"
                                                                                End If
                                                                            Else
                                                                                If ZeroBased Then
                                                                                    CurResp = CurResp & ResponseLetter & " i,"
                                                                                Else
                                                                                    CurResp = CurResp & ZeroBasedResp & " i,"
                                                                                End If
                                                                            End If

                                                                        ' A numeric marker is marked correct here; the
                                                                        ' response's points are not consulted and the
                                                                        ' duplicate check is not applied.
                                                                        Case Else ' Correct ZeroBasedResp

                                                                            [Like] = True
                                                                            If ZeroBased Then
                                                                                CurResp = CurResp & ResponseLetter & " c,"
                                                                            Else
                                                                                CurResp = CurResp & ZeroBasedResp & " c,"
                                                                            End If


                                                                    End Select
                                                                    ' Set after the mark is written, so only a second
                                                                    ' pick of the same choice sees the flag.
                                                                    If Not AllowDuplicates Then
                                                                        'Set to true so that if another response to this same response letter is 
                                                                        'chosen it will mark it as an incorrect response.
                                                                        UniqueResp(ZeroBasedResp) = True
                                                                    End If
                                                                End If
                                                            End If
                                                        Next Index1
                                                        ' The whole response counts once, and only when none
                                                        ' of its choices carries " i": "1 c,3 c" counts, "1
                                                        ' c,2 i" does not.
                                                        If Graded And [Like] Then
                                                            If InStr(CurResp, "i") = 0 Then
                                                                CorrectCount = CorrectCount + 1
                                                                'Increment number correct for this participiant - this is for question summary aggregation
                                                                CurInfo.PartResps(Index).CTotal += 1
                                                                'Putting the participant id into the array that holds those participants who have correct answers
                                                                QCorrect.Add(CurInfo.DeviceIDList(Index))
                                                                CurInfo.TotalCorrectResponses += 1
                                                            End If
                                                        End If
                                                        ' Every digit may have been beyond the key, leaving
                                                        ' CurResp empty, so the comma is trimmed only when
                                                        ' something is there.
                                                        If Len(CurResp) > 0 Then
                                                            CurResp = Left(CurResp, Len(CurResp) - 1)
                                                        End If
                                                        If UseAlphaResponses Then
                                                            CurResp = ReturnAlphabeticResponses(CurResp, ZeroBased)
                                                        End If
                                                        CurInfo.PartResps(Index).Responses &= CurResp & "^/*|_DELIM4_|"
                                                        If AddTimesToResponses Then
                                                            CurInfo.PartResps(Index).ResponsesAndTimes &= CurResp & "^/*|_DELIM4_|"
                                                        End If
                                                    End If
                                                Else
                                                    'The response is not numeric
                                                    '  so place the "-" in the _DELIM4_ area.
                                                    CurInfo.PartResps(Index).Responses &= "-" & "^/*|_DELIM4_|"
                                                    If AddTimesToResponses Then
                                                        CurInfo.PartResps(Index).ResponsesAndTimes &= "-" & "^/*|_DELIM4_|"
                                                    End If
                                                End If

                                        End Select
                                    End If

                                End If

                                ' For a device with one response per question, the time entry
                                ' follows its response entry, so ResponsesAndTimes alternates
                                ' response and time question by question.
                                If Index >= 0 AndAlso AddTimesToResponses Then
                                    'Compute the time that the participant took to respond to this question AND
                                    'convert it from ticks into seconds.

                                    Try
                                        ' The elapsed value is this response's time minus the
                                        ' starttime on its parent responses element, for example
                                        ' 50000000 - 20000000 = 30000000 before conversion. A
                                        ' missing starttime throws and the Catch records "-".
                                        TotalRespTime = CLng(AnswerEl.GetAttribute("time")) - CLng(AnswerEl.ParentNode.Attributes("starttime").Value)
                                        If TotalRespTime > 0 Then
                                            CurInfo.PartResps(Index).ResponsesAndTimes &= CStr(ReturnSecondsFromTicks(TotalRespTime)) & "^/*|_DELIM4_|"
                                        Else
                                            CurInfo.PartResps(Index).ResponsesAndTimes &= "-" & "^/*|_DELIM4_|"
                                        End If
                                    Catch eEx As Exception
                                        'Seems like start time was not specified for this particular bit of data.
                                        TotalRespTime = 0
                                        CurInfo.PartResps(Index).ResponsesAndTimes &= "-" & "^/*|_DELIM4_|"
                                    End Try

                                    ' After the Catch TotalRespTime is 0, so a failed time adds
                                    ' ReturnSecondsFromTicks(0) to the participant's running
                                    ' total.
                                    CurInfo.PartResps(Index).TotalRespTime += ReturnSecondsFromTicks(TotalRespTime)
                                    NumParticipants = CurInfo.PartResps(Index).Responses.Length
                                End If
                            Next AnswerEl

                            'Keep track of the number of conditional and non-conditional ques
                            If QType <> "E" Then
                                ' QuesCount covers processed questions of types other than M and
                                ' E; anonymous questions and questions without responses are not
                                ' counted.
                                CurInfo.QuesCount += 1
                            End If
                        End If

                        'Participants who did not respond get a "-"
                        For k = 0 To PartsRespArray.Count - 1
                            ' Each remaining ID came from CurInfo.DeviceIDList, so IndexOf finds
                            ' its slot.
                            Index = CurInfo.DeviceIDList.IndexOf(CStr(PartsRespArray.Item(k)))
                            CurInfo.PartResps(Index).Responses &= "-" & "^/*|_DELIM4_|"
                            If AddTimesToResponses Then
                                ' Two entries keep the response and time pairing that answered
                                ' questions get in ResponsesAndTimes.
                                CurInfo.PartResps(Index).ResponsesAndTimes &= "-" & "^/*|_DELIM4_|" & "-" & "^/*|_DELIM4_|"
                            End If
                            ' "-1" in ResponseTimes marks no answer, one entry per question for
                            ' each non-responder.
                            CurInfo.PartResps(Index).ResponseTimes &= "-1" & "^/*|_DELIM4_|"
                        Next k
                        'Keep track of the percent correct of each question
                        Try
                            ' Resizing with Preserve keeps earlier questions' figures; a question
                            ' position that never reaches this step holds 0 once a later question
                            ' extends the array past it.
                            ReDim Preserve m_TotPercentCorrect(0 To IndexResponse)
                            ' Percent is correct answers over attendance, rounded to four places:
                            ' 3 of 8 gives 0.375 and 2 of 3 gives 0.6667. Ungraded questions, or a
                            ' zero attendance, get -1.
                            If CurInfo.AttendanceCount > 0 And [Like] Then
                                m_TotPercentCorrect(IndexResponse) = Math.Round((CorrectCount / CurInfo.AttendanceCount), 4)
                                ' Attendance is added once per graded question, so the final
                                ' average divides by attendance times the number of such
                                ' questions.
                                TotalParticipants += CurInfo.AttendanceCount
                            Else
                                m_TotPercentCorrect(IndexResponse) = -1
                            End If
                        Catch ex As Exception
                        End Try
                        ' The local total feeds only the overall average computed after the loop.
                        TotalCorrectResponses += CorrectCount

                    End If
                End If
                ' Advances for every question element, so each m_TotPercentCorrect slot and each
                ' QCorrectList entry lines up with the question's position among the children of
                ' questions.
                IndexResponse += 1
                CurInfo.QCorrectList.Add(QCorrect)

            Next QuesEl
        End If
        Try
            If TotalParticipants > 0 Then
                ' Overall average: two graded questions with attendance 10 and 7 and 4 correct
                ' give 11 / 20 = 0.55. With no graded question it stays at the 0 set during the
                ' reset.
                m_dAvgPerCorrect = Math.Round(TotalCorrectResponses / TotalParticipants, 4)
            End If
        Catch ex As Exception
        End Try
        ' Success is reported regardless of how many questions were processed or skipped.
        Return True
    End Function

End Module
