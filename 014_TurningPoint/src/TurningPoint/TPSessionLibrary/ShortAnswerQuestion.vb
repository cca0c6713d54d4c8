' Models a free-text question whose correct answers are a list of keywords, plus the scoring,
' persistence and result tallying built on that list. Load reads the case-sensitivity flag and the
' keyword element, whose "value" attribute sets the keyword scoring type and whose ";"-separated
' text becomes TPAnswer entries through SetAnswers; Save writes the same shape back. AddResponse
' records one response per device in both this question and the participant. Score compares a
' response with the keywords, honouring CaseSensitive. The GetResults overloads group response
' texts into TPResult counts, and the parameterless one passes through FixResults to keep the
' largest groups and fold the rest into "Other".
Namespace TurningPoint.TPSessionLibrary
Public Class ShortAnswerQuestion
    Inherits TPQuestion
    ''' <summary>
    ''' The keyword list; its order is the order written by Save and the order Score tries matches
    ''' in.
    ''' </summary>
    Friend oAnswers As New List(Of TPAnswer)

    ''' <summary>
    ''' Appends the source's keywords with their value types and points after any keywords already
    ''' held; the list isn't cleared first.
    ''' </summary>
    Friend Overrides Sub CopyQuestion(oSource As TPQuestion)
        MyBase.CopyQuestion(oSource)
        Dim a As TPAnswer

        For Each a In oSource.Answers
            Me.AddAnswer(a.Text, a.ValueType, a.Points)
        Next
    End Sub
    ''' <summary>
    ''' Follows only the keyword scoring setting, not the individual keywords; a setting outside the
    ''' four listed falls through and returns Double's default of 0.
    ''' </summary>
    Public Overrides ReadOnly Property MaxPoints As Double
        Get
            Select Case ScoringInfo.KeywordValueType
                Case eValueType.Correct
                    Return Me.ScoringInfo.Correct
                Case eValueType.Incorrect
                    Return Me.ScoringInfo.Incorrect
                Case eValueType.NoValue
                    Return 0
                Case eValueType.Value
                    Return Me.ScoringInfo.KeywordValue
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Any keyword setting except NoValue, a negative point value included, counts as graded.
    ''' </summary>
    Public Overrides ReadOnly Property IsGraded As Boolean
        Get
            Return Not Me.ScoringInfo.KeywordValueType = eValueType.NoValue
        End Get
    End Property
    ''' <summary>
    ''' Writes attributes and children first, then one "keywords" element carrying the scoring
    ''' setting and the joined keywords, an empty "answers" element, and finally the responses.
    ''' </summary>
    Public Overrides Sub Save(oNode As System.Xml.XmlElement)
        SaveAttributes(oNode)
        SaveChildren(oNode)

        Dim s As String = ""
        For Each a As TPAnswer In Me.Answers
            If s = "" Then
                s = a.Text
            Else
                ' Keywords are joined with ";" into the inner text of a single element.
                s += ";" & a.Text
            End If
        Next

        Dim oChild As System.Xml.XmlElement
        oChild = oNode.OwnerDocument.CreateElement("keywords")
        Dim sWhat As String = ""
        Select Case Me.ScoringInfo.KeywordValueType
            Case eValueType.Correct
                sWhat = "correct"
            Case eValueType.Incorrect
                sWhat = "incorrect"
            Case eValueType.NoValue
                sWhat = "no value"
            Case eValueType.Value
                ' A numeric setting is written as its number, which Load reads back through
                ' IsNumeric.
                sWhat = Me.ScoringInfo.KeywordValue
            Case Else
                sWhat = "no value"
        End Select
        oChild.SetAttribute("value", sWhat)
        oChild.InnerText = s
        oNode.AppendChild(oChild)

        oChild = oNode.OwnerDocument.CreateElement("answers")
        oChild.SetAttribute("count", 0)
        oNode.AppendChild(oChild)

        SaveResponses(oNode)
    End Sub
    ''' <summary>
    ''' The "casesensitive" attribute is handled here; every other attribute goes to LoadAttribute.
    ''' </summary>
    Public Overrides Sub Load(oNode As System.Xml.XmlNode)
        For Each oAttrib As Xml.XmlNode In oNode.Attributes
            Select Case LCase(oAttrib.Name)
                Case "casesensitive"
                    Me.CaseSensitive = Common.ReadBoolean(oAttrib.Value)
                Case Else
                    LoadAttribute(oAttrib)
            End Select

        Next
        Dim sKeywords As String
        Dim saAnswers() As String
        For Each xml As System.Xml.XmlNode In oNode.ChildNodes
            Select Case LCase(xml.Name)
                Case "keywords"
                    ' A keywords element without a "value" attribute would fail here, since the
                    ' indexer returns Nothing.
                    sKeywords = xml.Attributes("value").InnerText

                    Select Case sKeywords.ToLower
                        Case "no value", ""
                            Me.ScoringInfo.KeywordValueType = eValueType.NoValue
                        Case "correct"
                            Me.ScoringInfo.KeywordValueType = eValueType.Correct
                        Case "incorrect"
                            Me.ScoringInfo.KeywordValueType = eValueType.Incorrect
                        Case Else
                            If IsNumeric(sKeywords) Then
                                Me.ScoringInfo.KeywordValueType = eValueType.Value
                                Me.ScoringInfo.KeywordValue = CDbl(sKeywords)
                            Else
                                Me.ScoringInfo.KeywordValueType = eValueType.NoValue
                                Me.ScoringInfo.KeywordValue = 0
                            End If
                    End Select

                    ' Empty inner text skips SetAnswers, so keywords already held aren't cleared.
                    If xml.InnerText <> "" Then
                        saAnswers = Split(xml.InnerText, ";")
                        Call Me.SetAnswers(saAnswers)
                    End If
                Case Else
                    LoadChild(xml)
            End Select
        Next
    End Sub

    Public Overrides ReadOnly Property TPQuestionType() As eQuestionType
        Get
            Return eQuestionType.FillBlank
        End Get
    End Property
    Public Sub New(oParent As TPSession)
        MyBase.New(oParent)
    End Sub

    ''' <summary>
    ''' Substring match that is case-sensitive whatever CaseSensitive says, so "cat" lists a
    ''' participant who answered "concatenate" but not one who answered "Cat".
    ''' </summary>
    Public Function GetResponderList(Response As String) As List(Of TPParticipant)
        Dim oList As New List(Of TPParticipant)
        Dim oResp As TPResponse
        For Each oResp In Me.oResponses.Values
            If oResp.Response.Contains(Response) Then
                oList.Add(oResp.Participant)
            End If
        Next
        Return oList
    End Function

    ''' <summary>
    ''' Keeps one response per device: a repeat answer overwrites the text and time of the existing
    ''' TPResponse and returns it. Asked is set even when the device is then turned away.
    ''' </summary>
    Public Overrides Function AddResponse(DeviceID As String, Response As String, TimeStamp As Date) As TPResponse
        Me.Asked = True
        ' Leading zeros are dropped so "0042" and "42" refer to the same device and participant.
        DeviceID = Common.LTrimZeros(DeviceID)
        If Me.oResponses.ContainsKey(DeviceID) Then
            Dim tpResp As TPResponse = Me.oResponses(DeviceID)
            tpResp.Response = Response
            tpResp.Time = TimeStamp
            Return Me.oResponses(DeviceID)
        End If

        If Not Me.Parent.ParticipantList.oParticipantLookup.ContainsKey(DeviceID) Then
            If Me.Parent.AcceptNewDevices Then
                Call Me.Parent.ParticipantList.InternalAddParticipant(DeviceID)
            Else
                ' An unknown device is refused when the session doesn't accept new devices, and
                ' the caller gets Nothing.
                Return Nothing
            End If
        End If

        Dim tp As New TPResponse
        tp.Participant = Me.Parent.ParticipantList.Participants(DeviceID)
        tp.Question = Me
        tp.Response = Response
        ' The response is filed under this question's Key in the participant's responses as well
        ' as under the device in this question's responses; both lookups rely on that.
        tp.Participant.oResponses.Add(Key, tp)
        tp.Time = TimeStamp
        Me.oResponses.Add(DeviceID, tp)
        Return tp
    End Function
    ''' <summary>
    ''' Sorts every response into just two bars, matching a keyword and everything else, so the
    ''' report shows how many answered with a keyword at all.
    ''' </summary>
    Public Overrides Function GetReportResults() As TPResults
        Dim iCount As Integer = 1
        Dim ans As TPAnswer

        Dim sOther As String = DISPLAYTEXT("Other")

        Dim oKeywordTexts As New SortedList(Of String, String)
        For Each ans In Me.oAnswers
            ' Keys are upper-cased so the case-insensitive branch below can look up UCase of the
            ' response.
            oKeywordTexts.Add(UCase(ans.Text), ans.Text)
        Next

        Dim Response As TPResponse
        Dim e_results As New TPResults

        e_results.Results.Add(UCase(DISPLAYTEXT("Keywords")), New TPResult(DISPLAYTEXT("Keywords")))
        e_results.UnsortedResults.Add(e_results.Results(UCase(DISPLAYTEXT("Keywords"))))

        e_results.Results.Add(UCase(sOther), New TPResult(sOther))
        e_results.UnsortedResults.Add(e_results.Results(UCase(sOther)))

        For Each Response In Me.oResponses.Values
            Dim objResult As TPResult
            If CaseSensitive Then
                If Not oKeywordTexts.ContainsKey(Response.Response) Then
                    ' The code treats unsorted slot 0 as the keyword bar and slot 1 as the other
                    ' bar, as created above.
                    objResult = e_results.oUnSortedResults(1)
                    objResult.Count += 1
                Else
                    objResult = e_results.oUnSortedResults(0)
                    objResult.Count += 1
                End If
            Else
                If Not oKeywordTexts.ContainsKey(UCase(Response.Response)) Then
                    objResult = e_results.oUnSortedResults(1)
                    objResult.Count += 1
                Else
                    objResult = e_results.oUnSortedResults(0)
                    objResult.Count += 1
                End If
            End If
        Next
        If Me.IncludeNonResponders Then
            e_results.Denominator = Me.Parent.ParticipantList.Count
        Else
            e_results.Denominator = Me.oResponses.Count
        End If

        Return e_results
    End Function
    ''' <summary>
    ''' Groups identical response texts; without CaseSensitive the key is the upper-case text and
    ''' the shown name comes from the first response seen in that group, so "Red" and "RED" share
    ''' one bar.
    ''' </summary>
    Public Overrides Function GetResults() As TPResults
        Dim iCount As Integer = 1

        Dim Response As TPResponse
        Dim e_results As New TPResults
        For Each Response In Me.oResponses.Values
            If CaseSensitive Then
                If Not e_results.oResults.ContainsKey(Response.Response) Then
                    e_results.oResults.Add(Response.Response, New TPResult(Response.Response))
                End If
                Dim tp_res As TPResult = e_results.Results(Response.Response)
                tp_res.Count += 1
            Else
                If Not e_results.oResults.ContainsKey(UCase(Response.Response)) Then
                    e_results.oResults.Add(UCase(Response.Response), New TPResult(Response.Response))
                End If
                Dim tp_res As TPResult = e_results.Results(UCase(Response.Response))
                tp_res.Count += 1
            End If
        Next

        If Me.IncludeNonResponders Then
            e_results.Denominator = Me.Parent.ParticipantList.Count
        Else
            e_results.Denominator = Me.oResponses.Count
        End If
        ' The raw groups are trimmed to the largest five, the fifth being "Other", before
        ' returning.
        FixResults(e_results)
        Return e_results
    End Function
    ''' <summary>
    ''' Reorders the groups by count, highest first, and when there are more than iMax either drops
    ''' the extra groups or, by default, folds them into one "Other" group. The rebuilt dictionary
    ''' is keyed by result name and each result is also appended to the unsorted list.
    ''' </summary>
    Private Sub FixResults(oResults As TPResults, Optional iMax As Integer = 5, Optional bShowOthers As Boolean = True)
        Dim r As TPResult
        Dim Results2 As New SortedList(Of String, TPResult)
        For Each r In oResults.oResults.Values
            ' need to pad with 0s since "10" sorts before "2" but after "1" but high results first
            Results2.Add(CType((9999999 - r.Count), String).PadLeft(7, "0"c) + r.Name, r)
        Next

        If Results2.Count > iMax Then
            If bShowOthers = False Then
                While Results2.Count > iMax
                    Results2.RemoveAt(iMax)
                End While
            Else
                Dim iOthers As Integer = 0
                ' With the default iMax of 5 and seven groups counted 5, 4, 3, 3, 2, 1 and 1, slot
                ' 4 is removed three times, keeping four groups and summing 2+1+1 into an "Other"
                ' count of 4.
                While Results2.Count > iMax - 1
                    iOthers += Results2.Values(iMax - 1).Count
                    Results2.RemoveAt(iMax - 1)
                End While
                r = New TPResult(DISPLAYTEXT("Other"))
                r.Count = iOthers
                Results2.Add(r.Name, r)
            End If
        End If

        oResults.oResults.Clear()

        For Each r In Results2.Values
            oResults.oResults.Add(r.Name, r)
            oResults.oUnSortedResults.Add(r)
        Next

        Results2.Clear()
    End Sub
    ''' <summary>
    ''' Counts only participants in oList who answered this question, grouped as in the
    ''' parameterless overload, and with no trimming into "Other".
    ''' </summary>
    Public Overrides Function GetResults(oList As System.Collections.Generic.ICollection(Of TurningPoint.TPSessionLibrary.TPParticipant)) As TurningPoint.TPSessionLibrary.TPResults
        Dim iCount As Integer = 1

        Dim oPart As TPParticipant
        Dim Response As TPResponse
        Dim e_results As New TPResults
        Dim iResp As Integer = 0
        For Each oPart In oList
            If oPart.oResponses.ContainsKey(Key) Then
                Response = oPart.oResponses.Item(Key)
                If CaseSensitive Then
                    If Not e_results.oResults.ContainsKey(Response.Response) Then
                        e_results.oResults.Add(Response.Response, New TPResult(Response.Response))
                    End If
                    Dim tp_res As TPResult = e_results.Results(Response.Response)
                    tp_res.Count += 1
                Else
                    If Not e_results.oResults.ContainsKey(UCase(Response.Response)) Then
                        e_results.oResults.Add(UCase(Response.Response), New TPResult(Response.Response))
                    End If
                    Dim tp_res As TPResult = e_results.Results(UCase(Response.Response))
                    tp_res.Count += 1
                End If
                iResp += 1
            End If
        Next

        If Me.IncludeNonResponders Then
            e_results.Denominator = oList.Count
        Else
            ' With nonresponders excluded, the denominator is all of this question's responses,
            ' not just those from oList.
            e_results.Denominator = Me.oResponses.Count
        End If

        Return e_results
    End Function
    ''' <summary>
    ''' Tries three steps in order: with no keywords the keyword setting alone scores every
    ''' response; with NoValue nothing is scored; otherwise the first keyword equal to the response
    ''' decides and no match is Incorrect.
    ''' </summary>
    Public Overrides Function Score(Response As TurningPoint.TPSessionLibrary.TPResponse) As Double
        Dim ans As TPAnswer
        If Me.oAnswers.Count = 0 Then
            ' first if there are no answers..then we just reply on the keyword options
            Select Case Me.ScoringInfo.KeywordValueType
                Case eValueType.Correct
                    Response.State = eValueType.Correct
                    Response.Points = Me.ScoringInfo.Correct
                Case eValueType.Incorrect
                    Response.State = eValueType.Incorrect
                    Response.Points = Me.ScoringInfo.Incorrect
                Case eValueType.NoValue
                    Response.State = eValueType.NoValue
                    Response.Points = 0
                Case eValueType.Value
                    Response.Points = Me.ScoringInfo.KeywordValue
                    If Response.Points > 0 Then
                        Response.State = eValueType.Correct
                    Else
                        Response.State = eValueType.Incorrect
                    End If
                Case Else
                    Response.State = eValueType.NoValue
                    Response.Points = 0
            End Select
            Return Response.Points
        End If

        If Me.ScoringInfo.KeywordValueType = eValueType.NoValue Then
            Response.State = eValueType.NoValue
            Response.Points = 0
            Return Response.Points
        End If

        For Each ans In Me.oAnswers
            ' The third argument is ignoreCase, so with CaseSensitive off "paris" matches the
            ' keyword "Paris".
            If String.Compare(ans.Text, Response.Response, Not CaseSensitive) = 0 Then
                Select Case Me.ScoringInfo.KeywordValueType
                    Case eValueType.Correct
                        Response.Points = Me.ScoringInfo.Correct
                        Response.State = eValueType.Correct
                    Case eValueType.Incorrect
                        Response.Points = Me.ScoringInfo.Incorrect
                        Response.State = eValueType.Incorrect
                    Case eValueType.Value
                        ' Points come from the KeywordValue member, not from
                        ' ScoringInfo.KeywordValue as in the no-keyword branch above.
                        Response.Points = CDbl(Me.KeywordValue)
                        If Response.Points > 0 Then
                            Response.State = eValueType.Correct
                        Else
                            Response.State = eValueType.Incorrect
                        End If
                End Select

                Return Response.Points
            End If
        Next
        Response.State = eValueType.Incorrect
        Response.Points = Me.ScoringInfo.Incorrect
        Return Response.Points

    End Function

#Region "Answer Functions"
    Public Overrides ReadOnly Property Answers As IEnumerable(Of TPAnswer)
        Get
            Return oAnswers
        End Get
    End Property
    Public Overrides ReadOnly Property Answers(Index As Integer) As TPAnswer
        Get
            ' Returns Nothing for an out-of-range index rather than throwing; MoveAnswer relies on
            ' this.
            If Index < 0 OrElse Index >= Me.oAnswers.Count Then Return Nothing
            Return Me.oAnswers.Item(Index)
        End Get
    End Property
    Public Overrides ReadOnly Property AnswerCount As Integer
        Get
            Return Me.oAnswers.Count
        End Get
    End Property
    Public Overrides Sub AddAnswer(sAnswer As String, Optional valueType As eValueType = eValueType.NoValue, Optional Points As Double = 0)
        Dim ans As New TPAnswer(Me, sAnswer)
        ans.Points = Points
        ans.ValueType = valueType
        Me.oAnswers.Add(ans)
    End Sub
    Public Overrides Sub RemoveAnswer(ByVal Index As Integer)
        ' List.RemoveAt throws ArgumentOutOfRangeException for a bad index.
        Me.oAnswers.RemoveAt(Index)
    End Sub
    Public Overrides Sub ClearAnswers()
        Me.oAnswers.Clear()
    End Sub
    ''' <summary>
    ''' NewIndex is checked against the shortened list, so with three keywords moving 0 to 2 finds
    ''' only two left and appends the keyword at the end; any out-of-range NewIndex also appends.
    ''' </summary>
    Public Overrides Sub MoveAnswer(ByVal OldIndex As Integer, ByVal NewIndex As Integer)
        Dim obj As TPAnswer
        obj = Me.Answers(OldIndex)
        If (obj Is Nothing) Then Exit Sub
        Me.oAnswers.RemoveAt(OldIndex)
        If NewIndex >= 0 AndAlso NewIndex < Me.oAnswers.Count Then
            Me.oAnswers.Insert(NewIndex, obj)
        Else
            Me.oAnswers.Add(obj)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the whole keyword list; each new TPAnswer is made with its text only, without
    ''' setting Points or ValueType, and Nothing leaves the list empty.
    ''' </summary>
    Public Overrides Sub SetAnswers(ByVal saAnswers() As String)
        Me.oAnswers.Clear()
        If Not saAnswers Is Nothing Then
            For Each strAnswer As String In saAnswers
                Me.oAnswers.Add(New TPAnswer(Me, strAnswer))
            Next
        End If
    End Sub
#End Region

End Class
End Namespace
