' Places Excel chart OLE objects on PowerPoint slides and formats them. Each Insert routine adds
' an embedded "Excel.chart" object, names it "TPChart" and takes its workbook and active chart. It
' then calls a Format routine, moves the shape to its final left edge, makes it visible and
' refreshes it. FormatM2M finds its worksheet by looking up the "TPChart" name, so that name must
' be set before it runs. FormatLegEntryLength shortens label text in the chart's own worksheet so
' that legend entries stay short, with limits chosen by chart type and legend position.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class Charts2008
#Region "Chart Formatting"
    ''' <summary>
    ''' Shortens labels by rewriting the worksheet cells the chart reads, checking only the ten
    ''' cells A2:A11 (and B1:K1 for type 96). A label longer than the limit keeps its first (limit -
    ''' 2) characters plus "...". For example, a 30-character label under a 20 limit becomes 18
    ''' characters plus "...", 21 in all. A label of exactly 20 characters is left unchanged.
    ''' </summary>
    Public Sub FormatLegEntryLength(ByRef oShape As Microsoft.Office.Interop.PowerPoint.Shape, ByRef oChart As Microsoft.Office.Interop.Excel.Chart)
        Dim oWb As Microsoft.Office.Interop.Excel.Workbook
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim strLabel As String
        Dim strNew As String
        Dim iCounter As Integer


        ' The embedded shape's OLE object is the workbook, and its first worksheet holds the chart
        ' data.
        oWb = oShape.OLEFormat.Object
        oSheet = oWb.Worksheets(1)

        'Check Font Size 
        iCounter = 1

        ' Legend text is capped at 12 points, and smaller sizes are kept.
        If oChart.Legend.Font.Size > 12 Then
            oChart.Legend.Font.Size = 12
        End If

        'Set the Legend Position based on the presence of a Text Answerset 
        Try
            ' Reading the position is only a probe. If the read throws, the legend is moved to the
            ' bottom. Otherwise the current position is kept.
            If oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom Then
                'Do nothing 
            End If
        Catch ex As Exception
            oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom
        End Try

        ' Chart type 70 and xl3DPie share the same limits.
        If (oChart.ChartType = 70) Or (oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DPie) Then
            ' With a top or bottom legend, labels over 20 characters become 18 characters plus
            ' "...".
            If (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom) Or (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionTop) Then
                Dim oRange As Microsoft.Office.Interop.Excel.Range
                For Each oRange In oSheet.Range("A2:A11", Type.Missing)
                    ' Empty cells give Nothing and are skipped. Other values are converted to text
                    ' by late binding.
                    strLabel = oRange.Value
                    If strLabel IsNot Nothing Then
                        If strLabel.Length > 20 Then
                            strNew = Strings.Left(strLabel, 18)
                            strNew = strNew & "..."
                            ' Vertical tabs become spaces only in labels that were cut. Labels
                            ' within the limit keep them.
                            strNew = strNew.Replace(vbVerticalTab, " ")
                            oRange.Value = strNew
                            strNew = ""
                        End If
                    End If
                Next

            ElseIf (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionCorner) Or (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionLeft) Or _
                    (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionRight) Then
                ' Side and corner legends get a tighter limit: labels over 15 characters become 13
                ' plus "...", 16 in all.
                Dim oRange As Microsoft.Office.Interop.Excel.Range
                For Each oRange In oSheet.Range("A2:A11", Type.Missing)
                    strLabel = oRange.Value
                    If strLabel IsNot Nothing Then
                        If strLabel.Length > 15 Then
                            strNew = Strings.Left(strLabel, 13)
                            strNew = strNew & "..."
                            strNew = strNew.Replace(vbVerticalTab, " ")
                            oRange.Value = strNew
                            strNew = ""
                        End If
                    End If
                Next
            End If
        ElseIf oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlDoughnut Then
            ' For doughnut charts, every legend position uses the same limit: over 13 becomes 11
            ' plus "...".
            If (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom) Or (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionTop) Then
                Dim oRange As Microsoft.Office.Interop.Excel.Range
                For Each oRange In oSheet.Range("A2:A11", Type.Missing)
                    strLabel = oRange.Value
                    If strLabel IsNot Nothing Then
                        If strLabel.Length > 13 Then
                            strNew = Strings.Left(strLabel, 11)
                            strNew = strNew & "..."
                            strNew = strNew.Replace(vbVerticalTab, " ")
                            oRange.Value = strNew
                            strNew = ""
                        End If
                    End If
                Next
            ElseIf (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionCorner) Or (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionLeft) Or _
                    (oChart.Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionRight) Then
                Dim oRange As Microsoft.Office.Interop.Excel.Range
                For Each oRange In oSheet.Range("A2:A11", Type.Missing)
                    strLabel = oRange.Value
                    If strLabel IsNot Nothing Then
                        If strLabel.Length > 13 Then
                            strNew = Strings.Left(strLabel, 11)
                            strNew = strNew & "..."
                            strNew = strNew.Replace(vbVerticalTab, " ")
                            oRange.Value = strNew
                            strNew = ""
                        End If
                    End If
                Next
            End If
        ElseIf oChart.ChartType = 96 Then
            ' For chart type 96, the row labels in A2:A11 use the 20/18 limit.
            Dim oRange As Microsoft.Office.Interop.Excel.Range
            For Each oRange In oSheet.Range("A2:A11", Type.Missing)
                strLabel = oRange.Value
                If strLabel IsNot Nothing Then
                    If strLabel.Length > 20 Then
                        strNew = Strings.Left(strLabel, 18)
                        strNew = strNew & "..."
                        strNew = strNew.Replace(vbVerticalTab, " ")
                        oRange.Value = strNew
                        strNew = ""
                    End If
                End If
            Next
            ' The header cells B1:K1 in the first row are also shortened, with the 13/11 limit.
            For Each oRange In oSheet.Range("B1:K1", Type.Missing)
                strLabel = oRange.Value
                If strLabel IsNot Nothing Then
                    If strLabel.Length > 13 Then
                        strNew = Strings.Left(strLabel, 11)
                        strNew = strNew & "..."
                        strNew = strNew.Replace(vbVerticalTab, " ")
                        oRange.Value = strNew
                        strNew = ""
                    End If
                End If
            Next

        Else
            ' Every other chart type gets the 13/11 limit on A2:A11 only, and the header row is
            ' left alone.
            Dim oRange As Microsoft.Office.Interop.Excel.Range
            For Each oRange In oSheet.Range("A2:A11", Type.Missing)
                strLabel = oRange.Value
                If strLabel IsNot Nothing Then
                    If strLabel.Length > 13 Then
                        strNew = Strings.Left(strLabel, 11)
                        strNew = strNew & "..."
                        strNew = strNew.Replace(vbVerticalTab, " ")
                        oRange.Value = strNew
                        strNew = ""
                    End If
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' The chart is added 100 points down from the top. Its height is the slide height less 100, so
    ''' it ends at the bottom edge. After formatting it is shifted to a left edge of 5.
    ''' </summary>
    Public Sub InsertM2M(ByRef CurSlide As Slide, ByRef ChartType As TPChartType)
        Dim oChart As Microsoft.Office.Interop.Excel.Chart
        Dim shpChart As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oWb As Microsoft.Office.Interop.Excel.Workbook


        ' The arguments are left, top, width, height and class "Excel.chart". The object is
        ' neither linked nor shown as an icon.
        shpChart = CurSlide.Shapes.AddOLEObject(0, 100, PPApp.ActivePresentation.PageSetup.SlideWidth, PPApp.ActivePresentation.PageSetup.SlideHeight - 100, "Excel.chart", "", MsoTriState.msoFalse, "", 0, "", MsoTriState.msoFalse)
        ' FormatM2M looks the shape up by this exact name.
        shpChart.Name = "TPChart"

        oWb = shpChart.OLEFormat.Object
        oChart = oWb.ActiveChart

        FormatM2M(CurSlide, oChart)
        oChart.Refresh()

        shpChart.Left = 5
        shpChart.Visible = MsoTriState.msoTrue

        ' Only the chart and workbook references are released here, after formatting and refresh
        ' are done.
        ReleaseCOMObjects(oChart)
        ReleaseCOMObjects(oWb)


    End Sub
    ''' <summary>
    ''' Replaces the worksheet data with a fixed series headed "Overall" and styles it as a smoothed
    ''' line chart.
    ''' </summary>
    Private Sub FormatM2M(ByRef CurSlide As Slide, ByRef CurChart As Microsoft.Office.Interop.Excel.Chart)
        Dim oWb As Microsoft.Office.Interop.Excel.Workbook
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim strText As String


        'Get the worksheet
        oWb = CurSlide.Shapes.Item("TPChart").OLEFormat.Object
        oSheet = oWb.Worksheets(1)
        ' All cells are cleared first, so none of the default sample data remains.
        oSheet.Cells.ClearContents()

        Try
            oSheet.Cells.Range("B1").Value = "Overall"

            ' Holds twelve values separated by carriage returns. Pasted at B2, they fill B2:B13
            ' one per row under the "Overall" header in B1.
            strText = "5" & vbCr & "3" & vbCr & "4" & vbCr & "2" & vbCr & "5" & vbCr & "4.5" & vbCr & "5" & vbCr & "4" & vbCr & "1" & vbCr & "3" & vbCr & "4" & vbCr & "4"
            ' This overwrites whatever the user had on the clipboard. It is set to an empty string
            ' again further down.
            Clipboard.SetDataObject(strText)
            oSheet.Paste(oSheet.Range("B2"))
            ' A1:B13 covers the header row plus the twelve pasted rows, and column A is left
            ' empty.
            CurChart.SetSourceData("=Sheet1!$A$1:$B$13")


        Catch ex As Exception
            ' A failure in the data step is only logged, and the chart styling below still runs.
            Console.WriteLine(ex.ToString)
        End Try

        With CurChart
            .ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlLine
            .HasLegend = False
            ' Removes the plot area border.
            .PlotArea.Border.LineStyle = -4142
            .SeriesCollection(1).Smooth = True
            .SeriesCollection(1).Border.Weight = 4
            ' The category axis loses its tick marks and tick labels and keeps only its title.
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MajorTickMark = -4142 'xlNone
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).MinorTickMark = -4142 'xlNone
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).TickLabelPosition = -4142 'xlTickLabelPositionNone
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).HasTitle = True
            ' Builds the title as the display text for duration, then " 0 ", then the display text
            ' for seconds.
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).AxisTitle.Text = DISPLAYTEXT("Charts-Duration") & " 0 " & DISPLAYTEXT("Charts-Seconds")

            ' The value axis runs from 1 to 5.2 with a gridline every 1. The 5.2 ceiling leaves a
            ' little room above points at 5. CrossesAt 1 keeps the category axis at the bottom of
            ' the scale.
            With .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                .Border.LineStyle = -4142
                .HasMinorGridlines = False
                .HasMajorGridlines = True
                .MinimumScale = 1
                .MaximumScale = 5.2
                .MajorUnit = 1
                .MinorUnit = 0.5
                .CrossesAt = 1
            End With

        End With

        Try
            ' Clears the pasted text from the clipboard, and failures are only logged.
            Clipboard.SetDataObject("")
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try

        ' The chart is activated before the final refresh, after all formatting is applied.
        CurChart.Activate()
        CurChart.Refresh()

    End Sub

    ''' <summary>
    ''' The chart is added at left 95 and hidden by name while FormatDemoCompare runs. It is then
    ''' moved to left 0 and shown.
    ''' </summary>
    Public Sub InsertDemoCompare(ByRef CurSlide As Slide, ByRef ChartType As TPChartType, ByVal numAnswers As Integer)
        Dim oChart As Microsoft.Office.Interop.Excel.Chart
        Dim shpChart As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oWb As Microsoft.Office.Interop.Excel.Workbook

        shpChart = CurSlide.Shapes.AddOLEObject(95, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, PPApp.ActivePresentation.PageSetup.SlideHeight, "Excel.chart", "", MsoTriState.msoFalse, "", 0, "", MsoTriState.msoFalse)
        shpChart.Name = "TPChart"

        oWb = shpChart.OLEFormat.Object
        oChart = oWb.ActiveChart

        ' Hides the shape through the same name lookup.
        CurSlide.Shapes.Item("TPChart").Visible = MsoTriState.msoFalse

        FormatDemoCompare(CurSlide, oChart)
        'Refresh the chart
        oChart.Activate()
        oChart.Refresh()
        shpChart.Left = 0
        CurSlide.Shapes.Item("TPChart").Visible = MsoTriState.msoTrue
        shpChart = Nothing
    End Sub
    ''' <summary>
    ''' The chart is created one point past the slide's right edge, so it sits outside the visible
    ''' slide while FormatStackedRanking runs. It is then moved to left 0 and shown.
    ''' </summary>
    Public Sub InsertStackedRanking(ByRef CurSlide As Slide, ByRef ChartType As TPChartType, ByVal numAnswers As Integer)
        Dim oChart As Microsoft.Office.Interop.Excel.Chart
        Dim shpChart As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oWb As Microsoft.Office.Interop.Excel.Workbook


        ' This is the only Insert routine here that uses the class name "Excel.Chart" with a
        ' capital C.
        shpChart = CurSlide.Shapes.AddOLEObject(PPApp.ActivePresentation.PageSetup.SlideWidth + 1, 0, PPApp.ActivePresentation.PageSetup.SlideWidth, PPApp.ActivePresentation.PageSetup.SlideHeight, "Excel.Chart", "", MsoTriState.msoFalse, "", 0, "", MsoTriState.msoFalse)
        shpChart.Name = "TPChart"

        oWb = shpChart.OLEFormat.Object
        oChart = oWb.ActiveChart

        FormatStackedRanking(CurSlide, oChart)

        shpChart.Left = 0
        shpChart.Visible = MsoTriState.msoTrue

        oChart.Activate()
        oChart.Refresh()

        ReleaseCOMObjects(oChart)
        ReleaseCOMObjects(oWb)
        shpChart = Nothing

    End Sub

    ''' <summary>
    ''' Picks the formatting routine by ChartType: RnkXOnly uses FormatRnkXOnly, and every other
    ''' value uses FormatRnkXY. Afterwards it replaces the sheet data with a two-by-two block of
    ''' blank cells.
    ''' </summary>
    Public Sub InsertRankingChart(ByRef CurSlide As Slide, ByRef ChartType As TPChartType)
        Dim oChart As Microsoft.Office.Interop.Excel.Chart
        Dim oWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim shpChart As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oWb As Microsoft.Office.Interop.Excel.Workbook


        ' The chart is 5 points smaller than the slide in both width and height.
        shpChart = CurSlide.Shapes.AddOLEObject(0, 0, PPApp.ActivePresentation.PageSetup.SlideWidth - 5, PPApp.ActivePresentation.PageSetup.SlideHeight - 5, "Excel.chart", "", MsoTriState.msoFalse, "", 0, "", MsoTriState.msoFalse)
        shpChart.Name = "TPChart"


        oWb = shpChart.OLEFormat.Object
        oWorkSheet = oWb.Worksheets(1)
        oChart = oWb.ActiveChart


        If ChartType = TPChartType.RnkXOnly Then
            FormatRnkXOnly(CurSlide, oChart)
        Else
            FormatRnkXY(CurSlide, oChart)
        End If

        ' The worksheet is cleared after formatting, so the blank data written below is what the
        ' chart shows.
        oWorkSheet.Cells.ClearContents()

        Try
            ' Column A is given the number format "Text" before the blank labels are written.
            oWorkSheet.Columns(1).NumberFormat = "Text"
            'Workaround to get the "grid blocks"
            oWorkSheet.Cells.Item(1, 1).value = " "
            ' Each of the four cells gets a single space, so the A1:B2 range has content. The
            ' existing comment calls the result "grid blocks".
            oWorkSheet.Cells.Item(1, 2).value = " "
            oWorkSheet.Cells.Item(2, 1).value = " "
            oWorkSheet.Cells.Item(2, 2).value = " "
            ' Any failure in this block is ignored, and the chart is still positioned and shown.
            oChart.SetSourceData("=Sheet1!$A$1:$B$2")

        Catch ex As Exception

        End Try

        shpChart.Left = 0
        shpChart.Visible = MsoTriState.msoTrue

        oChart.Activate()
        oChart.Refresh()

        ' The chart, worksheet and workbook references are released only after the final refresh.
        ReleaseCOMObjects(oChart)
        ReleaseCOMObjects(oWorkSheet)
        ReleaseCOMObjects(oWb)
        shpChart = Nothing

    End Sub
#End Region
End Class
End Namespace
