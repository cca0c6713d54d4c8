' Fills a demographic compare chart embedded in a PowerPoint shape from delimited text. The
' shape's OLE object is taken as a workbook, the title is cleaned and cut, and the first worksheet
' is cleared. The values then go onto the clipboard and are pasted at A1. Legend keys and data
' labels are styled, entry lengths adjusted, and the chart refreshed before the workbook closes.
' The clipboard carries the values between SetDataObject and Paste, and is reset at the end.
Imports Microsoft.Office.Interop
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports System.Drawing.Color
Imports System.Windows.forms
Imports System.Runtime.InteropServices

Namespace TurningPoint
Partial Public Class Charts2008

#Region "Variables"

    ''' <summary>
    ''' Values are set explicitly rather than in sequence: 5 to 7 and 11 to 20 are skipped, and
    ''' Update is the only negative one.
    ''' </summary>
    Public Enum TPChartType
        Vertical = 0
        Pie = 1
        DisPie = 2
        Horizontal = 3
        Offset = 4
        RnkXOnly = 21
        RnkBubble = 22
        MMLine = 8
        Doughnut = 9
        Update = -1
        StackedHorizontal = 10
    End Enum

#End Region

#Region "Compare chart using the excel worksheet from graph arena's demographics slide"
    ''' <summary>
    ''' Sets the chart title (when the chart has one), pastes sValues into the first worksheet from
    ''' A1, formats them, applies legend colours and percentage labels, then refreshes and shows the
    ''' chart.
    ''' </summary>
    Public Sub PopulateDemoCompareChart(ByRef oShape As PowerPoint.Shape, ByVal sTitle As String, ByVal sValues As String, ByVal NumberFormat As String)
        'For demographic audience compare slides
        Dim oChart As Excel.Chart
        Dim iSeries As Integer
        Dim oWB As Excel.Workbook
        Dim oWS As Excel.Worksheet

        'Try to activate the chart, populate the title and response values
        Try
            oWB = oShape.OLEFormat.Object
            oChart = oWB.ActiveChart
            ' Vertical tab, carriage return and line feed become spaces so the caption stays on
            ' one line.
            sTitle = sTitle.Replace(Chr(11), " ")
            sTitle = sTitle.Replace(Chr(13), " ")
            sTitle = sTitle.Replace(Chr(10), " ")
            sTitle = sTitle.Replace(vbCrLf, " ")
            If oChart.HasTitle Then
                If sTitle.Length <= 100 Then
                    oChart.ChartTitle.Caption = sTitle
                Else
                    ' A 150-character title becomes its first 97 characters plus "...", exactly
                    ' 100.
                    sTitle = sTitle.Substring(0, 97) & "..."
                    oChart.ChartTitle.Caption = sTitle
                End If
            End If
            oWS = CType(oWB.Worksheets.Item(1), Excel.Worksheet)
            oWS.Cells.ClearContents()
        Catch ex As Exception
            ' Any failure while opening or clearing shows the exception text and ends the sub
            ' before anything is pasted.
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try

        ' The paste lands at the selected cell, so A1 is selected first.
        oWS.Range("A1", "A1").Select()
        System.Windows.Forms.Clipboard.SetDataObject(sValues)
        oWS.Range("A1", "A1").Worksheet.Paste()
        'Set the number format
        oWS.Range("A1", "J10").NumberFormat = NumberFormat

        If ControlModule.m_oSettings.PresentationSettings.CHARTCOLORS = TPPresentationSettings.TPChartColors.UserDefined Then
            Dim strLegendKeyColorsFullArray() As String = ControlModule.m_oSettings.ChartColorIndices.Split(",")
            Dim oLegendEntry As Object = Nothing
            Dim iIndex As Integer = 0
            'Copy the user defined chart color settings to the legend keys
            For Each oLegendEntry In oChart.Legend.LegendEntries
                ' The n-th legend entry takes the n-th comma-separated colour index; Val turns
                ' non-numeric text into 0.
                oLegendEntry.LegendKey.Fill.ForeColor.SchemeColor = Val(strLegendKeyColorsFullArray(iIndex))
                iIndex = iIndex + 1
            Next
            ControlModule.ReleaseCOMObjects(oLegendEntry)
        End If
        iSeries = oChart.SeriesCollection().Count
        ' SeriesCollection is 1-based.
        For i As Integer = 1 To iSeries
            oChart.SeriesCollection(i).hasdatalabels = True
            oChart.SeriesCollection(i).datalabels.numberformat = "@"
            ' The last format set wins, so a value of 0.25 shows as 25%.
            oChart.SeriesCollection(i).datalabels.numberformat = "0%"
            oChart.SeriesCollection(i).datalabels.autoscalefont = True
            oChart.SeriesCollection(i).datalabels.autotext = True
        Next

        FormatLegEntryLength(oShape, oChart)

        oShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
        oChart.Refresh()
        ' The workbook closes only after Refresh, so the refreshed chart is what the slide keeps.
        oWB.Close()
        ControlModule.ReleaseCOMObjects(oWS)
        ControlModule.ReleaseCOMObjects(oChart)
        System.Windows.Forms.Clipboard.SetDataObject("")
    End Sub
#End Region
End Class
End Namespace
