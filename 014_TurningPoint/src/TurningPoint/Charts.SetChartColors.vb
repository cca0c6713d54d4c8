' Applies scheme colors to a Graph chart's series or data points from a comma-separated list of
' color indices, or sets them to the value -4105 when the list is empty. With more than one series
' (and not a doughnut chart), each series is colored in turn. Otherwise only the last series is
' handled, and its points are colored in an order and from a starting point chosen by the chart
' type. Pie-type charts also get their slice explosion and legend entry font color set. The
' culture is switched through SetCulture before any chart access and restored at the end only when
' that call returned True.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint.PpSlideLayout
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Interop.Excel

Namespace TurningPoint

Partial Public Class Charts


    ''' <summary>
    ''' Each ColorIndices entry is read with Val, so a non-numeric entry becomes 0. oldNumAnswers
    ''' makes the pie and default paths skip the first oldNumAnswers points; the Horizontal and
    ''' Offset paths ignore it.
    ''' </summary>
    Public Sub SetChartColors(ByRef CurChart As Microsoft.Office.Interop.Graph.Chart, ByVal ChartType As TPChartType, ByVal ColorIndices As String, Optional ByVal oldNumAnswers As Integer = 0)
        Dim ColorList As String() = Split(ColorIndices, ",")
        Dim pt As Integer
        Dim i As Integer
        Dim cc As Integer
        Dim Skip As Boolean = False
        Dim SetCult As Boolean
        Dim Start As Integer
        Dim LastPoint As Integer
        ' The returned flag is kept so that RestoreCulture at the end runs only when SetCulture
        ' returned True.
        SetCult = SetCulture()
        cc = CurChart.SeriesCollection.Count
        ' A doughnut chart with several series falls through to the branch below, which only
        ' touches the last series.
        If cc > 1 AndAlso ChartType <> TPChartType.Doughnut Then
            For pt = 1 To cc

                If ColorIndices <> "" Then
                    ' Series pt takes entry pt-1, so the list needs at least cc entries; for
                    ' example, "3,5" with two series gives series 1 color 3 and series 2 color 5.
                    CurChart.SeriesCollection(pt).Fill.ForeColor.SchemeColor = Val(ColorList(pt - 1))
                Else
                    CurChart.SeriesCollection(pt).Fill.ForeColor.SchemeColor = -4105
                End If
            Next
        ElseIf cc > 0 Then
            ' Each case writes back the fill type the series already has, and a type outside 1 to
            ' 4 is left as it is.
            Select Case CurChart.SeriesCollection(cc).Fill.Type
                Case 1 'Solid
                    CurChart.SeriesCollection(cc).Fill.Type = 1
                Case 2 'Gradient
                    CurChart.SeriesCollection(cc).Fill.Type = 2
                Case 3 'Pattern
                    CurChart.SeriesCollection(cc).Fill.Type = 3
                Case 4 'Picture
                    CurChart.SeriesCollection(cc).Fill.Type = 4
            End Select

            If ColorIndices <> "" Then
                If ChartType = TPChartType.Horizontal Then
                    Dim LastColorIndex As Integer = CurChart.SeriesCollection(cc).Points.Count + 1
                    Dim CurColorIndex As Integer = 0
                    Start = 1
                    LastPoint = CurChart.SeriesCollection(cc).Points.Count
                    ' Points are walked from last to first while the color index counts up, so
                    ' with four points and "3,5,7,9", point 4 gets 3, point 3 gets 5, point 2 gets
                    ' 7 and point 1 gets 9.
                    For pt = LastPoint To Start Step -1
                        ' A point whose fill type is -4142 keeps its fill, but CurColorIndex still
                        ' advances, so the points after it keep their positional colors.
                        If CurChart.SeriesCollection(cc).Points(pt).Fill.Type = -4142 Then
                            Skip = True
                        End If
                        If Not Skip Then
                            CurChart.SeriesCollection(cc).Points(pt).Fill.ForeColor.SchemeColor = Val(ColorList(CurColorIndex))
                        Else
                            ' Clearing the flag here limits the skip to this one point.
                            Skip = False
                        End If
                        CurColorIndex = CurColorIndex + 1
                    Next

                ElseIf ChartType = TPChartType.Offset Then
                    ' Uses the same reverse walk and skip rule as the Horizontal branch.
                    Dim LastColorIndex As Integer = CurChart.SeriesCollection(cc).Points.Count + 1
                    Dim CurColorIndex As Integer = 0
                    Start = 1
                    LastPoint = CurChart.SeriesCollection(cc).Points.Count
                    For pt = LastPoint To Start Step -1
                        If CurChart.SeriesCollection(cc).Points(pt).Fill.Type = -4142 Then
                            Skip = True
                        End If
                        If Not Skip Then
                            CurChart.SeriesCollection(cc).Points(pt).Fill.ForeColor.SchemeColor = Val(ColorList(CurColorIndex))
                        Else
                            Skip = False
                        End If
                        CurColorIndex = CurColorIndex + 1
                    Next
                ElseIf ChartType = TPChartType.Doughnut Or ChartType = TPChartType.Pie Or ChartType = TPChartType.DisPie Then


                    ' Points up to oldNumAnswers are left alone, and ColorList is still indexed by
                    ' point position; for example, oldNumAnswers 2 with five points colors points
                    ' 3 to 5 from entries 2 to 4.
                    Start = oldNumAnswers + 1
                    LastPoint = CurChart.SeriesCollection(cc).Points.Count
                    For pt = Start To LastPoint
                        ' Only DisPie slices are pulled out, to an explosion of 25; the other pie
                        ' types are set back to 0, and a slice already at the target value is not
                        ' rewritten.
                        If ChartType <> TPChartType.DisPie Then
                            If CurChart.SeriesCollection(cc).Points(pt).explosion <> 0 Then
                                CurChart.SeriesCollection(cc).Points(pt).Explosion = 0
                            End If
                        Else
                            If CurChart.SeriesCollection(cc).Points(pt).Explosion <> 25 Then
                                CurChart.SeriesCollection(cc).Points(pt).Explosion = 25
                            End If
                        End If
                        ' A patterned slice is hidden while its color is set and Solid is applied,
                        ' then shown again so it ends as a visible solid fill.
                        If CurChart.SeriesCollection(cc).Points(pt).Fill.Type = Microsoft.Office.Core.MsoFillType.msoFillPatterned Then
                            CurChart.SeriesCollection(cc).Points(pt).Fill.Visible = False
                            ' The legend entry shares the point's index, so the legend must have
                            ' at least LastPoint entries.
                            CurChart.Legend.LegendEntries(pt).Font.ColorIndex = -4105
                            CurChart.SeriesCollection(cc).Points(pt).Fill.ForeColor.SchemeColor = Val(ColorList(pt - 1))
                            CurChart.SeriesCollection(cc).Points(pt).Fill.Solid()
                            CurChart.SeriesCollection(cc).Points(pt).Fill.Visible = True
                        Else
                            CurChart.Legend.LegendEntries(pt).Font.ColorIndex = -4105
                            CurChart.SeriesCollection(cc).Points(pt).Fill.ForeColor.SchemeColor = Val(ColorList(pt - 1))
                            CurChart.SeriesCollection(cc).Points(pt).Fill.Solid()
                        End If
                    Next
                Else
                    ' Other chart types use the same start point and positional color lookup, with
                    ' no explosion or legend change.
                    Start = oldNumAnswers + 1
                    LastPoint = CurChart.SeriesCollection(cc).Points.Count
                    For pt = Start To LastPoint
                        If CurChart.SeriesCollection(cc).Points(pt).Fill.Type = Microsoft.Office.Core.MsoFillType.msoFillPatterned Then
                            ' For a patterned point, the color is first set to -4142 and then to
                            ' the list color.
                            CurChart.SeriesCollection(cc).Points(pt).Fill.Visible = False
                            CurChart.SeriesCollection(cc).Points(pt).Fill.ForeColor.SchemeColor = -4142
                            CurChart.SeriesCollection(cc).Points(pt).Fill.ForeColor.SchemeColor = Val(ColorList(pt - 1))
                        Else
                            CurChart.SeriesCollection(cc).Points(pt).Fill.ForeColor.SchemeColor = Val(ColorList(pt - 1))
                        End If
                    Next

                End If
            ElseIf ChartType = TPChartType.Doughnut Or ChartType = TPChartType.Pie Or ChartType = TPChartType.DisPie Then
                ' With no color list, pie-type slices get the same explosion handling, but each
                ' point and its legend font is set to -4105.
                Start = oldNumAnswers + 1
                LastPoint = CurChart.SeriesCollection(cc).Points.Count
                For pt = Start To LastPoint
                    If ChartType <> TPChartType.DisPie Then
                        If CurChart.SeriesCollection(cc).Points(pt).explosion <> 0 Then
                            CurChart.SeriesCollection(cc).Points(pt).Explosion = 0
                        End If
                    Else
                        If CurChart.SeriesCollection(cc).Points(pt).Explosion <> 25 Then
                            CurChart.SeriesCollection(cc).Points(pt).Explosion = 25
                        End If
                    End If


                    If CurChart.SeriesCollection(cc).Points(pt).Fill.Type = Microsoft.Office.Core.MsoFillType.msoFillPatterned Then
                        CurChart.SeriesCollection(cc).Points(pt).Fill.visible = False
                    End If
                    CurChart.Legend.LegendEntries(pt).Font.ColorIndex = -4105
                    CurChart.SeriesCollection(cc).Points(pt).Fill.ForeColor.SchemeColor = -4105
                    CurChart.SeriesCollection(cc).Points(pt).Fill.Solid()
                Next
            Else
                'Set the colors to accomidate the response colors.
                Start = oldNumAnswers + 1
                LastPoint = CurChart.SeriesCollection(cc).Points.Count
                For i = Start To LastPoint
                    ' When the host application's Version is below 12, only points whose fill type
                    ' is not -4142 are rewritten; otherwise every point from Start is rewritten
                    ' inside a Try.
                    If Val(PPApp.Version) < 12 Then

                        If CurChart.SeriesCollection(cc).Points(i).Fill.Type = Microsoft.Office.Core.MsoFillType.msoFillPatterned Then
                            CurChart.SeriesCollection(cc).Points(i).Fill.visible = False
                        End If

                        If CurChart.SeriesCollection(cc).Points(i).Fill.Type <> -4142 Then 'Texured fill bug - bluish backgrounds on white charts
                            CurChart.SeriesCollection(cc).Points(i).Fill.ForeColor.SchemeColor = -4142
                            CurChart.SeriesCollection(cc).Points(i).Fill.ForeColor.SchemeColor = -4105
                        End If
                    Else
                        ' Any exception from a point is swallowed, so the loop goes on with the
                        ' next point.
                        Try

                            CurChart.SeriesCollection(cc).Points(i).Fill.visible = False
                            CurChart.SeriesCollection(cc).Points(i).Fill.ForeColor.SchemeColor = -4142
                            CurChart.SeriesCollection(cc).Points(i).Fill.ForeColor.SchemeColor = -4105

                        Catch ex As Exception

                        End Try
                    End If
                Next
            End If


        End If
        ' Runs only if SetCulture returned True at the start.
        If SetCult = True Then RestoreCulture()
    End Sub

   
End Class
End Namespace
