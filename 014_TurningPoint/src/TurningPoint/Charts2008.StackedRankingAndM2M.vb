Imports O = Microsoft.Office
Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports X = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms

Namespace TurningPoint
    Partial Public Class Charts2008

        Private Sub FormatStackedRanking(ByRef CurSlide As PPT.Slide, ByRef CurChart As X.Chart)
            CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PPT.PpAutoSize.ppAutoSizeNone
            CurSlide.Shapes("TPAnswers").TextFrame.MarginTop = 10
            CurSlide.Shapes("TPAnswers").TextFrame.MarginBottom = 10
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                .LineRuleWithin = O.Core.MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = O.Core.MsoTriState.msoTrue
                .SpaceBefore = 0
                .LineRuleAfter = O.Core.MsoTriState.msoTrue
                .SpaceAfter = 1
            End With

            'determine if we should make the chart smaller because there will be fewer answers displayed
            Dim i As Integer, lLineSpacing As Integer
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange
                ' This measures the line spacing as the distance between the tops of two
                ' consecutive paragraphs near the end of the answers.
                lLineSpacing = .Paragraphs(.Paragraphs(-1).Count - 1).BoundTop - .Paragraphs(.Paragraphs(-1).Count - 2).BoundTop
            End With

            'for newer versions of powerpoint need to multiply by a scaling factor for point size potentially greater than 100%
            lLineSpacing *= 2

            If lLineSpacing = 0 Then
                lLineSpacing = 160 'if we only have one line of text then just estimate the line spacing
            End If

            'resize the chart and stretch it to the full slide width
            Dim oShape As PPT.Shape = CurSlide.Shapes("TPChart")
            Dim paraHeightTotal As Integer, lMaxTop As Integer
            paraHeightTotal = 0
            lMaxTop = CurSlide.Shapes("TPAnswers").Top
            Dim lMaxBottom As Integer = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
            lMaxBottom -= 1
            For i = 1 To CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
                ' paraHeightTotal collects the total height of all answer paragraphs.
                ' For example, four paragraphs of 30 points each give 120.
                paraHeightTotal = paraHeightTotal + CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(i, -1).BoundHeight
            Next
            If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count <> 1 Then
                ' With more than one answer, the top moves down by a quarter of the total answer
                ' height. For example, a total of 120 moves it down 30 points.
                lMaxTop = lMaxTop + (paraHeightTotal / 4)
            End If
            'this moves the top of the chart down some based on the number of paragraphs in the answers
            Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
                Case 1
                    lMaxTop = lMaxTop + 6
                Case 2
                    lMaxTop = lMaxTop - 1
                Case 3
                    lMaxTop = lMaxTop + 2
                Case 4
                    lMaxTop = lMaxTop + 4
                Case 5
                    lMaxTop = lMaxTop + 5
                Case 6
                    lMaxTop = lMaxTop + 7
                Case 7
                    lMaxTop = lMaxTop + 8
                Case 8
                    lMaxTop = lMaxTop + 10
                Case 9
                    lMaxTop = lMaxTop + 12
                Case 10
                    lMaxTop = lMaxTop + 10
            End Select

            Dim iChartHeight As Integer
            Dim iChartLeft As Integer

            '//this is the adjustment step//
            '------------------------------------------------------------------------------------------

            iChartHeight = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(1).BoundHeight
            ' The chart starts 100 points left of the answers but never left of the slide edge.
            ' Its width is always the full slide width, whatever this offset is.
            iChartLeft = CurSlide.Shapes("TPAnswers").Left - 100
            If iChartLeft < 0 Then
                iChartLeft = 0
            End If
            Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
                Case 1
                    ' Chart height is a share of the total answer height that shrinks as the count
                    ' grows. For example, four paragraphs totalling 120 give 120 * 0.73 = 87.6,
                    ' stored as 88 in the Integer. Counts outside 1 to 10 keep iChartHeight as the
                    ' first paragraph's height.
                    iChartHeight = paraHeightTotal * 0.3
                    lMaxTop = lMaxTop + 14
                Case 2
                    iChartHeight = paraHeightTotal
                    lMaxTop = lMaxTop - 12
                Case 3
                    iChartHeight = paraHeightTotal * 0.81
                    lMaxTop = lMaxTop - 14
                Case 4
                    iChartHeight = paraHeightTotal * 0.73
                    lMaxTop = lMaxTop - 11
                Case 5
                    iChartHeight = paraHeightTotal * 0.68
                    lMaxTop = lMaxTop - 10
                Case 6
                    iChartHeight = paraHeightTotal * 0.65
                    lMaxTop = lMaxTop - 10
                Case 7
                    iChartHeight = paraHeightTotal * 0.64
                    lMaxTop = lMaxTop - 9
                Case 8
                    iChartHeight = paraHeightTotal * 0.63
                    lMaxTop = lMaxTop - 8
                Case 9
                    iChartHeight = paraHeightTotal * 0.62
                    lMaxTop = lMaxTop - 6
                Case 10
                    iChartHeight = paraHeightTotal * 0.62
                    lMaxTop = lMaxTop - 8
            End Select

            'set the size and position of the chart
            oShape.Left = iChartLeft
            oShape.Top = lMaxTop
            oShape.Height = iChartHeight
            oShape.Width = ControlModule.PPApp.ActivePresentation.PageSetup.SlideWidth
            oShape.Visible = O.Core.MsoTriState.msoFalse

            'now format the chart itself to display nicely on the new location
            With CurChart
                .ChartArea.ClearFormats()
                .DisplayBlanksAs = X.XlDisplayBlanksAs.xlInterpolated
                .ChartType = X.XlChartType.xlBarStacked
                .BarShape = X.XlBarShape.xlBox
                .HasTitle = False
                .HasLegend = True
                .Legend.Position = X.XlLegendPosition.xlLegendPositionBottom
            End With

            Dim oSeries As X.Series
            For Each oSeries In CurChart.SeriesCollection()
                oSeries.HasDataLabels = True

                Dim oPoint As X.Point
                For Each oPoint In oSeries.Points
                    oPoint.HasDataLabel = True
                    oPoint.DataLabel.Position = X.XlDataLabelPosition.xlLabelPositionCenter
                    oPoint.DataLabel.AutoScaleFont = True
                    oPoint.DataLabel.AutoText = True
                    ' "0%" shows a value of 0.25 as 25%, so the series values are fractions of the
                    ' whole.
                    oPoint.DataLabel.NumberFormat = "0%"
                    oPoint.DataLabel.NumberFormatLocal = "0%"
                    oPoint.DataLabel.Font.Size = 16
                    oPoint.DataLabel.Font.FontStyle = "Bold"
                Next
            Next
            ' After the loop, oSeries holds only the last series, so only that reference is
            ' released here.
            ReleaseCOMObjects(oSeries)

            'format the axis options for the bar chart
            CurChart.ChartArea.Border.ColorIndex = X.Constants.xlNone
            With CurChart.Axes(X.XlAxisType.xlCategory, X.XlAxisGroup.xlPrimary)
                .HasDisplayUnitLabel = False
                .TickLabelPosition = X.XlTickLabelPosition.xlTickLabelPositionNone
                .MajorTickMark = X.XlTickMark.xlTickMarkNone
                .MinorTickMark = X.XlTickMark.xlTickMarkNone
                .Border.LineStyle = X.Constants.xlNone
            End With
            With CurChart.Axes(X.XlAxisType.xlValue, X.XlAxisGroup.xlPrimary)
                .TickLabelPosition = X.XlTickLabelPosition.xlTickLabelPositionNone
                .MajorTickMark = X.XlTickMark.xlTickMarkNone
                .MinorTickMark = X.XlTickMark.xlTickMarkNone
                .Border.LineStyle = X.Constants.xlNone
            End With

            'now set the gaps between the bars
            Dim oChartGroup As X.ChartGroup
            For Each oChartGroup In CurChart.ChartGroups
                ' A gap of 400 makes the space between bars four times the bar width, which keeps
                ' stacked bars thin.
                oChartGroup.GapWidth = 400
            Next
        End Sub

        Public Sub PopulateM2MChart(ByRef oShape As PPT.Shape, ByVal sValue As String, ByVal Title As String)
            Dim oChartWorkbook As X.Workbook
            Dim oChartSheet As X.Worksheet
            Dim oChart As X.Chart
            Try

                oChartWorkbook = oShape.OLEFormat.Object
                oChartSheet = oChartWorkbook.Worksheets.Item(1)
                oChart = oChartWorkbook.ActiveChart

                ' Pasting text at A1 lets Excel split it into cells. This replaces whatever the
                ' user had on the clipboard.
                Clipboard.SetDataObject(sValue)
                oChartSheet.Range("A1", "A1").Paste()

                'we need to turn on the title for the x axis
                oChart.Axes(X.XlAxisType.xlCategory, X.XlAxisGroup.xlPrimary).hastitle = True

                'put our value in the x-axis title
                oChart.Axes(X.XlAxisType.xlCategory, X.XlAxisGroup.xlPrimary).AxisTitle.Text = Title

            Catch ex As Exception
                'alert if407 and o2107
            End Try

            'need to clear the clipboard
            Clipboard.SetDataObject("")

            ReleaseCOMObjects(oChartWorkbook)
            ReleaseCOMObjects(oChartSheet)
            ' The chart is redrawn with the pasted data before its reference is released.
            If oChart IsNot Nothing Then oChart.Refresh()
            ReleaseCOMObjects(oChart)

        End Sub

    End Class
End Namespace
