' Computes descriptive statistics. Four helpers reduce a list of integer responses to mean,
' median, population variance and standard deviation, each rounded to four places. Variance builds
' on the mean, and standard deviation builds on the variance. ReturnStatistic turns a report's
' attended participants into mean, median or mode percentage scores, returned as text.
Imports Microsoft.Office.Interop
Imports System.Security.Cryptography
Imports ChilkatDotNet
Partial Public Module ReportingMethods
    ''' <summary>
    ''' Sums the responses and divides by their count, so 1, 2 and 4 give 7 / 3, rounded to 2.3333.
    ''' </summary>
    Private Function CalcMean(ByRef Responses As List(Of Integer)) As Double
        Dim Total As Double = 0
        Dim i As Integer = 0

        For i = 0 To (Responses.Count - 1)
            Total = Total + Responses(i)
        Next

        Return Math.Round(Total / Responses.Count, 4)
    End Function

    Private Function CalcMedian(ByRef Responses As List(Of Integer)) As Double
        ' This sorts the caller's own list, because the same list object is passed in.
        Responses.Sort()

        If Responses.Count Mod 2 = 1 Then
            Return Math.Round(CDec(Responses((Responses.Count - 1) / 2)), 4)
        Else
            ' With an even count the two middle entries are averaged, so 3 and 4 give 3.5.
            Return Math.Round((Responses((Responses.Count / 2)) + Responses(((Responses.Count / 2) - 1))) / 2, 4)
        End If
    End Function

    Private Function CalcVariance(ByRef Responses As List(Of Integer)) As Double
        Dim SumOfMeanDsq As Double = 0
        Dim Mean As Double = CalcMean(Responses)
        Dim Cnt As Integer = 0

        For Cnt = 0 To (Responses.Count - 1)
            SumOfMeanDsq = SumOfMeanDsq + (Responses(Cnt) - Mean) ^ 2
        Next

        ' Divides by the count rather than count minus one, giving the population variance. For 1,
        ' 2 and 4 the squared deviations from 2.3333 total about 4.6667, which gives 1.5556.
        Return Math.Round(SumOfMeanDsq / Responses.Count, 4)
    End Function

    Private Function CalcStandDev(ByRef Responses As List(Of Integer)) As Double
        ' Takes the square root of the already rounded variance, then rounds again.
        Return Math.Round(CalcVariance(Responses) ^ 0.5, 4)
    End Function

    Private Function ReturnStatistic(ByRef CurInfo As TPReportsOther.ReportInfo, ByVal Stat As String) As String
        Dim i, k As Integer
        Dim TotalUserParticipate As Integer

        Dim Results As New List(Of Double)

        Dim Result As String
        Dim CurrentLarg As Double
        Dim PrevNumCnt As Integer
        Dim CurNumCnt As Integer


        Select Case Stat
            Case "Mean"
                For i = 0 To (CurInfo.PartResps.Length - 1)
                    If CurInfo.PartResps(i).Attended Then
                        TotalUserParticipate = TotalUserParticipate + 1
                    End If
                Next
                ' Gives the share of all graded answers from attended participants that were
                ' correct. For example, 30 correct answers over 10 questions and 4 attendees gives
                ' 30 / 40 * 100 = 75.
                Result = Math.Round(CurInfo.TotalCorrectResponses / (CurInfo.GradedQuesCnt * (TotalUserParticipate)) * 100, 2)

            Case "Median"
                For i = 0 To (CurInfo.PartResps.Length - 1)
                    If CurInfo.PartResps(i).Attended Then
                        ' Each attended participant's score as a percentage of the graded
                        ' questions.
                        Results.Add(Math.Round(CurInfo.PartResps(i).CTotal / CurInfo.GradedQuesCnt * 100, 2))
                    End If

                Next

                Results.Sort()

                If Results.Count Mod 2 = 0 Then
                    Result = Math.Round((Results(Results.Count / 2) + Results((Results.Count / 2) - 1)) / 2, 2)
                Else
                    k = (Results.Count - 1) / 2
                    If k >= 0 Then
                        Result = Results(k)
                    Else
                        Result = Results(0)
                    End If

                End If

            Case "Mode"
                PrevNumCnt = 1
                CurNumCnt = 0


                For i = 0 To (CurInfo.PartResps.Length - 1)
                    If CurInfo.PartResps(i).Attended Then
                        Results.Add(Math.Round(CurInfo.PartResps(i).CTotal / CurInfo.GradedQuesCnt * 100, 2))
                    End If
                Next

                Results.Sort()

                ' Walks runs of equal values in the sorted scores. PrevNumCnt counts the current
                ' run, and CurNumCnt holds the longest run seen so far.
                CurrentLarg = Results(0)

                For i = 1 To (Results.Count - 1)
                    If Not Results(i) = CurrentLarg Then
                        ' When a run ends, a longer run replaces the result, and an equally long
                        ' run is appended after a comma.
                        If PrevNumCnt > CurNumCnt Then
                            CurNumCnt = PrevNumCnt
                            Result = CurrentLarg
                        ElseIf PrevNumCnt = CurNumCnt Then
                            Result = Result & ", " & CurrentLarg
                        End If
                        CurrentLarg = Results(i)
                        PrevNumCnt = 1
                    Else
                        PrevNumCnt = PrevNumCnt + 1
                    End If
                Next

                ' The last run is only closed here. For 50, 50, 70, 70, 90 the result is "50, 70".
                If PrevNumCnt > CurNumCnt Then
                    Result = CurrentLarg
                    CurNumCnt = PrevNumCnt

                ElseIf PrevNumCnt = CurNumCnt Then
                    Result = Result & ", " & CurrentLarg
                End If

        End Select

        Return Result
    End Function



End Module
