' Formats the chart embedded on a PowerPoint slide for one of three report layouts: demographic
' comparison, comparative links or stacked ranking. The demographic comparison layout has one
' routine for the MS Graph object model and one for the Excel chart model. Each routine clears the
' chart area formatting first and then sets the chart type, title, legend, border and axes. All
' routines except stacked ranking finish by giving every data cell a number format, taken from the
' slide's "ValueFormat" tag or, when that tag is empty, from the presentation settings. The
' stacked ranking routine instead positions and sizes the "TPChart" shape against the paragraphs
' of the "TPAnswers" text box. Option Strict Off lets the late-bound, lower-case member calls on
' axes, series and labels compile.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Excel = Microsoft.Office.Interop.Excel
Imports Graph = Microsoft.Office.Interop.Graph
Imports TurningPoint.ControlModule
Imports TurningPoint.PpttQuestion
Imports TurningPoint.PptShape
Imports TPQuestion = TurningPoint.PpttQuestion

Namespace TurningPoint
Partial Public Class Charts

    ''' <summary>
    ''' Formats a Graph chart as clustered horizontal bars with no value axis, a caption looked up
    ''' under "TBar-DemoCompare" and a legend at the bottom.
    ''' </summary>
    Private Sub FormatDemoCompare(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart)

        Dim oSheet As Graph.DataSheet
        Dim sWkbFormat As String

        'Clear old formatting
        CurChart.ChartArea.ClearFormats()

        'Remove value axis
        CurChart.Axes(Graph.XlAxisType.xlValue).MinimumScale = -0.01
        ' The minimum and the crossing point are set just below zero before the axis is deleted,
        ' so the plotted range still starts below zero after the axis is removed.
        CurChart.Axes(Graph.XlAxisType.xlValue).CrossesAt = -0.01
        CurChart.Axes(Graph.XlAxisType.xlValue).Delete()

        'Other chart settings
        CurChart.DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlNotPlotted
        CurChart.ChartType = Graph.XlChartType.xlBarClustered
        CurChart.BarShape = Graph.XlBarShape.xlBox

        ' Legend and title
        CurChart.HasLegend = True
        CurChart.HasTitle = True
        CurChart.ChartTitle.Caption = DISPLAYTEXT.Item("TBar-DemoCompare")
        CurChart.ChartTitle.Font.Size = 24
        CurChart.ChartTitle.Font.FontStyle = "Bold"

        CurChart.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom
        CurChart.Legend.Font.Size = 12

        ' LineStyle -4142 is the Office constant for no line, so together with ColorIndex none the
        ' chart area has no visible border; Color and Weight only matter if a style is set later.
        CurChart.ChartArea.Border.Color = 0
        CurChart.ChartArea.Border.ColorIndex = Graph.XlColorIndex.xlColorIndexNone
        CurChart.ChartArea.Border.LineStyle = -4142
        CurChart.ChartArea.Border.Weight = 2

        'fix for scroll
        With CurChart.Axes(Graph.XlAxisType.xlCategory)
            .TickLabels.Font.Size = 14
            .TickLabels.font.fontstyle = "Bold"
        End With

        'NumberFormat from Settings
        oSheet = CurChart.Application.DataSheet

        ' A slide-level format overrides the presentation default; an unset PowerPoint tag reads
        ' back as an empty string, which triggers the fallback.
        sWkbFormat = CurSlide.Tags.Item("ValueFormat")

        If sWkbFormat = "" Then
            sWkbFormat = m_oSettings.PresentationSettings.ChartValueFormat
        End If

        ' The format goes on every cell of the datasheet, so whatever the chart reads from those
        ' cells picks it up.
        oSheet.Cells.NumberFormat = sWkbFormat
        ' Only the datasheet reference taken here is released; CurChart and CurSlide belong to the
        ' caller.
        ReleaseCOMObjects(oSheet)
    End Sub

    ''' <summary>
    ''' Excel chart counterpart of FormatDemoCompare: it switches the slide to a blank layout, draws
    ''' lines with markers and bold data labels, keeps the value axis but drops its gridlines, and
    ''' formats the workbook behind the "TPChart" shape.
    ''' </summary>
    Private Sub FormatDemoCompare2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart)

        Dim tempWorkbook As Excel.Workbook
        Dim tempWorksheet As Excel.Worksheet
        Dim sWkbFormat As String
        Dim nSeries As Integer

        'Set slide layout 
        CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutBlank

        'Clear old formatting
        CurChart.ChartArea.ClearFormats()
        CurChart.DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlNotPlotted

        '' Set line chart with symbols
        CurChart.ChartType = Excel.XlChartType.xlLineMarkers

        CurChart.BarShape = Excel.XlBarShape.xlBox

        ' Legend and title
        CurChart.HasLegend = True
        CurChart.HasTitle = True
        ' Unlike the Graph version, the caption is a literal string and not a DISPLAYTEXT lookup.
        CurChart.ChartTitle.Caption = "Demographic Comparison"
        CurChart.ChartTitle.Font.Size = 24
        CurChart.ChartTitle.Font.FontStyle = "Bold"
        CurChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

        'Add data labels to each data series
        For nSeries = 1 To CurChart.SeriesCollection().Count
            CurChart.SeriesCollection(nSeries).hasdatalabels = True
            CurChart.SeriesCollection(nSeries).datalabels.autoscalefont = True
            CurChart.SeriesCollection(nSeries).datalabels.autotext = True
            CurChart.SeriesCollection(nSeries).datalabels.font.size = 14
            CurChart.SeriesCollection(nSeries).datalabels.font.fontstyle = "Bold"
        Next

        'Chart area and plot area
        CurChart.ChartArea.Border.Color = 0
        CurChart.ChartArea.Border.ColorIndex = Excel.XlColorIndex.xlColorIndexNone
        CurChart.ChartArea.Border.LineStyle = -4142
        CurChart.ChartArea.Border.Weight = 2

        With CurChart.Axes(Excel.XlAxisType.xlCategory)
            .TickLabels.Font.Size = 14
            .TickLabels.font.fontstyle = "Bold"
        End With

        'HACK: To remove gridlines in Excel 12
        With CurChart.Axes(Excel.XlAxisType.xlValue)
            ' Here the value axis stays on the chart, so only its major and minor gridlines are
            ' switched off.
            .HasMajorGridlines = False
            .HasMinorGridlines = False
        End With

        'Hack: to remove white background
        CurChart.Floor.Interior.ColorIndex = Excel.XlColorIndex.xlColorIndexNone

        'NumberFormat from Settings
        tempWorkbook = CurSlide.Shapes.Item("TPChart").OLEFormat.Object
        tempWorksheet = tempWorkbook.Worksheets(1)


        sWkbFormat = CurSlide.Tags.Item("ValueFormat")

        If sWkbFormat = "" Then
            sWkbFormat = m_oSettings.PresentationSettings.ChartValueFormat
        End If

        tempWorksheet.Cells.NumberFormat = sWkbFormat

        ' The worksheet is released before the workbook it came from.
        ReleaseCOMObjects(tempWorksheet)
        ReleaseCOMObjects(tempWorkbook)
    End Sub

    ''' <summary>
    ''' Same Graph formatting as FormatDemoCompare, but the caption uses the "TBar-CompLinks" key,
    ''' the legend font is 14 and the category order is reversed.
    ''' </summary>
    Private Sub FormatComparativeLink(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart)
        Dim oSheet As Graph.DataSheet
        Dim sWkbFormat As String

        'Clear old formatting
        CurChart.ChartArea.ClearFormats()

        CurChart.Axes(Graph.XlAxisType.xlValue).MinimumScale = -0.01
        CurChart.Axes(Graph.XlAxisType.xlValue).CrossesAt = -0.01
        CurChart.Axes(Graph.XlAxisType.xlValue).Delete()

        'Other chart settings
        CurChart.DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlNotPlotted
        CurChart.ChartType = Graph.XlChartType.xlBarClustered
        CurChart.BarShape = Graph.XlBarShape.xlBox

        'Legend and title
        CurChart.HasTitle = True
        CurChart.ChartTitle.Caption = DISPLAYTEXT.Item("TBar-CompLinks")
        CurChart.ChartTitle.Font.Size = 24
        CurChart.ChartTitle.Font.FontStyle = "Bold"

        ' Legend and title
        CurChart.HasLegend = True

        CurChart.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom
        CurChart.Legend.Font.Size = 14

        'Chart area and plot area
        CurChart.ChartArea.Border.Color = 0
        CurChart.ChartArea.Border.ColorIndex = Graph.XlColorIndex.xlColorIndexNone
        CurChart.ChartArea.Border.LineStyle = -4142
        CurChart.ChartArea.Border.Weight = 2

        'fix for scroll
        With CurChart.Axes(Graph.XlAxisType.xlCategory)
            .TickLabels.Font.Size = 14
            .TickLabels.font.fontstyle = "Bold"
            ' In a horizontal bar chart, reversing the category axis puts the first category at
            ' the top instead of the bottom.
            .ReversePlotOrder = True
        End With

        'NumberFormat from Settings
        oSheet = CurChart.Application.DataSheet

        sWkbFormat = CurSlide.Tags.Item("ValueFormat")

        If sWkbFormat = "" Then
            sWkbFormat = m_oSettings.PresentationSettings.ChartValueFormat
        End If

        oSheet.Cells.NumberFormat = sWkbFormat
        ReleaseCOMObjects(oSheet)
    End Sub

    ''' <summary>
    ''' Places the stacked ranking chart beside the "TPAnswers" text, then formats it as stacked
    ''' bars with centred percent labels and hidden axes.
    ''' </summary>
    Private Sub FormatStackedRanking(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart)

        Dim oGroup As Graph.ChartGroup
        Dim oSeries As Graph.Series
        Dim oPoint As Graph.Point
        Dim oShape As PowerPoint.Shape
        Dim nShpHeight As Integer
        Dim nShpTop As Integer
        Dim nShpLeft As Integer
        Dim nTotHeight As Integer
        Dim nTextBoxHeight As Integer
        Dim nCtr As Integer
        Dim nParaCount As Integer
        Dim nInterline As Integer

        ' Set the setting of text box to be fixed so that it will not
        ' automatically increase its height when a paragraph wraps to 
        ' a second line
        CurSlide.Shapes.Item("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone

        'The following code is modified to increase the height of text box and
        'compensate for the double spacing
        CurSlide.Shapes.Item("TPAnswers").TextFrame.MarginTop = 10
        CurSlide.Shapes.Item("TPAnswers").TextFrame.MarginBottom = 10

        With CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.ParagraphFormat
            ' With the line rules on, spacing is counted in lines: single spacing inside a
            ' paragraph, nothing before it and one line after it.
            .LineRuleWithin = True
            .SpaceWithin = 1
            .LineRuleBefore = True
            .SpaceBefore = 0
            .LineRuleAfter = True
            .SpaceAfter = 1
        End With

        With CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange
            nInterline = (.Paragraphs(.Paragraphs(-1, -1).Count - 1, -1).BoundTop - .Paragraphs(.Paragraphs(-1, -1).Count - 2, -1).BoundTop)
            nInterline = nInterline * 2
        End With

        If nInterline = 0 Then nInterline = 160

        oShape = CurSlide.Shapes.Item("TPChart")

        nTotHeight = 0
        ' Despite its name, this variable holds the top coordinate for the chart, starting from
        ' the text box's top.
        nTextBoxHeight = CurSlide.Shapes.Item("TPAnswers").Top

        nParaCount = CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count

        nParaCount = nParaCount - 1

        ' Sums the bound height of every paragraph. Each fractional BoundHeight is rounded when
        ' stored in the Integer total.
        For nCtr = 1 To CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
            nTotHeight = nTotHeight + CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(nCtr, -1).BoundHeight
        Next

        'Textbox top
        If CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count <> 1 Then
            ' For any paragraph count other than 1, the chart moves down by a quarter of the total
            ' text height; for example, four paragraphs totalling 160 points add 40.
            nTextBoxHeight = nTextBoxHeight + (nTotHeight / 4)
        End If
        ' Adjust top coordinate for shape with number of paragraphs
        Select Case CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
            Case 1
                nTextBoxHeight = nTextBoxHeight + 6
            Case 2
                nTextBoxHeight = nTextBoxHeight + -1
            Case 3
                nTextBoxHeight = nTextBoxHeight + 2
            Case 4
                nTextBoxHeight = nTextBoxHeight + 4
            Case 5
                nTextBoxHeight = nTextBoxHeight + 5
            Case 6
                nTextBoxHeight = nTextBoxHeight + 7
            Case 7
                nTextBoxHeight = nTextBoxHeight + 8
            Case 8
                nTextBoxHeight = nTextBoxHeight + 10
            Case 9
                nTextBoxHeight = nTextBoxHeight + 12
            Case 10
                nTextBoxHeight = nTextBoxHeight + 10
        End Select

        'Shape height
        nShpHeight = CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(1, -1).BoundHeight

        'Shape left
        nShpLeft = CurSlide.Shapes.Item("TPAnswers").Left - 100
        If nShpLeft < 0 Then nShpLeft = 0

        ' Adjust height and top coordinate for shape with number of paragraphs
        Select Case CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
            Case 1
                nShpHeight = nTotHeight * 0.3
                nTextBoxHeight = nTextBoxHeight + 14
            Case 2
                nShpHeight = nTotHeight
                nTextBoxHeight = nTextBoxHeight - 12
            Case 3
                nShpHeight = nTotHeight * 0.81
                nTextBoxHeight = nTextBoxHeight - 14
            Case 4
                nShpHeight = nTotHeight * 0.73
                nTextBoxHeight = nTextBoxHeight - 11
            Case 5
                nShpHeight = nTotHeight * 0.68
                nTextBoxHeight = nTextBoxHeight - 10
            Case 6
                nShpHeight = nTotHeight * 0.65
                nTextBoxHeight = nTextBoxHeight - 10
            Case 7
                nShpHeight = nTotHeight * 0.64
                nTextBoxHeight = nTextBoxHeight - 9
            Case 8
                nShpHeight = nTotHeight * 0.63
                nTextBoxHeight = nTextBoxHeight - 8
            Case 9
                nShpHeight = nTotHeight * 0.62
                nTextBoxHeight = nTextBoxHeight - 6
            Case 10
                nShpHeight = nTotHeight * 0.62
                nTextBoxHeight = nTextBoxHeight - 8
        End Select

        oShape.Left = nShpLeft
        oShape.Top = nTextBoxHeight

        ' Set height individually for each shape on the slide
        oShape.Height = nShpHeight

        'Graph width is same as that of slide width
        oShape.Width = PPApp.ActivePresentation.PageSetup.SlideWidth

        ' The shape is left hidden on return; nothing in this routine makes it visible again.
        oShape.Visible = Microsoft.Office.Core.MsoTriState.msoFalse

        'Chart settings for new stacked ranking layout
        CurChart.ChartArea.ClearFormats()
        ' Blank cells are interpolated here, whereas the comparison layouts leave blanks
        ' unplotted.
        CurChart.DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlInterpolated
        CurChart.ChartType = Graph.XlChartType.xlBarStacked
        CurChart.BarShape = Graph.XlBarShape.xlBox
        CurChart.HasTitle = False

        CurChart.HasLegend = True
        CurChart.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom

        'Format each series, 
        For Each oSeries In CurChart.SeriesCollection
            oSeries.HasDataLabels = True
            'Modify properties for each point
            For Each oPoint In oSeries.Points
                oPoint.HasDataLabel = True
                oPoint.DataLabel.Position = Graph.XlDataLabelPosition.xlLabelPositionCenter
                oPoint.DataLabel.AutoScaleFont = True
                oPoint.DataLabel.AutoText = True
                oPoint.DataLabel.NumberFormat = "0%" ' Number Format for Data Labels
                oPoint.DataLabel.NumberFormatLocal = "0%"
                oPoint.DataLabel.Font.Size = 16
                oPoint.DataLabel.Font.FontStyle = "Bold"
            Next
        Next

        ' After the loop the variable holds only the last series visited, so this releases that
        ' single reference.
        ReleaseCOMObjects(oSeries)

        'Format the chart area
        CurChart.ChartArea.Border.ColorIndex = Graph.XlColorIndex.xlColorIndexNone

        'do not display value axis
        With CurChart.Axes(Graph.XlAxisType.xlValue)
            .HasDisplayUnitLabel = False
            .TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
            .MajorTickMark = Graph.XlTickMark.xlTickMarkNone
            .MinorTickMark = Graph.XlTickMark.xlTickMarkNone
            .Border.LineStyle = Graph.XlLineStyle.xlLineStyleNone
        End With

        With CurChart.Axes(Graph.XlAxisType.xlCategory)
            .TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
            .MajorTickMark = Graph.XlTickMark.xlTickMarkNone
            .MinorTickMark = Graph.XlTickMark.xlTickMarkNone
            .Border.LineStyle = Graph.XlLineStyle.xlLineStyleNone
        End With

        'Set gap width to 400 for all the chart groups
        For Each oGroup In CurChart.ChartGroups
            oGroup.GapWidth = 400
        Next

    End Sub

End Class
End Namespace
