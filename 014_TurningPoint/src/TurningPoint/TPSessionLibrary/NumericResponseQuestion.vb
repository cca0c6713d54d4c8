' Models a numeric-answer question on top of the short-answer type. The keyword text that the base
' type stores as a keyword list is read here as one to three numbers: an exact correct value, an
' inclusive range, or both. Load splits that text on ";" and hands it to SetAnswers, whose element
' count sets ValueType, and Save rebuilds the same text from ValueType so a saved question loads
' back the same way. Score tests a numeric response against the exact value or the range and, on a
' hit, lets GetKeywordValue turn the keyword scoring setting into points and a state. GetResults
' tallies only numeric responses.
Namespace TurningPoint.TPSessionLibrary
Public Class NumericResponseQuestion
    Inherits ShortAnswerQuestion

    Private _MinimumValue As Double = 0
    Private _MaximumValue As Double = 0
    Private _CorrectValue As Double = 0
    ''' <summary>
    ''' Stays None until SetAnswers sees one, two or three parts; with None, Save writes empty
    ''' keyword text.
    ''' </summary>
    Private _ValueType As NumericResponseValueType = NumericResponseValueType.None

    Public Sub New(oParent As TPSession)
        MyBase.New(oParent)
    End Sub

    Public Property MinimumValue() As Double
        Get
            Return _MinimumValue
        End Get
        Set(ByVal value As Double)
            _MinimumValue = value
        End Set
    End Property
    Public Property MaximumValue() As Double
        Get
            Return _MaximumValue
        End Get
        Set(ByVal value As Double)
            _MaximumValue = value
        End Set
    End Property
    Public Property CorrectValue() As Double
        Get
            Return _CorrectValue
        End Get
        Set(ByVal value As Double)
            _CorrectValue = value
        End Set
    End Property
    Public Property ValueType() As NumericResponseValueType
        Get
            Return _ValueType
        End Get
        Set(ByVal value As NumericResponseValueType)
            _ValueType = value
        End Set
    End Property
    Public Overrides ReadOnly Property TPQuestionType() As eQuestionType
        Get
            Return eQuestionType.Numeric
        End Get
    End Property
    ''' <summary>
    ''' Unlike the base Load, every attribute, "casesensitive" included, goes to LoadAttribute; the
    ''' keyword element's inner text is read as numbers rather than as keyword strings.
    ''' </summary>
    Public Overrides Sub Load(oNode As System.Xml.XmlNode)
        For Each oAttrib As Xml.XmlNode In oNode.Attributes
            LoadAttribute(oAttrib)
        Next
        Dim sKeyword As String
        Dim saAnswers() As String
        For Each xml As System.Xml.XmlNode In oNode.ChildNodes
            Select Case LCase(xml.Name)
                Case "keywords"
                    ' The "value" attribute holds how a hit is scored: "correct", "incorrect", "no
                    ' value", or a number of points; any other text counts as no value with zero
                    ' points.
                    sKeyword = xml.Attributes("value").InnerText

                    Select Case sKeyword.ToLower
                        Case "no value", ""
                            Me.ScoringInfo.KeywordValueType = eValueType.NoValue
                        Case "correct"
                            Me.ScoringInfo.KeywordValueType = eValueType.Correct
                        Case "incorrect"
                            Me.ScoringInfo.KeywordValueType = eValueType.Incorrect
                        Case Else
                            If IsNumeric(sKeyword) Then
                                Me.ScoringInfo.KeywordValueType = eValueType.Value
                                Me.ScoringInfo.KeywordValue = CDbl(sKeyword)
                            Else
                                Me.ScoringInfo.KeywordValueType = eValueType.NoValue
                                Me.ScoringInfo.KeywordValue = 0
                            End If
                    End Select

                    ' For example "12;22;33" splits into three parts and gives correct value 12
                    ' with range 22 to 33, while "22;33" gives only the range.
                    If xml.InnerText IsNot Nothing AndAlso xml.InnerText <> "" Then
                        saAnswers = Split(xml.InnerText, ";")
                        Call Me.SetAnswers(saAnswers)
                    End If
                Case "answers"
                    ' no answers in numeric
                Case Else
                    ' Any element other than keywords and answers goes to the shared child loader.
                    LoadChild(xml)
            End Select
        Next
    End Sub
    Public Overrides Sub Save(oNode As System.Xml.XmlElement)
        SaveAttributes(oNode)
        ' Marks the element as numeric, so it can be told apart from an ordinary short-answer
        ' element when read back.
        oNode.SetAttribute("numericresponse", True)

        SaveChildren(oNode)

        ' in NS v1 the Numeric Keyword Answer was saved as the duration of the min
        ' So you would have the answer as 12;22;33
        ' in V2 we would NEVER hit the keyword possability.. but we have to save it that way for v1 compat
        ' so you could have the keywords as 12;22;33
        ' or just the keywords as 12
        ' or just the range as 22;33
        Dim sData As String
        Select Case Me.ValueType
            Case NumericResponseValueType.CorrectAndRange
                sData = Me.CorrectValue.ToString & ";" & Me.MinimumValue.ToString & ";" & Me.MaximumValue.ToString
            Case NumericResponseValueType.CorrectOnly
                sData = Me.CorrectValue.ToString
            Case NumericResponseValueType.RangeOnly
                sData = Me.MinimumValue.ToString & ";" & Me.MaximumValue.ToString
            Case NumericResponseValueType.None
                sData = ""
            Case Else
                sData = ""
        End Select

        Dim oChild As System.Xml.XmlElement
        Dim sWhat As String

        ' Same layout the base Save writes: the scoring setting goes in the "value" attribute and
        ' the numbers go in the inner text, which Load splits back through SetAnswers.
        oChild = oNode.OwnerDocument.CreateElement("keywords")

        sWhat = ""
        Select Case Me.ScoringInfo.KeywordValueType
            Case eValueType.Correct
                sWhat = "correct"
            Case eValueType.Incorrect
                sWhat = "incorrect"
            Case eValueType.NoValue
                sWhat = "no value"
            Case eValueType.Value
                sWhat = Me.ScoringInfo.KeywordValue
            Case Else
                sWhat = "no value"
        End Select
        oChild.SetAttribute("value", sWhat)
        oChild.InnerText = sData
        oNode.AppendChild(oChild)

        oChild = oNode.OwnerDocument.CreateElement("answers")
        ' An empty answers element with count 0 is still written; Load skips it for this type.
        oChild.SetAttribute("count", 0)
        oNode.AppendChild(oChild)

        SaveResponses(oNode)
    End Sub
    ''' <summary>
    ''' The number of parts alone decides the meaning; zero or more than three parts leave the
    ''' stored values unchanged and set None. Each part goes through Common.GetDouble, so a part
    ''' that isn't a number is left to that helper.
    ''' </summary>
    Public Overrides Sub SetAnswers(saAnswers() As String)
        Select Case saAnswers.Length
            Case 1
                Me.CorrectValue = Common.GetDouble(saAnswers(0))
                Me.ValueType = NumericResponseValueType.CorrectOnly
            Case 2
                Me.MinimumValue = Common.GetDouble(saAnswers(0))
                Me.MaximumValue = Common.GetDouble(saAnswers(1))
                Me.ValueType = NumericResponseValueType.RangeOnly
            Case 3
                Me.CorrectValue = Common.GetDouble(saAnswers(0))
                Me.MinimumValue = Common.GetDouble(saAnswers(1))
                Me.MaximumValue = Common.GetDouble(saAnswers(2))
                Me.ValueType = NumericResponseValueType.CorrectAndRange
            Case Else
                Me.ValueType = NumericResponseValueType.None
        End Select
    End Sub

    ''' <summary>
    ''' A response that isn't numeric is always incorrect, worth the Incorrect points; a numeric
    ''' response first has to hit the value or range before the keyword setting decides the points.
    ''' </summary>
    Public Overrides Function Score(Response As TurningPoint.TPSessionLibrary.TPResponse) As Double
        If IsNumeric(Response.Response) Then
            Select Case Me.ValueType
                Case NumericResponseValueType.CorrectOnly
                    ' Plain Double equality, so "12.0" and "12" both hit a correct value of 12,
                    ' while 12.0001 misses.
                    If CDbl(Response.Response) = Me.CorrectValue Then Return GetKeywordValue(Response)
                    Response.State = eValueType.Incorrect
                    Response.Points = Me.ScoringInfo.Incorrect
                    Return Response.Points

                Case NumericResponseValueType.CorrectAndRange, NumericResponseValueType.RangeOnly
                    ' Both ends are inclusive: with range 22 to 33, responses 22, 30 and 33 hit
                    ' and 33.5 misses. In CorrectAndRange only the range is tested; the correct
                    ' value isn't compared.
                    If CDbl(Response.Response) >= Me.MinimumValue AndAlso CDbl(Response.Response) <= Me.MaximumValue Then Return GetKeywordValue(Response)
                    Response.State = eValueType.Incorrect
                    Response.Points = Me.ScoringInfo.Incorrect
                    Return Response.Points
                ' Here no state or points are set and the function ends without a Return
                ' statement, so the caller gets Double's default of 0.
                Case NumericResponseValueType.None
                    ' no settings for us..nothing to score by.
            End Select
        Else
            ' not numeric
            Response.State = eValueType.Incorrect
            Response.Points = Me.ScoringInfo.Incorrect
            Return Response.Points
        End If
    End Function
    ''' <summary>
    ''' Turns a hit into points using the keyword scoring setting; an unlisted setting leaves
    ''' Response as it was and returns its current Points.
    ''' </summary>
    Private Function GetKeywordValue(Response As TurningPoint.TPSessionLibrary.TPResponse) As Double
        ' so the student got the right answer within the min/max range
        ' or they got the exact numeric answer.
        ' now we select from score by keywords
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
                ' With a numeric setting the sign decides the state: 2 points gives Correct, while
                ' 0 or -1 gives Incorrect with those points.
                Response.Points = Me.ScoringInfo.KeywordValue
                If Response.Points > 0 Then
                    Response.State = eValueType.Correct
                Else
                    Response.State = eValueType.Incorrect
                End If
        End Select

        Return Response.Points
    End Function
    ''' <summary>
    ''' Every distinct numeric value keeps its own bar; unlike the base GetResults there is no
    ''' trimming into an "Other" bar.
    ''' </summary>
    Public Overrides Function GetResults() As TurningPoint.TPSessionLibrary.TPResults
        Dim iCount As Integer = 1
        Dim response As TPResponse
        Dim e_results As New TPResults

        ' Only numeric responses get a bar. Responses are grouped by their text in upper case, so
        ' "1e3" and "1E3" share a bar while "5" and "5.0" are counted separately.
        For Each response In Me.oResponses.Values
            If IsNumeric(response.Response) Then
                If Not e_results.oResults.ContainsKey(UCase(response.Response)) Then
                    e_results.oResults.Add(UCase(response.Response), New TPResult(response.Response))
                End If
                Dim tp_res As TPResult = e_results.Results(UCase(response.Response))
                tp_res.Count += 1
            End If
        Next

        If Me.IncludeNonResponders Then
            e_results.Denominator = Me.Parent.ParticipantList.Count
        Else
            ' Non-numeric responses are left out of the bars but still count here, so the bar
            ' percentages can add up to less than 100.
            e_results.Denominator = Me.oResponses.Count
        End If

        Return e_results
    End Function
End Class
End Namespace
