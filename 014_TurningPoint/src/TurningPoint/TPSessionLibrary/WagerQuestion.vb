Namespace TurningPoint.TPSessionLibrary
''' <summary>
''' Question whose answer sets the share of points a participant stakes. Score() sets each
''' participant's Wager and Parent.ActiveWager; the responses themselves earn no points.
''' </summary>
Public Class WagerQuestion
    Inherits TPQuestion

    Friend oAnswers As List(Of TPAnswer)
#Region "New"

    ''' <summary>
    ''' Constructor. 
    ''' </summary>
    ''' <param name="oParent">Required session parent.</param>
    ''' <remarks>Do not call this constructor - Not for general use.
    ''' Use <see cref="TPSession.GetNewQuestion">Parent.GetNewQuestion</see>
    ''' to create instances of this class.</remarks>
    Public Sub New(ByVal oParent As TPSession)
        MyBase.New(oParent)
        oAnswers = New List(Of TPAnswer)
    End Sub

#End Region

#Region "Properties"

    Public Overrides ReadOnly Property Answers() As System.Collections.Generic.IEnumerable(Of TPAnswer)
        Get
            Return oAnswers
        End Get
    End Property
    ''' <summary>
    ''' Gets a single TPAnswer of the question.
    ''' </summary>
    ''' <param name="Index">The index of the answer. Index is 0-based.</param>
    ''' <returns>
    ''' A <see cref="TPAnswer">TPAnswer</see><para/>
    ''' Nothing if Index is invalid.
    ''' </returns>
    Public Overrides ReadOnly Property Answers(ByVal Index As Integer) As TPAnswer
        Get
            ' An out-of-range index gives Nothing rather than an exception. MoveAnswer relies on
            ' this.
            If Index < 0 OrElse Index >= oAnswers.Count Then Return Nothing
            Return oAnswers(Index)
        End Get
    End Property
    ''' <summary>
    ''' Gets the number of answers in the question.
    ''' </summary>
    ''' <returns>Integer - Answers.Count</returns>
    ''' <remarks>Answer count.</remarks>
    Public Overrides ReadOnly Property AnswerCount() As Integer
        Get
            Return oAnswers.Count
        End Get
    End Property

#End Region
#Region "Methods"
#Region "Answer Management"

    ''' <summary>
    ''' Adds an answer to the Questions.Answers collection.
    ''' </summary>
    ''' <param name="sAnswer">
    ''' Answer to be added to the collection.
    ''' </param>
    ''' <param name="valueType">Value type of the answer.</param>
    ''' <param name="Points">Points of the answer.</param>
    ''' <remarks>
    ''' Creates a new TPAnswer and adds it to the collection.
    ''' </remarks>
    Public Overrides Sub AddAnswer(ByVal sAnswer As String, Optional ByVal valueType As eValueType = eValueType.NoValue, Optional ByVal Points As Double = 0)
        Dim oNewAnswer As New TPAnswer(Me, sAnswer)
        oNewAnswer.Points = Points
        oNewAnswer.ValueType = valueType
        oAnswers.Add(oNewAnswer)
    End Sub
    ''' <summary>
    ''' Removes a single answer from the collection of answers.
    ''' </summary>
    ''' <param name="Index">The index of the answer to be removed. Index is 0-based.</param>
    Public Overrides Sub RemoveAnswer(ByVal Index As Integer)
        oAnswers.RemoveAt(Index)
    End Sub
    ''' <summary>
    ''' Clears all answers.
    ''' </summary>
    ''' <remarks>
    ''' Removes all answers from the question. <para/>
    ''' Must clear all answers before adding new answers. Otherwise
    ''' the new answers will be added to the existing collection.
    ''' </remarks>
    Public Overrides Sub ClearAnswers()
        oAnswers.Clear()
    End Sub

    ''' <summary>
    ''' Determines which answer a bullet response a choice represents.
    ''' </summary>
    ''' <param name="Response">The response (bullet) of a Participant.</param>
    ''' <returns>
    ''' A TPAnswer if the Response is valid, otherwise returns Nothing.
    ''' </returns>
    Public Overrides Function AnswerLookup(ByVal Response As Integer) As TPAnswer
        ' When bullets start at 1, this maps the key to a 0-based index: key 1 gives 0, key 9
        ' gives 8, and key 0 gives 9 (the tenth answer). Zero-based bullets are used as given.
        If BulletStyle <> eBulletStyle.Zero Then Response = (Response + 9) Mod 10
        If Response < 0 Or Response >= oAnswers.Count Then Return Nothing
        Return oAnswers(Response)
    End Function

    Public Overrides Sub MoveAnswer(ByVal OldIndex As Integer, ByVal NewIndex As Integer)
        Dim oAnswer As TPAnswer = Answers(OldIndex)
        If oAnswer Is Nothing Then Exit Sub

        ' Removing first shortens the list, so NewIndex is checked against the shorter list. For
        ' example, with 3 answers, moving 0 to 2 leaves only 2 answers, so the moved answer is
        ' appended and ends up last. Any out-of-range NewIndex, including a negative one, appends.
        oAnswers.RemoveAt(OldIndex)
        If NewIndex >= 0 AndAlso NewIndex < oAnswers.Count Then
            oAnswers.Insert(NewIndex, oAnswer)
        Else
            oAnswers.Add(oAnswer)
        End If
    End Sub
    ''' <summary>
    ''' Sets the answers of a wager question.
    ''' </summary>
    ''' <param name="saAnswers">List of answers.</param>
    ''' <remarks>
    ''' Clears the existing answers. If SetAnswers was passed Nothing or an empty
    ''' array, the answers will remain empty. If the array contained empty 
    ''' strings, ""-answers will be added.
    ''' </remarks>
    Public Overrides Sub SetAnswers(ByVal saAnswers() As String)
        ' Clearing comes first, so Nothing leaves the question with no answers. Answers added here
        ' keep their default value type and points.
        oAnswers.Clear()
        If saAnswers Is Nothing Then Exit Sub

        For Each scur As String In saAnswers
            oAnswers.Add(New TPAnswer(Me, scur))
        Next
    End Sub
#End Region
#Region "File I/O"

    ''' <summary>
    ''' Saves the question values to an xml node.
    ''' </summary>
    ''' <param name="oNode">The affected node.</param>
    ''' <remarks>
    ''' Saves the base question attributes and children, the answers with
    ''' their values, text and alias, and the responses.
    ''' </remarks>
    Public Overrides Sub Save(ByVal oNode As System.Xml.XmlElement)
        SaveAttributes(oNode)

        ' Written as a Boolean string; Load reads it back through Common.ReadBoolean.
        oNode.SetAttribute("zerobased", BulletStyle = eBulletStyle.Zero)
        ' Always 1, so a reload sets ResponseLength to 1.
        oNode.SetAttribute("multiresponse", 1)

        SaveChildren(oNode)

        Dim oAnswer As TPAnswer
        Dim oEAnswers As Xml.XmlElement = oNode.OwnerDocument.CreateElement("answers")
        oNode.AppendChild(oEAnswers)
        oEAnswers.SetAttribute("count", oAnswers.Count)

        Dim oEAnswer As Xml.XmlElement
        Dim oEEmt As Xml.XmlElement
        For Each oAnswer In Answers
            oEAnswer = oNode.OwnerDocument.CreateElement("answer")
            oEAnswer.SetAttribute("value", oAnswer.Value)

            oEEmt = oNode.OwnerDocument.CreateElement("text")
            oEEmt.InnerText = oAnswer.Text
            oEAnswer.AppendChild(oEEmt)

            oEEmt = oNode.OwnerDocument.CreateElement("alias")
            oEEmt.InnerText = oAnswer.TextAlias
            oEAnswer.AppendChild(oEEmt)

            oEAnswers.AppendChild(oEAnswer)
        Next

        SaveResponses(oNode)
    End Sub

    ''' <summary>
    ''' Loads a question from an xml node.
    ''' </summary>
    ''' <param name="oNode">The affected node.</param>
    ''' <remarks>
    ''' Loads the base question attributes and children, and the answers
    ''' with their values, text and alias.
    ''' </remarks>
    Public Overrides Sub Load(ByVal oNode As System.Xml.XmlNode)
        Dim oNAttr As Xml.XmlNode
        Dim oNEmt As Xml.XmlNode
        Dim oInput As Xml.XmlElement
        Dim oAnswer As TPAnswer

        For Each oNAttr In oNode.Attributes
            Select Case LCase(oNAttr.Name)
                Case "multiresponse"
                    ' CInt throws if the value is not numeric.
                    ResponseLength = CInt(oNAttr.Value)

                Case "zerobased"
                    If Common.ReadBoolean(oNAttr.Value) Then
                        BulletStyle = eBulletStyle.Zero
                    Else
                        BulletStyle = eBulletStyle.Normal
                    End If
                Case Else
                    LoadAttribute(oNAttr)
            End Select
        Next

        For Each oNEmt In oNode.ChildNodes
            Select Case LCase(oNEmt.Name)
                Case "answers"
                    For Each oInput In oNEmt.ChildNodes
                        ' Each answer element needs text and alias children and a value attribute.
                        ' If one is missing, Item(0) or Attributes("value") is Nothing and the
                        ' load throws. Loaded answers are appended to any already present.
                        oAnswer = New TPAnswer(Me, oInput.GetElementsByTagName("text").Item(0).InnerText)
                        oAnswer.TextAlias = oInput.GetElementsByTagName("alias").Item(0).InnerText

                        Select Case LCase(oInput.Attributes("value").Value)
                            Case "no value", ""
                                oAnswer.ValueType = eValueType.NoValue
                            Case "correct"
                                oAnswer.ValueType = eValueType.Correct
                            Case "incorrect"
                                oAnswer.ValueType = eValueType.Incorrect
                            Case Else
                                ' Any other value is read as points. CDbl throws if it is not
                                ' numeric, and ValueType keeps its default.
                                oAnswer.Points = CDbl(oInput.Attributes("value").Value)
                        End Select
                        oAnswers.Add(oAnswer)
                    Next

                Case Else
                    LoadChild(oNEmt)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Sets the wager of each participant from the responses.
    ''' </summary>
    ''' <remarks>
    ''' Participants without a response get a wager of 0. Sets ActiveWager True.
    ''' </remarks>
    Public Overrides Sub Score()
        bScored = True
        Parent.ActiveWager = True

        Dim oResponse As TPResponse
        Dim nValue As Integer
        For Each oParticipant As TPParticipant In Parent.ParticipantList.Participants
            oResponse = oResponses(oParticipant.DeviceID)
            If oResponse Is Nothing Then
                ' Participants without a response get 0, so an earlier wager does not carry over.
                oParticipant.Wager = 0
            Else
                nValue = 0
                ' With zero-based bullets the key is shifted up by one: key 1 stakes 0.25, key 2
                ' stakes 0.5, key 3 stakes 0.75 and key 4 stakes the full 1. Key 0 and any other
                ' value stake nothing.
                nValue = CInt(oResponse.Response) + If(BulletStyle = eBulletStyle.Zero, 1, 0)
                Select Case nValue
                    Case 2
                        oParticipant.Wager = 0.25
                    Case 3
                        oParticipant.Wager = 0.5
                    Case 4
                        oParticipant.Wager = 0.75
                    Case 5
                        oParticipant.Wager = 1
                    Case Else
                        oParticipant.Wager = 0
                End Select

                ' Resets the response's points to 0.
                Score(oResponse)
            End If
        Next
    End Sub

#End Region
#Region "Response Management"
    ''' <summary>
    ''' Adds a response to the question.
    ''' </summary>
    ''' <param name="DeviceID">The Device serial number.</param>
    ''' <param name="Response">The response.</param>
    ''' <param name="TimeStamp">The time the response is first recorded.</param>
    ''' <returns>
    ''' A <see cref="TPResponse">TPResponse</see>. Returns Nothing if the response 
    ''' is invalid or the system fails to create the response. 
    ''' </returns>
    ''' <remarks>
    ''' Creates the response object, or updates the existing response of the
    ''' device. Returns Nothing on a bad response. Adds the response to
    ''' the parent Participant and Question.
    ''' </remarks>
    Public Overrides Function AddResponse(ByVal DeviceID As String,
                                          ByVal Response As String, ByVal TimeStamp As Date) As TPResponse
        ' Responses outside Valid are dropped before any participant is created.
        If Not Valid.Contains(Response) Then Return Nothing

        Dim oResponse As TPResponse

        ' If the device has already answered, its response and time are overwritten in place. The
        ' response is not added to the participant a second time.
        If oResponses.ContainsKey(DeviceID) Then
            oResponse = oResponses(DeviceID)
            oResponse.Response = Response
            oResponse.Time = TimeStamp
            Return oResponse
        End If

        oResponse = New TPResponse
        oResponse.Participant = Parent.ParticipantList.CheckAddParticipant(DeviceID)
        ' If no participant is returned for the device, nothing is stored, so the question and
        ' participant collections stay in step.
        If oResponse.Participant Is Nothing Then Return Nothing
        oResponse.Question = Me
        oResponse.Response = Response
        oResponse.Time = TimeStamp
        oResponses.Add(DeviceID, oResponse)
        ' The participant's collection is keyed by this question's Key; the question's collection
        ' is keyed by device ID.
        oResponse.Participant.oResponses.Add(Key, oResponse)
        Return oResponse
    End Function

    ''' <summary>
    ''' Gets the results of the question.
    ''' </summary>
    ''' <returns><see cref="TPResults">TPResults</see></returns>
    Public Overloads Overrides Function GetResults() As TPResults
        Dim iIndex As Integer
        ' Eleven slots, 0 to 10. A single-character response is converted to its digit and used as
        ' the index. Longer responses are not counted.
        Dim nCount(10) As Integer
        For Each oResponse As TPResponse In oResponses.Values
            If oResponse.Response.Length = 1 Then nCount(oResponse.Response) += 1
        Next

        Dim oResult As TPResult
        Dim oResults As New TPResults
        oResults.Title = Text
        oResults.Denominator = oResponses.Count
        For iIndex = 0 To Valid.Length - 1
            If Not Answers Is Nothing AndAlso oAnswers.Count > iIndex Then
                oResult = New TPResult(oAnswers(iIndex).Text)
            Else
                oResult = New TPResult(iIndex)
            End If

            ' For bullets starting at 1, row 0 counts key 1, row 8 counts key 9, and row 9 counts
            ' key 0.
            If BulletStyle = eBulletStyle.Zero Then
                oResult.Count = nCount(iIndex)
            ElseIf iIndex = 9 Then
                oResult.Count = nCount(0)
            Else
                oResult.Count = nCount(iIndex + 1)
            End If

            oResults.oResults.Add(oResult.Name & Valid(iIndex), oResult)
            oResults.oUnSortedResults.Add(oResult)
        Next
        ' This replaces the denominator set above. With IncludeNonResponders it is the whole
        ' participant count; otherwise it is the number of responses.
        oResults.Denominator = If(IncludeNonResponders, Parent.ParticipantList.Count, oResponses.Count)
        Return oResults
    End Function

    ''' <summary>
    ''' Gets the results of the question.
    ''' </summary>
    ''' <param name="oList">Collection of participants.</param>
    ''' <returns><see cref="TPResults">TPResults</see></returns>
    ''' <remarks>
    ''' Returns Nothing.
    ''' </remarks>
    Public Overloads Overrides Function GetResults(ByVal oList As System.Collections.Generic.ICollection(Of TPParticipant)) As TPResults
        Return Nothing
    End Function

    ''' <summary>
    ''' Calculates the score for a response.
    ''' </summary>
    ''' <param name="Response">A valid, existing <see cref="TPResponse">TPResponse</see>.</param>
    ''' <returns>Double - Response.Points</returns>
    ''' <remarks>
    ''' Resets a response's points to 0.0.
    ''' </remarks>
    Public Overrides Function Score(ByVal Response As TPResponse) As Double
        Response.Points = 0
        Return Response.Points
    End Function
#End Region
#End Region

#Region "TPQuestionTypes"

    ''' <summary>
    ''' Type of question, <see cref="eQuestionType">eQuestionType</see>
    ''' </summary>
    ''' <value>Wager</value>
    ''' <returns>eQuestionType.Wager</returns>
    ''' <remarks>
    ''' Always returns eQuestionType.Wager.<para/>
    ''' Read-only property.
    ''' </remarks>
    Public Overrides ReadOnly Property TPQuestionType() As eQuestionType
        Get
            Return eQuestionType.Wager
        End Get
    End Property

#End Region

End Class

End Namespace
