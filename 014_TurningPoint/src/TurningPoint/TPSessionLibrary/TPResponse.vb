' Links one participant's answer to one question and caches its points. Whenever the points
' change, the participant's running Score is kept in step. It also maps the raw response text to
' the question's answers and can unlink itself from both sides.
Namespace TurningPoint.TPSessionLibrary

#Region "TPResponse"
    Public Class TPResponse
        ' responses to questions are stored sorted by device id.
        Public Participant As TPParticipant
        Public Question As TPQuestion
        Public Response As String		' the actual response
        Public GoodMatches As Integer = 0 'for autocorrect this is how many answers matched.
        Private dPoints As Double = 0 ' Cache the Points 
        Public State As eValueType = eValueType.NoValue
        Public PointsSetManually As Boolean = False
        Public AlreadyScored As Boolean = False

        Public Property Points() As Double
            Get
                Return dPoints
            End Get
            Set(ByVal Value As Double)
                ' Moves the participant's Score by the difference: Score 10, old points 2 and new
                ' points 5 give 13.
                If Not Participant Is Nothing Then
                    Participant.Score = Participant.Score - dPoints + Value
                End If
                dPoints = Value
            End Set
        End Property
        Public Time As Date = Now ' time participant responded
        Public ReadOnly Property Answers() As TPAnswer()
            Get
                Select Case Question.TPQuestionType
                    Case eQuestionType.SingleResponse, eQuestionType.MultiChoice
                        ' Each character is an answer number, so "13" looks up answers 1 and 3; an
                        ' empty response gives an empty array.
                        Dim oResults(Response.Length - 1) As TPAnswer
                        For i As Integer = 0 To Response.Length - 1
                            oResults(i) = Question.AnswerLookup(Val(Response.Chars(i)))
                        Next
                        Return oResults
                    Case eQuestionType.FillBlank
                        Dim oResults(0) As TPAnswer
                        For Each oAnswer As TPAnswer In Question.Answers
                            ' Fill-in matching ignores case; with no match the result is Nothing.
                            If UCase(oAnswer.Text) = UCase(Response) Then
                                oResults(0) = oAnswer
                                Return oResults
                            End If
                        Next
                        Return Nothing 'somehow, this can happen.
                    Case eQuestionType.M2M
                        Return Nothing
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property
        Public Sub Remove()
            ' Uses the same keys as TPQuestion.Remove: the question Key as a string on the
            ' participant, and the device ID on the question.
            Participant.oResponses.Remove(CStr(Question.Key))
            Question.oResponses.Remove(Participant.DeviceID)
        End Sub

    End Class
#End Region

End Namespace
