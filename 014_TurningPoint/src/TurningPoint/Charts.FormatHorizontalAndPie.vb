' Formats a slide's chart as horizontal bars or as a 3D pie, with one routine of each kind for the
' Graph chart object and one for the Excel chart object. The horizontal and Excel pie routines
' first set the paragraph spacing of the slide's "TPAnswers" text shape, either fully when bMvSt
' is true or by converting a line-based space-after into a fixed space-before. Each routine then
' sets the chart type and legend and hides axis lines or plot borders. Data-label font sizes come
' from the plot width and answer count through GetClosestFont. Shapes are found by name, so the
' slide must hold the named shapes each routine uses.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Drawing
Imports System.IntPtr

Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Excel = Microsoft.Office.Interop.Excel
Imports Graph = Microsoft.Office.Interop.Graph

Imports TurningPoint.ControlModule

Namespace TurningPoint

Partial Public Class Charts
#Region "Chart Object 2007"

#Region "2002/2003"

    ''' <summary>
    ''' Sizes the Graph bar chart to the vertical band the answer paragraphs occupy, so the bars sit
    ''' beside the answers; with bMvSt false, the chart's height and top are not changed.
    ''' </summary>
    Private Sub FormatHorizontal(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart, ByVal NumAnswers As Integer, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)
        'Format slide for horizontal style chart.
        Dim lThumbNom As Double
        Dim iQuestMaxSize As Integer
        Dim Incr As Integer
        Dim oSeries As Graph.Series
        Dim lAvailableChartNom As Double
        Dim lAnswerHeight As Double
        Dim lAmtOverflow As Integer
        Dim dSizeAdj As Double
        Dim DA As Excel.DrawingObjects

        ' Turning off autosize and fixing the spacing keeps the paragraph positions measured below
        ' stable.
        If bMvSt Then

            '090710
            '091117
            CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = False

            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                .LineRuleWithin = True
                .SpaceWithin = 1
                .LineRuleBefore = True
                .SpaceBefore = 0.2
                .LineRuleAfter = False
                .SpaceAfter = 0
            End With

        Else
            ' With LineRuleAfter set, spacing after is counted in lines; it is replaced by a
            ' 0.2-line space before, matching the bMvSt branch.
            If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.LineRuleAfter = MsoTriState.msoTrue Then
                With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                    .LineRuleAfter = False
                    .LineRuleBefore = MsoTriState.msoTrue
                    .SpaceBefore = 0.2
                End With
            End If
        End If


        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange
            Dim fstQuestBoxTopPos As Integer = CurSlide.Shapes("TPAnswers").Top
            Dim fstParaBoxTopPos As Integer = .Paragraphs(0, -1).BoundTop
            Dim lstParaBoxTopPos As Integer = .Paragraphs(.Count - 1, -1).BoundTop
            Dim lstParaBoxHeight As Integer = .Paragraphs(.Count - 1, -1).BoundHeight

            ' The band runs from the answer box's top to the bottom of the last measured
            ' paragraph, plus the top inset: box top 150, first paragraph top 160, last top 300
            ' and height 30 give 300 + 30 + 10 = 340.
            lAvailableChartNom = lstParaBoxTopPos + lstParaBoxHeight + (fstParaBoxTopPos - fstQuestBoxTopPos)

            ' The stretch factor depends on the paragraph count; a count outside 1 to 10 leaves
            ' lThumbNom at 0, which makes the chart height zero at the multiplication below.
            Select Case .Paragraphs(-1, -1).Count
                Case Is = 1
                    lThumbNom = 0.85
                Case 2
                    lThumbNom = 1.2
                Case 3
                    lThumbNom = 1.1
                Case 4
                    lThumbNom = 1.15
                Case 5
                    lThumbNom = 1.18
                Case 6
                    lThumbNom = 1.2
                Case 7
                    lThumbNom = 1.21
                Case 8
                    lThumbNom = 1.23
                Case 9
                    lThumbNom = 1.24
                Case 10
                    lThumbNom = 1.23
            End Select
            'Adjust the chart upwards when the answer text overflows.
            If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Lines(-1, -1).Count > CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count Then
                ' More lines than paragraphs means some answers wrap; hosts above version 11 grow
                ' the chart by 60% and raise it 20 points, older ones shrink it by 70 and raise it
                ' 25.
                If Val(PPApp.Version) > 11 Then
                    CurChart.Height = CurChart.Height * 1.6
                    CurSlide.Shapes("TPChart").Top = CurSlide.Shapes("TPChart").Top - 20
                Else
                    CurChart.Height = CurChart.Height - 70
                    CurSlide.Shapes("TPChart").Top = CurSlide.Shapes("TPChart").Top - 25
                End If

            End If


            ' Small fonts lower the factor by a hundredth per point below 28, large ones raise it
            ' by size/1000: four paragraphs at 24 pt give 1.15 - 0.04 = 1.11, at 40 pt 1.15 + 0.04
            ' = 1.19; 28 to 36 pt leave it unchanged.
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Font
                If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Font.Size < 28 Then
                    lThumbNom = lThumbNom - ((28 - .Size) / 100)
                End If
                If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Font.Size > 36 Then
                    lThumbNom = lThumbNom + (.Size / 1000)
                End If
            End With


            ' Continuing the example, 340 × 1.11 gives a chart height of 377.4.
            lAvailableChartNom = lAvailableChartNom * lThumbNom
        End With

        lAnswerHeight = lAvailableChartNom / Incr

        With CurChart
            .ChartArea.ClearFormats()   '061030

            '091116
            If bMvSt Then
                ' Aligning the chart's top with the answer box makes the scaled band start level
                ' with the first answer.
                .Height = lAvailableChartNom
                .Top = CurSlide.Shapes("TPAnswers").Top
            End If

            '090709
            .DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlInterpolated

            ' Varying by categories gives each bar its own color, although there is only one
            ' series of values.
            .ChartGroups(1).VaryByCategories = True


            .HasLegend = False
            ' Clustered bars are horizontal; a gap width of 20 keeps them thick, so each bar fills
            ' most of its answer's row.
            .ChartType = Graph.XlChartType.xlBarClustered

            .ChartGroups(1).GapWidth = 20  '091117
            .ChartGroups(1).Overlap = 0

            ' Both axes lose their line and tick labels; the slide's answer text acts as the
            ' category labels.
            .Axes(1).Border.LineStyle = -4142
            .Axes(2).Border.LineStyle = -4142

            .Axes(1).TickLabelPosition = -4142
            .Axes(2).TickLabelPosition = -4142

        End With
        ' Label size is the plot width divided by four times the answer count, snapped by
        ' GetClosestFont: width 400 with 5 answers asks for 20, then 2 is taken off for fewer than
        ' 8 answers.
        iQuestMaxSize = GetClosestFont(CurChart.PlotArea.Width / (2 * NumAnswers) / 2)

        If NumAnswers < 8 Then iQuestMaxSize = iQuestMaxSize - 2

        ' Every series gets value labels at position 4 with no border, and each series object is
        ' released after use.
        For Each oSeries In CurChart.SeriesCollection
            oSeries.HasDataLabels = True
            oSeries.DataLabels.font.size = iQuestMaxSize

            oSeries.DataLabels.Position = 4
            oSeries.Border.LineStyle = -4142
            ReleaseCOMObjects(oSeries)
        Next
    End Sub

#End Region

#Region "2007"
    ''' <summary>
    ''' Excel-chart form of the horizontal layout: it does not measure or resize against the answer
    ''' text; with bMvSt it pins the answer box 110 points from the left instead.
    ''' </summary>
    Private Sub FormatHorizontal2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart, ByVal NumAnswers As Integer, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)
        'Format slide for horizontal style chart.

        Dim iQuestMaxSize As Integer

        If bMvSt Then
            CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone

            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                .LineRuleWithin = True
                .SpaceWithin = 1
                .LineRuleBefore = True
                .SpaceBefore = 0.2
                .LineRuleAfter = False
                .SpaceAfter = 0
            End With

            CurSlide.Shapes("TPAnswers").Left = 110
        Else
            If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.LineRuleAfter = MsoTriState.msoTrue Then
                With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                    .LineRuleAfter = False
                    .LineRuleBefore = MsoTriState.msoTrue
                    .SpaceBefore = 0.2
                End With
            End If
        End If

        ' Same chart type, gap, overlap and hidden axis settings as the Graph version, so both
        ' engines give the same look.
        With CurChart
            .ChartArea.ClearFormats()   '061030

            '070731
            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
            .ChartGroups(1).VaryByCategories = True

            .HasLegend = False
            .ChartType = Excel.XlChartType.xlBarClustered

            .ChartGroups(1).GapWidth = 20
            .ChartGroups(1).Overlap = 0

            .Axes(1).Border.LineStyle = -4142
            .Axes(2).Border.LineStyle = -4142

            .Axes(1).TickLabelPosition = -4142
            .Axes(2).TickLabelPosition = -4142

        End With

        ' The Excel chart also drops the major and minor gridlines on the value axis.
        CurChart.Axes(2).HasMajorGridlines = False
        CurChart.Axes(2).HasMinorGridlines = False

        ' Same font-size rule as the Graph version, without the reduction for fewer than 8
        ' answers.
        iQuestMaxSize = GetClosestFont(CurChart.PlotArea.Width / (2 * NumAnswers) / 2)

        ' Only the first series is labeled here.
        CurChart.SeriesCollection(1).HasDataLabels = True
        CurChart.SeriesCollection(1).DataLabels.font.size = iQuestMaxSize
        CurChart.SeriesCollection(1).DataLabels.Position = 4
        CurChart.SeriesCollection(1).Border.LineStyle = -4142
    End Sub

#End Region

#End Region

#Region "PiE"

#Region "2002/2003"

    ''' <summary>
    ''' Builds the Graph pie with a bottom legend; the slide's answer text is not touched.
    ''' </summary>
    Private Sub FormatPie(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart, ByVal NumAnswers As Integer, ByVal ChartType As TPChartType, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)
        'Format slide for Pie style chart.
        Dim iQuestMaxSize As Integer
        Dim Incr As Integer
        Dim oSeries As Graph.Series
        Dim lAvailableChartNom As Double
        Dim lAnswerHeight As Integer
        Dim dSizeAdj As Double

        ' Chart types other than Pie and DisPie leave the chart's current type in place.
        Select Case ChartType
            Case TPChartType.Pie
                CurChart.ChartType = Graph.XlChartType.xl3DPie
            Case TPChartType.DisPie
                CurChart.ChartType = Graph.XlChartType.xl3DPieExploded
        End Select

        With CurChart


            '090206 this control does not allow a Width property to be set between 180 and 230
            .Width = PPApp.ActivePresentation.PageSetup.SlideWidth * 0.7
            ' AutoScaleFont off keeps the 12-point legend font from shrinking or growing with the
            ' chart.
            .HasLegend = True
            .Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom
            .Legend.AutoScaleFont = False
            .Legend.Font.Size = 12

        End With
        '090206


        While CurChart.PlotArea.Width < 230
            ' Each pass widens the plot by 20 points and moves it 10 left so it grows evenly on
            ' both sides, pinning its top at 20: a width of 190 takes two passes to reach 230.
            Dim PrevWidth As Double = CurChart.PlotArea.Width
            ' DoEvents lets the host process pending messages before the plot's new size is read
            ' back.
            Application.DoEvents()

            CurChart.PlotArea.Width = CurChart.PlotArea.Width + 20
            CurChart.PlotArea.Left = CurChart.PlotArea.Left - 10
            CurChart.PlotArea.Top = 20

            ' With ten answers, a legend exactly 152 high is grown to 178; the chart grows 10
            ' points per try and the inner loop exits only once the legend accepts that height.
            If NumAnswers = 10 And CurChart.Legend.Height = 152 Then
                Do While CurChart.Legend.Height <> 178
                    CurChart.Height = CurChart.Height + 10
                    CurChart.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom
                    CurChart.Legend.Height = 178
                Loop
            End If

            ' A plot that stops growing (the chart area is too narrow) ends the loop.
            If CurChart.PlotArea.Width <= PrevWidth Then Exit While
        End While

        ' The plot border is hidden once sizing is done, so it is not redrawn while the loop
        ' resizes.
        CurChart.PlotArea.Border.LineStyle = -4142

        'Format data labels.
        iQuestMaxSize = GetClosestFont(CurChart.PlotArea.Width / (2 * NumAnswers) / 2)

        For Each oSeries In CurChart.SeriesCollection
            oSeries.HasDataLabels = True
            oSeries.DataLabels.AutoScaleFont = False
            oSeries.DataLabels.VerticalAlignment = -4160
            ' Pie labels are 1.5 times the base size, snapped again, and top-aligned: a base of 12
            ' gives a request of 18.
            oSeries.DataLabels.font.size = GetClosestFont((iQuestMaxSize) * 1.5)
            '20090512
        Next

        ' Only the series object left from the last pass is released here.
        ReleaseCOMObjects(oSeries)

    End Sub
#End Region

#Region "2007"
    ''' <summary>
    ''' Excel-chart form of the pie layout; with bMvSt it also applies the fixed answer-text spacing
    ''' used by the horizontal routines.
    ''' </summary>
    Private Sub FormatPie2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart, ByVal NumAnswers As Integer, ByVal ChartType As TPChartType, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)
        'Format slide for Pie style chart.
        Dim iQuestMaxSize As Integer
        Dim Incr As Integer
        Dim oSeries As Excel.Series

        If bMvSt Then
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                .LineRuleWithin = True
                .SpaceWithin = 1
                .LineRuleBefore = True
                .SpaceBefore = 0.2
                .LineRuleAfter = False
                .SpaceAfter = 0
            End With
        End If

        Select Case ChartType
            Case TPChartType.Pie
                CurChart.ChartType = Excel.XlChartType.xl3DPie
            Case TPChartType.DisPie
                CurChart.ChartType = Excel.XlChartType.xl3DPieExploded
        End Select


        ' As in the Graph version, the legend goes to the bottom with a fixed 12-point font.
        With CurChart
            '061103
            .HasLegend = True
            .Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom
            .Legend.AutoScaleFont = False

            .Legend.Font.Size = 12
        End With

        While CurChart.PlotArea.Width < 230
            Dim PrevWidth As Double = CurChart.PlotArea.Width
            Application.DoEvents()

            CurChart.PlotArea.Width = CurChart.PlotArea.Width + 20
            CurChart.PlotArea.Left = CurChart.PlotArea.Left - 10
            CurChart.PlotArea.Top = 20

            ' Same legend adjustment as the older engine, growing the chart 10 points on each try.
            If NumAnswers = 10 And CurChart.Legend.Height = 152 Then
                Do While CurChart.Legend.Height <> 178
                    CurChart.ChartArea.Height = CurChart.ChartArea.Height + 10
                    CurChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom
                    CurChart.Legend.Height = 178
                Loop
            End If

            ' A plot that stops growing ends the loop, as in the Graph version.
            If CurChart.PlotArea.Width <= PrevWidth Then Exit While
        End While

        With CurChart.PlotArea
            .Border.LineStyle = -4142
        End With

        'Format data labels.
        iQuestMaxSize = GetClosestFont(CurChart.PlotArea.Width / (2 * NumAnswers) / 2)

        For Each oSeries In CurChart.SeriesCollection
            oSeries.HasDataLabels = True
            ' Best-fit placement lets the chart choose inside or outside positions per slice.
            oSeries.DataLabels.Position = Excel.XlDataLabelPosition.xlLabelPositionBestFit
            '20090512
            oSeries.DataLabels.AutoScaleFont = False
            oSeries.DataLabels.VerticalAlignment = -4160
            ' Same 1.5 times label size as the Graph pie.
            oSeries.DataLabels.font.size = GetClosestFont((iQuestMaxSize) * 1.5)
        Next

        ' The title is removed so the pie and legend use the chart's whole height.
        CurChart.HasTitle = False
        ReleaseCOMObjects(oSeries)
    End Sub

#End Region


#End Region

End Class
End Namespace
