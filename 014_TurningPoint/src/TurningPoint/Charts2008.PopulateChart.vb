Option Strict Off
Option Explicit On


Imports Microsoft.Office.Core
Imports System
Imports Microsoft.Office.Interop


Namespace TurningPoint
Partial Public Class Charts2008

	'****************************************************
	'*    FUNCTION: PopulateChart()
	'*
	'*      INPUTS: chart shape, response distribution, number format,
	'*              response count, slide, toggle flag
	'*     OUTPUTS: None
	'*     EFFECTS: Populates the chart shape with the correct data
	'****************************************************
	Public Sub PopulateChart(ByRef oShape As PowerPoint.Shape, ByVal sValue As String, ByVal NumberFormat As String, ByVal ResponseCount As Long, ByRef oSlide As PowerPoint.Slide, Optional ByVal bToggleChart As Boolean = False)

		Dim i As Integer
		Dim oChart As Excel.Chart
		Dim oSerInit As Excel.Series
		Dim oSheetInit As Excel.Worksheet
		Dim oWbInit As Excel.Workbook
		Dim ChartType As TPChartType
		Dim lPoints() As String

		Dim m As Integer
		Dim iMax As Integer


		' A Nothing or empty distribution exits before any chart or clipboard work, so the chart
		' keeps the data it already shows.
		If sValue Is Nothing Then
			Exit Sub
		End If
		If sValue = "" Then
			Exit Sub ' do not process anything
		End If

		Dim bDispDataLab As Boolean
		Dim bShow As Boolean
		bShow = True

		Dim sLabelColor As Double 'Label Color
		Dim sLabelBack As String 'Label Background

		Try
			' get the embedded chart object in the spreadsheet.
			ChartType = Val(oShape.Tags("ChartType"))
			' The embedded object is the chart's workbook. Its active chart is redrawn, and its
			' first worksheet holds the data that gets pasted.
			oWbInit = oShape.OLEFormat.Object
			oChart = oWbInit.ActiveChart
			oSheetInit = oWbInit.Worksheets(1)

			' populate data
			Clipboard.SetDataObject(sValue)

		Catch ex As Exception
			' The error is reported here, and the method stops after the message.
			TPMessageBox(ex.ToString(), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
			Exit Sub
		End Try

		' Get the number of paragraphs in the answers list.
		' Each answer we draw needs it's own datapoint.
		iMax = oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count

		' Errors from changing the chart type are swallowed, so the data is still pasted into
		' whatever type the chart already has.
		Try

			Select Case ChartType
				Case TPChartType.DisPie
					If Not (oChart.ChartType = 70) Then ' 70 = exploded 3D pie
						oChart.ChartType = 70
					End If

				Case TPChartType.Doughnut
					If Not oChart.ChartType = -4120 Then '-4120 = donut
						oChart.ChartType = -4120
					End If
				Case TPChartType.Horizontal
					If Not (oChart.ChartType = 57) Then ' 57 = bar
						oChart.ChartType = 57
					End If
				Case TPChartType.MMLine
					If Not oChart.ChartType = 4 Then
						oChart.ChartType = 4
					End If
				Case TPChartType.Offset
					' If the chart is already in one of these listed types, that type is kept. Any
					' other type is forced to 95.
					If Not (oChart.ChartType = -4111 Or oChart.ChartType = 60 Or oChart.ChartType = 109 Or oChart.ChartType = 102) Then
						If oChart.ChartType <> 95 Then
							oChart.ChartType = 95
						End If
					End If
				Case TPChartType.Pie
					If Not oChart.ChartType = -4102 Then '-4102 = pie
						oChart.ChartType = -4102
					End If
				Case TPChartType.RnkBubble
					If Not oChart.ChartType = 87 Then
						oChart.ChartType = 87
					End If
				Case TPChartType.RnkXOnly
					If Not oChart.ChartType = -4100 Then
						oChart.ChartType = -4100
					End If
				Case TPChartType.Vertical
					' As with Offset, the listed types are kept and anything else becomes 92.
					If Not (oChart.ChartType = -4111 Or oChart.ChartType = 54 Or oChart.ChartType = 106 Or oChart.ChartType = 99) Then
						If oChart.ChartType <> 92 Then
							oChart.ChartType = 92
						End If
					End If
			End Select

		Catch ex As Exception ' error seems to come when changing into this chart 

		End Try


		' clear out the old stuff before repainting.
		oSheetInit.Range("B2", "K11").ClearContents()

		' paste data in the chart.
		oSheetInit.Paste(oSheetInit.Range("B2"))

		' A toggle uses the format passed in. Otherwise a slide's ValueFormat tag overrides the
		' presentation default for the B2:K11 block.
		If Not (bToggleChart) Then
			' set the value format for the data displayed on the chart.
			If Not oSlide.Tags("ValueFormat") = "" Then
				oSheetInit.Range("B2:K11").NumberFormat = oSlide.Tags("ValueFormat")
			Else
				oSheetInit.Range("B2:K11").NumberFormat = m_oSettings.PresentationSettings.ChartValueFormat
			End If
		Else
			oSheetInit.Range("B2:K11").NumberFormat = NumberFormat
		End If

		Dim sGraph As String
		Dim sLine() As String

		' how many data points do we have now
		sLine = Split(sValue, vbCrLf)
		sGraph = sLine(0)
		' The point count is the number of tab-separated fields in the first line of the
		' distribution. For example, "5<tab>3<tab>2" gives 3.
		lPoints = Split(sGraph, vbTab)

		' set the font size based on plot area size, and number of data points
		m = GetClosestFont((oChart.PlotArea.Width / (lPoints.Length * 2) / 2))


		bDispDataLab = True ' display data labels

		' More than one line means more than one series. Pie and exploded pie never take this
		' branch.
		If (sLine.Length > 1 And Not ChartType = TPChartType.DisPie) And Not ChartType = TPChartType.Pie Then


			Select Case ChartType


				Case TPChartType.Vertical
					oChart.Axes(1).TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNone
					oChart.HasDataTable = True
					bDispDataLab = False
				Case TPChartType.Offset
					m = GetClosestFont((m * 1.5) / 3)
				Case Else
					m = GetClosestFont(m / 3)
					oChart.HasDataTable = False
			End Select

			For Each oSerInit In oChart.SeriesCollection
				oSerInit.Fill.ForeColor.SchemeColor = -4105

			Next

		Else ' if only one response withtout NO sign don't display data labels
			oChart.HasDataTable = False


			Select Case ChartType

				Case TPChartType.Vertical

					oChart.Axes(1).TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionLow
				Case TPChartType.Horizontal
					oChart.Axes(1).TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNone
				Case TPChartType.Offset
					oChart.Axes(1).TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNone
					m = GetClosestFont((m * 1.5))
				Case TPChartType.Pie, TPChartType.DisPie
					m = GetClosestFont((m * 1.5))

			End Select
		End If

		' This clears the distribution text that was placed on the clipboard for the paste.
		Clipboard.SetDataObject("")

		Try


			' Each answer takes one row below the header, so the source is A1 to B(iMax+1). For
			' example, 3 answers give A1:B4. Any count outside 1 to 10 leaves the source range
			' unchanged.
			Select Case iMax

				Case 1

					oChart.SetSourceData(oSheetInit.Range("A1", "B2"))
				Case 2
					oChart.SetSourceData(oSheetInit.Range("A1", "B3"))
				Case 3
					oChart.SetSourceData(oSheetInit.Range("A1", "B4"))
				Case 4
					oChart.SetSourceData(oSheetInit.Range("A1", "B5"))
				Case 5
					oChart.SetSourceData(oSheetInit.Range("A1", "B6"))
				Case 6
					oChart.SetSourceData(oSheetInit.Range("A1", "B7"))
				Case 7
					oChart.SetSourceData(oSheetInit.Range("A1", "B8"))
				Case 8
					oChart.SetSourceData(oSheetInit.Range("A1", "B9"))
				Case 9
					oChart.SetSourceData(oSheetInit.Range("A1", "B10"))
				Case 10
					oChart.SetSourceData(oSheetInit.Range("A1", "B11"))

			End Select
			oChart.Refresh()
		Catch ex As Exception
		End Try
		Try


			For Each oSerInit In oChart.SeriesCollection

				' The label colours are read before HasDataLabels is reset. They are written back
				' only when the series already showed labels.
				If oSerInit.HasDataLabels Then

					sLabelBack = oSerInit.DataLabels.font.background
					sLabelColor = oSerInit.DataLabels.font.color
				End If

				' bShow keeps whether this series had labels before this refresh.
				bShow = oSerInit.HasDataLabels
				oSerInit.HasDataLabels = bDispDataLab
				If oSerInit.HasDataLabels Then
					' if it had labels, then leave as it is
					If bShow Then
						If sLabelBack <> -4105 Then

							oSerInit.DataLabels.font.background = sLabelBack
							oSerInit.DataLabels.font.color = sLabelColor


						End If
					End If
				End If

				If bDispDataLab Then
					oSerInit.DataLabels.font.size = m
					If bShow Then

						Select Case ChartType

							Case TPChartType.Pie, TPChartType.DisPie
								With oSerInit.DataLabels
									' These fixed pie sizes replace the size m that was just set.
									Select Case iMax
										Case 1 To 5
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
								With oSerInit.DataLabels
									Select Case iMax
										Case 1 To 4
											.font.size = 24
										Case 5, 6
											.font.size = 19
										Case Else
											.font.size = 16
									End Select
								End With

						End Select

					Else ' only change if really hidden

						Select Case ChartType

							Case TPChartType.Vertical
							Case TPChartType.Offset

								oSerInit.DataLabels.AutoScaleFont = False

								' Each Offset label moves right by 1.5 times the label font size.
								' For example, a 12 pt font moves each label 18 points.
								For i = 1 To oSerInit.DataLabels.count
									oSerInit.DataLabels.item(i).left = oSerInit.DataLabels.item(i).left + (oSerInit.DataLabels.font.size * 1.5)

								Next i

							Case TPChartType.Horizontal
								oSerInit.DataLabels.Position = 4 ' inside base

								oSerInit.Border.LineStyle = -4142
							Case TPChartType.Doughnut

								oSerInit.DataLabels.AutoScaleFont = False
								oSerInit.DataLabels.VerticalAlignment = -4160
							Case TPChartType.Pie, TPChartType.DisPie

							Case TPChartType.MMLine

							Case Else
						End Select

					End If
				End If
			Next oSerInit
		Catch ex As Exception

		End Try

		If oChart.HasLegend Then
			FormatLegEntryLength(oShape, oChart)
			oChart.Refresh()
		End If


		' When ChartScale is off, the value axis is fixed to start at 0. With CurrentFormat "0"
		' it ends at ResponseCount, so 25 responses give 0 to 25. With any other format it ends at
		' 1. When ChartScale is on, both ends go back to automatic.
		If oChart.ChartType = 92 Or oChart.ChartType = 57 Or oChart.ChartType = 95 Then

			If Not m_oSettings.PresentationSettings.ChartScale Then

				If m_oCurShowSlideInfo.CurrentFormat = "0" Then
					oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).maximumscaleisauto = False
					oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).maximumscale = ResponseCount
					oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).minimumscaleisauto = False
					oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).minimumscale = 0
				Else
					oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).maximumscaleisauto = False
					oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).maximumscale = 1
					oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).minimumscaleisauto = False
					oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).minimumscale = 0
				End If

			Else

				oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).maximumscaleisauto = True
				oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).minimumscaleisauto = True
			End If
		End If

		' depending on what platform we are on, there will be some that need to be adjusted to match
		' the images that the average punter has created.


		If oShape.Tags("Mac") = "True" Then
			' Mac-made charts go back to their original size, sit at left 10, and are raised by
			' half the TPAnswers font size. Deleting the tag means this happens only once per
			' shape.
			oShape.ScaleHeight(1, MsoTriState.msoTrue)
			oShape.ScaleWidth(1, MsoTriState.msoTrue)
			oShape.Left = 10
			oShape.Top = oSlide.Shapes("TPAnswers").Top - (oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(0).Font.Size / 2)
			oShape.Tags.Delete("Mac")

		End If

		' set focus to the chart
		oChart.Activate()
		oChart.Refresh()

		' oSerInit holds the last series from the label loop. The references are released in the
		' reverse order they were taken.
		ReleaseCOMObjects(oSerInit)
		ReleaseCOMObjects(oSheetInit)
		ReleaseCOMObjects(oChart)
		ReleaseCOMObjects(oWbInit)

	End Sub
End Class
End Namespace
