' Builds a ranking report in a new Excel workbook through COM interop and either leaves it open
' for the user or saves it into the bundle folder. Rankings are loaded from Path by
' GetRankingInfo. For each one the code writes its criterion titles, an optional axis maximum, a
' header row and one row per item, then builds a chart whose series are read back from those item
' rows. A running row counter (iStartRow) places every block below the previous one. Shared state
' is read and written throughout: the main form's progress bar and page-break checkbox, the
' m_bCancelReport flag, m_sSessionName and m_iReportBundNum. The thread culture is switched to
' Excel's UI language first and restored on both the cancel exit and the normal exit.
Option Explicit On
Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core
Imports AlbeLio.TPReportsOther

Partial Public Module ReportingMethods

	''' <summary>
	''' Path is handed unchanged to GetRankingInfo. Bundled = True saves the workbook under the
	''' bundle folder and quits Excel; False leaves Excel visible with the workbook unsaved.
	''' </summary>
	Sub ExcelRanking(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

		Dim oExcel As New Excel.ApplicationClass
		Dim bChangedCulture As Boolean
		' SetCulture receives Excel's UI language ID. Its Boolean result is kept so that
		' RestoreCulture runs only when the culture was actually switched.
		bChangedCulture = SetCulture(oExcel.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
		Dim bIsHeaderRow As Boolean = False
		Dim xmlDoc As New Xml.XmlDocument
		Dim oRange As Excel.Range
		Dim oChart As Excel.ChartObject
		Dim oSeries As Excel.Series
		Dim ranks() As RankingInfo
		Dim strCritHolder As String
		Dim i2 As Integer
		Dim iVertMerge As Integer
		Dim j As Integer
		Dim Sheet As String
		Dim i As Integer
		Dim strName As String

		' DoEvents lets the wait cursor show and the form repaint before the long COM work blocks
		' the UI thread.
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		Application.DoEvents()

		oExcel.Workbooks.Add()

		' The checked name becomes the first sheet's name and is also the key used to fetch that
		' sheet again below, so both uses must get this same string.
		Dim strResSetName As String = CheckReportNameLength(CType(Language.DISPLAYTEXT("RankName"), String))

		Dim iRow As Integer
		Dim iStRow As Integer
		Dim iLoopCnt As Integer
		Dim iLoopCount As Integer
		Dim iItemRow As Integer
		Dim ColCount As Int32

		' The first sheet is renamed and the second and third are hidden. If the workbook has
		' fewer sheets, those cases are simply not reached, and any sheets past the third are left
		' alone.
		For i = 1 To oExcel.ActiveWorkbook.Sheets.Count
			Select Case i
				Case 1
					Sheet = CType(oExcel.ActiveWorkbook.Sheets(i).name, String)
					oExcel.ActiveWorkbook.Sheets(Sheet).Name = strResSetName
				Case 2
					Sheet = CType(oExcel.ActiveWorkbook.Sheets(i).name, String)
					oExcel.ActiveWorkbook.Sheets(Sheet).Visible = False
				Case 3
					Sheet = CType(oExcel.ActiveWorkbook.Sheets(i).name, String)
					oExcel.ActiveWorkbook.Sheets(Sheet).Visible = False
			End Select
		Next


		Dim oWSheet As Excel.Worksheet

		' Val reads the leading number of the version string, so "14.0" gives 14 and passes this
		' test.
		If Val(oExcel.Version) > 11 Then
			oExcel.ActiveWorkbook.CheckCompatibility = False 'Need this for XLSX only
		End If
		oWSheet = CType(oExcel.ActiveWorkbook.Sheets(strResSetName), Excel.Worksheet)
		SetExcelFontFormat(oWSheet)

		' The title, session name and creation time go in rows 1, 3 and 4, each merged across A:I.
		' Ranking blocks start at row 8, and the no-ranking message uses row 7.
		oRange = oWSheet.Range("A1:I1")
		With oRange
			.HorizontalAlignment = Excel.Constants.xlCenter
			.Merge()
			.FormulaR1C1 = Language.DISPLAYTEXT("RankTitle")
			.Font.Bold = True
		End With

		oRange = oWSheet.Range("A3:I3")
		With oRange
			.HorizontalAlignment = Excel.Constants.xlLeft
			.Merge()
			.FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
			.Font.Bold = True
		End With

		oRange = oWSheet.Range("A4:I4")
		With oRange
			.HorizontalAlignment = Excel.Constants.xlLeft
			.Merge()
			.FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
			.Font.Bold = True
		End With

		' GetRankingInfo fills ranks by reference. A False result and a ranking array whose upper
		' bound is 0 both end in the same red "RankNoRank" line. The loop reads ranks from index
		' 1, so element 0 is never written out.
		If GetRankingInfo(Path, ranks) Then

			Dim iStartRow As Integer
			Dim iMerge As Integer

			iStartRow = 8

			oWSheet.Columns(1).ColumnWidth = 12

			' The maximum matches the loop bound, so the bar reaches full on the last ranking.
			m_frmMain.PBar.Maximum = UBound(ranks)

			If UBound(ranks) > 0 Then

				For i = 1 To UBound(ranks)
					m_frmMain.PBar.Value = i
					Application.DoEvents()
					' Cancellation is checked once per ranking, before anything for that ranking
					' is written. The flag is cleared first so the next report does not stop at
					' once. The workbook is then closed without saving, Excel quits, and COM
					' references are released before the early return.
					If m_bCancelReport Then
						m_bCancelReport = False

						oExcel.ActiveWorkbook.Close(False)
						oExcel.Quit()
						m_frmMain.PBar.Value = 0
						ReleaseCOMObjects(oRange)
						ReleaseCOMObjects(oWSheet)
						ReleaseCOMObjects(oExcel)
						ReleaseCOMObjects(oChart)
						ReleaseCOMObjects(oSeries)
						oExcel = Nothing
						oWSheet = Nothing
						oRange = Nothing
						oChart = Nothing
						System.GC.Collect()
						System.Windows.Forms.Cursor.Current = Cursors.Default

						If bChangedCulture Then
							RestoreCulture()
						End If

						Exit Sub

					End If

					'write the table in the following order:
					'title
					'x2
					'x1
					'holdvals/((y and z))

					For j = 1 To 3
						' Criterion 1 is always written. Criterion 2 is written only when a second
						' axis title exists. Criterion 3 is written only when both the second and
						' third titles exist, because an empty second title leaves the loop at j =
						' 2.
						If j = 2 And ranks(i).AxisTitles(2) = "" Then
							Exit For
						End If
						If j = 3 And ranks(i).AxisTitles(3) = "" Then
							Exit For
						End If

						Select Case j
							Case 1
								' The first criterion's label depends on the second axis:
								' "RankXCrit" when there is more than one axis, "RankCrit" for a
								' single-axis ranking.
								If ranks(i).AxisTitles(2) <> "" Then
									strCritHolder = CType(Language.DISPLAYTEXT("RankXCrit") & ":", String)
								Else
									strCritHolder = CType(Language.DISPLAYTEXT("RankCrit") & ":", String)
								End If
							Case 2
								strCritHolder = CType(Language.DISPLAYTEXT("RankYCrit") & ":", String)
							Case 3
								strCritHolder = CType(Language.DISPLAYTEXT("RankZCrit") & ":", String)
						End Select

						' The label goes in column A and the title in the merged range B:F on the
						' same row.
						oRange = oWSheet.Range("A" & iStartRow & ":" & "A" & iStartRow)
						With oRange
							.HorizontalAlignment = Excel.Constants.xlLeft
							.VerticalAlignment = Excel.Constants.xlBottom
							.WrapText = True
							.MergeCells = False
							.Merge()
							.Font.Bold = True
							.FormulaR1C1 = strCritHolder
						End With

						' The extra height comes from the length of the title on this criterion
						' row. CType rounds to the nearest integer, e.g. 100 chars / 45
						' = 2.22 gives 2, so B:F spans 3 rows and iStartRow moves 2 rows further.
						If Len(ranks(i).AxisTitles(j)) > 45 Then
							iMerge = CType((Len(ranks(i).AxisTitles(j)) / 45), Integer)
							oRange = oWSheet.Range("B" & iStartRow & ":" & "F" & iStartRow + iMerge)
							iStartRow = iStartRow + iMerge
						Else
							oRange = oWSheet.Range("B" & iStartRow & ":" & "F" & iStartRow)
						End If
						With oRange
							.HorizontalAlignment = Excel.Constants.xlLeft
							.VerticalAlignment = Excel.Constants.xlBottom
							.WrapText = True
							.MergeCells = False
							.Merge()
							.Font.Bold = False
							.FormulaR1C1 = ranks(i).AxisTitles(j)
						End With

						' Each criterion takes one row, plus any extra rows a long title needed.
						' The step after the loop leaves one blank row before the next part.
						iStartRow = iStartRow + 1
					Next
					iStartRow = iStartRow + 1

					' The axis-maximum row appears only for rankings with a second axis. It is
					' followed by one blank row, which is why the counter moves by 2.
					If ranks(i).AxisTitles(2) <> "" Then
						oRange = oWSheet.Range("A" & iStartRow & ":" & "A" & iStartRow)
						With oRange
							.HorizontalAlignment = Excel.Constants.xlLeft
							.VerticalAlignment = Excel.Constants.xlBottom
							.WrapText = True
							.MergeCells = False
							.Merge()
							.Font.Bold = True
							.FormulaR1C1 = Language.DISPLAYTEXT("RankAxMax") & ":"
						End With

						oRange = oWSheet.Range("B" & iStartRow & ":" & "F" & iStartRow)
						With oRange
							.HorizontalAlignment = Excel.Constants.xlLeft
							.VerticalAlignment = Excel.Constants.xlBottom
							.WrapText = True
							.MergeCells = False
							.Merge()
							.Font.Bold = False
							.FormulaR1C1 = ranks(i).AxisScale
						End With
						iStartRow = iStartRow + 2
					End If

					' The header row spans A:E for the item label, F for the first value, and G
					' and H only when those axes exist. Each header cell gets a double bottom
					' border.
					oRange = oWSheet.Range("A" & iStartRow & ":" & "E" & iStartRow)
					With oRange
						.HorizontalAlignment = Excel.Constants.xlLeft
						.VerticalAlignment = Excel.Constants.xlBottom
						.WrapText = True
						.MergeCells = False
						.Merge()
						.Font.Bold = True
						.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlDouble

						.FormulaR1C1 = Language.DISPLAYTEXT("RankListItems")
					End With

					oRange = oWSheet.Range("F" & iStartRow & ":" & "F" & iStartRow)
					With oRange

						.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlDouble

						.HorizontalAlignment = Excel.Constants.xlLeft
						.VerticalAlignment = Excel.Constants.xlBottom
						.Merge()

						' A single-axis ranking labels column F with "Vals"; any ranking with more
						' axes labels it "RankX".
						If ranks(i).AxisTitles(3) = "" And ranks(i).AxisTitles(2) = "" Then
							.FormulaR1C1 = Language.DISPLAYTEXT("Vals")
						Else
							.FormulaR1C1 = Language.DISPLAYTEXT("RankX")
						End If
						.Font.Bold = True

					End With

					If ranks(i).AxisTitles(2) <> "" Then
						oRange = oWSheet.Range("G" & iStartRow & ":" & "G" & iStartRow)
						With oRange

							.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlDouble

							.HorizontalAlignment = Excel.Constants.xlLeft
							.VerticalAlignment = Excel.Constants.xlBottom
							.Merge()
							.FormulaR1C1 = Language.DISPLAYTEXT("RankY")
							.Font.Bold = True
						End With
					End If
					If ranks(i).AxisTitles(3) <> "" Then
						oRange = oWSheet.Range("H" & iStartRow & ":" & "H" & iStartRow)
						With oRange

							.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlDouble

							.HorizontalAlignment = Excel.Constants.xlLeft
							.VerticalAlignment = Excel.Constants.xlBottom
							.Merge()
							.FormulaR1C1 = Language.DISPLAYTEXT("RankZ")
							.Font.Bold = True
						End With
					End If
					iStartRow = iStartRow + 1

					' iItemRow marks the first item row so the chart loop can read the items back
					' from the sheet in the same order.
					iItemRow = iStartRow

					' RankItems and AxisInfo are read from index 1. Axis 1 always goes to F, and
					' axes 2 and 3 go to G and H only when their titles are set, which keeps the
					' columns in line with the header.
					For j = 1 To ranks(i).RankItemsCount
						oRange = oWSheet.Range("A" & iStartRow & ":" & "E" & iStartRow)
						With oRange
							.HorizontalAlignment = Excel.Constants.xlLeft
							.VerticalAlignment = Excel.Constants.xlBottom
							.WrapText = True
							.MergeCells = False
							.Merge()
							.Font.Bold = False
							.FormulaR1C1 = ranks(i).RankItems(j).Title
						End With
						oRange = oWSheet.Range("F" & iStartRow & ":" & "F" & iStartRow)
						With oRange
							.HorizontalAlignment = Excel.Constants.xlLeft
							.VerticalAlignment = Excel.Constants.xlBottom
							.WrapText = True
							.MergeCells = False
							.Merge()
							.Font.Bold = False
							'Is it a number or a string
							.FormulaR1C1 = ranks(i).RankItems(j).AxisInfo(1)
						End With
						If ranks(i).AxisTitles(2) <> "" Then
							oRange = oWSheet.Range("G" & iStartRow & ":" & "G" & iStartRow)
							With oRange
								.HorizontalAlignment = Excel.Constants.xlLeft
								.VerticalAlignment = Excel.Constants.xlBottom
								.WrapText = True
								.MergeCells = False
								.Merge()
								.Font.Bold = False
								.FormulaR1C1 = ranks(i).RankItems(j).AxisInfo(2)
							End With
						End If
						If ranks(i).AxisTitles(3) <> "" Then
							oRange = oWSheet.Range("H" & iStartRow & ":" & "H" & iStartRow)
							With oRange
								.HorizontalAlignment = Excel.Constants.xlLeft
								.VerticalAlignment = Excel.Constants.xlBottom
								.WrapText = True
								.MergeCells = False
								.Merge()
								.Font.Bold = False
								'As long as we can throw this into a "number cell" and have excel deal with it
								.FormulaR1C1 = ranks(i).RankItems(j).AxisInfo(3)
							End With
						End If
						iStartRow = iStartRow + 1
					Next

					' When the print option is checked, a page break goes directly under the item
					' table, so the chart starts on its own page.
					If m_frmMain.ChkPrintPageBreaks.Checked Then
						oExcel.ActiveWindow.SelectedSheets.HPageBreaks.Add(oWSheet.Rows(iStartRow))
					End If


					' The chart's starting row is saved so the Catch block can move the counter by
					' the same 28 rows even if chart setup fails partway.
					Dim iChartRow As Integer = iStartRow
					Try

						'add new chart
						oChart = CType(oWSheet.ChartObjects.Add(10, iStartRow * 12.875, 610, 305), Excel.ChartObject)

						'set its source data
						oChart.Chart.SetSourceData(oWSheet.Range("A1"))

						'with value axis
						With oChart.Chart.Axes(Excel.XlAxisType.xlValue)
							' This first scale runs from 1 to the value of AxisScale. For rankings
							' with a second axis it is replaced further down with a range starting
							' at 0.
							.MinimumScale = 1
							.MaximumScale = Val(ranks(i).AxisScale)
						End With


						' The same three-way type choice appears twice: set before the series are
						' built when the version is above 11, and after when it is 11 or lower.
						' One axis gives a clustered 3-D column chart, a third axis gives a bubble
						' chart, and two axes give an XY scatter chart.
						If CType(oExcel.Application.Version, Double) > 11 Then

							If ranks(i).AxisTitles(3) = "" And ranks(i).AxisTitles(2) = "" Then
								oChart.Chart.ChartType = Excel.XlChartType.xl3DColumnClustered
							ElseIf ranks(i).AxisTitles(3) <> "" Then
								oChart.Chart.ChartType = Excel.XlChartType.xlBubble
							Else
								oChart.Chart.ChartType = Excel.XlChartType.xlXYScatter
							End If

						End If

						'name each series
						For j = 1 To ranks(i).RankItemsCount

							' The collection may already hold series from the source data. New
							' series are added only as needed, so series j always matches item j.
							If j > oChart.Chart.SeriesCollection().Count Then
								oChart.Chart.SeriesCollection.NewSeries()
							End If

							oSeries = CType(oChart.Chart.SeriesCollection(j), Excel.Series)
							If ranks(i).AxisTitles(2) <> "" Then
								' Cell values are wrapped as array constants, so a cell holding 4
								' becomes "={4}". With two axes, X comes from F and Y from G. With
								' one axis, X is fixed at 0 and the value comes from F. The series
								' name always comes from column A.
								oSeries.XValues = "={" & oWSheet.Cells(iItemRow, 6).Value & "}"
								oSeries.Values = "={" & oWSheet.Cells(iItemRow, 7).Value & "}"
								oSeries.Name = oWSheet.Cells(iItemRow, 1).Value
							Else
								oSeries.XValues = "={0}"
								oSeries.Values = "={" & oWSheet.Cells(iItemRow, 6).Value & "}"
								oSeries.Name = oWSheet.Cells(iItemRow, 1).Value
							End If
							' Bubble sizes are read from column H only when a third axis exists.
							' Any failure here is swallowed so the rest of the chart is still
							' built.
							Try
								If ranks(i).AxisTitles(3) <> "" Then
									oSeries.BubbleSizes = "={" & oWSheet.Cells(iItemRow, 8).Value & "}"
								End If
							Catch ex As Exception
							End Try
							iItemRow = iItemRow + 1

						Next


						If CType(oExcel.Application.Version, Double) <= 11 Then

							If ranks(i).AxisTitles(3) = "" And ranks(i).AxisTitles(2) = "" Then
								oChart.Chart.ChartType = Excel.XlChartType.xl3DColumnClustered
							ElseIf ranks(i).AxisTitles(3) <> "" Then
								oChart.Chart.ChartType = Excel.XlChartType.xlBubble
							Else
								oChart.Chart.ChartType = Excel.XlChartType.xlXYScatter
							End If

						End If


						'change some settings

						'chart backdrop
						oChart.Chart.ChartArea.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 1)
						oChart.Chart.ChartArea.Fill.Visible = Office.MsoTriState.msoTrue
						oChart.Chart.ChartArea.Fill.ForeColor.SchemeColor = 58
						oChart.Chart.ChartArea.Fill.BackColor.SchemeColor = 34

						' The plot area gets no border and no fill, so the gradient set on the
						' chart area shows through.
						oChart.Chart.PlotArea.Border.LineStyle = Excel.Constants.xlNone

						oChart.Chart.PlotArea.Interior.ColorIndex = Excel.Constants.xlNone

						With oChart.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).Border
							.Weight = 1
							.LineStyle = Excel.Constants.xlAutomatic
						End With
						With oChart.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
							.MajorTickMark = Excel.Constants.xlNone
							.MinorTickMark = Excel.Constants.xlCross
							.TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNextToAxis
						End With

						' With two or more axes, both axes run from 0 to AxisScale and cross at 0,
						' with major units of half the scale. For example, AxisScale 10 gives
						' major ticks at 0, 5 and 10.
						If ranks(i).AxisTitles(2) <> "" Then

							With oChart.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
								.MinimumScale = 0
								.MaximumScale = ranks(i).AxisScale
								.MinorUnit = 0.5
								.MajorUnit = ranks(i).AxisScale / 2
								'''' CHANGED FOR CASE #SB
								.Crosses = Excel.Constants.xlCustom
								.CrossesAt = 0
								.ReversePlotOrder = False
								.ScaleType = Excel.XlScaleType.xlScaleLinear
								.DisplayUnit = Excel.Constants.xlNone
							End With

						End If

						If ranks(i).AxisTitles(2) <> "" Then

							With oChart.Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).Border
								.Weight = 1
								.LineStyle = Excel.Constants.xlAutomatic
							End With
							With oChart.Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
								.MajorTickMark = Excel.Constants.xlNone
								.MinorTickMark = Excel.Constants.xlCross
								.TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNextToAxis
							End With
							With oChart.Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
								.MinimumScale = 0
								.MaximumScale = ranks(i).AxisScale
								.MinorUnit = 0.5
								.MajorUnit = ranks(i).AxisScale / 2
								'''' CHANGED FOR CASE #SB
								.Crosses = Excel.Constants.xlCustom
								.CrossesAt = 0
								.ReversePlotOrder = False
								.ScaleType = Excel.XlScaleType.xlScaleLinear
								.DisplayUnit = Excel.Constants.xlNone
							End With

						Else

							' A single-axis chart has all its columns at X = 0, so the category
							' axis shows no ticks and no labels.
							With oChart.Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
								.MajorTickMark = Excel.Constants.xlNone
								.MinorTickMark = Excel.Constants.xlNone
								.TickLabelPosition = Excel.Constants.xlNone
							End With

						End If


						With oChart.Chart

							' Bubble charts get a title built from the third axis. Multi-axis
							' charts title the category axis with the first criterion and the
							' value axis with the second. A single-axis chart uses the first
							' criterion as its chart title.
							If ranks(i).AxisTitles(3) <> "" Then
								.HasTitle = True
								Dim sTitle As String = CType(Language.DISPLAYTEXT("RankBubbSz"), String)
								.ChartTitle.Characters.Text = CType(Language.DISPLAYTEXT("RankBubbSz") & " " & ranks(i).AxisTitles(3), String)
							End If

							'title chart
							If ranks(i).AxisTitles(2) <> "" Then
								.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
								.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = ranks(i).AxisTitles(1)
								.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
								.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = ranks(i).AxisTitles(2)
							Else
								.HasTitle = True
								.ChartTitle.Characters.Text = ranks(i).AxisTitles(1)
							End If

						End With

						With oChart.Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
							.HasMajorGridlines = True
							.HasMinorGridlines = False
						End With

						With oChart.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)

							.HasMajorGridlines = True
							.HasMinorGridlines = False

						End With

						If ranks(i).AxisTitles(3) <> "" Then
							' Only the bubble sizes are shown as data labels, without a legend
							' key. Every remaining optional argument is passed as Missing.
							oChart.Chart.ApplyDataLabels(Excel.XlDataLabelsType.xlDataLabelsShowBubbleSizes, False, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value)
						End If

						' If anything above throws, the catch below makes the same advance past
						' the chart area.
						iStartRow = iStartRow + 28

						If m_frmMain.ChkPrintPageBreaks.Checked Then
							oExcel.ActiveWindow.SelectedSheets.HPageBreaks.Add(oWSheet.Rows(iStartRow))
						End If

					Catch Except As Exception
						' The partly built chart is left in place and its error is discarded. The
						' next ranking still starts 28 rows below the chart's start.
						iStartRow = iChartRow + 28
					End Try
				Next
			Else
				oRange = oWSheet.Range("A7:I7")
				With oRange
					.HorizontalAlignment = Excel.Constants.xlLeft
					.Merge()
					.FormulaR1C1 = Language.DISPLAYTEXT("RankNoRank")
					.Font.Bold = True
					.Font.ColorIndex = 9
				End With
			End If
			' Rounded corners and a shadow are applied once to every drawing object on the sheet,
			' after all the charts exist.
			For i = 1 To oWSheet.DrawingObjects.Count
				oWSheet.DrawingObjects(i).RoundedCorners = True
				oWSheet.DrawingObjects(i).Shadow = True
			Next

		Else
			' Same message and format as the empty-ranking case, used here when GetRankingInfo
			' returns False.
			oRange = oWSheet.Range("A7:I7")
			With oRange
				.HorizontalAlignment = Excel.Constants.xlLeft
				.Merge()
				.FormulaR1C1 = Language.DISPLAYTEXT("RankNoRank")
				.Font.Bold = True
				.Font.ColorIndex = 9
			End With
		End If
		' Page-setup calls are wrapped so that a failure to set the footer or orientation does not
		' stop the report.
		Try
			oWSheet.PageSetup.CenterFooter = CType(Language.DISPLAYTEXT("Page"), String)
		Catch
		End Try

		' The report type is recorded as a custom string property, so the saved workbook carries
		' the "RankName" text under the "TurnRepType" key.
		oExcel.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, Office.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("RankName"))
		' Only the active window's gridlines are turned off. The sheet's cell borders are
		' unchanged.
		oExcel.ActiveWindow.DisplayGridlines = False

		Try
			oWSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
		Catch
		End Try
		' The file is named after the bundle number. Versions below 12 save as .xls in their
		' default format. Newer versions in compatibility mode save explicitly as xlExcel8 .xls.
		' All others save as .xlsx.
		If Bundled Then
			If Val(oExcel.Version) < 12 OrElse oExcel.ActiveWorkbook.Excel8CompatibilityMode Then
				If Val(oExcel.Version) < 12 Then
					oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
				Else
					oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
				End If
			Else
				oExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
			End If
			oExcel.ActiveWorkbook.Close()
			oExcel.Quit()
		Else
			' In the non-bundled case Excel stays open for the user. The references below are
			' still released, but the workbook remains in Excel.
			oExcel.Visible = True
		End If
		System.Windows.Forms.Cursor.Current = Cursors.Default
		m_frmMain.PBar.Value = 0

		'release COM objects
		ReleaseCOMObjects(oRange)
		ReleaseCOMObjects(oWSheet)
		' Each reference is released here after its last use, and the variables are cleared so no
		' stale COM wrapper is used afterward. The culture is restored last, matching the switch
		' made at the start.
		ReleaseCOMObjects(oExcel)
		ReleaseCOMObjects(oChart)
		ReleaseCOMObjects(oSeries)
		oExcel = Nothing
		oWSheet = Nothing
		oRange = Nothing
		oChart = Nothing


		If bChangedCulture Then
			RestoreCulture()
		End If

	End Sub

End Module
