' Fills an embedded Microsoft Graph chart with tab- and line-separated text, then sets its chart
' type, number format, data labels, label font sizes and value axis to match a stored chart kind.
' The kind comes from the shape's "ChartType" tag. If the tag is empty, the kind is derived from
' the current Graph chart type and written back to the tag. The text reaches the datasheet through
' the clipboard: it is placed there, pasted at cell A1, and the clipboard is emptied near the end.
' The culture is switched by SetCulture at the start and restored by RestoreCulture on the early
' exit and at the normal end, after the Graph server has been updated, quit and released.
Option Strict Off
Option Explicit On
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class Charts
    ''' <summary>
    ''' sValue holds rows separated by CRLF and columns separated by tabs. NumberFormat is used only
    ''' when bToggleChart is True. ResponseCount becomes the value-axis maximum only when the fixed
    ''' scale applies with CurrentFormat "0". oSlide must contain the shapes the method looks up by
    ''' name, TPAnswers and TPChart, for the label sizing and the Mac resizing to take effect.
    ''' </summary>
    Public Sub PopulateChart(ByRef oShape As PowerPoint.Shape, ByVal sValue As String, ByVal NumberFormat As String, ByVal ResponseCount As Long, ByRef oSlide As PowerPoint.Slide, Optional ByVal bToggleChart As Boolean = False)
        ' Null or empty input returns before SetCulture runs, so no culture restore is needed on
        ' this path.
        If sValue Is Nothing Then Exit Sub
        If sValue = "" Then Exit Sub
        Dim bAutoScaleFont As Boolean = True
        Dim ChartType As TPChartType
        Dim bOldHasLabels As Boolean
        Dim oSeries As Graph.Series
        Dim sOldLabelFill As String
        Dim dOldLabelFontColor As Double
        Dim bNewCulture As Boolean
        bNewCulture = False
        ' The Boolean result records whether the culture was actually changed, and RestoreCulture
        ' is called only in that case.
        bNewCulture = SetCulture()
        Dim oChart As Graph.Chart
        Dim lRowCount As Integer
        Dim intSize As Integer
        Dim oDataSheet As Graph.DataSheet
        Try
            oChart = CType(oShape.OLEFormat.Object, Graph.Chart)
            ' On an untagged shape the Graph chart type is mapped to a TPChartType and stored.
            ' Later calls then read the tag instead of the current chart type. A Graph type not
            ' listed here leaves ChartType at the enum's zero value, and that value is what gets
            ' stored.
            If oShape.Tags("ChartType") = "" Then
                Select Case oChart.ChartType
                    Case Microsoft.Office.Interop.Graph.XlChartType.xl3DPie
                        ChartType = TPChartType.Pie
                    Case Graph.XlChartType.xl3DPieExploded
                        ChartType = TPChartType.DisPie
                    Case Graph.XlChartType.xlDoughnut
                        ChartType = TPChartType.Doughnut
                    Case Graph.XlChartType.xlLine
                        ChartType = TPChartType.MMLine
                    Case Graph.XlChartType.xlBarClustered
                        ChartType = TPChartType.Horizontal
                    Case Graph.XlChartType.xlBubble3DEffect
                        ChartType = TPChartType.RnkBubble
                    Case Graph.XlChartType.xlCylinderBarClustered
                        ChartType = TPChartType.Offset
                    Case Graph.XlChartType.xl3DColumn
                        ChartType = TPChartType.RnkXOnly
                    Case Graph.XlChartType.xlCylinderColClustered
                        ChartType = TPChartType.Vertical
                End Select
                oShape.Tags.Add("ChartType", CInt(ChartType))
            Else
                'Prevent Backwards Compatability problems
                If oShape.Tags("ChartType") = "57" Then
                    'This is the same chart enum value for horizontal in PPT 2003, but the Go functions are inconsistent
                    oShape.Tags.Add("ChartType", CInt(TPChartType.Horizontal))
                    ChartType = TPChartType.Horizontal
                Else
                    ' Val returns 0 for tag text that is not numeric, so such a tag yields the
                    ' zero member of TPChartType.
                    ChartType = CInt(Val(oShape.Tags("ChartType")))
                End If
            End If

            ' If anything fails in this block, for example when the OLE object cannot be cast to a
            ' Graph chart, the culture is restored and the method exits before the datasheet is
            ' changed.
            oDataSheet = oChart.Application.DataSheet
            'Use the clipboard to update the chart because this is the only way found to remove 
            'the dollar signs from numbers that may have been imported into the chart

            Clipboard.SetDataObject(sValue)

        Catch ex As Exception
            If bNewCulture Then
                RestoreCulture()
            End If
            Exit Sub
        End Try
        Try
            ' Forces the Graph chart type to match the stored kind, writing it only when it
            ' differs. Errors are swallowed so the data is still pasted.
            Select Case ChartType
                Case TPChartType.DisPie
                    If Not oChart.ChartType = Graph.XlChartType.xl3DPieExploded Then
                        oChart.ChartType = Graph.XlChartType.xl3DPieExploded
                    End If
                Case TPChartType.Doughnut
                    If Not oChart.ChartType = Graph.XlChartType.xlDoughnut Then
                        oChart.ChartType = Graph.XlChartType.xlDoughnut
                    End If
                Case TPChartType.Horizontal
                    If Not oChart.ChartType = Graph.XlChartType.xlBarClustered Then
                        oChart.ChartType = Graph.XlChartType.xlBarClustered
                    End If
                Case TPChartType.MMLine
                    If Not oChart.ChartType = Graph.XlChartType.xlLine Then
                        oChart.ChartType = Graph.XlChartType.xlLine
                    End If
                Case TPChartType.Offset
                    ' For Offset, and likewise for Vertical below, the listed variant chart types
                    ' are kept as they are. Any other type is reset to the cylinder form.
                    If oChart.ChartType = Microsoft.Office.Interop.Excel.Constants.xlCombination Or oChart.ChartType = Graph.XlChartType.xl3DBarClustered Or oChart.ChartType = Graph.XlChartType.xlPyramidBarClustered Or oChart.ChartType = Graph.XlChartType.xlConeBarClustered Then
                        'Do not replace these chart types because if replaced they will not return the selected data nor will the actually chart data ever be seen
                    ElseIf Not oChart.ChartType = Graph.XlChartType.xlCylinderBarClustered Then
                        oChart.ChartType = Graph.XlChartType.xlCylinderBarClustered
                    End If
                Case TPChartType.Pie
                    If Not oChart.ChartType = Graph.XlChartType.xl3DPie Then
                        oChart.ChartType = Graph.XlChartType.xl3DPie
                    End If
                Case TPChartType.RnkBubble
                    If Not oChart.ChartType = Graph.XlChartType.xlBubble3DEffect Then
                        oChart.ChartType = Graph.XlChartType.xlBubble3DEffect
                    End If
                Case TPChartType.RnkXOnly
                    If Not oChart.ChartType = Graph.XlChartType.xl3DColumn Then
                        oChart.ChartType = Graph.XlChartType.xl3DColumn
                    End If
                Case TPChartType.Vertical
                    If oChart.ChartType = Microsoft.Office.Interop.Excel.Constants.xlCombination Or oChart.ChartType = Graph.XlChartType.xl3DColumnClustered Or oChart.ChartType = Graph.XlChartType.xlPyramidColClustered Or oChart.ChartType = Graph.XlChartType.xlConeColClustered Or oChart.ChartType = Graph.XlChartType.xlColumnClustered Then
                        'Do not replace these chart types because if replaced they will not return the selected data nor will the actually chart data ever be seen
                    ElseIf Not oChart.ChartType = Graph.XlChartType.xlCylinderColClustered Then
                        oChart.ChartType = Graph.XlChartType.xlCylinderColClustered
                    End If

            End Select
        Catch e As Exception
        End Try

        'Select all Cells
        oDataSheet.Range("A1", "G10").ClearContents()

        ' The paste writes the clipboard text from A1 onward. Only A1:G10 was cleared beforehand,
        ' so cells outside that block keep their earlier contents.
        oDataSheet.Range("A1", "A1").Paste()
        ' Format priority: when toggling, the caller's NumberFormat is used. Otherwise the slide's
        ' ValueFormat tag is used if it is non-empty, else the presentation-wide ChartValueFormat.
        ' The format covers A1:J10, which is wider than the cleared range.
        If Not bToggleChart Then
            If Not oSlide.Tags("ValueFormat") = "" Then
                oDataSheet.Range("A1:J10").NumberFormat = oSlide.Tags("ValueFormat")
            Else
                oDataSheet.Range("A1:J10").NumberFormat = m_oSettings.PresentationSettings.ChartValueFormat
            End If
        Else
            oDataSheet.Range("A1:J10").NumberFormat = NumberFormat
        End If

        Dim lLineCount As String()
        Dim lColumns As String()
        lLineCount = Split(sValue, vbCrLf)
        lColumns = Split(lLineCount(0), vbTab)
        ' Base label size is the plot width divided by four times the first row's column count,
        ' then passed to GetClosestFont. Example: a width of 480 with 3 columns gives 480/6/2 =
        ' 40.
        intSize = GetClosestFont(oChart.PlotArea.Width / (2 * lColumns.Length) / 2)
        ' Multi-row data on non-pie charts shrinks the labels. Horizontal and other kinds divide
        ' by 3 (40 becomes about 13.3), and Offset multiplies by 1.5/3 (40 becomes 20). Vertical
        ' instead shows a data table and clears bAutoScaleFont, which turns the data labels off in
        ' the loop below.
        If lLineCount.Length > 1 And Not ChartType = TPChartType.DisPie And Not ChartType = TPChartType.Pie Then

            Select Case ChartType
                Case TPChartType.Vertical
                    If oChart.HasAxis(1) = True Then
                        oChart.Axes(1).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
                    End If
                    oChart.HasDataTable = True
                    bAutoScaleFont = False
                Case TPChartType.Offset
                    intSize = GetClosestFont((intSize * 1.5) / 3)
                Case TPChartType.Horizontal

                    intSize = GetClosestFont(intSize / 3)
                    oChart.HasDataTable = False
                Case Else

                    intSize = GetClosestFont(intSize / 3)
                    oChart.HasDataTable = False
            End Select
           
            For Each oSeries In oChart.SeriesCollection()
                oSeries.Fill.ForeColor.SchemeColor = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            Next
        Else

            ' Used for single-row data or any pie. There is no data table here, and Pie, DisPie
            ' and Offset labels grow by half, e.g. a base of 40 becomes 60 before rounding.
            oChart.HasDataTable = False
            Select Case ChartType
                Case TPChartType.Vertical
                    If oChart.HasAxis(1) = True Then
                        oChart.Axes(1).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionLow
                    End If
                Case TPChartType.Horizontal
                    If oChart.HasAxis(1) = True Then
                        oChart.Axes(1).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
                    End If
                Case TPChartType.Offset
                    If oChart.HasAxis(1) = True Then
                        oChart.Axes(1).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
                    End If
                    intSize = GetClosestFont(intSize * 1.5)
                Case TPChartType.Pie
                    intSize = GetClosestFont(intSize * 1.5)
                Case TPChartType.DisPie
                    intSize = GetClosestFont(intSize * 1.5)
            End Select
        End If

        Try
            ' lRowCount is the paragraph count of the TPAnswers text, used for the Horizontal size
            ' rule and the row-based sizes below. Horizontal labels lose 2 points when there are
            ' fewer than 8 rows. If TPAnswers is missing, the exception skips the whole label
            ' loop.
            lRowCount = oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count()
            If ChartType = TPChartType.Horizontal Then
                If lRowCount < 8 Then
                    intSize -= 2
                End If
            End If
            ' For each series, the earlier label background and font colour are saved, and the
            ' labels are then switched on or off by bAutoScaleFont. The saved styling is put back
            ' only when labels existed before and the saved background is not -4105.
            For Each oSeries In oChart.SeriesCollection()
                If oSeries.HasDataLabels Then
                    sOldLabelFill = oSeries.DataLabels.Font.Background
                    dOldLabelFontColor = oSeries.DataLabels.Font.Color
                End If
                bOldHasLabels = oSeries.HasDataLabels
                oSeries.HasDataLabels = bAutoScaleFont
                If oSeries.HasDataLabels Then
                    If bOldHasLabels = True Then
                        If Not sOldLabelFill = -4105 Then
                            oSeries.DataLabels.Font.Background = sOldLabelFill
                            oSeries.DataLabels.Font.Color = (dOldLabelFontColor)
                        End If
                    End If
                End If
             
                If bAutoScaleFont Then
                    oSeries.DataLabels.Font.Size = intSize
                    ' Position tweaks apply only to labels just created, so repeated calls do not
                    ' keep shifting labels that were already moved. Vertical labels rise by one
                    ' font size. Offset labels move right by 1.5 font sizes, so 20-point labels
                    ' shift 30 points.
                    If bOldHasLabels = False Then
                        Select Case ChartType
                            Case TPChartType.Vertical
                                Try
                                    Dim v As Integer
                                    ' An error while moving a label ends that series' loop only.
                                    ' The outer loop continues with the next series.
                                    For v = 1 To oSeries.DataLabels.count
                                        oSeries.DataLabels.item(v).top = oSeries.DataLabels.item(v).top - oSeries.DataLabels.font.size
                                    Next
                                Catch ex As Exception
                                End Try
                            Case TPChartType.Offset
                                oSeries.DataLabels.autoscalefont = False
                                Dim v As Integer
                                For v = 1 To oSeries.DataLabels.count
                                    oSeries.DataLabels.item(v).left = oSeries.DataLabels.item(v).left + (oSeries.DataLabels.font.size * 1.5)
                                Next
                            Case TPChartType.Horizontal
                                'reposition labels and hide borders
                                oSeries.DataLabels.Position = 4
                                oSeries.Border.LineStyle = Graph.XlTickLabelPosition.xlTickLabelPositionNone
                            Case TPChartType.Doughnut
                                oSeries.DataLabels.autoscalefont = False
                                oSeries.DataLabels.VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlTop
                        End Select
                    End If
                 
                Else
                    Select Case ChartType
                        Case TPChartType.Pie, TPChartType.DisPie
                            With oSeries.DataLabels
                                Select Case lRowCount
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
                        Case TPChartType.Doughnut
                            With oSeries.DataLabels
                                Select Case lRowCount
                                    Case 1, 2, 3, 4
                                        .font.size = 24
                                    Case 5, 6
                                        .font.size = 19
                                    Case Else
                                        .font.size = 16
                                End Select
                            End With
                    End Select
                End If
            Next
        Catch

        End Try
      
        ' Legend entries are passed to m_oCharts.FormatLegEntryLength, and the Graph server is
        ' updated after that call.
        If oChart.HasLegend Then
            m_oCharts.FormatLegEntryLength(oChart)
            oChart.Application.Update()
        End If
        ' Axis scaling applies only to cylinder column, clustered bar and cylinder bar charts that
        ' have a value axis. With ChartScale off, the axis is fixed at 0 to ResponseCount when
        ' CurrentFormat is "0" (e.g. 25 responses gives 0–25), and at 0 to 1 otherwise. With
        ' ChartScale on, both bounds return to automatic.
        If (oChart.ChartType = Graph.XlChartType.xlCylinderColClustered Or oChart.ChartType = Graph.XlChartType.xlBarClustered Or oChart.ChartType = Graph.XlChartType.xlCylinderBarClustered) AndAlso oChart.HasAxis(2) = True Then
            If m_oSettings.PresentationSettings.ChartScale = False Then
                If m_oCurShowSlideInfo.CurrentFormat = "0" Then
                    oChart.Axes(2).maximumscaleisauto = False
                    oChart.Axes(2).maximumscale = ResponseCount
                    oChart.Axes(2).minimumscaleisauto = False
                    oChart.Axes(2).minimumscale = 0
                Else
                    oChart.Axes(2).maximumscaleisauto = False
                    oChart.Axes(2).maximumscale = 1
                    oChart.Axes(2).minimumscaleisauto = False
                    oChart.Axes(2).minimumscale = 0
                End If
            Else
                oChart.Axes(2).maximumscaleisauto = True
                oChart.Axes(2).minimumscaleisauto = True
            End If
        End If

        Try
            ' When the TPChart shape is tagged Mac = "True", its size and position are reset from
            ' the stored m_dShape fields. The Mac tag is then deleted from oShape. A missing
            ' TPChart shape is ignored.
            If oSlide.Shapes("TPChart").Tags("Mac") = "True" Then
                oSlide.Shapes("TPChart").Height = m_dShapeHeight
                oSlide.Shapes("TPChart").Width = m_dShapeWidth
                oSlide.Shapes("TPChart").Top = m_dShapeTop
                oSlide.Shapes("TPChart").Left = m_dShapeLeft
                oShape.Tags.Delete("Mac")
            End If

        Catch ex As Exception
        End Try

        ' Empties the clipboard so the chart text pasted above does not stay on it.
        Clipboard.SetDataObject("")

        ' The series and datasheet references are released before the Graph server quits.
        ReleaseCOMObjects(oSeries)
        ReleaseCOMObjects(oDataSheet)

        ' Val reads the leading number of the version string, so "12.0" gives 12 and enables the
        ' refresh. Version 11 and lower skip it.
        If Val(PPApp.Version) > 11 Then
            'Officexp version 10 does not support the refresh events being called from the automation method
            oChart.Refresh()
            Application.DoEvents()
        End If
        Try
            oChart.Application.Update()
            ' Errors from updating, quitting or releasing the chart are ignored, so the shape
            ' nudge and the culture restore still run.
            oChart.Application.Quit()

            ReleaseCOMObjects(oChart)
        Catch
        End Try

        If Val(PPApp.Version) > 11 Then
            ' Moving the shape by 0.01 and back leaves no net change in position. It runs under
            ' the same version test as the refresh.
            oShape.IncrementTop(0.01)
            oShape.IncrementTop(-0.01)
        End If

        ' The culture is restored only if SetCulture reported a change at the start.
        If bNewCulture Then
            RestoreCulture()
        End If

    End Sub
End Class
End Namespace
