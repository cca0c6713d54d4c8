' Loads a block of results text into the Excel chart embedded in a PowerPoint shape and restyles
' the chart to match the chart type stored in the shape's tags. The text goes onto the clipboard
' and is pasted into the workbook's first worksheet at B2. The chart type, data table, data
' labels, font sizes, source range and value-axis scale are then set, partly from slide tags and
' presentation settings. The number of answers is the paragraph count of the slide's "TPAnswers"
' shape, and it decides both the bound rows and some label sizes. The clipboard must hold sValue
' when the paste runs and is emptied afterwards.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Namespace TurningPoint
Partial Public Class Charts
#Region "New charts"

    ''' <summary>
    ''' sValue holds rows separated by new lines and columns separated by tabs. NumberFormat is used
    ''' only when bToggleChart is True. ResponseCount becomes the axis maximum for count-formatted
    ''' bar and column charts.
    ''' </summary>
    Public Sub PopulateChart2008(ByRef oShape As PowerPoint.Shape, ByVal sValue As String, ByVal NumberFormat As String, ByVal ResponseCount As Long, ByRef oSlide As PowerPoint.Slide, Optional ByVal bToggleChart As Boolean = False)
        'Put the data from the results table into a chart in PowerPoint
        'This needs to be called on the Main UI thread, otherwise it will lock as PowerPoint goes into edit mode

        If sValue Is Nothing Then
            Exit Sub
        End If

        If sValue = "" Then
            Exit Sub
        End If

        Dim ChartType As TPChartType
        Dim oChart As Excel.Chart
        Dim oSeries As Excel.Series
        Dim oWorkbook As Excel.Workbook
        Dim oWorksheet As Excel.Worksheet
        Dim blnTemp As Boolean
        ' While bDefault stays True, every series gets data labels. It turns False only for a
        ' multi-row Vertical chart, where a data table shows the values instead.
        Dim bDefault As Boolean = True

        Dim lblColour As String
        ' These hold the label colours of the last series that had labels, and they carry over
        ' between iterations of the label loop.
        Dim lblForeColour As Double

        ' The shape's OLE object is used as a workbook whose active chart is the target and whose
        ' first worksheet holds the data. sValue is put on the clipboard here so that the later
        ' paste at B2 reads it as text.
        Try
            ' Val returns 0 for a missing or non-numeric ChartType tag.
            ChartType = Val(oShape.Tags("ChartType"))
            'Get a reference to the workbook stored in the shape
            oWorkbook = oShape.OLEFormat.Object
            'Get a reference to the chart stored in the workbook
            oChart = oWorkbook.ActiveChart
            'Get a reference to the worksheet containing the data we need to update
            oWorksheet = oWorkbook.Worksheets(1)
            ' Paste to the clipboard the chart data
            System.Windows.Forms.Clipboard.SetDataObject(sValue)
        Catch ex As Exception
            ' Failures here are shown in a message box, and the method stops after it.
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            ' After the message box nothing else runs, so the chart keeps its old data.
            Exit Sub
        End Try

        ' The paragraph count of the answers text picks the source range further down and the pie
        ' and doughnut label sizes.
        Dim iCountofAnswers As Integer = oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(, MsoTriState.msoTrue).Count
        Try
            ' The chart type is changed only when the current type is not already acceptable. For
            ' Offset and Vertical, the listed 3-D, pyramid and cone variants and -4111 are kept,
            ' and anything else becomes the cylinder variant. Errors are ignored, so the chart
            ' keeps its previous type.
            Select Case ChartType
                Case TPChartType.Offset
                    If Not (oChart.ChartType = -4111 Or oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DBarClustered Or oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlPyramidBarClustered Or oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlConeBarClustered) Then
                        If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlCylinderBarClustered Then
                            oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlCylinderBarClustered
                        End If
                    End If
                Case TPChartType.Horizontal
                    If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlBarClustered Then
                        oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlBarClustered
                    End If
                Case TPChartType.Vertical
                    If Not (oChart.ChartType = -4111 Or oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DColumnClustered Or oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlPyramidColClustered Or oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlConeColClustered) Then
                        If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlCylinderColClustered Then
                            oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlCylinderColClustered
                        End If
                    End If
                Case TPChartType.DisPie
                    If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DPieExploded Then
                        oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DPieExploded
                    End If
                Case TPChartType.Doughnut
                    If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlDoughnut Then
                        oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlDoughnut
                    End If
                Case TPChartType.RnkBubble
                    If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlBubble3DEffect Then
                        oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlBubble3DEffect
                    End If
                Case TPChartType.Pie
                    If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DPie Then
                        oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DPie
                    End If
                Case TPChartType.RnkXOnly
                    If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DColumn Then
                        oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DColumn
                    End If
                Case TPChartType.MMLine
                    If Not oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlLine Then
                        oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlLine
                    End If
            End Select
        Catch ex As Exception
        End Try

        'Cell validation
        'Clear cells before paste operation
        oWorksheet.Range("B2", "K11").ClearContents()
        'Paste clipboard data into visible worksheet
        oWorksheet.Paste(oWorksheet.Range("B2"))

        ' The paste fills cells from B2, and B2:K11 was cleared first so values from a longer
        ' earlier result do not linger. The same 10 by 10 block then gets a number format: the
        ' slide's ValueFormat tag, otherwise the presentation default, or the caller's
        ' NumberFormat when toggling.
        If Not bToggleChart Then
            If Not oSlide.Tags("ValueFormat") = "" Then
                oWorksheet.Range("B2:K11").NumberFormat = oSlide.Tags("ValueFormat")
            Else
                oWorksheet.Range("B2:K11").NumberFormat = m_oSettings.PresentationSettings.ChartValueFormat
            End If
        Else
            oWorksheet.Range("B2:K11").NumberFormat = NumberFormat
        End If
        'End of cell validation
        'Set chart data source range
        Dim sAns() As String
        Dim sFields() As String
        Dim iFontSize As Integer

        'Force the legend to be smaller to fit more text in
        sAns = Split(sValue, vbNewLine)

        ' The starting font size comes from the plot width divided by four times the number of
        ' columns in the first row. For example, a width of 400 with 5 columns gives 400 / 10 / 2
        ' = 20, which is passed to GetClosestFont.
        sFields = Split(sAns(0), vbTab)
        iFontSize = GetClosestFont(oChart.PlotArea.Width / (2 * sFields.Length) / 2)

        ' This branch handles more than one line of text on a non-pie chart. Because Split is
        ' used, a trailing new line also counts as an extra line.
        If sAns.Length > 1 And ChartType <> TPChartType.DisPie And ChartType <> TPChartType.Pie Then
            Select Case ChartType
                Case TPChartType.Vertical
                    ' The category labels are hidden and a data table shows the values; with
                    ' bDefault False, the series labels are removed later.
                    oChart.Axes(1, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
                    oChart.HasDataTable = True
                    bDefault = False
                Case TPChartType.Offset
                    ' Offset halves the size, so 20 becomes 10; the other multi-row types divide
                    ' by three.
                    iFontSize = GetClosestFont(iFontSize * 1.5 / 3)
                Case TPChartType.Horizontal
                    iFontSize = GetClosestFont(iFontSize / 3)
                    oChart.HasDataTable = False
                Case TPChartType.StackedHorizontal
                    iFontSize = GetClosestFont(iFontSize / 3)
                    oChart.HasDataTable = False

                Case Else
                    iFontSize = GetClosestFont(iFontSize / 3)
                    oChart.HasDataTable = False
            End Select

            ' Each series fill is reset to the automatic colour.
            For Each oSeries In oChart.SeriesCollection
                oSeries.Fill.ForeColor.SchemeColor = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            Next
        Else
            ' A single line of text, or any pie, never shows a data table. Offset and both pie
            ' types enlarge the font 1.5 times, so 20 becomes 30.
            oChart.HasDataTable = False
            Select Case ChartType
                Case TPChartType.Vertical
                    oChart.Axes(1, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionLow
                Case TPChartType.Horizontal
                    oChart.Axes(1, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
                Case TPChartType.Offset
                    oChart.Axes(1, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
                    iFontSize = GetClosestFont(iFontSize * 1.5)
                Case TPChartType.Pie, TPChartType.DisPie
                    iFontSize = GetClosestFont(iFontSize * 1.5)
            End Select

        End If

        ' The clipboard is overwritten once the paste is done, so the results text does not stay
        ' on it.
        System.Windows.Forms.Clipboard.SetDataObject("")

        Try
            ' The chart is bound to A1 down column B to row count + 1: row 1 is the header and one
            ' row follows per answer. For example, 4 answers give A1:B5. Counts outside 1 to 10
            ' leave the source range as it was.
            Select Case iCountofAnswers
                Case 1
                    'This is strange and seems to work for all charts
                    oChart.SetSourceData(oWorksheet.Range("A1", "B2"))
                Case 2
                    oChart.SetSourceData(oWorksheet.Range("A1", "B3"))
                Case 3
                    oChart.SetSourceData(oWorksheet.Range("A1", "B4"))
                Case 4
                    oChart.SetSourceData(oWorksheet.Range("A1", "B5"))
                Case 5
                    oChart.SetSourceData(oWorksheet.Range("A1", "B6"))
                Case 6
                    oChart.SetSourceData(oWorksheet.Range("A1", "B7"))
                Case 7
                    oChart.SetSourceData(oWorksheet.Range("A1", "B8"))
                Case 8
                    oChart.SetSourceData(oWorksheet.Range("A1", "B9"))
                Case 9
                    oChart.SetSourceData(oWorksheet.Range("A1", "B10"))
                Case 10
                    oChart.SetSourceData(oWorksheet.Range("A1", "B11"))
            End Select

            oChart.Refresh()
        Catch ex As Exception

        End Try

        Try
            ' For each series the existing label colours are read, labels are switched to
            ' bDefault, and the colours are written back only when labels were already present and
            ' the stored colour is not -4105.
            For Each oSeries In oChart.SeriesCollection
                If (oSeries.HasDataLabels = True) Then
                    lblColour = oSeries.DataLabels.font.background
                    lblForeColour = oSeries.DataLabels.font.Color
                End If

                blnTemp = oSeries.HasDataLabels

                oSeries.HasDataLabels = bDefault

                If (oSeries.HasDataLabels = True) Then
                    If (blnTemp = True) Then
                        If lblColour <> -4105 Then
                            oSeries.DataLabels.font.background = lblColour
                            oSeries.DataLabels.font.Color = lblForeColour
                        End If
                    End If
                End If

                ' Labels that were just added get a layout for their chart type. Labels that were
                ' already present keep it, and only pie and doughnut sizes are reset.
                If bDefault Then
                    oSeries.DataLabels.font.size = iFontSize
                    If Not blnTemp Then
                        Select Case ChartType
                            Case TPChartType.Vertical

                            Case TPChartType.Offset
                                oSeries.DataLabels.AutoScaleFont = False
                                For i As Integer = 1 To oSeries.DataLabels.count
                                    ' Each label moves right by 1.5 times the font size; at size
                                    ' 12 that is 18 points.
                                    oSeries.DataLabels.item(i).left = oSeries.DataLabels.item(i).left + (oSeries.DataLabels.font.size * 1.5)
                                Next

                            Case TPChartType.Horizontal

                                ' Horizontal labels get position 4 and the series border is
                                ' removed.
                                oSeries.DataLabels.Position = 4
                                oSeries.Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone

                            Case TPChartType.Doughnut
                                oSeries.DataLabels.AutoScaleFont = False
                                oSeries.DataLabels.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                        End Select
                    Else
                        Select Case ChartType
                            Case TPChartType.Pie, TPChartType.DisPie
                                With oSeries.DataLabels
                                    ' The answer count overrides iFontSize for pie labels; for
                                    ' example, 7 answers give size 16.
                                    Select Case iCountofAnswers
                                        Case 1, 2, 3, 4, 5 : .font.size = 24
                                        Case 6 : .font.size = 22
                                        Case 7, 8 : .font.size = 16
                                        Case Else : .font.size = 12
                                    End Select
                                End With
                            Case TPChartType.Doughnut
                                With oSeries.DataLabels
                                    ' For doughnuts, 5 or 6 answers give size 19.
                                    Select Case iCountofAnswers
                                        Case 1, 2, 3, 4 : .font.size = 24
                                        Case 5, 6 : .font.size = 19
                                        Case Else : .font.size = 16
                                    End Select
                                End With
                            Case Else
                        End Select
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        ' Legend entries are formatted by FormatLegEntryLength2008 only when the chart shows a
        ' legend.
        If oChart.HasLegend = True Then
            FormatLegEntryLength2008(oShape, oChart)
            'Below is required
            oChart.Refresh()
        End If


        'Scale the chart from 0-1 if required
        If oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlCylinderColClustered Or oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlBarClustered Or oChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlCylinderBarClustered Then
            ' The scale applies only to cylinder column, clustered bar and cylinder bar charts.
            ' With ChartScale off, format "0" fixes the axis at 0 to ResponseCount (for example,
            ' 25 responses give 0 to 25), and any other format fixes it at 0 to 1. With ChartScale
            ' on, both limits go back to automatic.
            If Not m_oSettings.PresentationSettings.ChartScale Then
                'Do not rescale, except for checkbox charts
                If m_oCurShowSlideInfo.CurrentFormat = "0" Then
                    oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).maximumscaleisauto = False
                    oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).maximumscale = ResponseCount
                    oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).minimumscaleisauto = False
                    oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).minimumscale = 0
                Else
                    oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).maximumscaleisauto = False
                    oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).maximumscale = 1
                    oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).minimumscaleisauto = False
                    oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).minimumscale = 0
                End If
            Else
                'Rescale
                oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).maximumscaleisauto = True
                oChart.Axes(Graph.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).minimumscaleisauto = True
            End If
        End If

        ' A shape tagged "Mac" goes back to its original size, moves to left 10 and sits half the
        ' answer font size above TPAnswers. The tag is then deleted, so this happens only once per
        ' shape.
        If oShape.Tags("Mac") = "True" Then

            oShape.ScaleHeight(1.0F, MsoTriState.msoTrue, MsoScaleFrom.msoScaleFromTopLeft)
            oShape.ScaleWidth(1.0F, MsoTriState.msoTrue, MsoScaleFrom.msoScaleFromTopLeft)
            oShape.Left = 10
            oShape.Top = oSlide.Shapes("TPAnswers").Top - (oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(0, MsoTriState.msoTrue).Font.Size / 2)
            oShape.Tags.Delete("Mac")
        End If


        ' After a final activate and refresh, the series, worksheet, chart and workbook references
        ' are passed to ReleaseCOMObjects, in that order.
        oChart.Activate()
        oChart.Refresh()

        ReleaseCOMObjects(oSeries)
        ReleaseCOMObjects(oWorksheet)
        ReleaseCOMObjects(oChart)
        ReleaseCOMObjects(oWorkbook)


    End Sub

#End Region


End Class
End Namespace
