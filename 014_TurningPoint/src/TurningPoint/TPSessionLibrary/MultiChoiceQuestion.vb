' Models a multiple-choice question: it keeps an ordered list of answers, and records, scores and
' tallies participant keypad responses against them. Save and Load round-trip the question through
' XML. Base-class attributes and children come first, then an "answers" element with one "answer"
' per entry, then the responses. AddResponse holds a semaphore while it records a response and
' branches on ResponseLength: a length of 1 keeps a single valid character, and larger lengths
' build a capped string of valid characters. Score and the GetResults overloads map each response
' digit back to an answer index, and the bullet style decides whether the digit 0 means the first
' answer or the tenth. MaxPoints and IsGraded summarize the answer list for scoring.
Imports System.Threading
Imports System.Xml
Imports TurningPoint.TPSessionLibrary
Imports QPData


Namespace TurningPoint.TPSessionLibrary
''' <summary>
''' This class represents a Multi Choice question in the Turning Point 2015 object model.
''' The MultiChoiceQuestion class has properties to control scoring, input restrictions,
''' dispaly of answers and charts, etc. It contains answers, participants have responded,
''' and the results that have been tabulated.
''' </summary>

Public Class MultiChoiceQuestion
    Inherits TPQuestion
    '*****************************************************************************
    'This class represents a Multi Choice question. 
    '*****************************************************************************

    Friend oAnswers As New List(Of TPAnswer)
    ''' <summary>
    ''' Semaphore with a single slot that AddResponse holds for its whole update. Concurrent callers
    ''' therefore cannot interleave changes to the question's response dictionary or the
    ''' participants' response links. The Finally block releases it on every exit, including early
    ''' returns.
    ''' </summary>
    Private oResponseLock As New Semaphore(1, 1)

    ''' <summary>
    ''' The owning session passed here becomes Parent, which later supplies the participant list and
    ''' the AcceptNewDevices setting when responses arrive.
    ''' </summary>
    Public Sub New(ByVal oParent As TPSession)
        MyBase.New(oParent)
    End Sub
    '*****************************************************************************
    'Save writes this question object to an XML node.  See Question.Save.
    '*****************************************************************************
    Public Overrides Sub Save(ByVal oNode As System.Xml.XmlElement)

        Dim oAnswerNode As XmlElement
        Dim oAnswer As TPAnswer

        'Store attributes from base class Question.
        SaveAttributes(oNode)
        ' The bullet style is stored as a Boolean string. Any style other than Zero is saved as
        ' False, so Load restores it as Normal.
        oNode.SetAttribute("zerobased", CStr(Me.BulletStyle = eBulletStyle.Zero))
        ' ResponseLength is the maximum number of characters kept per response. A value of 1
        ' switches typing, response entry, scoring and results to their single-response paths.
        oNode.SetAttribute("multiresponse", CStr(Me.ResponseLength))


        SaveChildren(oNode)

        'Store each answer in the collection Answers
        Dim oAnswersElement As XmlElement = oNode.OwnerDocument.CreateElement("answers")
        oNode.AppendChild(oAnswersElement)
        ' Load ignores the count attribute and creates one answer for each child element it finds.
        oAnswersElement.SetAttribute("count", CStr(Me.oAnswers.Count))

        Dim oElementNode As XmlElement

        For Each oAnswer In Me.Answers
            oAnswerNode = oNode.OwnerDocument.CreateElement("answer")
            ' Load reads this attribute as "no value" or empty, "correct", "incorrect", or
            ' otherwise as a number that becomes the answer's Points.
            oAnswerNode.SetAttribute("value", oAnswer.Value)
            oElementNode = oNode.OwnerDocument.CreateElement("text")
            oElementNode.InnerText = oAnswer.Text
            oAnswerNode.AppendChild(oElementNode)
            oElementNode = oNode.OwnerDocument.CreateElement("alias")
            oElementNode.InnerText = oAnswer.TextAlias
            oAnswerNode.AppendChild(oElementNode)

            oAnswersElement.AppendChild(oAnswerNode)
        Next


        ' Responses are written after the answers element, so the answers come before them in the
        ' saved node.
        SaveResponses(oNode)

    End Sub
    ''' <summary>
    ''' Reads attributes first, then children. Answers are appended to the existing list without
    ''' clearing it, so loading into a question that already has answers adds to them.
    ''' </summary>
    Public Overrides Sub Load(ByVal oNode As System.Xml.XmlNode)

        Dim oAttrib As XmlNode
        Dim oChild As XmlNode
        Dim oAnswer As TPAnswer
        Dim e As XmlElement

        For Each oAttrib In oNode.Attributes
            ' Attribute names are lower-cased before matching, so their case does not matter.
            ' Names not recognized here go to the base class through LoadAttribute.
            Select Case LCase(oAttrib.Name)
                Case "multiresponse"
                    Me.ResponseLength = CInt(oAttrib.Value)
                Case "zerobased"
                    ' Common.ReadBoolean decides the style. False gives Normal, where the digit 0
                    ' stands for the tenth answer.
                    If Common.ReadBoolean(oAttrib.Value) Then
                        Me.BulletStyle = eBulletStyle.Zero
                    Else
                        Me.BulletStyle = eBulletStyle.Normal
                    End If
                Case Else
                    LoadAttribute(oAttrib)
            End Select
        Next

        For Each oChild In oNode.ChildNodes
            Select Case LCase(oChild.Name)
                Case "answers"
                    'Retrieve the answer count and
                    'store the answer information in the collection Answers.
                    For Each e In oChild.ChildNodes
                        ' Each child of "answers" is taken as an element that is expected to
                        ' contain "text" and "alias" elements; the first match of each is used.
                        oAnswer = New TPAnswer(Me, e.GetElementsByTagName("text").Item(0).InnerText)
                        oAnswer.TextAlias = e.GetElementsByTagName("alias").Item(0).InnerText
                        ' For example, "Correct" becomes a Correct value type, while "2.5" falls
                        ' through to CDbl and sets Points to 2.5, leaving ValueType as TPAnswer
                        ' sets it by default.
                        Select Case LCase(e.Attributes("value").Value)
                            Case "no value", ""
                                oAnswer.ValueType = eValueType.NoValue
                            Case "correct"
                                oAnswer.ValueType = eValueType.Correct
                            Case "incorrect"
                                oAnswer.ValueType = eValueType.Incorrect
                            Case Else
                                oAnswer.Points = CDbl(e.Attributes("value").Value)
                        End Select
                        Me.oAnswers.Add(oAnswer)
                    Next
                Case Else
                    ' Every child other than "answers" is passed to the base class through
                    ' LoadChild.
                    LoadChild(oChild)
            End Select
        Next

    End Sub
    '*****************************************************************************
    'Answers The list of answers
    '*****************************************************************************
    Public Overrides ReadOnly Property Answers() As System.Collections.Generic.IEnumerable(Of TPAnswer)
        Get
            ' Returns the backing list itself rather than a copy, so an enumeration sees later
            ' adds, removes and moves.
            Return Me.oAnswers
        End Get
    End Property

    '*****************************************************************************
    'Answers.Item Gets an answer in the list of answers by its index number.
    '*****************************************************************************
    Public Overloads Overrides ReadOnly Property Answers(ByVal Index As Integer) As TPAnswer
        '*****************************************************************************
        'Answers.Item Gets an answer in the list of answers by its index number.
        'Parameters:
        'Index	A integer containing the index for the answer.
        '*****************************************************************************
        Get
            ' An index out of range returns Nothing instead of throwing. MoveAnswer relies on this
            ' to ignore a bad OldIndex.
            If Index < 0 OrElse Index >= oAnswers.Count Then
                Return Nothing
            Else
                Return oAnswers.Item(Index)
            End If
        End Get
    End Property
    '*****************************************************************************
    'AnswerCount Number of answers in the list of answers
    '*****************************************************************************
    Public Overrides ReadOnly Property AnswerCount() As Integer
        Get
            Return Me.oAnswers.Count
        End Get
    End Property

    '*****************************************************************************
    'AddAnswer Method of Question
    'Add a new answer to the list of answers
    'Parameters:
    '     sAnswer	The answer text to be displayed on the charts, etc.
    '     valueType	One of the eValueType enumerations (NoValue, Correct, or Incorrect)
    '     points	The value of the answer when scoring is enabled for this type of question
    'Requirements:
    'add_Answer(sAnswer, valueType)
    '*****************************************************************************
    Public Overrides Sub AddAnswer(ByVal sAnswer As String, Optional ByVal valueType As eValueType = eValueType.NoValue, Optional ByVal Points As Double = 0)
        ' The new answer is appended at the end. Points and valueType are set independently, so
        ' with the defaults the answer has no value and 0 points.
        Dim Answer As New TPAnswer(Me, sAnswer)
        Answer.Points = Points
        Answer.ValueType = valueType
        Me.oAnswers.Add(Answer)
    End Sub

    '*****************************************************************************
    'RemoveAnswer Method of Question
    'Parameters:
    '     Index	    Index number of the answer to be removed
    '*****************************************************************************
    Public Overrides Sub RemoveAnswer(ByVal Index As Integer)
        ' Unlike the indexed Answers property, List.RemoveAt throws ArgumentOutOfRangeException
        ' for an index outside the list.
        Me.oAnswers.RemoveAt(Index)
    End Sub
    '*****************************************************************************
    'ClearAnswers Method of Question
    'Removes all answers from the question.
    '*****************************************************************************
    Public Overrides Sub ClearAnswers()
        Me.oAnswers.Clear()
    End Sub
    '*****************************************************************************
    'AnswerLookup Method of Question.
    ' The AnswerLookup method of the Question object translates the ordinal response
    ' for a participant into an index for the answer object associated with the response
    ' in the answers collection.  For most question types, the response number and
    ' answer index are the same. For multiple choice questions with 10 choices, the
    ' responses 0 .. 9 are responses 1 .. 9 and 0.  Therefore, answer 0 translates to
    ' response 9 for multiple choice questions.
    '*****************************************************************************
    Public Overrides Function AnswerLookup(ByVal Response As Integer) As TPAnswer
        '    MultiChoiceQuestion only checks the range for
        '    the numeric response (0 .. OptionCount - 1)
        If Me.BulletStyle <> eBulletStyle.Zero Then
            'For normal bullet style, response 0 is the 10th answer so rotate the
            'Response numbers by nine so that 1 equals zero etc.
            Response = (Response + 9) Mod 10
        End If
        ' For example, with Normal style response 1 becomes (1+9) Mod 10 = 0, the first answer,
        ' and response 0 becomes 9, the tenth answer. With Zero style the response is used
        ' unchanged. An index past the last answer gives Nothing.
        If Response < 0 Or Response >= oAnswers.Count Then
            Return Nothing
        Else
            Return Me.oAnswers.Item(Response)
        End If

    End Function

    '*****************************************************************************
    'MoveAnswer Method of Question.  This method changes the position of an answer
    'in the list of answers.
    'Parameters:
    '     OldIndex	    The absolute index of the answer to be moved.
    '     NewIndex	    The absolute index of the new location for the answer.
    '*****************************************************************************
    Public Overrides Sub MoveAnswer(ByVal OldIndex As Integer, ByVal NewIndex As Integer)
        Dim oldanswer As TPAnswer
        ' Uses the indexed Answers property, so an invalid OldIndex yields Nothing and nothing is
        ' moved.
        oldanswer = Me.Answers(OldIndex)
        If oldanswer IsNot Nothing Then
            oAnswers.RemoveAt(OldIndex)
            ' NewIndex is checked against the list after removal. For example, with 4 answers,
            ' moving index 0 to 3 leaves a count of 3, so 3 fails the test and the answer is
            ' appended, which puts it at position 3 anyway. A negative or oversized NewIndex also
            ' appends.
            If NewIndex >= 0 AndAlso NewIndex < oAnswers.Count Then
                oAnswers.Insert(NewIndex, oldanswer)
            Else
                oAnswers.Add(oldanswer)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces every answer. A Nothing array leaves the question with no answers, and each new
    ''' answer keeps TPAnswer's default value type and points.
    ''' </summary>
    Public Overrides Sub SetAnswers(ByVal saAnswers() As String)
        Me.oAnswers.Clear()
        If saAnswers IsNot Nothing Then
            Dim sAnswer As String
            For Each sAnswer In saAnswers
                oAnswers.Add(New TPAnswer(Me, sAnswer))
            Next
        End If
    End Sub

    ''' <summary>
    ''' After the base copy, answers are appended through AddAnswer with their text, value type and
    ''' points. TextAlias is not carried over.
    ''' </summary>
    Friend Overrides Sub CopyQuestion(ByVal oSource As TPQuestion)
        MyBase.CopyQuestion(oSource)

        For Each old As TPAnswer In oSource.Answers
            Me.AddAnswer(old.Text, old.ValueType, old.Points)
        Next
    End Sub
    ''' <summary>
    ''' Uses only each answer's Points, not ScoringInfo. Example with answer points 3, 2, 1 and
    ''' ResponseLength 2: a single-response question gives 3, AllowDuplicates gives 3*2 = 6, and
    ''' otherwise the top two give 5.
    ''' </summary>
    Public Overrides ReadOnly Property MaxPoints() As Double
        Get
            Dim TotalPoints As Double = 0.0
            Dim answer As TPAnswer
            Dim anspoints As Double
            If Me.ResponseLength = 1 Then
                'one answer per student
                For Each answer In Me.oAnswers
                    anspoints = answer.Points
                    ' TotalPoints starts at 0, so if every answer has zero or negative points this
                    ' branch returns 0.
                    If anspoints > TotalPoints Then TotalPoints = anspoints
                Next
                Return TotalPoints
            ElseIf Me.AllowDuplicates Then
                For Each answer In Me.oAnswers
                    anspoints = answer.Points
                    If anspoints > TotalPoints Then TotalPoints = anspoints
                Next
                Return TotalPoints * ResponseLength
            Else
                'add up the highest multiple scores
                Dim Scores As New List(Of Double)
                Dim i As Integer
                For Each answer In Me.oAnswers
                    Scores.Add(answer.Points)
                Next
                ' Sort followed by Reverse orders the scores from highest to lowest, so the loop
                ' below adds the largest values first.
                Scores.Sort()
                Scores.Reverse()
                TotalPoints = 0
                Dim limit As Object
                limit = Me.ResponseLength
                ' With fewer answers than ResponseLength, all answer points are summed. For
                ' example, two answers with a length of 3 sum both.
                If Scores.Count < limit Then limit = Scores.Count
                For i = 0 To limit - 1
                    TotalPoints += Scores(i)
                Next
                Return TotalPoints

            End If

        End Get
    End Property
    Public Overrides ReadOnly Property TPQuestionType() As eQuestionType
        '*****************************************************************************
        'TPQuestionType Read Only Ordinal containing the value indicating the type of question.
        '*****************************************************************************

        Get
            ' The reported type follows ResponseLength alone: 1 is SingleResponse, and any other
            ' length is MultiChoice.
            If Me.ResponseLength = 1 Then
                Return eQuestionType.SingleResponse
            Else
                Return eQuestionType.MultiChoice
            End If
        End Get
    End Property

    ''' <summary>
    ''' Keeps only the last character, so "AB3" becomes "3", and rejects it unless Valid contains
    ''' it. A device that already has a response is overwritten in place with the new time. A new
    ''' device is rejected if CheckAddParticipant returns Nothing.
    ''' </summary>
    Private Function AddSingleResponse(ByVal DeviceID As String, ByVal Response As String, ByVal TimeStamp As Date) As TPResponse

        If Response.Length > 1 Then Response = Response.Substring((Response.Length - 1))
        If Not Me.Valid.Contains(Response) Then Return Nothing
        Dim oResponse As TPResponse
        If Me.oResponses.ContainsKey(DeviceID) Then
            oResponse = Me.oResponses.Item(DeviceID)
            oResponse.Response = Response
            oResponse.Time = TimeStamp
            Return oResponse
        Else
            oResponse = New TPResponse
            oResponse.Participant = Parent.ParticipantList.CheckAddParticipant(DeviceID)
            If oResponse.Participant Is Nothing Then
                Return Nothing
            Else
                oResponse.Question = Me
                oResponse.Response = Response
                oResponse.Time = TimeStamp
                Me.oResponses.Add(DeviceID, oResponse)
                ' The response is linked twice: in the question's dictionary keyed by device ID,
                ' and in the participant's dictionary keyed by this question's Key as a string.
                ' GetResults with a participant list reads the second link.
                oResponse.Participant.oResponses.Add(CStr(Me.Key), oResponse)
                Return oResponse
            End If
        End If
    End Function
    '*****************************************************************************
    'by default, this function does not store duplicate characters in a response
    'if your question has MultiResponse True and AllowDuplicates True you can modify
    'this function to allow duplicate characters in the response
    '*****************************************************************************
    Public Overrides Function AddResponse(ByVal DeviceID As String, ByVal Response As String, ByVal TimeStamp As Date) As TPResponse
        ' The question is marked as asked even when the response is then rejected.
        Me.Asked = True

        Static ReEntrant As Boolean = False

        If ReEntrant Then
        Else
            ReEntrant = True
        End If
        ' Device IDs pass through Common.LTrimZeros before any lookup, so the question and
        ' participant dictionaries are keyed by the same form of the ID.
        DeviceID = Common.LTrimZeros(DeviceID)
        ' The lock is taken before the ResponseLength branch, so the single-response path also
        ' runs under it.
        Me.oResponseLock.WaitOne()
        Try
            If Me.ResponseLength = 1 Then
                Return Me.AddSingleResponse(DeviceID, Response, TimeStamp)
            End If
            Dim i As Integer
            Dim oResponse As TPResponse
            Dim sValidResponse As String = ""
            ' In the multi-response path a Nothing response clears this device's recorded response
            ' by calling its Remove, and returns Nothing.
            If Response Is Nothing Then
                If Me.oResponses.ContainsKey(DeviceID) Then
                    oResponse = Me.oResponses.Item(DeviceID)
                    oResponse.Remove()
                End If
                Return Nothing
            End If

            ' Keeps the valid characters in the order they were sent. Repeated characters survive
            ' this step; the merge below decides whether they remain.
            For i = 0 To Response.Length - 1
                If Me.Valid.Contains(Response(i)) Then
                    'if the answer is contained in a set of valid answers then concatenate new answer to the end of response string
                    sValidResponse += Response(i)
                End If
            Next
            If sValidResponse = "" Then
                'None of the characters submitted were valid responses so return Nothing
                Return Nothing
            End If

            If Me.oResponses.ContainsKey(DeviceID) Then
                'If a response has already been recorded from this device then retrieve the response
                oResponse = Me.oResponses.Item(DeviceID)
            Else
                ' An unknown device is accepted only when the session's AcceptNewDevices is set.
                ' Otherwise the response is dropped before any record is created.
                If Not Parent.ParticipantList.oParticipantLookup.ContainsKey(DeviceID) Then
                    'If this device is not recognized then check whether to add it
                    If Parent.AcceptNewDevices Then
                        Parent.ParticipantList.InternalAddParticipant(DeviceID)
                    Else
                        Return Nothing
                    End If
                End If
                oResponse = New TPResponse
                oResponse.Participant = Parent.ParticipantList.InternalAddParticipant(DeviceID)
                oResponse.Question = Me
                ' The new record starts empty, so the merge below builds the response entirely
                ' from the characters just received.
                oResponse.Response = ""
                Me.oResponses.Add(DeviceID, oResponse)
                oResponse.Participant.oResponses.Add(CStr(Me.Key), oResponse)
            End If
            If Me.AllowDuplicates Then
                ' With duplicates allowed, new characters are appended and only the last
                ' ResponseLength are kept. For example, with length 3, existing "12" plus new "23"
                ' gives "1223" and then "223".
                oResponse.Response = Right(oResponse.Response + sValidResponse, Me.ResponseLength)
            Else
                Dim sResponse = oResponse.Response
                For i = 0 To sValidResponse.Length - 1
                    ' Each new character is removed wherever it already appears and then added at
                    ' the end, which moves a repeated choice to the newest position. For example,
                    ' "123" plus "1" gives "231", and "123" plus "4" with length 3 gives "1234"
                    ' and then "234".
                    sResponse = Replace(sResponse, sValidResponse(i), "") + sValidResponse(i)
                Next
                oResponse.Response = Right(sResponse, Me.ResponseLength)
            End If
            ' The timestamp changes only when a response is actually stored.
            oResponse.Time = TimeStamp
            Return oResponse
        Catch
        Finally
            ' The Finally block runs for every Return inside the Try block, so the semaphore is
            ' released on each path, including the single-response one.
            Me.oResponseLock.Release()
            ReEntrant = False
        End Try
        ' Reached only when an exception inside the Try block was caught, so the caller gets
        ' Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' The response string is converted to a number. With Normal style, 1 maps to index 0 and 0
    ''' maps to index 9. An index past the last answer returns 0 without changing the response's
    ''' Points or State.
    ''' </summary>
    Private Function ScoreSingle(ByVal response As TPResponse) As Double
        Dim nResponse As Integer

        nResponse = CInt(response.Response)

        If BulletStyle <> eBulletStyle.Zero Then
            nResponse -= 1
            If nResponse = -1 Then nResponse = 9
        End If
        If nResponse >= Me.oAnswers.Count Then
            Return 0
        End If

        ' Correct and Incorrect answers score with the question's ScoringInfo values, not the
        ' answer's own Points. Value answers use their Points, and any positive amount counts as
        ' Correct.
        Select Case Me.oAnswers.Item(nResponse).ValueType
            Case eValueType.Correct
                response.Points = ScoringInfo.Correct
                response.State = eValueType.Correct
            Case eValueType.Incorrect
                response.Points = ScoringInfo.Incorrect
                response.State = eValueType.Incorrect
            Case eValueType.NoValue
                response.Points = 0.0
                response.State = eValueType.NoValue
            Case eValueType.Value
                response.Points = Me.oAnswers.Item(nResponse).Points
                If response.Points > 0 Then
                    response.State = eValueType.Correct
                Else
                    response.State = eValueType.Incorrect
                End If
        End Select

        Return response.Points

    End Function
    ''' <summary>
    ''' Scores a multi-character response by summing the points of each character's answer, and
    ''' writes the total and the state back onto the response.
    ''' </summary>
    Public Overrides Function Score(ByVal Response As TPResponse) As Double

        If Me.ResponseLength = 1 Then
            Return Me.ScoreSingle(Response)
        End If

        Dim TotalPoints As Double = 0.0
        Dim State As eValueType = eValueType.NoValue
        Dim C As Char
        Dim nResponse As Integer

        Dim sResponse As String = Response.Response
        For Each C In sResponse

            ' Subtracting 48 from the character code turns the characters '0' to '9' into the
            ' numbers 0 to 9.
            nResponse = Asc(C) - 48

            If BulletStyle <> eBulletStyle.Zero Then
                nResponse -= 1
                If nResponse = -1 Then nResponse = 9
            End If
            ' Characters that map past the last answer are skipped and contribute nothing.
            If nResponse >= Me.oAnswers.Count Then
                Continue For
            End If
            Select Case Me.oAnswers.Item(nResponse).ValueType
                Case eValueType.Correct
                    TotalPoints += ScoringInfo.Correct
                    ' Correct only upgrades the state from NoValue, while any Incorrect sets it
                    ' outright. For example, Normal-style "13" with answer 1 Correct and answer 3
                    ' Incorrect scores Correct plus Incorrect points and ends Incorrect.
                    If State = eValueType.NoValue Then
                        State = eValueType.Correct
                    End If
                Case eValueType.Incorrect
                    TotalPoints += ScoringInfo.Incorrect
                    State = eValueType.Incorrect
                Case eValueType.NoValue
                    TotalPoints += 0.0
                Case eValueType.Value
                    TotalPoints += Me.oAnswers.Item(nResponse).Points
                    If Me.oAnswers.Item(nResponse).Points > 0 Then
                        If State = eValueType.NoValue Then State = eValueType.Correct
                    Else
                        State = eValueType.Incorrect
                    End If
            End Select
        Next

        Response.Points = TotalPoints
        Response.State = State
        Return TotalPoints

    End Function

    Private Function GetSingleResults() As TPResults
        Dim i As Integer
        ' Tally array indexed by digit value. Only responses that are exactly one character long
        ' are counted.
        Dim nResponses(10) As Integer
        For Each pair As System.Collections.Generic.KeyValuePair(Of String, TPResponse) In Me.oResponses
            Dim oResponse As TPResponse = pair.Value
            If oResponse.Response.Length = 1 Then
                nResponses(CInt(oResponse.Response)) += 1
            End If
        Next
        Dim oResults As New TPResults
        Dim oResult As TPResult
        oResults.Title = Me.Text
        oResults.Denominator = Me.oResponses.Count
        For i = 0 To Me.Valid.Length - 1
            If Me.Answers IsNot Nothing AndAlso Me.oAnswers.Count > i Then
                oResult = New TPResult(Me.oAnswers(i).Text)
            Else
                oResult = New TPResult(CStr(i))
            End If
            ' Zero style reads the tally directly. Normal style shifts it by one, so result 0
            ' takes digit 1 and result 9 takes digit 0.
            If BulletStyle = eBulletStyle.Zero Then
                oResult.Count = nResponses(i)
            Else
                If i = 9 Then
                    oResult.Count = nResponses(0)
                Else

                    oResult.Count = nResponses(i + 1)

                End If
            End If
            ' The dictionary key joins the result name with its Valid character, so two answers
            ' with the same text still get separate entries.
            oResults.oResults.Add(oResult.Name & CStr(Me.Valid(i)), oResult)
            oResults.oUnSortedResults.Add(oResult)

        Next
        ' Percentages are based either on the participants who responded or on the session's whole
        ' participant list.
        If Me.IncludeNonResponders = False Then
            oResults.Denominator = Me.oResponses.Count
        Else
            oResults.Denominator = Me.Parent.ParticipantList.Count
        End If
        Return oResults

    End Function
    ''' <summary>
    ''' Every character of every response is tallied separately, and nTotalResponses counts the
    ''' individual selections.
    ''' </summary>
    Private Function GetMultipleResults() As TPResults
        Dim i As Integer
        Dim nTotalResponses As Integer = 0
        Dim nResponses(10) As Integer
        Dim oResult As TPResult
        Dim oResults As New TPResults
        oResults.Title = Me.Text


        For Each pair As System.Collections.Generic.KeyValuePair(Of String, TPResponse) In Me.oResponses
            Dim oResponse As TPResponse = pair.Value
            Dim nResponse As Integer
            Dim j As Integer
            For j = 0 To oResponse.Response.Length - 1
                nResponse = Val(oResponse.Response(j))
                nResponses(nResponse) += 1
                nTotalResponses += 1
            Next
        Next

        For i = 0 To Me.Valid.Length - 1
            If Me.Answers IsNot Nothing AndAlso Me.oAnswers.Count > i Then
                oResult = New TPResult(Me.oAnswers(i).Text)
            Else
                oResult = New TPResult(CStr(i))
            End If
            If BulletStyle = eBulletStyle.Zero Then
                oResult.Count = nResponses(i)
            Else
                If i = 9 Then
                    oResult.Count = nResponses(0)
                Else

                    oResult.Count = nResponses(i + 1)

                End If
            End If
            oResults.oResults.Add(oResult.Name & CStr(Me.Valid(i)), oResult)
            oResults.oUnSortedResults.Add(oResult)

        Next
        ' Example: two responders send "12" and "1". The counts are 2 for digit 1 and 1 for digit
        ' 2, with 3 selections in total. ByResponses divides by 3; otherwise the denominator is 2
        ' responders or the full participant list.
        If Me.ByResponses Then
            oResults.Denominator = nTotalResponses

        ElseIf Me.IncludeNonResponders = False Then
            oResults.Denominator = Me.oResponses.Count
        Else
            oResults.Denominator = Me.Parent.ParticipantList.Count
        End If
        Return oResults

    End Function
    Public Overrides Function GetResults() As TPResults
        ' The single-response tally counts only one-character responses. Longer lengths use the
        ' per-character tally.
        If Me.ResponseLength = 1 Then
            Return Me.GetSingleResults
        End If
        Return Me.GetMultipleResults

    End Function
    ''' <summary>
    ''' Works like the multi-response tally but covers only the given participants, found through
    ''' each participant's response link keyed by this question's Key. It is used for
    ''' single-response questions too, where each response adds one selection.
    ''' </summary>
    Public Overrides Function GetResults(ByVal oList As System.Collections.Generic.ICollection(Of TPParticipant)) As TPResults
        Dim i As Integer
        Dim nTotalResponses As Integer = 0
        Dim oResponders As Integer = 0
        Dim nResponses(10) As Integer
        Dim oResult As TPResult
        Dim oResults As New TPResults
        oResults.Title = Me.Text


        For Each part As TPParticipant In oList
            If part.oResponses.ContainsKey(CStr(Me.Key)) Then
                oResponders += 1
                Dim oResponse As TPResponse = part.oResponses.Item(CStr(Me.Key))
                Dim nResponse As Integer
                Dim j As Integer
                For j = 0 To oResponse.Response.Length - 1
                    nResponse = Val(oResponse.Response(j))
                    nResponses(nResponse) += 1
                    nTotalResponses += 1
                Next
            End If
        Next

        For i = 0 To Me.Valid.Length - 1
            If Me.Answers IsNot Nothing AndAlso Me.oAnswers.Count > i Then
                oResult = New TPResult(Me.oAnswers(i).Text)
            Else
                oResult = New TPResult(CStr(i))
            End If
            If BulletStyle = eBulletStyle.Zero Then
                oResult.Count = nResponses(i)
            Else
                If i = 9 Then
                    oResult.Count = nResponses(0)
                Else

                    oResult.Count = nResponses(i + 1)

                End If
            End If
            oResults.oResults.Add(oResult.Name & CStr(Me.Valid(i)), oResult)
            oResults.oUnSortedResults.Add(oResult)
        Next
        If Me.ByResponses Then
            oResults.Denominator = nTotalResponses

        ElseIf Me.IncludeNonResponders = False Then
            ' oResponders counts only the listed participants who have a response to this
            ' question. oList.Count includes those who did not respond.
            oResults.Denominator = oResponders
        Else
            oResults.Denominator = oList.Count
        End If
        Return oResults

    End Function
    ''' <summary>
    ''' True as soon as any answer has a value type other than NoValue. An empty answer list gives
    ''' False.
    ''' </summary>
    Public Overrides ReadOnly Property IsGraded As Boolean
        Get
            For Each answer As TPAnswer In oAnswers
                If answer.ValueType <> eValueType.NoValue Then
                    Return True
                End If
            Next
            Return False
        End Get


    End Property


End Class
End Namespace
