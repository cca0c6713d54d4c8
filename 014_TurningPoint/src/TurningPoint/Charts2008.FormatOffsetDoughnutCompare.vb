' Formats the Excel chart embedded in a PowerPoint slide in one of three styles: horizontal
' cylinder bars, a doughnut with a bottom legend, or a titled demographic comparison of clustered
' cylinder bars. Each routine receives the slide and its chart and reads the slide shapes named
' "TPAnswers" and "TPChart" by name. The first two routines also set the paragraph spacing of the
' answers text. FormatDoughnut grows the plot step by step and calls DoEvents between chart
' changes. FormatDemoCompare applies a number format to the first worksheet of the chart's
' workbook, taken from a slide tag or from a settings default.
Imports System.Runtime.InteropServices.Marshal

Imports Microsoft.Office.Interop
Imports System.Drawing.Color
Imports System.Drawing
Imports xlApp = Microsoft.Office.Interop.Excel

Namespace TurningPoint
Partial Public Class Charts2008


    Private Sub FormatOffSet(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As xlApp.Chart, ByVal NumAnswers As Integer, Optional ByVal bMvSt As Boolean = True)
        Dim iFontSize As Integer

        ' Auto-sizing is turned off first, so the text box keeps its size while its margins and
        ' spacing change.
        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone

        CurSlide.Shapes("TPAnswers").TextFrame.MarginTop = 10
        CurSlide.Shapes("TPAnswers").TextFrame.MarginBottom = 10


        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
            ' firstTime is class state set elsewhere, and spacing is applied only while it is
            ' True.
            If firstTime = True Then
                .LineRuleWithin = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceBefore = 0
                .LineRuleAfter = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceAfter = 1
            End If
        End With

        ''Change the 3d chart to 2d for column graph
        With CurChart
            .ChartArea.ClearFormats()
            .Rotation = 0
            .DisplayBlanksAs = xlApp.XlDisplayBlanksAs.xlInterpolated
            .ChartGroups(1).VaryByCategories = True

            .HasLegend = False

            .ChartType = xlApp.XlChartType.xlCylinderBarClustered
            ' -4142 is Excel's "none" constant, so the axis lines here and the tick labels below
            ' are hidden.
            .Axes(xlApp.XlAxisType.xlCategory).Border.LineStyle = -4142
            .Axes(xlApp.XlAxisType.xlValue).Border.LineStyle = -4142

            .Axes(xlApp.XlAxisType.xlCategory).TickLabelPosition = -4142
            .Axes(xlApp.XlAxisType.xlValue).TickLabelPosition = -4142
        End With
        With CurChart
            ' The plot is made three quarters as wide as the TPChart shape on the slide.
            .PlotArea.Width = CurSlide.Shapes("TPChart").Width * 0.75
            .HasTitle = False
        End With


        CurChart.Axes(xlApp.XlAxisType.xlValue, xlApp.XlAxisGroup.xlPrimary).HasMajorGridlines = False
        CurChart.Axes(xlApp.XlAxisType.xlValue, xlApp.XlAxisGroup.xlPrimary).HasMinorGridlines = False
        CurChart.Floor.Interior.ColorIndex = 2


        ' The label size comes from the plot width shared among the answers, for example width 300
        ' with 5 answers gives 300 / 10 / 2 = 15 passed to GetClosestFont.
        iFontSize = GetClosestFont((CurChart.PlotArea.Width / (2 * NumAnswers)) / 2)
        Dim Series As xlApp.Series
        For Each Series In CurChart.SeriesCollection

            Series.HasDataLabels = True

            Series.DataLabels.AutoScaleFont = False
            ' Labels use 1.5 times the base size, so a base of 14 passes 21 to GetClosestFont.
            Series.DataLabels.font.size = GetClosestFont(CInt(iFontSize * 1.5))

        Next

        ' Releases the COM reference still held by the loop variable after the last series.
        ReleaseCOMObjects(Series)
    End Sub

    Private Sub FormatDoughnut(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As xlApp.Chart, ByVal NumAnswers As Integer, ByVal ChartType As Charts2008.TPChartType, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)
        Dim TP As PowerPoint.ParagraphFormat
        Dim PrevWidth As Double
        Dim PrevTop As Double

        Dim SeriesCount As Integer
        SeriesCount = CurChart.SeriesCollection.Count

        ' The answers text spacing changes only when bMvSt is True; the chart is formatted in
        ' either case.
        If bMvSt = True Then
            TP = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
            TP.LineRuleWithin = Microsoft.Office.Core.MsoTriState.msoTrue
            TP.SpaceWithin = 1
            TP.LineRuleBefore = Microsoft.Office.Core.MsoTriState.msoTrue
            TP.SpaceBefore = 0.2
            TP.LineRuleAfter = Microsoft.Office.Core.MsoTriState.msoFalse
            TP.SpaceAfter = 0
        End If
        CurChart.ChartType = xlApp.XlChartType.xlDoughnut

        With CurChart
            .HasLegend = True

            .SeriesCollection(1).Shadow = True
            .Legend.Position = xlApp.XlLegendPosition.xlLegendPositionBottom
            .Legend.AutoScaleFont = False
            .Legend.Font.Size = 12
            .SeriesCollection(1).HasDataLabels = True
        End With

        With CurChart.SeriesCollection(1).DataLabels

            .AutoScaleFont = False
            ' One to four answers get 24-point labels and five or six get 19; any other count,
            ' including zero, gets 16.
            Select Case NumAnswers
                Case 1, 2, 3, 4
                    .Font.Size = 24
                Case 5, 6
                    .Font.Size = 19
                Case Else
                    .Font.Size = 16
            End Select

        End With
        ' Each pass widens the plot by 20 and moves it 10 left, so it grows evenly about its
        ' centre until it is at least 230 wide or stops growing.
        Do While CurChart.PlotArea.Width < 230
            PrevWidth = CurChart.PlotArea.Width
            ' Lets pending window messages run so the new plot sizes are in effect before they are
            ' read again.
            System.Windows.Forms.Application.DoEvents()
            With CurChart.PlotArea
                .Width = .Width + 20
                .Left = .Left - 10
                ' Top is reset to 20 on every pass, so widening never moves the plot down.
                CurChart.PlotArea.Top = 20
                ' The legend is set to the bottom again until its top sits more than 30 below the
                ' plot's inside height or it no longer moves.
                Do While CurChart.Legend.Top < CurChart.PlotArea.InsideHeight + 30
                    PrevTop = CurChart.Legend.Top
                    CurChart.Legend.Position = xlApp.XlLegendPosition.xlLegendPositionBottom
                    If CurChart.Legend.Top = PrevTop Then Exit Do
                Loop
            End With
            ' Stops when the width did not grow, which ends the loop if Excel refuses a larger
            ' plot.
            If CurChart.PlotArea.Width <= PrevWidth Then Exit Do
        Loop


        CurChart.PlotArea.Border.LineStyle = -4142

        With CurSlide.Shapes("TPChart")
            ' Puts the chart's left edge 5 points left of the slide centre, so a 720-wide slide
            ' gives a left of 355, and aligns its bottom with the bottom of the slide.
            .Left = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - 5
            .Top = PPApp.ActivePresentation.PageSetup.SlideHeight - CurSlide.Shapes("TPChart").Height
        End With
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub FormatDemoCompare(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As xlApp.Chart)
        Dim i As Integer
        Dim XLBook As Excel.Workbook
        Dim XLSheet As Excel.Worksheet
        Dim NumFormat As String
        ' The slide switches to the clip art and text layout before the chart is restyled.
        CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutClipartAndText
        CurChart.ChartArea.ClearFormats()
        CurChart.DisplayBlanksAs = xlApp.XlDisplayBlanksAs.xlInterpolated
        CurChart.ChartType = xlApp.XlChartType.xlBarClustered
        CurChart.BarShape = xlApp.XlBarShape.xlCylinder

        CurChart.HasLegend = True
        CurChart.HasTitle = True

        CurChart.ChartTitle.Caption = "Demographic Comparison"
        CurChart.ChartTitle.Font.Size = 24
        CurChart.ChartTitle.Font.FontStyle = "Bold"

        CurChart.Legend.Position = xlApp.XlLegendPosition.xlLegendPositionRight

        Dim SeriesCount As Integer
        SeriesCount = CurChart.SeriesCollection.Count

        For i = 1 To SeriesCount
            CurChart.SeriesCollection(i).hasdatalabels = True
            ' Unlike the other styles, these labels keep automatic font scaling on, so the size of
            ' 14 set below can still scale with the chart.
            CurChart.SeriesCollection(i).datalabels.autoscalefont = True
            CurChart.SeriesCollection(i).datalabels.autotext = True
            CurChart.SeriesCollection(i).datalabels.font.size = 14
            CurChart.SeriesCollection(i).datalabels.font.fontstyle = "Bold"
        Next
        CurChart.ChartArea.Border.Color = 0
        ' The border colour is set and then the border is removed through both colour index and
        ' line style.
        CurChart.ChartArea.Border.ColorIndex = -4142
        CurChart.ChartArea.Border.LineStyle = -4142
        CurChart.ChartArea.Border.Weight = 2
        With CurChart.Axes(xlApp.XlAxisType.xlCategory, xlApp.XlAxisGroup.xlPrimary)
            .TickLabels.Font.Size = 14
            .TickLabels.font.fontstyle = "Bold"
        End With
        CurChart.Axes(xlApp.XlAxisType.xlValue, xlApp.XlAxisGroup.xlPrimary).HasMajorGridlines = False
        CurChart.Axes(xlApp.XlAxisType.xlValue, xlApp.XlAxisGroup.xlPrimary).HasMinorGridlines = False
        CurChart.Floor.Interior.ColorIndex = 2
        ' The chart's OLE object is used as the workbook that holds the chart data.
        XLBook = CurSlide.Shapes("TPChart").OLEFormat.Object
        XLSheet = XLBook.Worksheets.Item(1)
        NumFormat = CurSlide.Tags("ValueFormat")
        ' An empty ValueFormat tag falls back to the presentation's default chart value format.
        If NumFormat = "" Then NumFormat = m_oSettings.PresentationSettings.ChartValueFormat
        ' The format applies to every cell of the first worksheet, so it reaches all plotted
        ' values.
        XLSheet.Cells.NumberFormat = NumFormat
        ' The sheet is released before the workbook it came from.
        ReleaseCOMObjects(XLSheet)
        ReleaseCOMObjects(XLBook)
    End Sub

End Class

End Namespace
