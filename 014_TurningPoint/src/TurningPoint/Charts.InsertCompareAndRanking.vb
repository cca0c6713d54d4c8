Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Graph = Microsoft.Office.Interop.Graph
Imports Excel = Microsoft.Office.Interop.Excel

Namespace TurningPoint
Partial Public Class Charts
    ''' <summary>
    ''' Graph engine variant. The culture is switched for the whole build and restored only if
    ''' SetCulture reported a change.
    ''' </summary>
    Public Sub InsertDemoCompare(ByRef CurSlide As PowerPoint.Slide, _
            ByRef ChartType As TPChartType, ByVal numAnswers As Integer)
        ' Inserts an Ask One-Compare chart onto the current slide

        ' Set the culture to English-US to insure proper functioning codes
        Dim blnSetCulture As Boolean = SetCulture()

        ' Add a Microsoft Graph ActiveX control to the active window
        Dim CurDocument As Graph.Chart
        Dim CurOLe As PowerPoint.Shape
        ' Left is SlideWidth + 1, so the chart is built just off the right edge of the slide and
        ' only moved to Left = 0 after formatting.
        CurOLe = CurSlide.Shapes.AddOLEObject(PPApp.ActivePresentation.PageSetup.SlideWidth + _
            1, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, _
            PPApp.ActivePresentation.PageSetup.SlideHeight, "MSGraph.Chart", "")
        CurOLe.Name = "TPChart"
        ' Later lookups by the name TPChart depend on the rename just above.
        CurSlide.Shapes("TPChart").Visible = MsoTriState.msoFalse
        CurDocument = CurOLe.OLEFormat.Object
        ' format the chart
        FormatDemoCompare(CurSlide, CurDocument)
        ' quit graph
        CurDocument.Application.Update()
        ' Update writes the Graph changes back into the slide object and must come before Quit.
        ' CurDocument.Application is used here, so CurDocument is released only afterwards.
        CurDocument.Application.Quit()
        ' to make document visible on slide
        CurOLe.Left = 0
        Call ReleaseCOMObjects(CurDocument)
        ' This only drops the reference; the shape stays on the slide.
        CurOLe = Nothing

        ' Reset the culture
        If blnSetCulture Then RestoreCulture()
    End Sub

    ''' <summary>
    ''' Spreadsheet engine variant. The shape is hidden during formatting and shown again at the
    ''' end.
    ''' </summary>
    Public Sub InsertDemoCompare2008(ByRef CurSlide As PowerPoint.Slide, _
            ByRef ChartType As TPChartType, ByVal numAnswers As Integer)
        ' Inserts an Ask One-Compare chart onto the current slide

        Dim CurOLe As PowerPoint.Shape
        CurOLe = CurSlide.Shapes.AddOLEObject(95, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, _
            PPApp.ActivePresentation.PageSetup.SlideHeight, "Excel.chart")
        CurOLe.Name = "TPChart"
        Dim CurWorkBook As Excel.Workbook
        ' For an Excel.Chart embedding the OLE object is the workbook, and the chart is reached
        ' through ActiveChart.
        CurWorkBook = CurOLe.OLEFormat.Object
        Dim CurDocument As Excel.Chart
        CurDocument = CurWorkBook.ActiveChart
        CurSlide.Shapes("TPChart").Visible = MsoTriState.msoFalse
        FormatDemoCompare2008(CurSlide, CurDocument)
        ' Activating and refreshing makes the embedded chart redraw after formatting, before it
        ' shows on the slide.
        CurDocument.Activate()
        CurDocument.Refresh()
        CurOLe.Left = 0
        CurSlide.Shapes("TPChart").Visible = MsoTriState.msoTrue
        Call ReleaseCOMObjects(CurDocument)
        Call ReleaseCOMObjects(CurWorkBook)
        CurOLe = Nothing
    End Sub

    Public Sub InsertComparativeLink(ByRef CurSlide As PowerPoint.Slide, _
            ByRef ChartType As TPChartType, ByVal numAnswers As Integer)
        ' Inserts a comparative link chart onto the current slide

        ' Set the culture to English-US to insure proper functioning codes
        Dim blnSetCulture As Boolean = SetCulture()

        ' Add a Microsoft Graph ActiveX control to the active window
        Dim CurDocument As Graph.Chart
        Dim CurOLe As PowerPoint.Shape
        CurOLe = CurSlide.Shapes.AddOLEObject(PPApp.ActivePresentation.PageSetup.SlideWidth + _
            1, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, _
            PPApp.ActivePresentation.PageSetup.SlideHeight, "MSGraph.Chart", "")
        CurOLe.Name = "TPChart"
        CurSlide.Shapes("TPChart").Visible = MsoTriState.msoFalse
        CurDocument = CurOLe.OLEFormat.Object
        ' format the chart
        FormatComparativeLink(CurSlide, CurDocument)
        ' quit graph
        CurDocument.Application.Update()
        CurDocument.Application.Quit()
        ' to make document visible on slide
        CurOLe.Left = 0
        Call ReleaseCOMObjects(CurDocument)
        CurOLe = Nothing

        ' Reset the culture
        If blnSetCulture Then RestoreCulture()
    End Sub

    Public Sub InsertStackedRanking(ByRef CurSlide As PowerPoint.Slide, _
            ByRef ChartType As TPChartType, ByVal numAnswers As Integer)
        ' Inserts a stacked ranking chart onto the current slide

        ' Set the culture to English-US to insure proper functioning codes
        Dim blnSetCulture As Boolean = SetCulture()

        ' Add a Microsoft Graph ActiveX control to the active window
        Dim CurDocument As Graph.Chart
        Dim CurOLe As PowerPoint.Shape
        With CurSlide
            CurOLe = .Shapes.AddOLEObject(PPApp.ActivePresentation.PageSetup.SlideWidth + _
                1, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, _
                PPApp.ActivePresentation.PageSetup.SlideHeight, "MSGraph.Chart", "")
        End With
        CurOLe.Name = "TPChart"
        CurDocument = CurOLe.OLEFormat.Object
        ' format the chart
        FormatStackedRanking(CurSlide, CurDocument)
        ' to make document visible on slide
        CurOLe.Left = 0
        ' Here the shape is made visible before Graph quits, while the chart is still open.
        CurOLe.Visible = MsoTriState.msoTrue
        ' quit graph
        CurDocument.Application.Update()
        CurDocument.Application.Quit()
        Call ReleaseCOMObjects(CurDocument)
        CurOLe = Nothing

        ' Reset the culture
        If blnSetCulture Then RestoreCulture()
    End Sub

    Public Sub InsertStackedRanking2008(ByRef CurSlide As PowerPoint.Slide, _
            ByRef ChartType As TPChartType, ByVal numAnswers As Integer)
        ' Inserts a stacked ranking chart onto the current slide

        Dim CurOLe As PowerPoint.Shape
        With CurSlide
            CurOLe = .Shapes.AddOLEObject(PPApp.ActivePresentation.PageSetup.SlideWidth + _
                1, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, _
                PPApp.ActivePresentation.PageSetup.SlideHeight, "Excel.Chart", "")
        End With
        CurOLe.Name = "TPChart"
        Dim CurWorkBook As Excel.Workbook
        CurWorkBook = CurOLe.OLEFormat.Object
        Dim CurDocument As Excel.Chart
        CurDocument = CurWorkBook.ActiveChart
        FormatStackedRanking2008(CurSlide, CurDocument)
        CurOLe.Left = 0
        CurOLe.Visible = MsoTriState.msoTrue
        CurDocument.Activate()
        CurDocument.Refresh()
        Call ReleaseCOMObjects(CurDocument)
        Call ReleaseCOMObjects(CurWorkBook)
        CurOLe = Nothing
    End Sub

    ''' <summary>
    ''' ChartType picks the 3D column layout for RnkXOnly and the bubble layout for anything else.
    ''' </summary>
    Public Sub InsertRankingChart(ByRef CurSlide As PowerPoint.Slide, ByRef ChartType As TPChartType)
        ' Inserts a ranking chart onto the current slide

        ' Set the culture to English-US to insure proper functioning codes
        Dim blnSetCulture As Boolean = SetCulture()

        Dim CurDataSheet As Graph.DataSheet

        Dim NewOLE As PowerPoint.Shape
        NewOLE = CurSlide.Shapes.AddOLEObject(PPApp.ActivePresentation.PageSetup.SlideWidth + _
            1, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, _
            PPApp.ActivePresentation.PageSetup.SlideHeight, "MSGraph.Chart", "")
        NewOLE.Name = "TPChart"
        Dim NewDocument As Graph.Chart
        NewDocument = NewOLE.OLEFormat.Object
        CurDataSheet = NewDocument.Application.DataSheet

        If ChartType = TPChartType.RnkXOnly Then
            FormatRnkXOnly(CurSlide, NewDocument)
        Else
            FormatRnkXY(CurSlide, NewDocument)
        End If

        ' Clear out existing data
        CurDataSheet.Cells.ClearContents()

        ' Format columns 1 as strings
        If Val(PPApp.Version) > 9 Then
            Try
                Dim CurColumn As Object
                CurColumn = CurDataSheet.Columns(1)
                CurColumn.NumberFormat = "Text"
            Catch ex As Exception
            End Try
        End If

        ' The following is necessary to get a range call when the datasheet is hidden
        CurDataSheet.Cells(2, 2) = 0

        ' Move graph to correct place slide and make it visible
        NewOLE.Left = 0
        NewOLE.Visible = MsoTriState.msoTrue

        ' The following line only executes for PowerPoint 2003 or greater
        If Val(PPApp.Version) > 11 Then
            ' DoEvents lets pending messages run so the refresh finishes before the Update and
            ' Quit below.
            NewDocument.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End If

        ' Close chart application
        NewDocument.Application.Update()
        NewDocument.Application.Quit()
        ' release com objects
        Call ReleaseCOMObjects(CurDataSheet)
        ' The datasheet was taken from this chart's application, so it is released first.
        Call ReleaseCOMObjects(NewDocument)
        NewOLE = Nothing

        ' Reset the culture
        If blnSetCulture Then RestoreCulture()
    End Sub

    Public Sub InsertRankingChart2008(ByRef CurSlide As PowerPoint.Slide, ByRef ChartType As TPChartType)
        ' Inserts a ranking chart onto the current slide

        Dim NewOLE As PowerPoint.Shape
        ' Unlike the Graph path, this chart is built at 0,0 and is 5 points smaller than the slide
        ' in each direction.
        NewOLE = CurSlide.Shapes.AddOLEObject(0, 0, PPApp.ActivePresentation.PageSetup.SlideWidth - 5, _
            PPApp.ActivePresentation.PageSetup.SlideHeight - 5, "Excel.chart")
        NewOLE.Name = "TPChart"
        Dim CurWorkBook As Excel.Workbook
        CurWorkBook = NewOLE.OLEFormat.Object
        Dim CurSheet As Excel.Worksheet
        ' The first worksheet holds the data behind the chart.
        CurSheet = CurWorkBook.Worksheets.Item(1)

        Dim CurDocument As Excel.Chart
        CurDocument = CurWorkBook.ActiveChart

        If ChartType = TPChartType.RnkXOnly Then
            FormatRnkXOnly2008(CurSlide, CurDocument)
        Else
            FormatRnkXY2008(CurSlide, CurDocument)
        End If

        ' Clear out existing data
        CurSheet.Cells.ClearContents()

        ' Format columns 1 as strings
        Try
            Dim CurColumn As Object
            CurColumn = CurSheet.Columns(1)
            CurColumn.NumberFormat = "Text"
            Dim curCell As Object
            ' Blank placeholders fill A1:B2 so the 2x2 source range set below is not empty once
            ' the contents have been cleared.
            curCell = CurSheet.Cells.Item(1, 1)
            curCell.value = " "
            curCell = CurSheet.Cells.Item(1, 2)
            curCell.value = " "
            curCell = CurSheet.Cells.Item(2, 1)
            curCell.value = " "
            curCell = CurSheet.Cells.Item(2, 2)
            curCell.value = " "
            ' The literal reference names Sheet1, so it only matches while the first worksheet
            ' keeps that name. If it fails, the Catch swallows it along with any other error in
            ' this block, and the chart keeps its previous source.
            CurDocument.SetSourceData("=Sheet1!$A$1:$B$2")
        Catch ex As Exception
        End Try

        ' Move graph to correct place slide and make it visible
        NewOLE.Left = 0
        NewOLE.Visible = MsoTriState.msoTrue

        CurDocument.Activate()
        CurDocument.Refresh()

        ' The culture is switched only around the release calls; the formatting above runs under
        ' the current culture.
        Dim blnSetCulture As Boolean = SetCulture()
        Call ReleaseCOMObjects(CurDocument)
        Call ReleaseCOMObjects(CurSheet)
        Call ReleaseCOMObjects(CurWorkBook)
        NewOLE = Nothing
        If blnSetCulture Then RestoreCulture()
    End Sub

    ''' <summary>
    ''' 3D column chart with a bottom legend and an empty title.
    ''' </summary>
    Private Sub FormatRnkXOnly(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart)
        With CurChart
            ' remember to format text in legend or use proportional fonts, also remember that
            ' Rotation and Elevation only work when RightAngleAxes property is set to True
            .ChartArea.ClearFormats()

            .DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlInterpolated
            .ChartType = Graph.XlChartType.xl3DColumn
            .Rotation = 50          'This rotates the chart on it's z axis
            .Elevation = 15
            .RightAngleAxes = True
            .GapDepth = 0           ' ensures that 3D bars don't overlap
            .Walls.Border.Weight = Graph.XlBorderWeight.xlHairline
            ' font sizes for legend/title
            .HasLegend = True
            .HasTitle = True
            With .Legend
                .Font.Size = 12
                .Position = Graph.XlLegendPosition.xlLegendPositionBottom
            End With
            With .ChartTitle
                .Font.Size = 24       ' Font size
                ' HasTitle stays True with empty text, so the title area exists but shows nothing.
                .Text = ""
            End With

            'Turn on the gridlines in the back plane 
            With .Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory, _
                Type.Missing)
                ' -4142 is the library's none value, so the category axis shows neither tick marks
                ' nor tick labels.
                .MajorTickMark = -4142
                .TickLabelPosition = -4142
            End With
            With .Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue, _
                Type.Missing)
                .HasMajorGridlines = True
                .TickLabels.Font.size = 18
            End With
        End With
    End Sub

    Private Sub FormatRnkXOnly2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart)
        With CurChart
            ' remember to format text in legend or use proportional fonts, also remember that
            ' Rotation and Elevation only work when RightAngleAxes property is set to True
            .ChartArea.ClearFormats()

            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
            .ChartType = Excel.XlChartType.xl3DColumn
            .Rotation = 50          'This rotates the chart on it's z axis
            .Elevation = 15
            .RightAngleAxes = True
            .GapDepth = 0           ' ensures that 3D bars don't overlap
            .Walls.Border.Weight = Excel.XlBorderWeight.xlHairline
            ' font sizes for legend/title
            .HasLegend = True
            .HasTitle = True
            With .Legend
                .Font.Size = 12
                .Position = Excel.XlLegendPosition.xlLegendPositionBottom
            End With
            With .ChartTitle
                .Font.Size = 24       ' Font size
                .Text = ""
            End With

            'Turn on the gridlines in the back plane 
            With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                .MajorTickMark = -4142
                .TickLabelPosition = -4142
            End With
            With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                .HasMajorGridlines = True
                .TickLabels.Font.size = 18
            End With
        End With
    End Sub

    ''' <summary>
    ''' Bubble chart whose axes cross mid-range, giving a quadrant layout.
    ''' </summary>
    Private Sub FormatRnkXY(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart)
        With CurChart
            ' remember to format text in legend or use proportional fonts, also remember that
            ' Rotation and Elevation only work when RightAngleAxes property is set to True
            .ChartArea.ClearFormats()

            .DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlInterpolated
            .ChartType = Graph.XlChartType.xlBubble3DEffect
            .PlotArea.Border.LineStyle = Graph.XlLineStyle.xlContinuous     ' gives a border around inside of chart

            With .Axes(Graph.XlAxisType.xlCategory, Type.Missing)
                .MajorTickMark = Graph.XlTickMark.xlTickMarkCross
                .MinorTickMark = Graph.XlTickMark.xlTickMarkCross
                .TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionLow
                ' With CrossesAt 5 on both axes they meet at (5, 5), splitting the plot into four
                ' quadrants. Low tick labels keep the numbers at the plot edge instead of at that
                ' central crossing.
                .CrossesAt = 5
            End With
            With .Axes(Graph.XlAxisType.xlValue, Type.Missing)
                .MajorTickMark = Graph.XlTickMark.xlTickMarkCross
                .MinorTickMark = Graph.XlTickMark.xlTickMarkCross
                .TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionLow
                .CrossesAt = 5                        ' Starting point of y axis
            End With
        End With
    End Sub

    Private Sub FormatRnkXY2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart)
        With CurChart
            ' remember to format text in legend or use proportional fonts, also remember that
            ' Rotation and Elevation only work when RightAngleAxes property is set to True
            .ChartArea.ClearFormats()

            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
            .ChartType = Excel.XlChartType.xlBubble3DEffect
            .PlotArea.Border.LineStyle = Excel.XlLineStyle.xlContinuous     ' gives a border around inside of chart

            With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                ' Graph enum members are assigned to Excel axes here; they carry the same numeric
                ' values as the Excel ones.
                .MajorTickMark = Graph.XlTickMark.xlTickMarkCross
                .MinorTickMark = Graph.XlTickMark.xlTickMarkCross
                .TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionLow
                .CrossesAt = 5
            End With
            With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                .MajorTickMark = Graph.XlTickMark.xlTickMarkCross
                .MinorTickMark = Graph.XlTickMark.xlTickMarkCross
                .TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionLow
                .CrossesAt = 5                        ' Starting point of y axis
            End With
        End With
    End Sub

End Class
End Namespace
