' Reads an XML session document into two report structures: a participant roster with attendance,
' and per-question answer tallies with links between questions. FillPartInfo builds the
' ParticipantList from question responses and the participantlist node. FillComparativeLinkInfo
' then uses that list's HasParticipants, DeviceIDList, HeaderNameHash and participant fields to
' weight each vote, so it should run after FillPartInfo on the same document. Both functions match
' votes to roster entries through the "id" attribute passed through LTrimZeros.
Option Explicit On
Partial Public Module ReportingMethods

    ''' <summary>
    ''' Adds one QuestionLinkInfo and one GUID to CompLinkInfo for each child of "questions", in
    ''' document order, tallying weighted answers and collecting link targets. Returns False when
    ''' the questions node is missing or empty, or when a comparativelinks node exists but has no
    ''' children.
    ''' </summary>
    Public Function FillComparativeLinkInfo(ByRef CompLinkInfo As TPReportsOther.ComparativeLinkInfo, ByRef XMLDoc As System.Xml.XmlDocument, ByRef PartList As TPReportsOther.ParticipantList) As Boolean

        Dim linkcount As Integer
        Dim members As Integer
        Dim participantindex As Integer
        Dim VoteWeigt As Integer
        Dim count As Integer
        Dim element As System.Xml.XmlElement
        Dim element2 As System.Xml.XmlElement
        Dim QuestionLink As TPReportsOther.QuestionLinkInfo
        QuestionLink = New TPReportsOther.QuestionLinkInfo
        Dim xmlelement As System.Xml.XmlElement
        Dim responseelement As System.Xml.XmlElement
        Dim sAns As String
        Dim sVote As String
        Dim ex As Exception
        ' Rows of (slideid, linktoslideid) pairs. The row count comes from the count attribute of
        ' comparativelinks, not from the number of children actually present.
        Dim questionwithlink(,) As String
        Dim newlinkstyle As Boolean
        ' Any exception in this block is swallowed, such as a missing count attribute or more
        ' children than count. Pairs already read stay, and NewLinkStyle is set only when the
        ' whole block completes.
        Try
            xmlelement = XMLDoc.DocumentElement.SelectSingleNode("comparativelinks")
            If Not xmlelement Is Nothing Then
                ReDim questionwithlink(Val(xmlelement.Attributes("count").Value) - 1, 1)
                If xmlelement.HasChildNodes Then
                    CompLinkInfo.HasLinks = True
                    For linkcount = 0 To xmlelement.ChildNodes.Count - 1
                        questionwithlink(linkcount, 0) = xmlelement.ChildNodes(linkcount).Attributes("slideid").Value
                        questionwithlink(linkcount, 1) = xmlelement.ChildNodes(linkcount).Attributes("linktoslideid").Value
                    Next
                Else
                    ' An empty comparativelinks node ends the whole function before any question
                    ' is read.
                    Return False
                End If
                ' Links now come from the pair table rather than from each question's own
                ' comparativelinks attribute.
                CompLinkInfo.NewLinkStyle = True
            End If

        Catch ex

        End Try

        Try
            xmlelement = XMLDoc.DocumentElement.SelectSingleNode("questions")
        Catch ex
            Return False
        End Try

        If xmlelement IsNot Nothing AndAlso xmlelement.HasChildNodes Then
            ' count advances for every child of questions, including non-"Q" ones, so
            ' QuestionNumber is the 1-based position among all children.
            count = 1
            For Each element In xmlelement.ChildNodes

                sVote = ""
                ' The same QuestionLink variable is reset with Init and reused for every question
                ' before being added to the lists.
                QuestionLink.Init()
                If element.GetAttribute("type") = "Q" Then
                    ' Vertical-tab characters are removed and tabs become two spaces.
                    QuestionLink.QuestionText = Replace(element.SelectSingleNode("text").InnerText, Chr(11), "")
                    QuestionLink.QuestionText = Replace(QuestionLink.QuestionText, vbTab, "  ")
                    QuestionLink.QuestionGUID = element.Attributes("slideid").Value
                    QuestionLink.QuestionNumber = count
                    ' A missing or non-boolean zerobased attribute falls back to one-based
                    ' answers.
                    Try
                        QuestionLink.ZeroBased = CBool(element.Attributes("zerobased").Value)
                    Catch ex
                        QuestionLink.ZeroBased = False
                    End Try
                    ' Answer texts start at slot 0 or slot 1. With count 4, zero-based passes 3
                    ' and fills slots 0 to 3, while one-based passes 4 and fills slots 1 to 4.
                    If QuestionLink.ZeroBased Then
                        QuestionLink.SizeAnswersArray(CDbl(element.SelectSingleNode("answers").Attributes("count").Value) - 1)
                        participantindex = 0
                    Else
                        QuestionLink.SizeAnswersArray(CInt(element.SelectSingleNode("answers").Attributes("count").Value))
                        participantindex = 1
                    End If
                    QuestionLink.NumberOfAnswers = CInt(element.SelectSingleNode("answers").Attributes("count").Value)
                    For Each element2 In element.SelectSingleNode("answers").ChildNodes
                        QuestionLink.AnswersText(participantindex) = element2.SelectSingleNode("text").InnerText
                        participantindex += 1
                    Next
                    ' Only "response" children are counted. Their text is a string of answer
                    ' digits, and their id identifies the voter.
                    For Each responseelement In element.SelectSingleNode("responses")
                        If responseelement.Name = "response" Then
                            sAns = responseelement.InnerText
                            sVote = LTrimZeros(responseelement.GetAttribute("id"))
                            ' Response text that is not numeric is ignored entirely.
                            If IsNumeric(sAns) Then
                                ' The weight is the participant's VoteWeight field only when there
                                ' is a roster, a matching device ID and a VoteWeight column. A
                                ' zero or non-numeric field gives weight 1, as does every other
                                ' case.
                                If PartList.HasParticipants Then
                                    members = PartList.DeviceIDList.IndexOf(sVote)
                                    If members <> -1 Then
                                        If PartList.HeaderNameHash.ContainsKey(DISPLAYTEXT.Item("VoteWeight")) Then
                                            VoteWeigt = Val(CStr(PartList.Participant(members).Pfields(PartList.HeaderNameHash.Item(DISPLAYTEXT.Item("VoteWeight")))))
                                            If VoteWeigt = 0 Then VoteWeigt = 1
                                        Else
                                            VoteWeigt = 1
                                        End If
                                    Else
                                        VoteWeigt = 1
                                    End If
                                Else
                                    VoteWeigt = 1
                                End If
                                ' participantindex is reused here as the character position. Each
                                ' digit adds the weight to that answer's slot, and TotalResponses
                                ' rises by the weight per digit. For example, text "13" with
                                ' weight 2 adds 2 to slots 1 and 3 and adds 4 to TotalResponses.
                                For participantindex = 1 To Len(sAns)
                                    Try
                                        ' A digit with no slot in the array raises and is
                                        ' swallowed, so that vote is missing from the answer
                                        ' counts but still included in TotalResponses.
                                        QuestionLink.AnswersCount(Val(Mid(sAns, participantindex, 1))) += VoteWeigt
                                    Catch ex

                                    End Try
                                    QuestionLink.TotalResponses += VoteWeigt
                                Next
                                ' When the array reaches slot 10, that slot mirrors slot 0. This
                                ' copy is redone after each response, so it ends equal to slot 0.
                                If UBound(QuestionLink.AnswersCount) > 9 Then QuestionLink.AnswersCount(10) = QuestionLink.AnswersCount(0)
                            End If
                        End If
                    Next
                    ' Collects every linktoslideid paired with this question's slideid, keeping
                    ' each target once, in the order first seen.
                    If CompLinkInfo.NewLinkStyle Then
                        ' UBound on the two-dimensional table returns the last row index.
                        For members = 0 To UBound(questionwithlink)
                            If questionwithlink(members, 0) = QuestionLink.QuestionGUID Then
                                newlinkstyle = True
                                If (QuestionLink.LinkedTo Is Nothing) Then
                                    ' On the first match, a one-slot array is created to hold it.
                                    ReDim QuestionLink.LinkedTo(0)
                                Else
                                    For linkcount = 0 To UBound(QuestionLink.LinkedTo)
                                        If QuestionLink.LinkedTo(linkcount) = questionwithlink(members, 1) Then
                                            newlinkstyle = False
                                            Exit For
                                        End If
                                    Next
                                    ' The array grows by one slot only when the target is not
                                    ' already listed.
                                    If newlinkstyle Then ReDim Preserve QuestionLink.LinkedTo(UBound(QuestionLink.LinkedTo) + 1)
                                End If
                                If newlinkstyle Then QuestionLink.LinkedTo(UBound(QuestionLink.LinkedTo)) = questionwithlink(members, 1)
                            End If
                        Next
                    Else
                        ' In the older layout, links are a semicolon-separated list on the
                        ' question itself. An empty attribute still yields a one-element LinkedTo
                        ' holding an empty string, but it does not set HasLinks.
                        If element.HasAttribute("comparativelinks") Then
                            QuestionLink.LinkedTo = Split(element.Attributes("comparativelinks").Value, ";")
                            If element.Attributes("comparativelinks").Value <> "" Then
                                CompLinkInfo.HasLinks = True
                            End If
                        End If
                    End If
                End If
                count += 1
                ' Every child, "Q" or not, adds one entry to each list, so GUIDList and
                ' QuesLinkInfo stay index-aligned with each other and with document order.
                CompLinkInfo.GUIDList.Add(QuestionLink.QuestionGUID)
                CompLinkInfo.QuesLinkInfo.Add(QuestionLink)
            Next
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds PartList in two passes. The first collects distinct voter ids from non-anonymous
    ''' question responses; the second reads the roster under participantlist, or falls back to an
    ''' anonymous list of voters when there is no roster. Returns True only when at least one
    ''' participant id was found, and stores that result in HasParticipants.
    ''' </summary>
    Public Function FillPartInfo(ByRef PartList As TPReportsOther.ParticipantList, ByRef XMLDoc As System.Xml.XmlDocument) As Boolean
        ' This function pulls out all of the part info from the peristance file and stores it

        'Begin declarations ==================================================
        Dim tempITEMS As System.Xml.XmlElement
        Dim partheaders As System.Xml.XmlElement
        Dim headercount As Integer
        Dim partcounter As Integer
        ' Distinct voter ids, used both for AttendanceCount and to mark roster members as
        ' attended.
        Dim votedlist As New System.Collections.Generic.List(Of String)
        Dim headerstring As String
        Dim tempelement As System.Xml.XmlElement
        Dim xmlelement As System.Xml.XmlElement
        Dim Participantcount As Integer
        Dim partlistint As Integer
        Dim actualsize As Integer
        Dim partID As String
        Dim myparticipants As New System.Collections.Generic.List(Of String)
        'End declarations ==================================================
        Participantcount = 1
        ' The list is cleared first, so it reflects only this document.
        PartList.Init()
        Try
            tempITEMS = XMLDoc.DocumentElement.SelectSingleNode("questions")
        Catch ex As Exception
        End Try

        ' A question is skipped only when its anonymous attribute equals "true" in any letter
        ' case. Questions with no anonymous attribute count their voters too.
        If tempITEMS IsNot Nothing Then
            For Each partheaders In tempITEMS
                If partheaders.HasAttribute("anonymous") Then
                    If partheaders.GetAttribute("anonymous") IsNot Nothing AndAlso partheaders.GetAttribute("anonymous").ToLower <> "true" Then
                        For Each tempelement In partheaders.SelectSingleNode("responses")
                            partID = LTrimZeros(tempelement.GetAttribute("id"))
                            ' Responses without an id cannot be tied to a person and are left out
                            ' of attendance.
                            If Not partID = "" Then
                                If Not votedlist.Contains(partID) Then
                                    votedlist.Add(partID)
                                End If
                            End If
                        Next
                    End If
                Else
                    For Each tempelement In partheaders.SelectSingleNode("responses")
                        partID = LTrimZeros(tempelement.GetAttribute("id"))
                        If Not partID = "" Then
                            If Not votedlist.Contains(partID) Then
                                votedlist.Add(partID)
                            End If

                        End If
                    Next
                End If
            Next
        End If
        PartList.AttendanceCount = votedlist.Count
        Try
            tempITEMS = XMLDoc.DocumentElement.SelectSingleNode("participantlist")
        Catch ex As Exception

        End Try
        'Begin populating of ParticipantList object ====================================
        If tempITEMS IsNot Nothing AndAlso Not tempITEMS.SelectSingleNode("participants") Is Nothing AndAlso Val(tempITEMS.SelectSingleNode("participants").Attributes("count").Value) > 0 Then
            If tempITEMS.HasChildNodes Then
                ' Collects the distinct non-empty roster ids first, so generated ids for blank
                ' entries can avoid them. Finding any such id makes the result True.
                For Each xmlelement In tempITEMS.SelectSingleNode("participants")
                    partID = LTrimZeros(xmlelement.GetAttribute("id"))
                    If Not partID = "" AndAlso Not myparticipants.Contains(partID) Then
                        myparticipants.Add(LTrimZeros(xmlelement.GetAttribute("id")))
                        FillPartInfo = True
                    End If
                Next
                'this will serve as array index for our participantlist
                headercount = 0
                partheaders = tempITEMS.SelectSingleNode("headeritems")
                For Each tempelement In partheaders
                    ' Headers known to DISPLAYTEXT are stored under their display text. Other
                    ' headers keep their raw text and are skipped if already present in exact,
                    ' all-lower or all-upper case.
                    If DISPLAYTEXT.Contains(tempelement.InnerText) Then
                        PartList.HeaderIndex.Add(DISPLAYTEXT.Item(tempelement.InnerText))
                        PartList.HeaderTypes.Add(tempelement.GetAttribute("type"))
                        PartList.HeaderNameHash.Add(DISPLAYTEXT.Item(tempelement.InnerText), headercount)
                        headercount += 1
                    Else
                        If Not PartList.HeaderIndex.Contains(tempelement.InnerText) AndAlso Not PartList.HeaderIndex.Contains(tempelement.InnerText.ToLower) AndAlso Not PartList.HeaderIndex.Contains(tempelement.InnerText.ToUpper) Then
                            PartList.HeaderIndex.Add(tempelement.InnerText)
                            PartList.HeaderTypes.Add(tempelement.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(tempelement.InnerText, headercount)
                            headercount += 1
                        End If
                    End If
                Next
                partheaders = tempITEMS.SelectSingleNode("participants")
                partcounter = 1
                For Each tempelement In partheaders
                    partID = LTrimZeros(tempelement.GetAttribute("id"))
                    'the following line adds a unique identifier to the data so it can sort the list of particiants later.
                    If partID = "" Then
                        Do While myparticipants.Contains(CStr(Participantcount))
                            Participantcount += 1
                        Loop
                        partID = CStr(Participantcount)
                        myparticipants.Add(partID)
                        Participantcount += 1
                    End If
                    ' A repeated id merges into the existing participant instead of adding one. A
                    ' new id extends Participant and sizes its Pfields to one slot per header.
                    If Not PartList.DeviceIDList.Contains(partID) Then
                        PartList.DeviceIDList.Add(partID)
                        ReDim Preserve PartList.Participant(PartList.DeviceIDList.Count - 1)
                        ReDim Preserve PartList.Participant(UBound(PartList.Participant)).Pfields(PartList.HeaderNameHash.Count - 1)
                        partlistint = UBound(PartList.Participant)
                        PartList.Participant(UBound(PartList.Participant)).ID = partID
                    Else
                        partlistint = PartList.DeviceIDList.IndexOf(partID)
                    End If
                    ' When a Device ID column exists, it holds the normalized or generated id.
                    If PartList.HeaderNameHash.Contains(DISPLAYTEXT.Item("Device ID")) Then
                        PartList.Participant(partlistint).Pfields(PartList.HeaderNameHash.Item(DISPLAYTEXT.Item("Device ID"))) = PartList.Participant(partlistint).ID
                    End If
                    If votedlist.Contains(PartList.Participant(partlistint).ID) Then
                        PartList.Participant(partlistint).Attended = True
                    End If
                    ' The lastname, firstname and userdata children also fill named fields. Every
                    ' child is additionally mapped to a column, by m_oHeaderDefs or else by its
                    ' own name attribute.
                    For Each xmlelement In tempelement
                        If xmlelement.Name = "lastname" Then
                            PartList.Participant(partlistint).LastName = xmlelement.InnerText
                        End If
                        If xmlelement.Name = "firstname" Then
                            PartList.Participant(partlistint).FirstName = xmlelement.InnerText
                        End If
                        If xmlelement.Name = "userdata" Then
                            PartList.Participant(partlistint).UserData = xmlelement.InnerText
                        End If
                        'not sure if this fits in with desired logic, but this should serve 2 purposes;
                        'obscure header tags should be translated to what the users want to see, 
                        'and second if a user goes into the xml and renames the tags we are stil looking into the cache for the proper names.
                        If m_oHeaderDefs.Contains(xmlelement.Name) Then
                            headerstring = m_oHeaderDefs(xmlelement.Name)
                        Else
                            headerstring = xmlelement.GetAttribute("name")
                        End If
                        If PartList.HeaderNameHash.ContainsKey(headerstring) Then
                            actualsize = PartList.HeaderNameHash.Item(headerstring)
                        Else
                            actualsize = -1
                        End If
                        ' Values whose header is unknown, or whose column index falls outside
                        ' Pfields, are dropped.
                        If actualsize >= 0 AndAlso actualsize <= PartList.Participant(partlistint).Pfields.Length - 1 Then
                            PartList.Participant(partlistint).Pfields(actualsize) = xmlelement.InnerText
                        End If
                    Next
                    partcounter += 1
                Next
            Else
                FillPartInfo = False
            End If
        Else
            ' Without a roster, every distinct voter becomes an attended participant identified
            ' only by id, in first-vote order.
            If votedlist.Count > 0 Then
                PartList.Anonymous = True
                PartList.DeviceIDList.InsertRange(0, votedlist)
                PartList.TotalParticipants = votedlist.Count
                ReDim PartList.Participant(votedlist.Count - 1)
                For partcounter = 0 To PartList.Participant.Length - 1
                    PartList.Participant(partcounter).ID = PartList.DeviceIDList(partcounter)
                    PartList.Participant(partcounter).Attended = True
                Next
                FillPartInfo = True
            Else
                FillPartInfo = False
            End If
        End If
        ' In both branches TotalParticipants counts the distinct device ids, including generated
        ' ones.
        PartList.TotalParticipants = PartList.DeviceIDList.Count
        ' HasParticipants controls whether FillComparativeLinkInfo looks up vote weights.
        PartList.HasParticipants = FillPartInfo
        tempITEMS = Nothing
        tempelement = Nothing
        xmlelement = Nothing
        partheaders = Nothing
        votedlist = Nothing
    End Function
End Module
