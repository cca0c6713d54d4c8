' Holds a matching question as two parallel lists: the answers and one match text per answer,
' where each answer's MatchIndex gives the 1-based position of its match, or -1 for none. Adding,
' removing, moving and clearing answers change both lists at the same position so they stay in
' step. Save and Load store each answer with its match text and keep the MatchIndex values in a
' semicolon-separated keywords element. Device input reaches AddResponse under a one-slot
' semaphore and is cut to one character per answer. Score then checks each character against the
' MatchIndex at its position, and the GetResults methods count responses by how many good matches
' they have.
Imports System.ComponentModel
Imports System.Xml

Namespace TurningPoint.TPSessionLibrary
    Public Class MatchingQuestion
        Inherits TPQuestion

        ''' <summary>
        ''' Match texts, one for each answer at the same 0-based position; Matches(Index) reads them
        ''' 1-based, so entry 0 here is Matches(1).
        ''' </summary>
        Private oMatches As New List(Of String)
        ''' <summary>
        ''' Answers in display order; each answer's MatchIndex is a 1-based position in oMatches, or
        ''' -1 when unset.
        ''' </summary>
        Friend oAnswers As New List(Of TPAnswer)
        ''' <summary>
        ''' Initial and maximum count are both 1, so this works as a lock that lets one AddResponse
        ''' call at a time change the response lists.
        ''' </summary>
        Private oResponseLock As New Threading.Semaphore(1, 1)

        Public Sub New(ByVal oParent As TPSession)
            MyBase.New(oParent)
        End Sub

        ''' <summary>
        ''' Writes attributes, base children, a keywords element and an answers element, then the
        ''' responses. The keywords element is appended before the answers but filled after the
        ''' loop, because its text is built from each answer's MatchIndex as the answers are
        ''' written.
        ''' </summary>
        Public Overrides Sub Save(ByVal oNode As XmlElement)
            Dim Index As Integer
            Dim oAnswer As TPAnswer
            Dim oElement As XmlElement
            Dim oMatch As XmlElement
            Dim oTextElement As XmlElement
            ' Sized to the answer count; with no answers this is an empty array and the keywords
            ' text is empty.
            Dim sKeys(oAnswers.Count - 1) As String
            Dim oKeywords As XmlElement

            SaveAttributes(oNode)
            oNode.SetAttribute("zerobased", BulletStyle = eBulletStyle.Zero)

            oNode.SetAttribute("multiresponse", ResponseLength)

            SaveChildren(oNode)

            oKeywords = oNode.OwnerDocument.CreateElement("keywords")
            oNode.AppendChild(oKeywords)

            oElement = oNode.OwnerDocument.CreateElement("answers")
            oNode.AppendChild(oElement)
            oElement.SetAttribute("count", oAnswers.Count)

            Index = 0
            For Each oAnswer In Answers
                oTextElement = oNode.OwnerDocument.CreateElement("answer")
                oTextElement.SetAttribute("value", oAnswer.Value)
                oMatch = oNode.OwnerDocument.CreateElement("text")
                oMatch.InnerText = oAnswer.Text
                oTextElement.AppendChild(oMatch)
                oMatch = oNode.OwnerDocument.CreateElement("alias")
                oMatch.InnerText = oAnswer.TextAlias
                oTextElement.AppendChild(oMatch)

                oMatch = oNode.OwnerDocument.CreateElement("match")
                ' Matches is 1-based, hence Index + 1; a missing entry gives an empty string
                ' instead of an error.
                oMatch.InnerText = Matches(Index + 1)
                oTextElement.AppendChild(oMatch)

                ' Example: answers with MatchIndex 2, -1 and 1 give the keywords text "2;-1;1".
                sKeys(Index) = oAnswer.MatchIndex

                Index += 1

                oElement.AppendChild(oTextElement)
            Next

            oKeywords.InnerText = Join(sKeys, ";")

            SaveResponses(oNode)
        End Sub

        ''' <summary>
        ''' Reads what Save writes. Answers and matches are appended to the current lists, and
        ''' MatchIndex values are applied only after all children are read, since the keywords
        ''' element can come before the answers.
        ''' </summary>
        Public Overrides Sub Load(ByVal oNode As XmlNode)
            Dim Index As Integer
            Dim oChild As XmlNode
            Dim oAttribute As XmlNode
            Dim sKeywords As String = ""
            Dim saKeywords() As String
            Dim oAnswer As TPAnswer
            Dim e As XmlElement

            For Each oAttribute In oNode.Attributes
                Select Case LCase(oAttribute.Name)
                    Case "multiresponse"
                        ResponseLength = oAttribute.Value
                    Case "zerobased"
                        If Common.ReadBoolean(oAttribute.Value) Then
                            BulletStyle = eBulletStyle.Zero
                        Else
                            BulletStyle = eBulletStyle.Normal
                        End If
                    Case Else
                        LoadAttribute(oAttribute)
                End Select
            Next
            For Each oChild In oNode.ChildNodes
                Select Case LCase(oChild.Name)
                    Case "answers"
                        ' Each child of answers is cast to XmlElement and must hold text, alias
                        ' and match elements and a value attribute.
                        For Each e In oChild.ChildNodes
                            oAnswer = New TPAnswer(Me, e.GetElementsByTagName("text").Item(0).InnerText)

                            oAnswer.TextAlias = e.GetElementsByTagName("alias").Item(0).InnerText

                            oMatches.Add(e.GetElementsByTagName("match").Item(0).InnerText)

                            ' Known words set the value type; any other text, such as a number,
                            ' goes into Points and the value type stays as the new answer has it.
                            Select Case LCase(e.Attributes.Item("value").Value)
                                Case "no value", ""
                                    oAnswer.ValueType = eValueType.NoValue
                                Case "correct"
                                    oAnswer.ValueType = eValueType.Correct
                                Case "incorrect"
                                    oAnswer.ValueType = eValueType.Incorrect
                                Case Else
                                    oAnswer.Points = e.Attributes.Item("value").Value
                            End Select

                            oAnswers.Add(oAnswer)
                        Next
                    Case "keywords"
                        sKeywords = oChild.InnerText
                    Case Else
                        LoadChild(oChild)
                End Select
            Next

            ' Keywords are matched to answers by position. Example: "2;;1" with three answers
            ' gives MatchIndex 2, -1 and 1. Entries beyond the answer count are ignored, and with
            ' no keywords element Split returns one empty entry, so the first answer gets -1.
            saKeywords = Split(sKeywords, ";")

            For Index = 0 To saKeywords.Length - 1
                If Index < oAnswers.Count Then
                    If saKeywords(Index) = "" Then
                        oAnswers(Index).MatchIndex = -1
                    Else
                        ' Val reads the leading number, so a non-numeric entry becomes 0.
                        oAnswers(Index).MatchIndex = CInt(Val(saKeywords(Index)))
                    End If
                End If
            Next
        End Sub

        Public Overrides ReadOnly Property Answers() As System.Collections.Generic.IEnumerable(Of TPAnswer)

            Get
                Return oAnswers
            End Get
        End Property

        ''' <summary>
        ''' 0-based, unlike Matches; an index out of range returns Nothing instead of throwing.
        ''' </summary>
        Public Overrides ReadOnly Property Answers(ByVal Index As Integer) As TPAnswer

            Get
                If Index < 0 OrElse Index >= oAnswers.Count Then
                    Return Nothing
                Else
                    Return oAnswers.Item(Index)
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property AnswerCount() As Integer

            Get
                Return oAnswers.Count
            End Get
        End Property

        ''' <summary>
        ''' An empty match is added so oMatches stays the same length as oAnswers.
        ''' </summary>
        Public Overloads Overrides Sub AddAnswer(ByVal sAnswer As String, Optional ByVal valueType As eValueType = eValueType.NoValue, Optional ByVal Points As Double = 0)
            Dim oAnswer As New TPAnswer(Me, sAnswer)

            oAnswer.Points = Points
            oAnswer.ValueType = valueType
            oAnswers.Add(oAnswer)
            oMatches.Add("")
        End Sub

        Public ReadOnly Property Matches(ByVal Index As Integer) As String

            Get

                If Index < 1 OrElse Index > oMatches.Count Then
                    Return ""
                Else
                    Return oMatches.Item(Index - 1)
                End If
            End Get
        End Property
        Public ReadOnly Property Matches() As System.Collections.Generic.IEnumerable(Of String)

            Get
                Return oMatches
            End Get
        End Property


        Public ReadOnly Property MatchCount() As Integer

            Get
                Return oMatches.Count
            End Get
        End Property

        ''' <summary>
        ''' Index is 1-based. An index out of range changes nothing, not even the answer; otherwise
        ''' the text is stored and the given answer is pointed at that position.
        ''' </summary>
        Public Sub SetMatch(ByVal sText As String, ByVal Index As Integer, ByVal oAnswer As TPAnswer)

            If Index < 1 Then Exit Sub
            If Index > oMatches.Count Then Exit Sub

            oMatches.Item(Index - 1) = sText

            If oAnswer IsNot Nothing Then
                oAnswer.MatchIndex = Index
            End If
        End Sub
        ''' <summary>
        ''' Keeps the number of matches so the lists stay parallel; only the texts are blanked and
        ''' the MatchIndex of each answer is reset to -1.
        ''' </summary>
        Public Sub ClearMatches()
            Dim oAnswer As TPAnswer

            For Index As Integer = 0 To oMatches.Count - 1
                oMatches(Index) = ""
            Next

            For Each oAnswer In oAnswers
                oAnswer.MatchIndex = -1
            Next
        End Sub

        ''' <summary>
        ''' Removes the same position from both lists; List.RemoveAt throws for an index outside the
        ''' list.
        ''' </summary>
        Public Overrides Sub RemoveAnswer(ByVal Index As Integer)

            oAnswers.RemoveAt(Index)
            oMatches.RemoveAt(Index)
        End Sub

        Public Overrides Sub ClearAnswers()

            oAnswers.Clear()
            oMatches.Clear()
        End Sub
        ''' <summary>
        ''' Maps a keypad digit to a 0-based answer. Unless bullets are zero-based, (Response + 9)
        ''' Mod 10 turns 1 into 0, 2 into 1 and 0 into 9, so the tenth answer is keyed as 0.
        ''' </summary>
        Public Overrides Function AnswerLookup(ByVal Response As Integer) As TPAnswer

            If BulletStyle <> eBulletStyle.Zero Then
                Response = (Response + 9) Mod 10
            End If

            If Response < 0 Or Response >= oAnswers.Count Then
                Return Nothing
            Else
                Return oAnswers.Item(Response)
            End If
        End Function

        Public Overrides Sub MoveAnswer(ByVal OldIndex As Integer, ByVal NewIndex As Integer)
            ' The answer and its match are taken before removal, because RemoveAt shifts the later
            ' entries.
            Dim oAnswer As TPAnswer = Me.Answers(OldIndex)
            Dim sMatch As String = Matches(OldIndex + 1)

            If oAnswer Is Nothing Then Exit Sub

            oAnswers.RemoveAt(OldIndex)
            oMatches.RemoveAt(OldIndex)

            ' NewIndex is checked against the shortened list. Example: with four answers, moving 0
            ' to 3 leaves three, 3 is not below 3, so the answer is appended and ends up at
            ' position 3.
            If NewIndex >= 0 AndAlso NewIndex < oAnswers.Count Then
                oAnswers.Insert(NewIndex, oAnswer)
                oMatches.Insert(NewIndex, sMatch)
            Else
                oAnswers.Add(oAnswer)
                oMatches.Add(sMatch)
            End If
        End Sub
        ''' <summary>
        ''' Replaces all answers with new ones built from the strings, each paired with an empty
        ''' match; Nothing leaves the question with no answers.
        ''' </summary>
        Public Overrides Sub SetAnswers(ByVal saAnswers() As String)
            Dim sAnswer As String

            oAnswers.Clear()
            oMatches.Clear()

            If saAnswers IsNot Nothing Then
                For Each sAnswer In saAnswers
                    oAnswers.Add(New TPAnswer(Me, sAnswer))
                    oMatches.Add("")
                Next
            End If
        End Sub
        ''' <summary>
        ''' After the base copy, each source answer is added with its text, value type and points,
        ''' and its MatchIndex is copied onto the new answer.
        ''' </summary>
        Friend Overrides Sub CopyQuestion(ByVal oSource As TPQuestion)
            Dim oAnswer As TPAnswer
            Dim sMatch As String

            MyBase.CopyQuestion(oSource)

            ' DirectCast throws InvalidCastException if the source is not a MatchingQuestion.
            Dim oMQuestion As MatchingQuestion = DirectCast(oSource, MatchingQuestion)

            For Each oAnswer In oSource.Answers
                AddAnswer(oAnswer.Text, oAnswer.ValueType, oAnswer.Points)
                oAnswers(oAnswers.Count - 1).MatchIndex = oAnswer.MatchIndex
            Next
            ' Replaces the empty matches that AddAnswer added with the source matches.
            oMatches.RemoveRange(oMatches.Count - oMQuestion.AnswerCount, oMQuestion.AnswerCount)
            For Each sMatch In oMQuestion.Matches
                oMatches.Add(sMatch)
            Next
        End Sub
        ''' <summary>
        ''' Adds up the Points of every answer whatever its value type.
        ''' </summary>
        Public Overrides ReadOnly Property MaxPoints() As Double

            Get
                Dim oAnswer As TPAnswer
                Dim dMax As Double = 0

                For Each oAnswer In oAnswers
                    dMax += oAnswer.Points
                Next

                Return dMax
            End Get
        End Property

        Public Overrides ReadOnly Property TPQuestionType() As eQuestionType
            Get
                Return eQuestionType.Matching
            End Get
        End Property

        ''' <summary>
        ''' Records a device's keypad input. A Nothing response removes that device's response.
        ''' Otherwise only characters found in Valid are kept, an unknown device is added when the
        ''' session accepts new devices, and the kept characters extend the device's response.
        ''' </summary>
        Public Overrides Function AddResponse(ByVal DeviceID As String, ByVal Response As String, ByVal TimeStamp As System.DateTime) As TPResponse
            Static AllowRecurse As Boolean

            Asked = True

            If Not AllowRecurse Then
                AllowRecurse = True
            End If

            ' Passed through Common.LTrimZeros before it is used as the key for oResponses and the
            ' participant lookup.
            DeviceID = Common.LTrimZeros(DeviceID)

            '
            ' Responses from devices come in on different threads.
            ' to avoid race conditions we lock access to the response list
            oResponseLock.WaitOne()

            ' The empty Catch swallows any exception and execution falls through to the final
            ' Return Nothing; Finally releases the semaphore on every exit from the Try, early
            ' returns included.
            Try
                Dim Index As Integer
                Dim oResponse As TPResponse
                Dim sResponse As String = ""

                If Response Is Nothing Then
                    If oResponses.ContainsKey(DeviceID) Then
                        oResponse = oResponses(DeviceID)
                        oResponse.Remove()
                    End If
                    Return Nothing
                Else
                    ' Filtering comes before any lookup, so input with no accepted characters
                    ' creates no participant and leaves an existing response as it was.
                    For Index = 0 To Response.Length - 1
                        If Valid.Contains(Response(Index)) Then
                            sResponse &= Response(Index)
                        End If
                    Next
                    If sResponse = "" Then Return Nothing


                    If oResponses.ContainsKey(DeviceID) Then
                        oResponse = oResponses(DeviceID)
                    Else
                        '
                        ' Par list must be locked when this function calls add devices to list from respons
                        '
                        If Not Parent.ParticipantList.oParticipantLookup.ContainsKey(DeviceID) Then
                            ' When new devices are refused, an unknown device's input is dropped
                            ' and Nothing is returned.
                            If Parent.AcceptNewDevices Then
                                Parent.ParticipantList.InternalAddParticipant(DeviceID)
                            Else
                                Return Nothing
                            End If
                        End If

                        oResponse = New TPResponse
                        ' The value returned by InternalAddParticipant becomes the response's
                        ' participant.
                        oResponse.Participant = Parent.ParticipantList.InternalAddParticipant(DeviceID)
                        oResponse.Question = Me
                        oResponse.Response = ""
                        ' The response is stored twice, under the device ID here and under this
                        ' question's Key in the participant's own responses.
                        oResponses.Add(DeviceID, oResponse)
                        oResponse.Participant.oResponses.Add(Key, oResponse)
                    End If
                End If

                ' Appends the new characters and keeps only the last AnswerCount of them, one per
                ' answer. Example: with three answers and "21" stored, input "31" gives "2131",
                ' which is cut to "131".
                oResponse.Response = Right(oResponse.Response & sResponse, oAnswers.Count)
                oResponse.Time = TimeStamp

                Return oResponse

            Catch
            Finally
                oResponseLock.Release()
                AllowRecurse = False
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Goes through the response one character at a time, in answer order, and stores points,
        ''' state and match count on Response instead of returning them.
        ''' </summary>
        Public Overrides Function Score(ByVal Response As TPResponse) As Double
            Dim Total As Double = 0
            Dim Index As Integer
            Dim Resp As Integer
            Dim [cChar] As Char
            Dim dIgnore As Double
            Dim Valued As eValueType = eValueType.NoValue
            Dim iMatched As Integer

            Index = 0
            iMatched = 0
            For Each [cChar] In Response.Response
                ' Turns the digit character into its number, so '3' gives 3. With normal bullets
                ' the key is shifted down by one, so '1' is answer 0 and '0' is answer 9, as in
                ' AnswerLookup.
                Resp = Asc([cChar]) - 48

                If BulletStyle <> eBulletStyle.Zero Then
                    Resp -= 1
                    If Resp = -1 Then
                        Resp = 9
                    End If
                End If

                ' The answer at this position counts as matched when its 1-based MatchIndex equals
                ' the keyed choice. Example: with normal bullets, answers with MatchIndex 2, 3, 1
                ' and response "231", '2' gives Resp 1, and 1 + 1 = 2 matches the first answer.
                ' Points then come from the keyed answer oAnswers(Resp).
                If oAnswers(Index).MatchIndex = Resp + 1 Then
                    iMatched += 1
                    Select Case oAnswers(Resp).ValueType
                        Case eValueType.Correct
                            Total += ScoringInfo.Correct
                            ' The state becomes Correct only from NoValue, while a mismatch or a
                            ' non-positive Value answer sets Incorrect, which later matches cannot
                            ' undo.
                            If Valued = eValueType.NoValue Then
                                Valued = eValueType.Correct
                            End If
                        Case eValueType.Incorrect

                        Case eValueType.NoValue
                            Total += 0
                        Case eValueType.Value
                            Total += oAnswers(Resp).Points

                            If oAnswers(Resp).Points > 0 Then
                                If Valued = eValueType.NoValue Then
                                    Valued = eValueType.Correct
                                End If
                            Else
                                Valued = eValueType.Incorrect
                            End If
                    End Select
                Else
                    Valued = eValueType.Incorrect
                End If

                Index += 1

            Next
            ' A response shorter than the answer list leaves some answers unmatched, so the state
            ' is Incorrect.
            If Index < oAnswers.Count Then
                Valued = eValueType.Incorrect
            End If

            Response.Points = Total
            Response.State = Valued
            Response.GoodMatches = iMatched

            ' dIgnore is never assigned, so 0 is returned.
            Return dIgnore
        End Function

        ''' <summary>
        ''' Counts responses by GoodMatches, then adds a "Matched n" result for each non-empty count
        ''' from 10 down to 0, so results run from most to fewest matches. The array has 11 slots,
        ''' so GoodMatches must be between 0 and 10.
        ''' </summary>
        Private Function GetMultipleResults() As TPResults
            Dim Index As Integer
            Dim oResponse As TPResponse
            Dim oResults As New TPResults
            Dim oResult As TPResult
            Dim iCount As Integer = 0
            Dim iaMatch(10) As Integer

            oResults.Title = Text

            For Each oResponse In oResponses.Values
                iaMatch(oResponse.GoodMatches) += 1
            Next

            For Index = 10 To 0 Step -1
                If iaMatch(Index) > 0 Then
                    oResult = New TPResult("Matched " & Index)
                    oResult.Count = iaMatch(Index)
                    oResults.oResults.Add(oResult.Name, oResult)
                    oResults.oUnSortedResults.Add(oResult)
                End If
            Next

            ' The denominator is every participant in the session when non-responders count,
            ' otherwise the number of responses.
            If IncludeNonResponders Then
                oResults.Denominator = Parent.ParticipantList.Count
            Else
                oResults.Denominator = oResponses.Count
            End If

            Return oResults
        End Function

        Public Overrides Function GetResults() As TPResults

            Return GetMultipleResults()
        End Function

        ''' <summary>
        ''' Builds the same counts as GetMultipleResults but only over the given participants; the
        ''' denominator still comes from the whole session or from all responses.
        ''' </summary>
        Public Overrides Function GetResults(ByVal oList As System.Collections.Generic.ICollection(Of TPParticipant)) As TPResults
            Dim Index As Integer
            Dim oParticipant As TPParticipant
            Dim oResponse As TPResponse
            Dim oResults As New TPResults
            Dim oResult As TPResult
            Dim iCount As Integer = 0
            Dim iaMatch(10) As Integer

            oResults.Title = Text

            For Each oParticipant In oList
                oResponse = oResponses(oParticipant.DeviceID)
                If oResponse IsNot Nothing Then
                    iaMatch(oResponse.GoodMatches) += 1
                End If
            Next

            For Index = 10 To 0 Step -1
                If iaMatch(Index) > 0 Then
                    oResult = New TPResult("Matched " & Index)
                    oResult.Count = iaMatch(Index)
                    oResults.oResults.Add(oResult.Name, oResult)
                    oResults.oUnSortedResults.Add(oResult)
                End If
            Next

            If IncludeNonResponders Then
                oResults.Denominator = Parent.ParticipantList.Count
            Else
                oResults.Denominator = oResponses.Count
            End If

            Return oResults
        End Function
        ''' <summary>
        ''' Graded when at least one answer has a value type other than NoValue.
        ''' </summary>
        Public Overrides ReadOnly Property IsGraded As Boolean
            Get
                For Each oAnswer In oAnswers
                    If oAnswer.ValueType <> eValueType.NoValue Then
                        Return True
                    End If
                Next

                Return False
            End Get
        End Property
    End Class
End Namespace
