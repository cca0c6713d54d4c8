Partial Public Module ReportingMethods


    Private Function Get27PercentOfAttendees(ByRef curinfo As TPReportsOther.ReportInfo) As Integer
        ' CInt itself rounds, so adding 0.5 first rounds up. For example, 30 attendees gives 8.1 +
        ' 0.5 = 8.6, which becomes 9.
        Return CInt(0.27 * curinfo.AttendanceCount + 0.5)
    End Function

    Private Function GetDifficultyIndex(ByVal NH As Double, ByVal NL As Double, ByVal T As Integer) As Double

        If T > 0 Then

            ' For example, NH=6, NL=2, T=18 gives 8/18, which rounds to 0.44. A T of zero or less
            ' returns 0 instead of Infinity or NaN.
            Return Math.Round((NH + NL) / T, 2)
        Else
            Return 0.0
        End If
    End Function

    Private Function GetDiscriminationIndex(ByVal NH As Double, ByVal NL As Double, ByVal T As Integer) As Double

        If T > 0 Then
            ' The divisor is half of T. For example, NH=6, NL=2, T=18 gives 4/9 = 0.44. The result
            ' is then clamped to the range -1 to 1.
            Dim result As Double = Math.Round((NH - NL) / (0.5 * T), 2)
            If result > 1 Then
                Return 1
            ElseIf result < -1 Then
                Return -1
            Else
                Return result
            End If

        Else
            Return 0.0
        End If
    End Function


    Private Function GetNH(ByRef CurInfo As TPReportsOther.ReportInfo, ByVal QIndex As Integer, ByVal iTop27 As Integer) As Integer
        Dim devicelist() As String = CurInfo.DeviceIDList.ToArray
        Dim scorearray() As Double = New Double(CurInfo.DeviceIDList.Count - 1) {}
        Dim nh As Integer
        Dim j As Integer

        'Put responses in an array and sort them from smallest to largest
        For j = 0 To CurInfo.DeviceIDList.Count - 1
            ' PartResps must be index-parallel to DeviceIDList.
            scorearray(j) = CurInfo.PartResps(j).PTotal
        Next
        ' The device IDs are reordered along with their scores, ascending.
        Array.Sort(scorearray, devicelist)
        ' This reorders only the runs of equal scores, which sit next to each other after the
        ' sort.
        devicelist = TieBreakDnDScores(scorearray, devicelist)

        'Count and store how many students in top 27% got the question correct
        For j = scorearray.Length - 1 To scorearray.Length - iTop27 Step -1
            If CurInfo.QCorrectList(QIndex).Contains(devicelist(j)) = True Then
                nh = nh + 1
            End If
        Next
        Return nh
    End Function

    Private Function GetNL(ByRef CurInfo As TPReportsOther.ReportInfo, ByVal QIndex As Integer, ByVal iBottom27 As Integer) As Integer
        Dim devicelist() As String = CurInfo.DeviceIDList.ToArray
        Dim scorearray() As Double = New Double(CurInfo.DeviceIDList.Count - 1) {}
        Dim nl As Integer
        Dim j As Integer

        'Put responses in an array and sort them from smallest to largest
        For j = 0 To CurInfo.DeviceIDList.Count - 1
            scorearray(j) = CurInfo.PartResps(j).PTotal
        Next
        Array.Sort(scorearray, devicelist)
        devicelist = TieBreakDnDScores(scorearray, devicelist)

        'Count and store how many students in bottom 27% got the question correct
        For j = 0 To iBottom27 - 1
            If CurInfo.QCorrectList(QIndex).Contains(devicelist(j)) = True Then
                nl = nl + 1
            End If
        Next
        Return nl
    End Function

    ''' <summary>
    ''' Scores must be sorted ascending. Devs is changed in place and also returned. IDs in tied
    ''' runs are ordered by their zero-trimmed, upper-cased form but keep their original text.
    ''' </summary>
    Private Function TieBreakDnDScores(ByVal Scores() As Double, ByVal Devs() As String) As String()
        Dim i As Integer = 1
        Dim done As Boolean
        Dim tempresp As Double
        Dim devstemp As New List(Of String)

        If Scores.Length <= 1 Then Return Devs
        tempresp = Scores(0)
        devstemp.Add(Devs(0))


        ' The loop runs one step past the end so that the last run gets flushed.
        While (i <= Scores.Length)
            If i <> Scores.Length AndAlso tempresp = Scores(i) Then
                devstemp.Add(Devs(i))
            Else

                If devstemp.Count > 1 Then
                    devstemp.Sort(Function(a, b) String.Compare(TPReportsOther.LTrimZeros(a).ToUpper, TPReportsOther.LTrimZeros(b).ToUpper))
                    ' Within a tie, the IDs are in descending order, so the lowest ID lands
                    ' nearest the top end.
                    devstemp.Reverse()
                    ' The run ended at i-1, so it starts at i minus its length.
                    Array.Copy(devstemp.ToArray, 0, Devs, i - devstemp.Count, devstemp.Count)
                End If
                If i < Scores.Length Then
                    devstemp.Clear()
                    tempresp = Scores(i)
                    devstemp.Add(Devs(i))
                End If

            End If
            i = i + 1
        End While
        Return Devs
    End Function

    Private Function GetT(ByVal Count As Integer, ByVal QIndex As Integer, ByRef CurInfo As TPReportsOther.ReportInfo) As Integer
        Dim devicelist() As String = CurInfo.DeviceIDList.ToArray
        Dim scorearray() As Double = New Double(CurInfo.DeviceIDList.Count - 1) {}
        Dim RArray() As String
        Dim i As Integer
        Dim devindex As Integer
        Dim currad As String
        Dim total As Integer

        'Rank each device based on the total points for correct answers
        For i = 0 To CurInfo.DeviceIDList.Count - 1
            scorearray(i) = CurInfo.PartResps(i).PTotal
        Next
        Array.Sort(scorearray, devicelist)

        'Add response length for the n of students specified
        For i = 0 To Count - 1
            ' This maps the sorted ID back to its PartResps position.
            devindex = CurInfo.DeviceIDList.IndexOf(devicelist(i))
            RArray = Split(CurInfo.PartResps(devindex).Responses, "^/*|_DELIM4_|")
            ' Each response needs at least QIndex+1 fields.
            currad = StripExtraResponseData(RArray(QIndex))
            ' Only numeric answers add their length. Other answers add nothing.
            If IsNumeric(currad) Then total = total + currad.Length
        Next

        'Add response length for the top n of students specified
        For i = scorearray.Length - 1 To scorearray.Length - Count Step -1
            devindex = CurInfo.DeviceIDList.IndexOf(devicelist(i))
            RArray = Split(CurInfo.PartResps(devindex).Responses, "^/*|_DELIM4_|")
            currad = StripExtraResponseData(RArray(QIndex))
            If IsNumeric(currad) Then total = total + currad.Length
        Next

        Return total
    End Function

    Private Function StripExtraResponseData(ByVal s As String) As String
        ' Every lowercase c, i and space is removed. For example, "12 c" becomes "12".
        Return s.Replace("c", "").Replace("i", "").Replace(" ", "")
    End Function

    Public Sub RemoveVBChars(ByRef str As String)
        str = str.Replace(vbTab, "").Replace(vbCrLf, "").Replace(vbVerticalTab, "").Replace(vbCr, "").Replace(vbLf, "")
    End Sub

End Module
