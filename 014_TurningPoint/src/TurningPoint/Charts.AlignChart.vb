' Fits a chart object and its slide shape to the slide layout, using hand-measured positions,
' sizes, gap widths and font sizes. The values are chosen by chart type, by answer count and, for
' doughnut and pie charts, by the legend's current position. AlignChart does all of this: it calls
' SetCulture first, branches on ChartType, and calls RestoreCulture at the end when SetCulture
' returned True. Vertical and horizontal charts take data-label font sizes from GetClosestFont
' applied to the plot width. Horizontal charts read the shapes named TPAnswers and TPChart, and
' offset charts rewrite TPAnswers, so those shapes must exist on CurSlide. Series objects used in
' the vertical, horizontal and offset loops are passed to ReleaseCOMObjects afterwards.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Graph

Namespace TurningPoint
Partial Public Class Charts

#Region "AlignChart - Aligns the chart on the slide depending on the chart type and number of answers"

    ''' <summary>
    ''' This subroutine aligns the chart in relation to the other objects on the slide depending
    ''' on the chart type and number of answers.
    ''' </summary>
    Public Sub AlignChart(ByRef CurSlide As PowerPoint.Slide, ByRef oShape As PowerPoint.Shape, ByVal ChartType As TPChartType, ByVal iNumAnswers As Integer, _
                          ByVal oGraph As Microsoft.Office.Interop.Graph.Chart)
        'Align Vertical

        Dim iSeries As Integer
        ' Shared loop variable for the For Each passes in the vertical, horizontal and offset
        ' branches. It is declared here rather than in each loop so that ReleaseCOMObjects can be
        ' handed it once the loop has finished.
        Dim oSeries As Series
        ' The count is read once, before any branch runs. The doughnut and pie label loops index
        ' SeriesCollection from 1 up to this value, so they cover exactly the series present at
        ' entry. If the chart has no series, those loops do not run at all.
        Dim iSeriesCount As Integer

        iSeriesCount = oGraph.SeriesCollection.Count

        ' Holds whatever SetCulture reports. The final If block uses it so that RestoreCulture is
        ' only called when SetCulture returned True, which keeps the restore paired with a
        ' successful set.
        Dim bCultureSet As Boolean

        'Make sure "." is treated as the decimal separator for parsing purposes.
        bCultureSet = SetCulture()

        ' Each chart type has its own layout strategy. A ChartType value that matches none of the
        ' cases leaves the chart untouched, and the method goes straight to the culture restore at
        ' the end.
        Select Case ChartType

            'Vertical Chart - Temp solution to get data labels inside
            Case TPChartType.Vertical

                'Size down the axis values
                If oGraph.HasAxis(Graph.XlAxisType.xlCategory) = True Then

                    ' The category-axis tick labels get smaller once there are eight or more
                    ' answers, because more labels must share the same axis length. For example, 7
                    ' answers gives 12-point labels and 8 answers gives 10-point labels.
                    If iNumAnswers < 8 Then
                        ' Axis index 1 is the category axis, the same axis whose presence the
                        ' HasAxis(xlCategory) test has just confirmed.
                        oGraph.Axes(1).TickLabels.Font.Size = 12
                    Else
                        oGraph.Axes(1).TickLabels.Font.Size = 10
                    End If

                End If


                'Get the correct font size for the chart. 
                Dim iFontSize As Integer = GetClosestFont((oGraph.PlotArea.Width / (2 * iNumAnswers)) / 2)

                ' Before this loop, iFontSize is set to GetClosestFont(PlotArea.Width / (2 *
                ' iNumAnswers) / 2), so the font shrinks as the bars get narrower. For example, a
                ' 400-point plot with 5 answers passes 400 / 10 / 2 = 20 to GetClosestFont. The
                ' divisor assumes iNumAnswers is at least 1. The loop then changes only the points
                ' that already show a label.
                For Each oSeries In oGraph.SeriesCollection
                    For Each oPoint As Microsoft.Office.Interop.Graph.Point In oSeries.Points
                        If oPoint.HasDataLabel Then

                            ' Turning the label off and on again recreates it at its default
                            ' position. Because of this, the upward nudge below is always measured
                            ' from the default spot, and calling AlignChart again does not push
                            ' the label higher and higher.
                            oPoint.HasDataLabel = False
                            oPoint.HasDataLabel = True
                            ' The font size has to be set before the move, because the next line
                            ' lifts the label by exactly its font size. For example, with a
                            ' 14-point label the label's Top drops by 14 points, which moves it
                            ' up.
                            oPoint.DataLabel.Font.Size = iFontSize

                            'Move up the data label so it's not cut off in the grey box
                            oPoint.DataLabel.Top = oPoint.DataLabel.Top - oPoint.DataLabel.Font.Size
                        End If
                    Next
                Next

                ' The series variable used by the loops above is passed to ReleaseCOMObjects.
                ' Point objects are not released here.
                ReleaseCOMObjects(oSeries)

            ' Doughnut layout is a lookup table with one block per legend position (bottom, top,
            ' right, left, corner). Inside each block, the entry is picked by answer count from 1
            ' to 10. With no legend, or any other legend position, the plot area is left as it is,
            ' and only the data-label fonts and the later overlap checks apply.
            Case TPChartType.Doughnut

                'if the chart has a legend on the bottom, snap the top edge of legend to the active shape
                If oGraph.HasLegend = True Then
                    ' In the bottom-legend table, the plot area stays square, near the top of the
                    ' chart, and roughly 230 to 246 points on a side. This leaves the lower part
                    ' of the chart for the legend.
                    If oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom Then

                        ' Answer counts outside 1 to 10 match no Case, so the plot area keeps its
                        ' current geometry. Several counts share identical values: 1 to 3, 4 to 6,
                        ' and 7 to 9 each use one setting.
                        Select Case iNumAnswers

                            Case 1
                                oGraph.PlotArea.Top = 25
                                oGraph.PlotArea.Left = 59
                                oGraph.PlotArea.Height = 244
                                oGraph.PlotArea.Width = 244
                                ' After the plot area changes, the legend is given back the
                                ' position it already had. This asks the chart to lay the legend
                                ' out again for that position against the new plot area. The same
                                ' write-back follows every entry in these tables.
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 2
                                oGraph.PlotArea.Top = 25
                                oGraph.PlotArea.Left = 59
                                oGraph.PlotArea.Height = 244
                                oGraph.PlotArea.Width = 244
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 3
                                oGraph.PlotArea.Top = 25
                                oGraph.PlotArea.Left = 59
                                oGraph.PlotArea.Height = 244
                                oGraph.PlotArea.Width = 244
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 4
                                oGraph.PlotArea.Top = 20
                                oGraph.PlotArea.Left = 58
                                oGraph.PlotArea.Height = 246
                                oGraph.PlotArea.Width = 246
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 5
                                oGraph.PlotArea.Top = 20
                                oGraph.PlotArea.Left = 58
                                oGraph.PlotArea.Height = 246
                                oGraph.PlotArea.Width = 246
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 6
                                oGraph.PlotArea.Top = 20
                                oGraph.PlotArea.Left = 58
                                oGraph.PlotArea.Height = 246
                                oGraph.PlotArea.Width = 246
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom


                            Case 7
                                oGraph.PlotArea.Top = 21
                                oGraph.PlotArea.Left = 63
                                oGraph.PlotArea.Height = 233
                                oGraph.PlotArea.Width = 233
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 8
                                oGraph.PlotArea.Top = 21
                                oGraph.PlotArea.Left = 63
                                oGraph.PlotArea.Height = 233
                                oGraph.PlotArea.Width = 233
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 9
                                oGraph.PlotArea.Top = 21
                                oGraph.PlotArea.Left = 63
                                oGraph.PlotArea.Height = 233
                                oGraph.PlotArea.Width = 233
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 10
                                oGraph.PlotArea.Top = 20
                                oGraph.PlotArea.Left = 65
                                oGraph.PlotArea.Height = 230
                                oGraph.PlotArea.Width = 230
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom
                        End Select

                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop Then

                        ' With the legend on top, the plot area moves down and shrinks as answers
                        ' grow, because the legend gets taller. It goes from a 244-point square at
                        ' Top 48 for one answer to a 156-point square at Top 95 for ten answers.
                        Select Case iNumAnswers

                            Case 1
                                oGraph.PlotArea.Top = 48
                                oGraph.PlotArea.Left = 59
                                oGraph.PlotArea.Height = 244
                                oGraph.PlotArea.Width = 244
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 2
                                oGraph.PlotArea.Top = 48
                                oGraph.PlotArea.Left = 59
                                oGraph.PlotArea.Height = 244
                                oGraph.PlotArea.Width = 244
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 3
                                oGraph.PlotArea.Top = 48
                                oGraph.PlotArea.Left = 59
                                oGraph.PlotArea.Height = 244
                                oGraph.PlotArea.Width = 244
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 4
                                oGraph.PlotArea.Top = 59
                                oGraph.PlotArea.Left = 77
                                oGraph.PlotArea.Height = 207
                                oGraph.PlotArea.Width = 207
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 5
                                oGraph.PlotArea.Top = 59
                                oGraph.PlotArea.Left = 77
                                oGraph.PlotArea.Height = 207
                                oGraph.PlotArea.Width = 207
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 6
                                oGraph.PlotArea.Top = 59
                                oGraph.PlotArea.Left = 77
                                oGraph.PlotArea.Height = 207
                                oGraph.PlotArea.Width = 207
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 7
                                oGraph.PlotArea.Top = 77
                                oGraph.PlotArea.Left = 91
                                oGraph.PlotArea.Height = 178
                                oGraph.PlotArea.Width = 178
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 8
                                oGraph.PlotArea.Top = 77
                                oGraph.PlotArea.Left = 91
                                oGraph.PlotArea.Height = 178
                                oGraph.PlotArea.Width = 178
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 9
                                oGraph.PlotArea.Top = 77
                                oGraph.PlotArea.Left = 91
                                oGraph.PlotArea.Height = 178
                                oGraph.PlotArea.Width = 178
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 10
                                oGraph.PlotArea.Top = 95
                                oGraph.PlotArea.Left = 102
                                oGraph.PlotArea.Height = 156
                                oGraph.PlotArea.Width = 156
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop
                        End Select

                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight Then

                        ' With the legend on the right, the plot area sits near the left edge
                        ' (Left 23 for one to three answers, 56 to 59 for more). Its side varies
                        ' from 196 to 221 points, which leaves the right-hand side free for the
                        ' legend.
                        Select Case iNumAnswers

                            Case 1
                                oGraph.PlotArea.Top = 51
                                oGraph.PlotArea.Left = 23
                                oGraph.PlotArea.Height = 215
                                oGraph.PlotArea.Width = 215
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 2
                                oGraph.PlotArea.Top = 48
                                oGraph.PlotArea.Left = 23
                                oGraph.PlotArea.Height = 221
                                oGraph.PlotArea.Width = 221
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 3
                                oGraph.PlotArea.Top = 51
                                oGraph.PlotArea.Left = 23
                                oGraph.PlotArea.Height = 214
                                oGraph.PlotArea.Width = 214
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 4
                                oGraph.PlotArea.Top = 44
                                oGraph.PlotArea.Left = 56
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 5
                                oGraph.PlotArea.Top = 44
                                oGraph.PlotArea.Left = 56
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 6
                                oGraph.PlotArea.Top = 44
                                oGraph.PlotArea.Left = 56
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 7
                                oGraph.PlotArea.Top = 38
                                oGraph.PlotArea.Left = 56
                                oGraph.PlotArea.Height = 200
                                oGraph.PlotArea.Width = 200
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 8
                                oGraph.PlotArea.Top = 38
                                oGraph.PlotArea.Left = 56
                                oGraph.PlotArea.Height = 200
                                oGraph.PlotArea.Width = 200
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 9
                                oGraph.PlotArea.Top = 38
                                oGraph.PlotArea.Left = 56
                                oGraph.PlotArea.Height = 200
                                oGraph.PlotArea.Width = 200
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 10
                                oGraph.PlotArea.Top = 38
                                oGraph.PlotArea.Left = 59
                                oGraph.PlotArea.Height = 196
                                oGraph.PlotArea.Width = 196
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight
                        End Select

                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft Then

                        ' The left-legend table uses the same tops and nearly the same squares as
                        ' the right-legend table. Left is pushed out to between 106 and 125 points
                        ' so the plot clears a legend on its left. For example, one answer gives
                        ' Left 125 here against 23 in the right-legend table.
                        Select Case iNumAnswers

                            Case 1
                                oGraph.PlotArea.Top = 51
                                oGraph.PlotArea.Left = 125
                                oGraph.PlotArea.Height = 215
                                oGraph.PlotArea.Width = 215
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 2
                                oGraph.PlotArea.Top = 48
                                oGraph.PlotArea.Left = 118
                                oGraph.PlotArea.Height = 221
                                oGraph.PlotArea.Width = 221
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 3
                                oGraph.PlotArea.Top = 51
                                oGraph.PlotArea.Left = 125
                                oGraph.PlotArea.Height = 214
                                oGraph.PlotArea.Width = 214
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 4
                                oGraph.PlotArea.Top = 44
                                oGraph.PlotArea.Left = 108
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 5
                                oGraph.PlotArea.Top = 44
                                oGraph.PlotArea.Left = 108
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 6
                                oGraph.PlotArea.Top = 44
                                oGraph.PlotArea.Left = 108
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 7
                                oGraph.PlotArea.Top = 39
                                oGraph.PlotArea.Left = 106
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 8
                                oGraph.PlotArea.Top = 39
                                oGraph.PlotArea.Left = 106
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft
                            Case 9
                                oGraph.PlotArea.Top = 39
                                oGraph.PlotArea.Left = 106
                                oGraph.PlotArea.Height = 197
                                oGraph.PlotArea.Width = 197
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 10
                                oGraph.PlotArea.Top = 38
                                oGraph.PlotArea.Left = 107
                                oGraph.PlotArea.Height = 195
                                oGraph.PlotArea.Width = 195
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                        End Select
                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner Then

                        ' With the legend in the corner, each extra answer pushes the plot area
                        ' further down and shrinks it. It goes from a 215-point square at Top 69
                        ' for one answer to a 47-point square at Top 203 for ten answers.
                        Select Case iNumAnswers

                            Case 1
                                oGraph.PlotArea.Top = 69
                                oGraph.PlotArea.Left = 23
                                oGraph.PlotArea.Height = 215
                                oGraph.PlotArea.Width = 215
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 2
                                oGraph.PlotArea.Top = 68
                                oGraph.PlotArea.Left = 23
                                oGraph.PlotArea.Height = 221
                                oGraph.PlotArea.Width = 221
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 3
                                oGraph.PlotArea.Top = 80
                                oGraph.PlotArea.Left = 23
                                oGraph.PlotArea.Height = 214
                                oGraph.PlotArea.Width = 214
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 4
                                oGraph.PlotArea.Top = 96
                                oGraph.PlotArea.Left = 70
                                oGraph.PlotArea.Height = 170
                                oGraph.PlotArea.Width = 170
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 5
                                oGraph.PlotArea.Top = 114
                                oGraph.PlotArea.Left = 79
                                oGraph.PlotArea.Height = 152
                                oGraph.PlotArea.Width = 152
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 6
                                oGraph.PlotArea.Top = 132
                                oGraph.PlotArea.Left = 88
                                oGraph.PlotArea.Height = 134
                                oGraph.PlotArea.Width = 134
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 7
                                oGraph.PlotArea.Top = 149
                                oGraph.PlotArea.Left = 104
                                oGraph.PlotArea.Height = 105
                                oGraph.PlotArea.Width = 105
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 8
                                oGraph.PlotArea.Top = 167
                                oGraph.PlotArea.Left = 113
                                oGraph.PlotArea.Height = 87
                                oGraph.PlotArea.Width = 87
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 9
                                oGraph.PlotArea.Top = 185
                                oGraph.PlotArea.Left = 122
                                oGraph.PlotArea.Height = 69
                                oGraph.PlotArea.Width = 69
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 10
                                oGraph.PlotArea.Top = 203
                                oGraph.PlotArea.Left = 134
                                oGraph.PlotArea.Height = 47
                                oGraph.PlotArea.Width = 47
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner
                        End Select
                    End If
                End If

                ' Data-label fonts are set for each series that shows labels, whether or not a
                ' legend exists. The loop runs over the series count captured on entry.
                For iSeries = 1 To iSeriesCount

                    If oGraph.SeriesCollection(iSeries).hasdatalabels = True Then

                        With oGraph.SeriesCollection(iSeries).datalabels

                            ' Label size steps down as slices get thinner. One to four answers use
                            ' 24 points, five or six use 19, and every other count, including
                            ' counts above ten, uses 16.
                            Select Case iNumAnswers
                                Case 1, 2, 3, 4
                                    .font.size = 24
                                Case 5, 6
                                    .font.size = 19
                                Case Else
                                    .font.size = 16
                            End Select

                        End With
                    End If


                Next

                ' This second legend pass checks what the chart actually rendered after the table
                ' values were applied. If the legend grew and now overlaps the plot area, it
                ' adjusts the plot area.
                If oGraph.HasLegend = True Then

                    If oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop Then

                        ' Was the legend resized.  (This should catch the transparent graph shape overlapping 
                        ' the legend.)
                        If oGraph.Legend.Top + oGraph.Legend.Height > oGraph.PlotArea.Top Then

                            ' The overlap is the distance the legend's bottom edge reaches past
                            ' the plot top. For example, a legend at Top 5 with Height 50 ends at
                            ' 55, and with the plot at Top 48 the overlap is 7.
                            Dim iDiff As Double
                            ' Adjust the size of the transparent graph shape to make space for the legend.
                            iDiff = oGraph.Legend.Top + oGraph.Legend.Height - oGraph.PlotArea.Top
                            ' The plot is moved down by the overlap plus 10 points of clearance.
                            ' In the example above, the plot goes from 48 to 65, which leaves a
                            ' 10-point gap below the legend's bottom edge at 55.
                            oGraph.PlotArea.Top += iDiff + 10
                            oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                        End If

                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom Then

                        ' For a bottom legend, the test is whether the plot's bottom edge (Top +
                        ' Height) runs below the legend's top. For example, Top 25 and Height 244
                        ' end at 269, which overlaps a legend starting at 260.
                        If (oGraph.PlotArea.Top + oGraph.PlotArea.Height) > oGraph.Legend.Top Then

                            Dim iDiff As Double
                            iDiff = oGraph.PlotArea.Top + oGraph.PlotArea.Height - oGraph.Legend.Top
                            ' Here the plot is moved up to the very top of the chart instead of
                            ' being shrunk. In the example above, the plot bottom moves from 269
                            ' to 244, which clears the legend only when the legend starts at or
                            ' below that edge.
                            oGraph.PlotArea.Top = 0
                            oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                        End If

                    End If

                End If

            ' Both pie kinds share one table per legend position, keyed by answer count from 1 to
            ' 10. The pie plot areas are wide rather than square; for example, 183 by 73 points in
            ' the bottom-legend table. Counts outside 1 to 10, and legends in any other position,
            ' leave the plot area as it is.
            Case TPChartType.Pie, TPChartType.DisPie

                If oGraph.HasLegend = True Then

                    ' In the bottom-legend table, the plot sits between Top 74 and 110. It gets
                    ' larger for seven or more answers, growing from 183 by 73 up to 231 by 92.
                    If oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom Then

                        Select Case iNumAnswers

                            Case 1
                                'Align 1 Answer

                                oGraph.PlotArea.Top = 110
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 2
                                'Align 2 Answers

                                oGraph.PlotArea.Top = 110
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 3
                                'Align 3 Answers

                                oGraph.PlotArea.Top = 110
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 4
                                'Align 4 Answers

                                oGraph.PlotArea.Top = 101
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 5
                                'Align 5 Answers

                                oGraph.PlotArea.Top = 101
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 6
                                'Align 6 Answers

                                oGraph.PlotArea.Top = 99
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 77
                                oGraph.PlotArea.Width = 194
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 7
                                'Align 7 Answers

                                oGraph.PlotArea.Top = 85
                                oGraph.PlotArea.Left = 71
                                oGraph.PlotArea.Height = 88
                                oGraph.PlotArea.Width = 221
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 8
                                'Align 8 Answers

                                oGraph.PlotArea.Top = 85
                                oGraph.PlotArea.Left = 71
                                oGraph.PlotArea.Height = 88
                                oGraph.PlotArea.Width = 221
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 9
                                'Align 9 Answers

                                oGraph.PlotArea.Top = 83
                                oGraph.PlotArea.Left = 65
                                oGraph.PlotArea.Height = 92
                                oGraph.PlotArea.Width = 231
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                            Case 10
                                'Align 10 Answers

                                oGraph.PlotArea.Top = 74
                                oGraph.PlotArea.Left = 65
                                oGraph.PlotArea.Height = 92
                                oGraph.PlotArea.Width = 231
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

                        End Select
                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop Then

                        ' The top-legend table uses the same sizes as the bottom table for most
                        ' counts. The plot is shifted down to between Top 134 and 151 to make room
                        ' for a legend above it. One answer is the exception, with a smaller 156
                        ' by 62 area at Left 103.
                        Select Case iNumAnswers

                            Case 1
                                'Align 1 Answer

                                oGraph.PlotArea.Top = 139
                                oGraph.PlotArea.Left = 103
                                oGraph.PlotArea.Height = 62
                                oGraph.PlotArea.Width = 156
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 2
                                'Align 2 Answers

                                oGraph.PlotArea.Top = 134
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 3
                                'Align 3 Answers

                                oGraph.PlotArea.Top = 134
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 4
                                'Align 4 Answers

                                oGraph.PlotArea.Top = 143
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 5
                                'Align 5 Answers

                                oGraph.PlotArea.Top = 143
                                oGraph.PlotArea.Left = 89
                                oGraph.PlotArea.Height = 73
                                oGraph.PlotArea.Width = 183
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 6
                                'Align 6 Answers

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 84
                                oGraph.PlotArea.Height = 77
                                oGraph.PlotArea.Width = 194
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 7
                                'Align 7 Answers

                                'Changed these measurements from the 7 answers to
                                'the top set.  These were measured in a Silver Light DB slide.
                                'The previous values were giving a poor display of the 7 answer graphs
                                'when translated to Version 3.0 (green) slides...the width and height are
                                'now the same, but the top and left have been changed.

                                oGraph.PlotArea.Top = 144
                                oGraph.PlotArea.Left = 71
                                oGraph.PlotArea.Height = 88
                                oGraph.PlotArea.Width = 221
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 8
                                'Align 8 Answers

                                oGraph.PlotArea.Top = 144
                                oGraph.PlotArea.Left = 71
                                oGraph.PlotArea.Height = 88
                                oGraph.PlotArea.Width = 221
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 9
                                'Align 9 Answers

                                oGraph.PlotArea.Top = 142
                                oGraph.PlotArea.Left = 65
                                oGraph.PlotArea.Height = 92
                                oGraph.PlotArea.Width = 231
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                            Case 10
                                'Align 10 Answers

                                oGraph.PlotArea.Top = 151
                                oGraph.PlotArea.Left = 65
                                oGraph.PlotArea.Height = 92
                                oGraph.PlotArea.Width = 231
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop

                        End Select

                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight Then

                        ' With the legend on the right, the pie plot is much smaller, from 90 by
                        ' 35 for one answer up to 142 by 56 for nine or ten answers. It is kept
                        ' near vertical position 130 to 140.
                        Select Case iNumAnswers

                            Case 1
                                'Align 1 Answer

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 85
                                oGraph.PlotArea.Height = 35
                                oGraph.PlotArea.Width = 90
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 2
                                'Align 2 Answers

                                oGraph.PlotArea.Top = 137
                                oGraph.PlotArea.Left = 82
                                oGraph.PlotArea.Height = 41
                                oGraph.PlotArea.Width = 104
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 3
                                'Align 3 Answers

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 81
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 4
                                'Align 4 Answers

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 81
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 5
                                'Align 5 Answers

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 81
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 6
                                'Align 6 Answers

                                oGraph.PlotArea.Top = 137
                                oGraph.PlotArea.Left = 76
                                oGraph.PlotArea.Height = 42
                                oGraph.PlotArea.Width = 107
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 7
                                'Align 7 Answers

                                oGraph.PlotArea.Top = 132
                                oGraph.PlotArea.Left = 62
                                oGraph.PlotArea.Height = 52
                                oGraph.PlotArea.Width = 131
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 8
                                'Align 8 Answers

                                oGraph.PlotArea.Top = 132
                                oGraph.PlotArea.Left = 62
                                oGraph.PlotArea.Height = 52
                                oGraph.PlotArea.Width = 131
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 9
                                'Align 9 Answers

                                oGraph.PlotArea.Top = 130
                                oGraph.PlotArea.Left = 57
                                oGraph.PlotArea.Height = 56
                                oGraph.PlotArea.Width = 142
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                            Case 10
                                'Align 10 Answers

                                oGraph.PlotArea.Top = 130
                                oGraph.PlotArea.Left = 57
                                oGraph.PlotArea.Height = 56
                                oGraph.PlotArea.Width = 142
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight

                        End Select
                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft Then

                        ' The left-legend table mirrors the right-legend sizes and tops. Left is
                        ' moved out to between 163 and 187 points so the plot sits to the right of
                        ' the legend. For example, one answer gives Left 187 here against 85 with
                        ' a right legend.
                        Select Case iNumAnswers

                            Case 1
                                'Align 1 Answer

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 187
                                oGraph.PlotArea.Height = 35
                                oGraph.PlotArea.Width = 90
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 2
                                'Align 2 Answers

                                oGraph.PlotArea.Top = 137
                                oGraph.PlotArea.Left = 176
                                oGraph.PlotArea.Height = 41
                                oGraph.PlotArea.Width = 104
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 3
                                'Align 3 Answers

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 184
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 4
                                'Align 4 Answers

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 184
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 5
                                'Align 5 Answers

                                oGraph.PlotArea.Top = 140
                                oGraph.PlotArea.Left = 184
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 6
                                'Align 6 Answers

                                oGraph.PlotArea.Top = 137
                                oGraph.PlotArea.Left = 179
                                oGraph.PlotArea.Height = 42
                                oGraph.PlotArea.Width = 107
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft


                            Case 7
                                'Align 7 Answers

                                oGraph.PlotArea.Top = 132
                                oGraph.PlotArea.Left = 168
                                oGraph.PlotArea.Height = 52
                                oGraph.PlotArea.Width = 131
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 8
                                'Align 8 Answers

                                oGraph.PlotArea.Top = 132
                                oGraph.PlotArea.Left = 168
                                oGraph.PlotArea.Height = 52
                                oGraph.PlotArea.Width = 131
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 9
                                'Align 9 Answers

                                oGraph.PlotArea.Top = 130
                                oGraph.PlotArea.Left = 163
                                oGraph.PlotArea.Height = 56
                                oGraph.PlotArea.Width = 142
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                            Case 10
                                'Align 10 Answers

                                oGraph.PlotArea.Top = 130
                                oGraph.PlotArea.Left = 163
                                oGraph.PlotArea.Height = 56
                                oGraph.PlotArea.Width = 142
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft

                        End Select
                    ElseIf oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner Then

                        ' In the corner-legend table, the plot steps down from Top 158 to 206 as
                        ' the count rises from one to eight. The entries for nine and ten use the
                        ' same Top 130 and 142 by 56 size as the right-legend table.
                        Select Case iNumAnswers

                            Case 1
                                'Align 1 Answer

                                oGraph.PlotArea.Top = 158
                                oGraph.PlotArea.Left = 85
                                oGraph.PlotArea.Height = 35
                                oGraph.PlotArea.Width = 90
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 2
                                'Align 2 Answers

                                oGraph.PlotArea.Top = 158
                                oGraph.PlotArea.Left = 82
                                oGraph.PlotArea.Height = 41
                                oGraph.PlotArea.Width = 104
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 3
                                'Align 3 Answers

                                oGraph.PlotArea.Top = 168
                                oGraph.PlotArea.Left = 81
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 4
                                'Align 4 Answers

                                oGraph.PlotArea.Top = 177
                                oGraph.PlotArea.Left = 81
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 5
                                'Align 5 Answers

                                oGraph.PlotArea.Top = 186
                                oGraph.PlotArea.Left = 81
                                oGraph.PlotArea.Height = 38
                                oGraph.PlotArea.Width = 97
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 6
                                'Align 6 Answers

                                oGraph.PlotArea.Top = 193
                                oGraph.PlotArea.Left = 76
                                oGraph.PlotArea.Height = 42
                                oGraph.PlotArea.Width = 107
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 7
                                'Align 7 Answers

                                oGraph.PlotArea.Top = 197
                                oGraph.PlotArea.Left = 62
                                oGraph.PlotArea.Height = 52
                                oGraph.PlotArea.Width = 131
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 8
                                'Align 8 Answers

                                oGraph.PlotArea.Top = 206
                                oGraph.PlotArea.Left = 62
                                oGraph.PlotArea.Height = 52
                                oGraph.PlotArea.Width = 131
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 9
                                'Align 9 Answers

                                oGraph.PlotArea.Top = 130
                                oGraph.PlotArea.Left = 57
                                oGraph.PlotArea.Height = 56
                                oGraph.PlotArea.Width = 142
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                            Case 10
                                'Align 10 Answers

                                oGraph.PlotArea.Top = 130
                                oGraph.PlotArea.Left = 57
                                oGraph.PlotArea.Height = 56
                                oGraph.PlotArea.Width = 142
                                oGraph.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner

                        End Select
                    End If

                    ' For pie charts, this label loop sits inside the HasLegend test. A pie
                    ' without a legend therefore keeps its existing data-label font sizes.
                    For iSeries = 1 To iSeriesCount

                        If oGraph.SeriesCollection(iSeries).hasdatalabels = True Then

                            With oGraph.SeriesCollection(iSeries).datalabels

                                ' Pie label fonts step down in four bands. One to five answers use
                                ' 24 points, six uses 22, seven or eight use 16, and any other
                                ' count, including counts above ten, uses 12.
                                Select Case iNumAnswers
                                    Case 1, 2, 3, 4, 5
                                        .font.size = 24
                                    Case 6
                                        .font.size = 22
                                    Case 7, 8
                                        .font.size = 16
                                    Case Else
                                        .font.size = 12
                                End Select

                            End With
                        End If

                    Next
                End If


            ' The horizontal layout is driven by the text shape named TPAnswers. The shape is
            ' first lined up against TPChart. Its paragraph count then picks a size factor and a
            ' target top offset. Finally, the chart's height is computed from the answer text's
            ' measured geometry and its font size.
            Case TPChartType.Horizontal

                Dim dSize As Double

                ' This range holds the text of all answers. Its paragraph and line counts and its
                ' bounds feed the sizing below.
                Dim oRange As PowerPoint.TextRange = CurSlide.Shapes("TPAnswers").TextFrame.TextRange

                ' These are the current offsets of the answer text from the chart shape, top and
                ' left, in points. Each one is later compared with a fixed target gap.
                Dim dDif As Double = CurSlide.Shapes("TPAnswers").Top - CurSlide.Shapes("TPChart").Top
                Dim dDifLeft As Double = CurSlide.Shapes("TPAnswers").Left - CurSlide.Shapes("TPChart").Left
                ' A horizontal gap of 100 points is enforced by moving oShape by the shortfall.
                ' For example, a gap of 80 moves oShape left by 20. When oShape is the TPChart
                ' shape, this brings the gap back to exactly 100.
                If dDifLeft <> 100 Then
                    oShape.Left = oShape.Left - (100 - dDifLeft)
                End If
                ' We were setting the charts size based on the number of answers earlier.
                ' That caused a problem if the text was large (more than 1 line per answer choice).
                ' I modified the sizing information based on the number of lines.
                If Val(PPApp.Version) > 9 Then
                    ' The number of paragraphs in the answer text, not iNumAnswers, selects the
                    ' case. Each case sets dSize, the factor later applied to the computed chart
                    ' height, and a target top gap. A count outside 1 to 10 leaves dSize at 0 and
                    ' does not move oShape.
                    Select Case oRange.Paragraphs(-1, -1).Count
                        ' Each case moves oShape vertically by the difference between its target
                        ' gap and the measured dDif. For example, with one paragraph and dDif 20,
                        ' Top changes by -(15.625 - 20), so oShape moves down 4.375 points.
                        Case 1
                            dSize = 0.78
                            If dDif <> 15.625 Then
                                oShape.Top = oShape.Top - (15.625 - dDif)
                            End If
                        ' From two paragraphs on, version numbers above 11 get a slightly smaller
                        ' size factor than versions 10 and 11, while the target top gap stays the
                        ' same. For example, two paragraphs use 0.86 against 0.92, both with a
                        ' 12-point gap.
                        Case 2
                            If Val(PPApp.Version) > 11 Then
                                dSize = 0.86
                                If dDif <> 12 Then
                                    oShape.Top = oShape.Top - (12 - dDif)
                                End If
                            Else
                                dSize = 0.92
                                If dDif <> 12 Then
                                    oShape.Top = oShape.Top - (12 - dDif)
                                End If
                            End If
                        Case 3
                            If Val(PPApp.Version) > 11 Then
                                dSize = 0.95
                                If dDif <> 14 Then
                                    oShape.Top = oShape.Top - (14 - dDif)
                                End If
                            Else
                                dSize = 0.99
                                If dDif <> 14 Then
                                    oShape.Top = oShape.Top - (14 - dDif)
                                End If
                            End If
                        Case 4
                            If Val(PPApp.Version) > 11 Then
                                dSize = 0.995
                                If dDif <> 11 Then
                                    oShape.Top = oShape.Top - (11 - dDif)
                                End If
                            Else
                                dSize = 1.03
                                If dDif <> 11 Then
                                    oShape.Top = oShape.Top - (11 - dDif)
                                End If
                            End If
                        Case 5
                            If Val(PPApp.Version) > 11 Then
                                dSize = 1.035
                                If dDif <> 10 Then
                                    oShape.Top = oShape.Top - (10 - dDif)
                                End If
                            Else
                                dSize = 1.06
                                If dDif <> 10 Then
                                    oShape.Top = oShape.Top - (10 - dDif)
                                End If
                            End If
                        ' For six or more paragraphs, the top adjustment sits outside the version
                        ' test, because both versions use the same gap; only dSize differs.
                        Case 6
                            If Val(PPApp.Version) > 11 Then
                                dSize = 1.078
                            Else
                                dSize = 1.08
                            End If
                            If dDif <> 10 Then
                                oShape.Top = oShape.Top - (10 - dDif)
                            End If
                        Case 7
                            If Val(PPApp.Version) > 11 Then
                                dSize = 1.1
                            Else
                                dSize = 1.116
                            End If
                            If dDif <> 9 Then
                                oShape.Top = oShape.Top - (9 - dDif)
                            End If
                        ' Eight paragraphs use 1.127 in both version branches, so the version test
                        ' does not change the result here.
                        Case 8
                            If Val(PPApp.Version) > 11 Then
                                dSize = 1.127
                            Else
                                dSize = 1.127
                            End If
                            If dDif <> 8 Then
                                oShape.Top = oShape.Top - (8 - dDif)
                            End If
                        Case 9
                            If Val(PPApp.Version) > 11 Then
                                dSize = 1.122
                            Else
                                dSize = 1.136
                            End If
                            If dDif <> 6 Then
                                oShape.Top = oShape.Top - (6 - dDif)
                            End If
                        Case 10
                            If Val(PPApp.Version) > 11 Then
                                dSize = 1.132
                            Else
                                dSize = 1.134
                            End If
                            If dDif <> 8 Then
                                oShape.Top = oShape.Top - (8 - dDif)
                            End If
                    End Select
                Else
                    ' Version 9 and earlier use a lower factor table, from 0.64 for one paragraph
                    ' to 1.05 for ten. The top-gap targets are the same as in the branch above.
                    Select Case oRange.Paragraphs(-1, -1).Count
                        Case 1 'was case 1 for one line of text
                            dSize = 0.64
                            If dDif <> 15.625 Then
                                oShape.Top = oShape.Top - (15.625 - dDif)
                            End If
                            If Val(PPApp.Version) < 12 Then
                                ' ScaleHeight and ScaleWidth with factor 1 relative to the
                                ' original size put the shape back to its original size. This
                                ' happens after the top has been adjusted.
                                oShape.ScaleHeight(1, MsoTriState.msoTrue)
                                oShape.ScaleWidth(1, MsoTriState.msoTrue)
                            End If
                        Case 2
                            dSize = 0.76
                            If dDif <> 12 Then
                                oShape.Top = oShape.Top - (12 - dDif)
                            End If
                            If Val(PPApp.Version) < 12 Then
                                oShape.ScaleHeight(1, MsoTriState.msoTrue)
                                oShape.ScaleWidth(1, MsoTriState.msoTrue)
                            End If
                        Case 3
                            dSize = 0.86
                            If dDif <> 14 Then
                                oShape.Top = oShape.Top - (14 - dDif)
                            End If
                            If Val(PPApp.Version) < 12 Then
                                oShape.ScaleHeight(1, MsoTriState.msoTrue)
                                oShape.ScaleWidth(1, MsoTriState.msoTrue)
                            End If
                        Case 4
                            dSize = 0.91
                            If dDif <> 11 Then
                                oShape.Top = oShape.Top - (11 - dDif)
                            End If
                        Case 5
                            dSize = 0.95
                            If dDif <> 10 Then
                                oShape.Top = oShape.Top - (10 - dDif)
                            End If
                        Case 6
                            dSize = 1.0
                            If dDif <> 10 Then
                                oShape.Top = oShape.Top - (10 - dDif)
                            End If
                            If Val(PPApp.Version) < 12 Then
                                oShape.ScaleHeight(1, MsoTriState.msoTrue)
                                oShape.ScaleWidth(1, MsoTriState.msoTrue)
                            End If
                        Case 7
                            dSize = 1.03
                            If dDif <> 9 Then
                                oShape.Top = oShape.Top - (9 - dDif)
                            End If
                        Case 8
                            dSize = 1.01
                            If dDif <> 8 Then
                                oShape.Top = oShape.Top - (8 - dDif)
                            End If
                            If Val(PPApp.Version) < 12 Then
                                ' For eight paragraphs, only the height is reset to its original
                                ' size; the width is left as it is.
                                oShape.ScaleHeight(1, MsoTriState.msoTrue)
                            End If
                        Case 9 'was case 9 for nine lines of text
                            dSize = 1.04
                            If dDif <> 6 Then
                                oShape.Top = oShape.Top - (6 - dDif)
                            End If
                        Case 10
                            dSize = 1.05
                            If dDif <> 8 Then
                                oShape.Top = oShape.Top - (8 - dDif)
                            End If
                    End Select
                End If

                ' The label font comes from GetClosestFont of plot width / (2 * iNumAnswers) / 2.
                ' For example, a 400-point plot with 4 answers passes 400 / 8 / 2 = 25.
                Dim iFont As Integer = GetClosestFont((oGraph.PlotArea.Width / (2 * iNumAnswers)) / 2)

                ' With fewer than eight answers, the bars are thick enough that the computed size
                ' is reduced by 2 points. With eight or more answers, the computed size is used
                ' unchanged.
                If iNumAnswers < 8 Then
                    iFont -= 2
                End If

                'Size down the axis values
                For Each oSeries In oGraph.SeriesCollection
                    ' The font is applied per series through DataLabels, and only to series that
                    ' already show labels.
                    If oSeries.HasDataLabels = True Then
                        oSeries.DataLabels.font.size = iFont
                    End If
                Next

                'Option strict gives me a warning so these variables need to be f'n over ridden.  
                ReleaseCOMObjects(oSeries)

                'Move the vertical chart up a little.			

                'New code with variable names changed to define what the variables are showing.
                Dim dTopShape As Integer = CurSlide.Shapes("TPAnswers").Top
                ' The shape top and the text's BoundTop are stored as Integer, so both are rounded
                ' to whole points before their difference is added to the height.
                Dim dTopText As Integer = oRange.Paragraphs(0, -1).BoundTop

                'Set the default bottom shape point (based on 36 of text)
                Dim dBottomShape As Integer = 130

                'Get The height of the last paragraph in the shape.
                Dim dRangeHeight As Integer = oRange.Paragraphs(oRange.Count - 1).BoundHeight

                'Add them together to give us the new bottom shape location.
                Dim dNewBottomShape As Double = dBottomShape + dRangeHeight + (dTopText - dTopShape)

                'Adjust the size of the bar chart based on the font size

                Dim oFont As PowerPoint.Font = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Font


                ' Answer text smaller than 28 points lowers dSize by one hundredth per point below
                ' 28. For example, 24-point text takes 0.78 down to 0.74.
                If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Font.Size < 28 Then
                    dSize = dSize - (((28 - oFont.Size)) / 100)
                End If

                ' Text larger than 36 points raises dSize by its size divided by 1000. For
                ' example, 40-point text adds 0.04. Sizes from 28 to 36 leave dSize unchanged.
                If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Font.Size > 36 Then
                    dSize = dSize + ((oFont.Size) / 1000)
                End If

                oFont = Nothing

                ' The base height is 130 plus the last paragraph's height plus the text's inset
                ' from the shape top, scaled by dSize. For example, (130 + 40 + 10) * 0.74 = 133.2
                ' points.
                dNewBottomShape = dNewBottomShape * dSize

ExitPoint:
                'Release my variable from memory
                oRange = Nothing

                ' Above version 9, having more lines than paragraphs means at least one answer
                ' wrapped. In that case, 30 extra points are added to the height.
                If Val(PPApp.Version) > 9 Then
                    If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Lines(-1, -1).Count > CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count Then
                        dNewBottomShape = dNewBottomShape + 30
                    End If
                    ' The chart's top is aligned with the top of the answer text shape, so the
                    ' bars start level with the first answer.
                    oGraph.Height = dNewBottomShape
                    oGraph.Top = CurSlide.Shapes("TPAnswers").Top
                Else
                    ' Version 9 and earlier skip the wrap test and always add a fixed 27 points to
                    ' the height.
                    oGraph.Height = (dNewBottomShape + 27)
                    oGraph.Top = CurSlide.Shapes("TPAnswers").Top
                End If


            ' The offset layout is a table keyed by the paragraph count of TPAnswers. Each entry
            ' sets the chart's height and width, its gap depth and gap widths, the answer font
            ' size, and oShape's position. The branch then stretches TPAnswers and places data
            ' labels at fixed horizontal positions.
            Case TPChartType.Offset

                'First turn off the aspect ratio (lock) on the textbox (chart).
                'I am doing a conditional format of having 1-5 answers 4:1 on the height to width.
                'Then when the answers go to 6 through 10, the width increases and height decreases
                'I am trying to maintain the same height with the width to not take away too much real estate 
                'for the shapes next to it.
                oShape.LockAspectRatio = MsoTriState.msoFalse

                ' Counts outside 1 to 10 match no Case, so chart size, fonts and shape geometry
                ' stay as they were. The height stretch and the label pass below still run.
                Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                    Case 1
                        'Added 8/26/08
                        'Align 1 Answer

                        oGraph.Height = 160
                        ' Chart width is 816 for most counts and 876 for six and eight. Height
                        ' grows with the count, from 160 for one paragraph to about 630 for nine
                        ' or ten.
                        oGraph.Width = 816

                        ' Every case uses GapDepth 150. GapWidth, set on every chart group,
                        ' narrows from 160 for one or two answers to 86 for ten, so more bars fit
                        ' in the same height.
                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 160
                        Next
                        ' One to five answers use 32-point answer text. Larger counts step down
                        ' through 28, 24, 20, 18 and 16 points so the longer list still fits.
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32

                        ''Lines did not wrap on graph
                        oShape.Left = 10
                        ' For one to five answers, oShape keeps Left 10 and width 602.75. Its
                        ' height grows with the count while its top moves up slightly, from
                        ' 124.375 to 88.875.
                        oShape.Width = 602.75
                        oShape.Height = 91.5
                        oShape.Top = 124.375

                    Case 2
                        'Added 8/26/08

                        'Align 2 Answers

                        oGraph.Height = 286
                        oGraph.Width = 816
                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 160
                        Next

                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32

                        oShape.Left = 10
                        oShape.Width = 602.75
                        oShape.Height = 186
                        oShape.Top = 103

                    Case 3

                        'Align 3 Answers
                        'Added 8/27

                        oGraph.Height = 395
                        oGraph.Width = 816
                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 154
                        Next

                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32

                        oShape.Left = 10
                        oShape.Width = 602.75
                        oShape.Height = 272
                        oShape.Top = 101.25

                    Case 4
                        'Align 4 Answers

                        oGraph.Height = 510
                        oGraph.Width = 816

                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 154
                        Next

                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32

                        oShape.Left = 10

                        oShape.Width = 602.75
                        oShape.Height = 357.875

                        oShape.Top = 93.125

                    Case 5

                        'Align 5 Answers

                        oGraph.Height = 628
                        oGraph.Width = 816
                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 154
                        Next

                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32


                        oShape.Left = 10
                        oShape.Width = 602.75
                        oShape.Height = 446.375

                        oShape.Top = 88.875


                    Case 6
                        'Align 6 Answers

                        oGraph.Height = 662
                        ' Six answers use the wider 876-point chart and a 647.75-point shape. At
                        ' the same time, the font drops to 28 points.
                        oGraph.Width = 876

                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 134
                        Next

                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 28

                        oShape.Left = 10
                        oShape.Width = 647.75
                        oShape.Height = 471.875

                        oShape.Top = 82

                    Case 7
                        'Align 7 Answers

                        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange
                            ' From seven answers on, single-line spacing rules are turned on, with
                            ' no space before and one line after. This keeps the paragraphs evenly
                            ' spaced at the smaller font size.
                            .Font.Size = 24
                            .ParagraphFormat.LineRuleWithin = MsoTriState.msoTrue
                            .ParagraphFormat.SpaceWithin = 1
                            .ParagraphFormat.LineRuleBefore = MsoTriState.msoTrue
                            .ParagraphFormat.SpaceBefore = 0
                            .ParagraphFormat.LineRuleAfter = MsoTriState.msoTrue
                            .ParagraphFormat.SpaceAfter = 1
                        End With

                        'Setting the graph size to a slightly smaller version helps it fit when launching
                        'from PP2k7 to a slide of PP2k3.  
                        If Val(PPApp.Version) > 9 Then
                            ' For seven answers, oShape is only repositioned above version 9.
                            ' Earlier versions get the chart size alone.
                            oGraph.Height = 665
                            oGraph.Width = 816
                            oShape.Left = 10
                            oShape.Width = 602.75
                            oShape.Height = 474.125
                            oShape.Top = 74
                        Else
                            oGraph.Height = 665
                            oGraph.Width = 816
                        End If

                        ' The 24-point font is set again after the shape geometry. It has the same
                        ' value as the one set inside the With block.
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 24

                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 116
                        Next

                    Case 8


                        ' Eight answers repeat the seven-answer paragraph rules at 20 points, with
                        ' the wider 876-point chart.
                        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange
                            .Font.Size = 20
                            .ParagraphFormat.LineRuleWithin = MsoTriState.msoTrue
                            .ParagraphFormat.SpaceWithin = 1
                            .ParagraphFormat.LineRuleBefore = MsoTriState.msoTrue
                            .ParagraphFormat.SpaceBefore = 0
                            .ParagraphFormat.LineRuleAfter = MsoTriState.msoTrue
                            .ParagraphFormat.SpaceAfter = 1
                        End With


                        oGraph.Height = 625
                        oGraph.Width = 876

                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 96 'was originally 86
                        Next
                        ' Both version branches set the same 20-point size, so the result does not
                        ' depend on the version.
                        If Val(PPApp.Version) > 9 Then
                            CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 20
                        Else
                            CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 20
                        End If
                        oShape.Left = 10
                        oShape.Width = 647.75
                        oShape.Height = 444.125


                        oShape.Top = 80
                    Case 9
                        'Align 9 Answers
                        oGraph.Height = 634
                        oGraph.Width = 816
                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 96
                        Next

                        ' Nine and ten answers set spacing values directly but leave the LineRule
                        ' flags as they were. Their fonts are 18 and 16 points.
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 18
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceBefore = 0
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceAfter = 1

                        oShape.Left = 10
                        oShape.Width = 602.75
                        oShape.Height = 450.875


                        oShape.Top = 77

                    Case 10

                        'Align 10 Answer

                        oGraph.Height = 626
                        oGraph.Width = 816
                        oGraph.GapDepth = 150
                        For Each oChartGroup As ChartGroup In oGraph.ChartGroups
                            oChartGroup.GapWidth = 86
                        Next

                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 16
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceBefore = 0
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceAfter = 1
                        oShape.Left = 10
                        oShape.Width = 602.75
                        oShape.Height = 444.875


                        oShape.Top = 78
                End Select

                ' The answer text box is stretched to 73% of the slide height. For example, a
                ' 540-point-tall slide gives 394.2 points.
                CurSlide.Shapes("TPAnswers").Height = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.73

                ' This is the same plot-width formula used for the other chart types, computed
                ' after the chart resize above. It is read only in the branch where ChartScale is
                ' False.
                Dim iClosest As Integer = GetClosestFont((oGraph.PlotArea.Width / (2 * iNumAnswers)) / 2)
                Dim oPaint As Microsoft.Office.Interop.Graph.Point

                ' Where ChartScale is True, each labelled point gets a fixed font size and a fixed
                ' Left. The Left values lie between 374 and 495 points, keyed by iNumAnswers.
                If m_oSettings.PresentationSettings.ChartScale = True Then

                    For Each oSeries In oGraph.SeriesCollection
                        For Each oPaint In oSeries.Points

                            If oPaint.HasDataLabel = True Then

                                ' Counts outside 1 to 10 match no Case here, so those labels keep
                                ' their existing size and position.
                                Select Case iNumAnswers
                                    Case 1
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 374

                                    Case 2
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 448

                                    Case 3
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 434

                                    Case 4
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 461

                                    Case 5
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 461

                                    Case 6
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 470

                                    Case 7
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 461

                                    Case 8
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 495

                                    Case 9
                                        oPaint.DataLabel.Font.Size = 22
                                        oPaint.DataLabel.Left = 428

                                    Case 10
                                        oPaint.DataLabel.Font.Size = 16
                                        oPaint.DataLabel.Left = 461

                                End Select
                            End If
                        Next
                    Next

                ElseIf m_oSettings.PresentationSettings.ChartScale = False Then

                    ' Where ChartScale is False, labels are placed further left, from 374 for one
                    ' answer down to 86 for ten.
                    For Each oSeries In oGraph.SeriesCollection
                        For Each oPaint In oSeries.Points

                            If oPaint.HasDataLabel = True Then
                                ' The size computed from one and a half times iClosest stays only
                                ' when iNumAnswers is outside 1 to 10. Within that range, the Case
                                ' below overwrites it.
                                oPaint.DataLabel.Font.Size = GetClosestFont(iClosest * 1.5)

                                Select Case iNumAnswers

                                    Case 1
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 374

                                    Case 2
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 251

                                    Case 3
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 184

                                    Case 4
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 153

                                    Case 5
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 136

                                    Case 6
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 128

                                    Case 7
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 109

                                    Case 8
                                        oPaint.DataLabel.Font.Size = 24
                                        oPaint.DataLabel.Left = 101

                                    Case 9
                                        oPaint.DataLabel.Font.Size = 22
                                        oPaint.DataLabel.Left = 95

                                    Case 10
                                        oPaint.DataLabel.Font.Size = 16
                                        oPaint.DataLabel.Left = 86

                                End Select

                            End If
                        Next
                    Next
                End If
                ' The series variable used by whichever offset loop ran is passed to
                ' ReleaseCOMObjects.
                ReleaseCOMObjects(oSeries)


        End Select	'ChartType

        'Reset the Culture
        If bCultureSet Then
            ' This is reached after every branch of the Select Case. The culture that SetCulture
            ' changed at the start is put back here.
            RestoreCulture()
        End If

    End Sub

#End Region


End Class
End Namespace
