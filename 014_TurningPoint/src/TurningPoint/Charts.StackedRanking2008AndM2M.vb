Imports System.Drawing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Runtime.InteropServices
Imports System.Math
Imports Microsoft.Office.Interop.Excel

Namespace TurningPoint
Partial Public Class Charts

#Region "Ranking Stuff"

#Region "For 2008 slides"

    ''' <summary>
    ''' Needs shapes named TPAnswers and TPChart on CurSlide. Lays the chart beside the answer text,
    ''' then formats CurChart as a stacked bar with centred percent labels.
    ''' </summary>
    Private Sub FormatStackedRanking2008(ByRef CurSlide As Slide, ByRef CurChart As Microsoft.Office.Interop.Excel.Chart)


        'format the Answers placeholder with autosize turned off. Ths gives us control over the vertical positioning of the text/chart
        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize() = 0
        'added future to add custom margins to answer text
        CurSlide.Shapes("TPAnswers").TextFrame.MarginTop = 10
        CurSlide.Shapes("TPAnswers").TextFrame.MarginBottom = 10
        Dim YInterval As Integer
        Dim CurPoint As Microsoft.Office.Interop.Excel.Point
        Dim CurSeries As Microsoft.Office.Interop.Excel.Series
        Dim ChartGroup As Microsoft.Office.Interop.Graph.ChartGroup
        Dim count As Integer
        Dim oshape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing

        ' Spacing is set before any BoundTop or BoundHeight is read, because every measurement
        ' below depends on it. With LineRule on, SpaceWithin and SpaceAfter count lines, not
        ' points.
        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
            .LineRuleWithin = MsoTriState.msoTrue
            .SpaceWithin = 1
            .LineRuleBefore = MsoTriState.msoTrue
            .SpaceBefore = 0
            .LineRuleAfter = MsoTriState.msoTrue
            .SpaceAfter = 1
        End With

        With CurSlide.Shapes("TPAnswers").TextFrame.TextRange
            YInterval = (.Paragraphs(.Paragraphs(-1, -1).Count - 1).BoundTop - .Paragraphs(.Paragraphs(-1, -1).Count - 2).BoundTop)
            YInterval *= 2
        End With

        If YInterval = 0 Then YInterval = 160

        oshape = CurSlide.Shapes("TPChart")
        Dim paraHeightTotal As Integer = 0
        Dim ShapeOldTopCenter As Integer
        'Add the boundheight of each paragraph together so that you can center the chart next to it.
        ' as you add more answers, the bound height height increases by more than the font size might suggest
        ' Add each paragraphs height individually, so that the total height is more accurate.
        ShapeOldTopCenter = CurSlide.Shapes("TPAnswers").Top



        Dim i As Integer = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
        i -= 1

        For count = 1 To CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
            paraHeightTotal += CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(count, -1).BoundHeight
        Next count


        If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count <> 1 Then
            ' A single answer skips this shift. Otherwise the top moves down by a quarter of the
            ' total text height, for example 200 / 4 = 50 points. The result is rounded to an
            ' Integer.
            ShapeOldTopCenter = ShapeOldTopCenter + paraHeightTotal / 4
        End If

        ' These per-count offsets were set for 1 to 10 answers and add to the quarter-height shift
        ' above. For one answer the top moves 6 + 14 = 20 points in all. Above 10 answers neither
        ' table applies.
        Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
            Case 1
                ShapeOldTopCenter += 6
            Case 2
                ShapeOldTopCenter += -1
            Case 3
                ShapeOldTopCenter += 2
            Case 4
                ShapeOldTopCenter += 4
            Case 5
                ShapeOldTopCenter += 5
            Case 6
                ShapeOldTopCenter += 7
            Case 7
                ShapeOldTopCenter += 8
            Case 8
                ShapeOldTopCenter += 10
            Case 9
                ShapeOldTopCenter += 12
            Case 10
                ShapeOldTopCenter += 10
        End Select

        ' This height is used only when the answer count falls outside 1 to 10, since every listed
        ' case overwrites it.
        Dim Chartheight As Integer = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(1, -1).BoundHeight
        ' The chart starts 100 points left of the answers, but never off the left edge of the
        ' slide.
        Dim ChartsLeft As Integer = CurSlide.Shapes("TPAnswers").Left - 100

        If ChartsLeft < 0 Then ChartsLeft = 0

        ' Chart height is a share of the summed paragraph heights, and the share shrinks as
        ' answers are added. For example, 4 answers totalling 200 points give a 146 point chart
        ' (200 * 0.73). A second top offset is applied on top of the first table.
        Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
            Case 1
                Chartheight = paraHeightTotal * 0.3
                ShapeOldTopCenter += 14
            Case 2
                Chartheight = paraHeightTotal
                ShapeOldTopCenter -= 12
            Case 3
                Chartheight = paraHeightTotal * 0.81
                ShapeOldTopCenter -= 14
            Case 4
                Chartheight = paraHeightTotal * 0.73
                ShapeOldTopCenter -= 11
            Case 5
                Chartheight = paraHeightTotal * 0.68
                ShapeOldTopCenter -= 10
            Case 6
                Chartheight = paraHeightTotal * 0.65
                ShapeOldTopCenter -= 10
            Case 7
                Chartheight = paraHeightTotal * 0.64
                ShapeOldTopCenter -= 9
            Case 8
                Chartheight = paraHeightTotal * 0.63
                ShapeOldTopCenter -= 8
            Case 9
                Chartheight = paraHeightTotal * 0.62
                ShapeOldTopCenter -= 6
            Case 10
                Chartheight = paraHeightTotal * 0.62
                ShapeOldTopCenter -= 8
        End Select

        oshape.Left = ChartsLeft
        oshape.Top = ShapeOldTopCenter
        oshape.Height = Chartheight
        ' The width always equals the full slide width, whatever Left is.
        oshape.Width = PPApp.ActivePresentation.PageSetup.SlideWidth
        oshape.Visible = MsoTriState.msoFalse


        'Format the chart series settings
        With CurChart
            .ChartArea.ClearFormats()
            .DisplayBlanksAs = 3
            .ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlBarStacked
            .BarShape = Microsoft.Office.Interop.Excel.XlBarShape.xlBox

            .HasTitle = False
            .HasLegend = True
            .Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom

            For Each CurSeries In CurChart.SeriesCollection
                CurSeries.HasDataLabels = True


                For Each CurPoint In CurSeries.Points
                    CurPoint.HasDataLabel = True
                    CurPoint.DataLabel.Position = Microsoft.Office.Interop.Excel.XlDataLabelPosition.xlLabelPositionCenter
                    CurPoint.DataLabel.AutoScaleFont = True
                    CurPoint.DataLabel.AutoText = True
                    ' Both forms are set so that labels show as whole percents, 0.25 as 25%, under
                    ' any user language.
                    CurPoint.DataLabel.NumberFormat = "0%"
                    CurPoint.DataLabel.NumberFormatLocal = "0%"
                    CurPoint.DataLabel.Font.Size = 16
                    CurPoint.DataLabel.Font.FontStyle = "Bold"

                Next

            Next
            'clean up
            ReleaseCOMObjects(CurSeries)

            'Format Axes
            .ChartArea.Border.ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexNone
            With .Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary) 'left y axis
                .HasDisplayUnitLabel = False
                .TickLabelPosition = Microsoft.Office.Interop.Excel.XlTickLabelPosition.xlTickLabelPositionNone
                .MajorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone
                .MinorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone
                .Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone

            End With

            With .Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                .TickLabelPosition = Microsoft.Office.Interop.Excel.XlTickLabelPosition.xlTickLabelPositionNone

                .MajorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone
                .MinorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone

                .Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
            End With

            'charts group setting
            For Each ChartGroup In CurChart.ChartGroups
                ' GapWidth is a percent of bar width, so the gaps are four times as wide as the
                ' bars.
                ChartGroup.GapWidth = 400

            Next

        End With

    End Sub

    '<summary>
    'Open excel Workbook or PowerPoint chart object
    'and insert the data from the webservice
    '<param name="oShape"> the active slides Shape to become the active ole object</param>
    '<param name="sValue"> Our data to pass to the ole object</param>
    '<param name="Title"> The X axis title</param>
    '<remarks>Currently uses feature in Graphing class.  Should probably consolidate with graphing
    '   uses late binding which should become obsolete in 10 years, then we'll all be in hell.
    '   could possibly replace with ExcelAPI, but we would still need to code for PowerPoint charts</remarks>
    'Return NOTHING
    '<history>
    '   5/25/10 updated the OLE paste target for both a workbook and chart
    '</history>
    Sub PopulateM2MChart(ByRef oShape As Microsoft.Office.Interop.PowerPoint.Shape, ByVal sValue As String, ByVal Title As String)
        Dim oChart As Microsoft.Office.Interop.Graph.Chart
        Dim oDataSheet As Microsoft.Office.Interop.Graph.DataSheet

        ' The flag returned here decides whether RestoreCulture runs at the end, so keep the two
        ' together.
        Dim bCultureChanged = SetCulture()

        Try 'paste into chart
            oChart = oShape.OLEFormat.Object
            oDataSheet = oChart.Application.DataSheet
            ' The data goes in through the clipboard and is pasted at A1, so the layout of sValue
            ' decides which datasheet cells are filled.
            Clipboard.SetDataObject(sValue)
            oDataSheet.Range("A1", "A1").Paste()
            oChart.Axes(1).hastitle = True
            oChart.Axes(1).AxisTitle.Text = Title
        Catch ex As Exception
            TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            If oChart Is Nothing Then
                If bCultureChanged = True Then RestoreCulture()
                Exit Sub
            End If
        End Try

        ' This runs even when the paste failed, and leaves the clipboard holding an empty string.
        Clipboard.SetDataObject("")
        ' Val reads only the leading number, so "12.0" gives 12. Refresh and DoEvents happen only
        ' on hosts newer than version 11.
        If Val(PPApp.Version) > 11 Then
            oChart.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End If

        ' Update must run before Quit so the new data is written back to the slide before the
        ' chart server closes.
        oChart.Application.Update()
        oChart.Application.Quit()
        ReleaseCOMObjects(oDataSheet)
        ReleaseCOMObjects(oChart)

        If Val(PPApp.Version) > 11 Then
            ' Down and back by the same amount, so the shape ends where it started.
            oShape.IncrementTop(0.01)
            oShape.IncrementTop(-0.01)
        End If

        If bCultureChanged = True Then 'Need to restore the culture to what the user expects
            RestoreCulture()
        End If
    End Sub

    '<summary>
    'Open excel Workbook or PowerPoint chart object
    'and insert the data from the webservice
    '<param name="oShape"> the active slides Shape to become the active ole object</param>
    '<param name="sValue"> Our data to pass to the ole object</param>
    '<param name="Title"> The X axis title</param>
    '<remarks>Currently uses feature in Graphing class.  Should probably consolidate with graphing
    '   uses late binding which should become obsolete in 10 years, then we'll all be in hell.
    '   could possibly replace with ExcelAPI, but we would still need to code for PowerPoint charts</remarks>
    'Return NOTHING
    '<history>
    '   5/25/10 updated the OLE paste target for both a workbook and chart
    '</history>
    Sub PopulateM2MChart2008(ByRef oShape As Microsoft.Office.Interop.PowerPoint.Shape, ByVal sValue As String, ByVal Title As String)
        Dim oChart As Microsoft.Office.Interop.Excel.Chart
        Dim oWorkbook As Microsoft.Office.Interop.Excel.Workbook
        Dim oWorksheet As Microsoft.Office.Interop.Excel.Worksheet

        ' Like PopulateM2MChart, any failure here is caught and shown in a message box.
        Try 'paste into chart
            ' Here the OLE object is a workbook; the chart is taken from its ActiveChart and the
            ' data from its first sheet.
            oWorkbook = oShape.OLEFormat.Object
            oWorksheet = oWorkbook.Worksheets(1)
            oChart = oWorkbook.ActiveChart

            Clipboard.SetDataObject(sValue)
            oWorksheet.Range("A1", "A1").Paste()
            oChart.Axes(1).hastitle = True
            oChart.Axes(1).AxisTitle.Text = Title

        Catch ex As Exception
            TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End Try

        Clipboard.SetDataObject("")
        ReleaseCOMObjects(oWorkbook)
        ReleaseCOMObjects(oWorksheet)
        If oChart IsNot Nothing Then
            oChart.Refresh()
            ReleaseCOMObjects(oChart)
        End If

    End Sub
#End Region

#End Region
End Class
End Namespace
