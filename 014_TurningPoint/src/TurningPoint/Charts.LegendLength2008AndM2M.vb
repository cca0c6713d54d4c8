' Builds a hidden "TPChart" OLE chart on a PowerPoint slide, fills its data sheet with a fixed
' series of twelve values, styles it as a smoothed line chart, then moves it onto the slide and
' shows it. InsertM2M drives the MSGraph path through FormatM2M, and InsertM2M2008 drives the
' embedded Excel chart path through FormatM2M2008. Both format methods pass data in through the
' clipboard and then overwrite the clipboard with an empty string. FormatLegEntryLength2008
' shortens legend and category names on an Excel chart's first worksheet, with length limits
' chosen by chart type and legend position.
Imports System
Imports System.Text

Imports System.Windows.Forms

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports TTVisualComparer = TurningPoint.TTXmlComparer.TTVisualComparer


Namespace TurningPoint
Partial Public Class Charts


#Region "M2M Diagnostics not in DLL"


    ''' <summary>
    ''' Edits the source cells, not the legend itself, so the legend shows the shortened names. A
    ''' long name keeps its first characters and gains "...". Only ten name cells are read, A2:A11,
    ''' plus B1:K1 for stacked cylinder bars.
    ''' </summary>
    Sub FormatLegEntryLength2008(ByRef oShape As PowerPoint.Shape, ByRef oChart As Excel.Chart)


        ' The shape's OLE object is expected to be the chart's workbook, and the names are taken
        ' from its first worksheet.
        Dim objBook As Excel.Workbook = oShape.OLEFormat.Object
        Dim objSheetOverall As Excel.Worksheet = objBook.Worksheets(1)
        Dim Size As Integer = 1


        ' Sizes above 12 are lowered to 12, and smaller sizes are left as they are.
        If oChart.Legend.Font.Size > 12 Then
            oChart.Legend.Font.Size = 12
        End If

        ' If reading the legend position raises an exception, the catch sets it to bottom, so the
        ' branches below test a known position.
        Try
            If oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom Then

            End If
        Catch ex As Exception
            oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom
        End Try

        ' For pie and doughnut charts, a position outside the listed groups leaves every name
        ' unchanged.
        If oChart.ChartType = Excel.XlChartType.xl3DPieExploded Or oChart.ChartType = Excel.XlChartType.xl3DPie Then
            If oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom Or _
                oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop Then


                ' limit to only 10 entries...
                For Each objCell As Excel.Range In objSheetOverall.Range("A2:A11")
                    Dim OldText As String = CStr(objCell.Value)
                    If OldText IsNot Nothing Then
                        ' With a limit of 20, a 25-character name becomes its first 18 characters
                        ' plus "...", which is 21 characters. Names of 20 or fewer characters are
                        ' kept exactly as they are.
                        If OldText.Length > 20 Then
                            Dim NewText As String = Microsoft.VisualBasic.Left(OldText, 18)
                            NewText &= "..."
                            ' Vertical tabs become spaces only in names that were cut, so a short
                            ' name keeps any vertical tab it has.
                            NewText = NewText.Replace(vbVerticalTab, " ")
                            objCell.Value = NewText
                            NewText = ""
                        End If

                    End If
                Next

            ElseIf oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner Or _
                oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft Or _
                oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight Then
                'truncate all names to 15 char, add "..."

                For Each objCell As Excel.Range In objSheetOverall.Range("A2:A11")
                    Dim OldText As String = CStr(objCell.Value)
                    If OldText IsNot Nothing Then
                        If OldText.Length > 15 Then
                            ' Side legends get a tighter limit: a 16-character name becomes 13
                            ' characters plus "...", which is 16 characters.
                            Dim NewText As String = Microsoft.VisualBasic.Left(OldText, 13)
                            NewText &= "..."
                            NewText = NewText.Replace(vbVerticalTab, " ")
                            objCell.Value = NewText
                            NewText = ""
                        End If

                    End If

                Next

            End If
        ElseIf oChart.ChartType = Excel.XlChartType.xlDoughnut Then

            ' Doughnut charts use the 13/11 limit for every listed legend position.
            If oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom Or _
               oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionTop Then


                ' limit to only 10 entries...
                For Each objCell As Excel.Range In objSheetOverall.Range("A2:A11")
                    Dim OldText As String = CStr(objCell.Value)
                    If OldText IsNot Nothing Then
                        If OldText.Length > 13 Then
                            Dim NewText As String = Microsoft.VisualBasic.Left(OldText, 11)
                            NewText &= "..."
                            NewText = NewText.Replace(vbVerticalTab, " ")
                            objCell.Value = NewText
                            NewText = ""
                        End If

                    End If
                Next

            ElseIf oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionCorner Or _
                oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionLeft Or _
                oChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionRight Then

                For Each objCell As Excel.Range In objSheetOverall.Range("A2:A11")
                    Dim OldText As String = CStr(objCell.Value)
                    If OldText IsNot Nothing Then
                        If OldText.Length > 13 Then
                            Dim NewText As String = Microsoft.VisualBasic.Left(OldText, 11)
                            NewText &= "..."
                            NewText = NewText.Replace(vbVerticalTab, " ")
                            objCell.Value = NewText
                            NewText = ""
                        End If

                    End If
                Next


            End If
        ElseIf oChart.ChartType = Excel.XlChartType.xlCylinderBarStacked Then
            ' Stacked cylinder bars shorten both the row names in A2:A11 (limit 20) and the column
            ' headers in B1:K1 (limit 13).
            For Each objCell As Excel.Range In objSheetOverall.Range("A2:A11")
                Dim OldText As String = CStr(objCell.Value)
                If OldText IsNot Nothing Then
                    If OldText.Length > 20 Then
                        Dim NewText As String = Microsoft.VisualBasic.Left(OldText, 18)
                        NewText &= "..."
                        NewText = NewText.Replace(vbVerticalTab, " ")
                        objCell.Value = NewText
                        NewText = ""
                    End If
                End If
            Next

            For Each objCell As Excel.Range In objSheetOverall.Range("B1:K1")
                Dim OldText As String = CStr(objCell.Value)
                If OldText IsNot Nothing Then
                    If OldText.Length > 13 Then
                        Dim NewText As String = Microsoft.VisualBasic.Left(OldText, 11)
                        NewText &= "..."
                        NewText = NewText.Replace(vbVerticalTab, " ")
                        objCell.Value = NewText
                        NewText = ""
                    End If
                End If
            Next

        Else
            ' Every other chart type shortens only A2:A11, with the 13/11 limit.
            For Each objCell As Excel.Range In objSheetOverall.Range("A2:A11")
                Dim OldText As String = CStr(objCell.Value)
                If OldText IsNot Nothing Then
                    If OldText.Length > 13 Then
                        Dim NewText As String = Microsoft.VisualBasic.Left(OldText, 11)
                        NewText &= "..."
                        NewText = NewText.Replace(vbVerticalTab, " ")
                        objCell.Value = NewText
                        NewText = ""
                    End If
                End If
            Next

        End If

    End Sub


#End Region


    ''' <summary>
    ''' The ChartType argument is not read. The chart's look comes entirely from FormatM2M.
    ''' </summary>
    Sub InsertM2M(ByRef CurSlide As PowerPoint.Slide, ByRef ChartType As TPChartType)

        ' RestoreCulture runs at the end only when SetCulture reports that it changed the culture.
        Dim bCultureChanged As Boolean = SetCulture()

        ' Set Left to width of current slide, so it's off to the right.
        ' PPT won't do this and I haven't found a way to animate it.

        Dim TPChart As PowerPoint.Shape = CurSlide.Shapes.AddOLEObject(PPApp.ActivePresentation.PageSetup.SlideWidth + 500, 100, PPApp.ActivePresentation.PageSetup.SlideWidth - 10, PPApp.ActivePresentation.PageSetup.SlideHeight - 100, "MSGraph.Chart", "", False)
        ' The chart is placed 500 points past the slide's right edge and hidden while it is built,
        ' then moved and shown once formatting is done.
        TPChart.Visible = MsoTriState.msoFalse
        TPChart.Name = "TPChart"

        ' FormatM2M works on this Graph.Chart and reaches the data sheet through its Application.
        Dim AppChart As Graph.Chart = CType(TPChart.OLEFormat.Object, Graph.Chart)

        FormatM2M(CurSlide, AppChart)

        ' Everytime you use ChartApplication, you need to close it.
        AppChart.Application.Update()
        ' Update pushes the data-sheet edits into the embedded object before the Graph application
        ' is closed.
        AppChart.Application.Quit()

        ' Move the chart to left of slide and make it visible
        TPChart.Left = 5
        TPChart.Visible = MsoTriState.msoTrue

        ' Release the charts object
        ReleaseCOMObjects(AppChart)

        ' Pairs with the SetCulture call at the start, so the culture is put back on every normal
        ' exit.
        If bCultureChanged Then RestoreCulture()

    End Sub

    ''' <summary>
    ''' Unlike InsertM2M, this places the Excel chart at the top left from the start and does not
    ''' change the culture.
    ''' </summary>
    Sub InsertM2M2008(ByRef CurSlide As PowerPoint.Slide, ByRef ChartType As TPChartType)
        Dim TPChart As PowerPoint.Shape
        ' The name "TPChart" must be set before FormatM2M2008 runs, because that method looks up
        ' the workbook by this shape name.
        TPChart = CurSlide.Shapes.AddOLEObject(0, 100, PPApp.ActivePresentation.PageSetup.SlideWidth, PPApp.ActivePresentation.PageSetup.SlideHeight - 100, "Excel.chart", "", False)
        TPChart.Name = "TPChart"
        'Get the chart object
        Dim objBook As Excel.Workbook = TPChart.OLEFormat.Object
        ' The workbook's active chart is the one styled and refreshed below.
        Dim CurChart As Excel.Chart = objBook.ActiveChart


        FormatM2M2008(CurSlide, CurChart)

        ' Refresh redraws the chart after the source range and styles have been set.
        CurChart.Refresh()

        TPChart.Left = 5
        TPChart.Visible = MsoTriState.msoTrue

        ' The chart is released before the workbook that owns it.
        ReleaseCOMObjects(CurChart)
        ReleaseCOMObjects(objBook)

    End Sub


    ''' <summary>
    ''' Clears the Graph data sheet, writes the "Overall" label and a "0" header, pastes twelve
    ''' fixed values and styles the chart. It changes the culture on its own too, separately from
    ''' its caller.
    ''' </summary>
    Private Sub FormatM2M(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart)

        Dim bCultureChanged As Boolean = SetCulture()

        ' All data reaches the chart through this sheet, so clearing it first removes anything
        ' left from earlier content.
        Dim objSheetOverall As Graph.DataSheet = CurChart.Application.DataSheet

        'reset the cells just in case
        objSheetOverall.Cells.ClearContents()

        'add the column data
        Try
            ' Add overall 
            If Val(PPApp.Version) > 9 Then
                'y-axis title - TopLeft Box
                objSheetOverall.Range("01").value = "Overall"
            Else
                ' The cell addressing depends on the PowerPoint version number: above 9 uses Range
                ' strings, otherwise Cells with row and column.
                objSheetOverall.Cells("2", "1").value = "Overall"
            End If

        Catch
        End Try


        'add the row data
        Try
            If Val(PPApp.Version) > 9 Then
                objSheetOverall.Range("A0").value = "0"
            Else
                objSheetOverall.Cells("1", "2").value = "0"

            End If

        Catch
        End Try

        ' The values are joined with tabs, so one paste fills a single row of twelve cells
        ' starting at A1.
        Dim CSVString As String
        Dim ClipboardSet As Boolean = False
        Try
            'please excuse the ugly hardcoding, this two dimensional array contained
            'the data 0-5, each value repeated as many times as 
            'necessary.  Then the array was converted into a string, with tab (ASCII 9)
            'in between each value and each row (data broken down to first column, second 
            'column and so forth. Finally, we got to just write that string in here

            CSVString = "5" & vbTab & "3" & vbTab & "4" & vbTab & "2" & vbTab & "5" & vbTab & "4.5" & vbTab & "5" & vbTab & "4" _
                         & vbTab & "1" & vbTab & "3" & vbTab & "4" & vbTab & "4"

            ' The clipboard is only a carrier for the data. If setting it fails, the paste below
            ' is skipped and the sheet keeps only its labels.
            Clipboard.SetDataObject(CSVString)
            ClipboardSet = True

        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
        End Try

        ' Pasting at A1 spreads the tab-separated values to the right from that cell.
        If ClipboardSet Then objSheetOverall.Range("A1", "A1").Paste()

        With CurChart
            'Chart type/feel/labels
            CurChart.ChartType = Graph.XlChartType.xlLine
            CurChart.HasLegend = False
            ' The numeric constants are the same ones FormatM2M2008 uses for its borders, tick
            ' marks and tick labels.
            CurChart.PlotArea.Border.LineStyle = -4142
            ' These series collections contain arrays which Word moans about
            'if you set them by name, so use numbers instead
            .SeriesCollection(1).Smooth = True
            .SeriesCollection(1).Border.Weight = 4
            .Axes(Graph.XlAxisType.xlCategory).MajorTickMark = -4142
            .Axes(Graph.XlAxisType.xlCategory).MinorTickMark = -4142
            .Axes(Graph.XlAxisType.xlCategory).TickLabelPosition = -4142
            .Axes(Graph.XlAxisType.xlCategory).HasTitle = True
            .Axes(Graph.XlAxisType.xlCategory).AxisTitle.Text = DISPLAYTEXT("Charts-Duration") & " 0 " & DISPLAYTEXT("Charts-Seconds")
            ' y-axis
            With CurChart.Axes(Graph.XlAxisType.xlValue)
                .Border.LineStyle = -4142
                .HasMinorGridlines = False
                .HasMajorGridlines = True
                .MinimumScale = 1
                ' The data runs from 1 to 5, so a scale from 1 to 5.2 leaves a small margin above
                ' the top value. The category axis crosses at 1.
                .MaximumScale = 5.2
                .MajorUnit = 1
                .MinorUnit = 0.5
                .CrossesAt = 1
            End With
        End With

        ' Clear buffer
        Try
            ' Puts an empty string on the clipboard, so the pasted values do not stay there after
            ' the method ends.
            Clipboard.SetDataObject("")
        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
        End Try

        ' Restores only if this method's own SetCulture changed the culture.
        If bCultureChanged Then RestoreCulture()

    End Sub


    ''' <summary>
    ''' This is the Excel counterpart of FormatM2M. It writes a column instead of a row and binds
    ''' the chart to that range with SetSourceData.
    ''' </summary>
    Private Sub FormatM2M2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart)

        ' The workbook is found through the shape named "TPChart", so this relies on InsertM2M2008
        ' naming the shape first.
        Dim objBook As Excel.Workbook = CurSlide.Shapes("TPChart").OLEFormat.Object
        Dim objSheetOverall As Excel.Worksheet = objBook.Worksheets(1)

        objSheetOverall.Cells.ClearContents()

        Dim CSVString As String

        'add the column data
        Try
            ' B1 is the series header. A1 is left empty after ClearContents.
            objSheetOverall.Cells.Range("B1", System.Reflection.Missing.Value).value = "Overall"
            'please excuse the ugly hardcoding, this two dimensional array contained
            'the data 0-5, each value repeated as many times as 
            'necessary.  Then the array was converted into a string, with tab (ASCII 9)
            'in between each value and each row (data broken down to first column, second 
            'column and so forth. Finally, we got to just write that string in here


            ' Returns, not tabs, separate the values.
            CSVString = "5" & vbCr & "3" & vbCr & "4" & vbCr & "2" & vbCr & "5" & vbCr & "4.5" & vbCr & "5" & vbCr & "4" _
                     & vbCr & "1" & vbCr & "3" & vbCr & "4" & vbCr & "4"

            ' Carriage returns make Excel paste the values down one column, filling B2 through
            ' B13.
            Clipboard.SetDataObject(CSVString)
            objSheetOverall.Paste(objSheetOverall.Range("B2"))
            ' A1:B13 is 13 rows: the header row plus the twelve pasted values. If any step in this
            ' Try fails, the catch only logs the error and styling still goes ahead.
            CurChart.SetSourceData(Source:=objSheetOverall.Range("A1:B13"))
        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
        End Try

        ' The styling matches FormatM2M, except that each axis is addressed with the primary axis
        ' group.
        With CurChart
            'Chart type/feel/labels
            CurChart.ChartType = Excel.XlChartType.xlLine
            CurChart.HasLegend = False
            CurChart.PlotArea.Border.LineStyle = -4142
            ' These series collections contain arrays which Word moans about
            'if you set them by name, so use numbers instead
            .SeriesCollection(1).Smooth = True
            .SeriesCollection(1).Border.Weight = 4
            .Axes(Excel.XlAxisType.xlCategory, _
                 Excel.XlAxisGroup.xlPrimary).MajorTickMark = -4142
            .Axes(Excel.XlAxisType.xlCategory, _
                  Excel.XlAxisGroup.xlPrimary).MinorTickMark = -4142
            .Axes(Excel.XlAxisType.xlCategory, _
                  Excel.XlAxisGroup.xlPrimary).TickLabelPosition = -4142
            .Axes(Excel.XlAxisType.xlCategory, _
                       Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, _
                       Excel.XlAxisGroup.xlPrimary).AxisTitle.Text = _
                       DISPLAYTEXT("Charts-Duration") & " 0 " & DISPLAYTEXT("Charts-Seconds")
            ' y-axis
            With CurChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                .Border.LineStyle = -4142
                .HasMinorGridlines = False
                .HasMajorGridlines = True
                ' The value axis has the same 1 to 5.2 range and 1/0.5 units as the MSGraph
                ' version, so both paths give the same scale.
                .MinimumScale = 1
                .MaximumScale = 5.2
                .MajorUnit = 1
                .MinorUnit = 0.5
                .CrossesAt = 1
            End With
        End With

        ' Clear buffer
        Try
            ' Puts an empty string on the clipboard here as well, after the data has been pasted.
            Clipboard.SetDataObject("")
        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
        End Try

        ' Activating and refreshing make the embedded chart show the new data and styles before
        ' InsertM2M2008 refreshes it again.
        CurChart.Activate()
        CurChart.Refresh()

    End Sub


End Class
End Namespace
