Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports MSGraph = Microsoft.Office.Interop.Graph
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Resources
Imports microsoft.office.interop.graph

Namespace TurningPoint
Partial Public Class Charts

    Private Sub FormatOffSet(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As MSGraph.Chart, ByVal NumAnswers As Integer, Optional ByVal bMvSt As Boolean = True)

        'Find all of the angled charts and lower the barspacing and colors so that the bars overlap. Format the labels so
        'they don't overlap.  This will only be done on 6, 7 or 8 answers
        Dim CurSeries As MSGraph.Series
        Dim SeriesCount As Integer
        Dim BarSpacing As Integer
        Dim BarNumCount As Integer
        Dim FontSize As Integer
        Dim BTop As Single
        Dim ex As Exception


        ' Auto-size is switched off and the line spacing is fixed first, because the paragraph
        ' positions measured below depend on them.
        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
        CurSlide.Shapes("TPAnswers").TextFrame.MarginTop = 10
        CurSlide.Shapes("TPAnswers").TextFrame.MarginBottom = 10

        ' With the line rules set to true the space values count in lines: single spacing within a
        ' paragraph, none before it and one line after it.
        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
            .LineRuleWithin = Core.MsoTriState.msoTrue
            .SpaceWithin = 1
            .LineRuleBefore = Core.MsoTriState.msoTrue
            .SpaceBefore = 0
            .LineRuleAfter = Core.MsoTriState.msoTrue
            .SpaceAfter = 1
        End With

        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange
            ' Gap width comes from the distance between the tops of the last-but-one and
            ' last-but-two answer paragraphs, doubled. For example, tops at 300 and 340 give 40,
            ' so the gap width is 80. The answer box needs at least three paragraphs for this
            ' reading.
            BarSpacing = CInt(.Paragraphs(.Paragraphs(-1, -1).Count - 1, -1).BoundTop - .Paragraphs(.Paragraphs(-1, -1).Count - 2, -1).BoundTop)
            BarSpacing = BarSpacing * 2
        End With
        ' Equal paragraph tops give zero, so 160 is used as the gap width instead.
        If BarSpacing = 0 Then
            BarSpacing = 160
        End If

        With CurChart
            '
            ' Make sure there's no Chart area
            '
            .ChartArea.ClearFormats()
            '
            ' Make sure Vary colors by categories is off
            '
            .DisplayBlanksAs = MSGraph.XlDisplayBlanksAs.xlInterpolated
            .ChartGroups(1).VaryByCategories = True
            '
            ' Get rid of blank legend area
            '
            .HasLegend = False
            '
            ' Man this is the only way to change the charttype for answers
            ' You can't see this in macros because it records a number rather
            ' than xl3DColumnClustered
            '
            .ChartType = 95

            .ChartGroups(1).GapWidth = BarSpacing
            .Axes(1).Border.LineStyle = MSGraph.XlLineStyle.xlLineStyleNone
            .Axes(2).Border.LineStyle = MSGraph.XlLineStyle.xlLineStyleNone
            .Axes(MSGraph.XlAxisType.xlCategory).TickLabelPosition = MSGraph.XlTickLabelPosition.xlTickLabelPositionNone
            .Axes(MSGraph.XlAxisType.xlValue).TickLabelPosition = MSGraph.XlTickLabelPosition.xlTickLabelPositionNone

            ' The plot area is set to three quarters of the chart shape's width.
            .PlotArea.Width = (CurSlide.Shapes("TPChart").Width * 0.75)

        End With
        Try
            ' The version string is compared as a number, so only hosts below 12 get the rescale.
            ' Scaling relative to the original size resets the chart height. A failure here is
            ' ignored so the labels are still formatted.
            If Val(PPApp.Version) < 12 Then
                CurSlide.Shapes("TPChart").ScaleHeight(1, Core.MsoTriState.msoTrue, Core.MsoScaleFrom.msoScaleFromTopLeft)
            End If
        Catch ex
        End Try
        ' The base label size is the plot width split across twice the answer count, then halved.
        ' For example, a width of 400 with 5 answers gives 400 / 10 / 2 = 20, snapped to a
        ' supported size. The labels then use 1.5 times that, snapped again.
        FontSize = GetClosestFont(CurChart.PlotArea.Width / (2 * NumAnswers) / 2)
        For Each CurSeries In CurChart.SeriesCollection

            CurSeries.HasDataLabels = True
            CurSeries.DataLabels.AutoScaleFont = False
            CurSeries.DataLabels.font.size = GetClosestFont(FontSize * 1.5)
            ' Each label moves right by 1.5 times its font size, for example 27 points at 18pt.
            ' The shift adds to the current position, so every call moves the labels further.
            For BarNumCount = 1 To CurSeries.DataLabels.count
                CurSeries.DataLabels.item(BarNumCount).left = CurSeries.DataLabels.item(BarNumCount).left + (CurSeries.DataLabels.font.size * 1.5)
            Next
        Next
        ' Only the series still held by the loop variable is released here.
        ReleaseCOMObjects(CurSeries)
    End Sub

    Private Sub FormatOffSet2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart, ByVal NumAnswers As Integer, Optional ByVal bMvSt As Boolean = True)

        'Find all of the angled charts and lower the barspacing and colors so that the bars overlap. Format the labels so
        'they don't overlap.  This will only be done on 6, 7 or 8 answers

        Dim CurSeries As Excel.Series
        Dim SeriesCount As Integer
        Dim BarSpacing As Integer
        Dim BarNumCount As Integer
        Dim FontSize As Integer
        Dim BTop As Single

        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
        CurSlide.Shapes("TPAnswers").TextFrame.MarginTop = 10
        CurSlide.Shapes("TPAnswers").TextFrame.MarginBottom = 10
        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
            ' The paragraph spacing is applied only while firstTime is set. Other calls keep the
            ' spacing the box already has.
            If firstTime = True Then

                .LineRuleWithin = Core.MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = Core.MsoTriState.msoTrue
                .SpaceBefore = 0
                .LineRuleAfter = Core.MsoTriState.msoTrue
                .SpaceAfter = 1

            End If
        End With

        With CurChart
            '
            ' Make sure there's no Chart area
            '
            .ChartArea.ClearFormats()
            '
            ' Get rid of any rotation
            '
            .Rotation = 0
            '
            ' Make sure Vary colors by categories is off
            '
            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
            .ChartGroups(1).VaryByCategories = True
            '
            ' Get rid of blank legend area
            '
            .HasLegend = False
            '
            ' Man this is the only way to change the charttype for answers
            ' You can't see this in macros because it records a number rather
            ' than xl3DColumnClustered
            '
            .ChartType = 95

            .Axes(1, 1).Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
            .Axes(2, 1).Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
            .Axes(1).TickLabelPosition = Microsoft.Office.Interop.Excel.XlTickLabelPosition.xlTickLabelPositionNone
            .Axes(2).TickLabelPosition = Microsoft.Office.Interop.Excel.XlTickLabelPosition.xlTickLabelPositionNone
        End With

        With CurChart
            .PlotArea.Width = (CurSlide.Shapes("TPChart").Width * 0.75)
            .HasTitle = False
        End With


        CurChart.Axes(2, 1).HasMajorGridlines = False
        CurChart.Axes(2, 1).HasMinorGridlines = False
        CurChart.Floor.Interior.ColorIndex = 2

        FontSize = GetClosestFont(CurChart.PlotArea.Width / (2 * NumAnswers) / 2)
        For Each CurSeries In CurChart.SeriesCollection

            CurSeries.HasDataLabels = True
            CurSeries.DataLabels.AutoScaleFont = False
            CurSeries.DataLabels.font.size = GetClosestFont(FontSize * 1.5)

        Next
        ReleaseCOMObjects(CurSeries)
    End Sub

    Private Sub FormatDoughnut(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As MSGraph.Chart, ByVal NumAnswers As Integer, ByVal ChartType As TPChartType, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)
        Dim i As Integer
        Dim c As Integer
        Dim p As TPChartType
        Dim CurAnswer As PowerPoint.Shape

        Dim count As Integer = CurChart.SeriesCollection.Count
        Dim Lbl As Object

        CurChart.ChartType = MSGraph.XlChartType.xlDoughnut

        For lrow As Integer = 1 To count


            With CurChart
                ' The same width, 70% of the slide width, is applied on every pass of the loop.
                .Width = (PPApp.ActivePresentation.PageSetup.SlideWidth * 0.7)
                .DoughnutGroups(lrow).DoughnutHoleSize = 40

                .HasLegend = True

                .SeriesCollection(lrow).Shadow = True
                .Legend.Position = MSGraph.XlLegendPosition.xlLegendPositionBottom
                .Legend.AutoScaleFont = False
                .Legend.Font.Size = 12

                .SeriesCollection(lrow).HasDataLabels = True
            End With

            ' Set Data Labels Font Size
            Lbl = CurChart.SeriesCollection(lrow).DataLabels
            With Lbl
                .AutoScaleFont = False

                ' 1 to 4 answers get 24pt, 5 or 6 get 19pt, and any other count, including 0, gets
                ' 16pt.
                Select Case NumAnswers
                    Case 1, 2, 3, 4
                        ' for 1-4 answers font = 24
                        .Font.Size = 24
                    Case 5, 6
                        .Font.Size = 19
                    Case Else
                        .Font.Size = 16
                End Select
            End With
        Next

        ' The plot area grows 20 wide while moving 10 left, so its centre stays put. For example,
        ' a width of 190 takes three passes to reach 250. DoEvents lets the host handle pending
        ' messages before the width is read again. A plot that stops growing ends the loop.
        While CurChart.PlotArea.Width < 230
            Dim PrevWidth As Double = CurChart.PlotArea.Width
            System.Windows.Forms.Application.DoEvents()
            With CurChart.PlotArea
                .Width += 20
                .Left -= 10
            End With
            CurChart.PlotArea.Top = 20
            ' The chart grows 10 taller at a time, and the legend is re-docked at the bottom until
            ' its top is below the plot's inside height plus 30.
            While CurChart.Legend.Top < (CurChart.PlotArea.InsideHeight + 30)
                CurChart.Height += 10
                CurChart.Legend.Position = MSGraph.XlLegendPosition.xlLegendPositionBottom
            End While
            If CurChart.PlotArea.Width <= PrevWidth Then Exit While
        End While


        CurChart.PlotArea.Border.LineStyle = MSGraph.XlLineStyle.xlLineStyleNone


        With CurSlide.Shapes("TPChart")
            ' The chart's left edge sits 5 points left of the slide centre, and its bottom edge
            ' lines up with the bottom of the slide.
            .Left = (PPApp.ActivePresentation.PageSetup.SlideWidth / 2) - 5
            .Top = PPApp.ActivePresentation.PageSetup.SlideHeight - CurSlide.Shapes("TPChart").Height
        End With

        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub FormatDoughnut2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart, ByVal NumAnswers As Integer, ByVal ChartType As TPChartType, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)
        Dim i As Integer
        Dim c As Integer
        Dim p As TPChartType
        Dim CurAnswer As PowerPoint.Shape

        Dim count As Integer = CurChart.SeriesCollection.Count
        Dim Lbl As Object

        ' Here the spacing is controlled by bMvSt. With the after rule set to 0, SpaceAfter counts
        ' in points rather than lines.
        If bMvSt = True Then
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                .LineRuleWithin = Core.MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = Core.MsoTriState.msoTrue
                .SpaceBefore = 0.2
                .LineRuleAfter = Core.MsoTriState.msoFalse
                .SpaceAfter = 0
            End With
        End If

        ' This version formats only the first series, while the older one loops over every series.
        CurChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlDoughnut

        With CurChart
            .HasLegend = True

            .SeriesCollection(1).Shadow = True
            .Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom
            .Legend.AutoScaleFont = False
            .Legend.Font.Size = 12

            .SeriesCollection(1).HasDataLabels = True
        End With

        ' Set Data Labels Font Size
        Lbl = CurChart.SeriesCollection(1).DataLabels
        With Lbl
            .AutoScaleFont = False

            Select Case NumAnswers
                Case 1, 2, 3, 4
                    ' for 1-4 answers font = 24
                    .Font.Size = 24
                Case 5, 6
                    .Font.Size = 19
                Case Else
                    .Font.Size = 16
            End Select
        End With

        ' As above; a legend that no longer moves, or a plot that stops growing, ends its loop.
        While CurChart.PlotArea.Width < 230
            Dim PrevWidth As Double = CurChart.PlotArea.Width
            System.Windows.Forms.Application.DoEvents()
            With CurChart.PlotArea
                .Width += 20
                .Left -= 10
            End With
            CurChart.PlotArea.Top = 20
            While CurChart.Legend.Top < (CurChart.PlotArea.InsideHeight + 30)
                Dim PrevTop As Double = CurChart.Legend.Top
                CurChart.ChartArea.Height += 10
                CurChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom
                If CurChart.Legend.Top = PrevTop Then Exit While
            End While
            If CurChart.PlotArea.Width <= PrevWidth Then Exit While
        End While


        CurChart.PlotArea.Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone

        With CurSlide.Shapes("TPChart")
            .Left = (PPApp.ActivePresentation.PageSetup.SlideWidth / 2) - 5
            .Top = PPApp.ActivePresentation.PageSetup.SlideHeight - CurSlide.Shapes("TPChart").Height
        End With

        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
End Namespace
