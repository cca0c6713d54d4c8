' Answer-checking helpers that decide whether a submitted response counts as correct. Keyword
' answers are matched against a list of allowed strings, and numeric answers against an exact
' value or an inclusive range.
Imports System.Xml.XPath
Imports System.Security.Cryptography

Partial Public Module ReportingMethods

#Region " Keywords "

    Public Function CheckKeywords(ByRef Keywords() As String, ByVal Value As String) As Boolean

        ' Encoded separators in the answer are turned back into semicolon, comma and slash, so an
        ' answer stored with either encoding matches a keyword containing the real character.
        Value = Replace(Value, "¤", ";")
        Value = Replace(Value, "§", ",")
        Value = Replace(Value, "¬", "/")
        Value = Replace(Value, "|smicln|", ";")
        Value = Replace(Value, "|cma|", ",")
        Value = Replace(Value, "|slsh|", "/")

        'Test the answer against the keywords allowed
        For i As Integer = 0 To UBound(Keywords)
            ' VB treats an empty string as equal to Nothing here, so an empty answer matches only
            ' an empty keyword.
            If Value <> Nothing Then
                ' Matching ignores case and surrounding spaces, so " paris" matches "PARIS".
                If Value.Trim.ToUpper = Keywords(i).Trim.ToUpper Then
                    Return True
                End If
            Else
                If Keywords(i) = "" Then

                    Return True
                End If
            End If
        Next

        ' Also reached when the keyword array is empty, because UBound is -1 and the loop never
        ' runs.
        Return False

    End Function

#End Region

#Region " CheckNumericResponse "

    Public Function CheckNumericResponse(ByVal Resp As String, ByVal Max As String, ByVal Min As String, ByVal CorrectAnswer As String) As Boolean
        ' A non-empty Max selects inclusive range mode, and Min must then be numeric as well.
        If Max <> "" Then

            Dim dblMax As Double = CDbl(Max)
            Dim dblMin As Double = CDbl(Min)

            If IsNumeric(Resp) Then
                If CDbl(Resp) >= dblMin AndAlso CDbl(Resp) <= dblMax Then
                    Return True
                End If
            End If
        ElseIf CorrectAnswer <> "" Then
            If IsNumeric(Resp) Then
                If IsNumeric(CorrectAnswer) AndAlso CDbl(Resp) = CDbl(CorrectAnswer) Then
                    Return True
                End If
            End If
        Else
            ' With neither a range nor a correct answer set, any response is accepted.
            Return True
        End If
        Return False
    End Function

    Public Function CheckNumericResponse(ByVal Resp As String, ByVal Values() As String) As Boolean
        ' The element count selects the layout. One element is an exact value, two are min then
        ' max, and three use elements 1 and 2 as min and max. For example, {"2","5"} with "3"
        ' passes.
        Select Case Values.Length
            Case 1
                'exact value
                If IsNumeric(Resp) Then
                    ' AndAlso stops before CDbl can see an empty expected value.
                    If Resp <> "" AndAlso Values(0) <> "" AndAlso CDbl(Resp) = CDbl(Values(0)) Then
                        Return True
                    End If
                End If
            Case 2
                Dim dblMax As Double = CDbl(Values(1))
                Dim dblMin As Double = CDbl(Values(0))

                If IsNumeric(Resp) Then
                    If CDbl(Resp) >= dblMin AndAlso CDbl(Resp) <= dblMax Then
                        Return True
                    End If
                End If
            Case 3
                Dim dblMax As Double = CDbl(Values(2))
                Dim dblMin As Double = CDbl(Values(1))
                If IsNumeric(Resp) Then
                    If CDbl(Resp) >= dblMin AndAlso CDbl(Resp) <= dblMax Then
                        Return True
                    End If
                End If
            ' Zero elements, or more than three, accept any response.
            Case Else
                'empty answer or multiple
                Return True
        End Select
        Return False
    End Function

#End Region

End Module
