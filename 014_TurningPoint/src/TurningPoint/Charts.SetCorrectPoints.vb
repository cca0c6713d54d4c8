' Recolours the answer points of a Microsoft Graph chart so that correct answers stand out from
' the rest, using colour indices from a comma-delimited list. The method reads
' ControlModule.SetCulture on entry. It then works in two passes over the first series. The first
' pass gives only points beyond oldNumAnswers the incorrect style. The second pass checks every
' point against its answer value and gives it the correct or incorrect style. Series after the
' first get one series-wide fill, and pie-type charts also recolour legend entries and set slice
' explosion.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop.Graph

Namespace TurningPoint
Partial Public Class Charts

    ''' <summary>
    ''' sAnswerValues holds one entry per point, separated by ControlModule.m_oSettings.DEL1.
    ''' ColorIndices needs at least twelve comma-separated entries, because entry 10 colours correct
    ''' points and entry 11 colours the others. CurChart is passed ByRef, but only its contents are
    ''' changed.
    ''' </summary>
    Public Sub SetCorrectPoints(ByRef CurChart As Chart, ByVal sAnswerValues As String, ByVal ChartType As TPChartType, ByVal ColorIndices As String, Optional ByVal oldNumAnswers As Integer = 0)
        'ColorIndices is a comma delimited array of ColorIndicies in QuestionListOptions

        Dim bSetCulture As Boolean = ControlModule.SetCulture

        Dim i As Integer
        Dim j As Integer
        Dim NumSeries As Integer 'used to identify the total number of series in the chart
        Dim NumPoints As Integer 'used to identify the total number of points in a particular series
        Dim sColorIndices() As String 'arraay of ColorIndices
        Dim sAnswerValueArray() As String

        'get the series count and array of provided answer values
        NumSeries = CurChart.SeriesCollection.Count
        sColorIndices = Split(ColorIndices, ",")
        sAnswerValueArray = Split(sAnswerValues, ControlModule.m_oSettings.DEL1)

        'change correct point on all series in the chart
        For i = 1 To NumSeries
            ' Only series 1 gets per-point colouring. Every later series gets a single fill colour
            ' for the whole series.
            If i > 1 Then
                CurChart.SeriesCollection(i).Fill.ForeColor.schemecolor = -4105
            Else
                NumPoints = CurChart.SeriesCollection(i).Points.Count
                ' Padding the answer array means both loops below can read an entry for every
                ' point without going out of range when fewer answers than points were supplied.
                If UBound(sAnswerValueArray) < NumPoints - 1 Then
                    ReDim Preserve sAnswerValueArray(NumPoints - 1)
                End If

                ' Only points with indices above oldNumAnswers are reset here. With the default of
                ' 0, every point is reset, and when oldNumAnswers is at least NumPoints this loop
                ' does nothing.
                For j = (oldNumAnswers + 1) To NumPoints
                    Select Case ChartType
                        Case TPChartType.Vertical
                            ' For bar types, the matching point of the last series is hidden. When
                            ' the chart has one series, that is the same series being coloured.
                            CurChart.SeriesCollection(NumSeries).Points(j).Fill.visible = False
                            CurChart.SeriesCollection(NumSeries).Points(j).Fill.ForeColor.SchemeColor = -4142
                            ' The Vertical branch converts the entry with Val, while the
                            ' Horizontal branch assigns the string directly and relies on Option
                            ' Strict Off to convert it.
                            CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = Val(sColorIndices(11))
                        Case TPChartType.Horizontal, TPChartType.Offset
                            CurChart.SeriesCollection(NumSeries).Points(j).Fill.visible = False
                            CurChart.SeriesCollection(NumSeries).Points(j).Fill.ForeColor.SchemeColor = -4142
                            CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = sColorIndices(11)
                        Case TPChartType.Pie, TPChartType.DisPie, TPChartType.Doughnut
                            'other chart types being applied correct point for legend

                            If CurChart.HasLegend Then
                                ' Legend entry j is taken to match point j, so its text gets the
                                ' same incorrect colour index as the point.
                                CurChart.Legend.LegendEntries(j).Font.ColorIndex = sColorIndices(11)
                            End If

                            With CurChart.SeriesCollection(i).Points(j)
                                .Fill.visible = False
                                .Fill.ForeColor.SchemeColor = -4142
                                .Fill.BackColor.SchemeColor = -4105
                                ' Distributed pies keep every slice exploded at 25, and other pie
                                ' types go back to 0. The value is compared first, so it is
                                ' written only when it differs.
                                If ChartType = TPChartType.DisPie Then
                                    If .Explosion <> 25 Then
                                        .Explosion = 25
                                    End If
                                Else
                                    If .Explosion <> 0 Then
                                        .Explosion = 0
                                    End If
                                End If
                            End With
                    End Select
                Next j

                ' This pass restyles every point, not only new ones. A point counts as correct
                ' when its entry is exactly "Correct" or a number above 0, so "2" and "0.5" are
                ' correct while "0" and "-1" are not.
                Select Case ChartType
                    Case TPChartType.Vertical
                        For j = 1 To NumPoints
                            If (sAnswerValueArray(j - 1) = "Correct" OrElse (IsNumeric(sAnswerValueArray(j - 1)) AndAlso CDbl(sAnswerValueArray(j - 1)) > 0)) Then
                                CurChart.SeriesCollection(i).Points(j).Fill.visible = False
                                CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = -4142
                                CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = Val(sColorIndices(10))
                            Else
                                CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = sColorIndices(11)
                            End If
                        Next j
                    Case TPChartType.Horizontal, TPChartType.Offset
                        For j = 1 To NumPoints
                            ' Horizontal and offset charts read the answers in reverse. With 4
                            ' points, point 1 uses entry 3 and point 4 uses entry 0.
                            If (sAnswerValueArray(NumPoints - j) = "Correct" OrElse (IsNumeric(sAnswerValueArray(NumPoints - j)) AndAlso CDbl(sAnswerValueArray(NumPoints - j)) > 0)) Then
                                CurChart.SeriesCollection(i).Points(j).Fill.visible = False
                                CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = -4142
                                CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = sColorIndices(10)
                            Else
                                CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = sColorIndices(11)
                            End If
                        Next j
                    Case TPChartType.Pie, TPChartType.DisPie, TPChartType.Doughnut
                        For j = 1 To NumPoints
                            If (sAnswerValueArray(j - 1) = "Correct" OrElse (IsNumeric(sAnswerValueArray(j - 1)) AndAlso CDbl(sAnswerValueArray(j - 1)) > 0)) Then
                                CurChart.SeriesCollection(i).Points(j).Fill.visible = False
                                CurChart.SeriesCollection(i).Points(j).Fill.ForeColor.SchemeColor = -4142

                                If CurChart.HasLegend Then
                                    CurChart.Legend.LegendEntries(j).Font.ColorIndex = sColorIndices(10)
                                End If

                                With CurChart.SeriesCollection(i).Points(j)
                                    .Fill.ForeColor.SchemeColor = sColorIndices(10)
                                    ' Correct slices are pulled out further than the rest: 20 for
                                    ' doughnuts and 30 for the two pie types, compared with 25 or
                                    ' 0 for incorrect slices.
                                    If ChartType = TPChartType.Doughnut Then
                                        If .Explosion <> 20 Then
                                            .Explosion = 20
                                        End If
                                    Else
                                        If .Explosion <> 30 Then
                                            .Explosion = 30
                                        End If

                                    End If
                                End With
                            Else
                                ' Incorrect pie points get the same styling as in the reset loop,
                                ' and here Explosion is written without first comparing it.
                                If CurChart.HasLegend Then
                                    CurChart.Legend.LegendEntries(j).Font.ColorIndex = sColorIndices(11)
                                End If
                                With CurChart.SeriesCollection(i).Points(j)
                                    .Fill.visible = False
                                    .Fill.ForeColor.SchemeColor = -4142
                                    .Fill.BackColor.SchemeColor = -4105
                                    If ChartType = TPChartType.DisPie Then
                                        .Explosion = 25
                                    Else
                                        .Explosion = 0
                                    End If
                                End With
                            End If
                        Next j
                End Select
            End If
        Next i

        ' RestoreCulture runs only when the SetCulture read on entry returned True. When it
        ' returned False, no restore is attempted.
        If bSetCulture = True Then
            ControlModule.RestoreCulture()
        End If
    End Sub
End Class
End Namespace
