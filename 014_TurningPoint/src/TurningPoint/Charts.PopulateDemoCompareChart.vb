Option Strict Off
Option Explicit On

Imports ChilkatDotNet
Imports System.Windows.Forms
Imports System.Linq
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Deployment

Imports QPData
Imports System.Data
Imports System.Management


Namespace TurningPoint
Partial Public Class Charts

    '****************************************************************************************************
    'This sub Populates the Data and formats the 
    'Demo/Compare 
    'Chart shape with values from the quiz
    '****************************************************************************************************
    Public Sub PopulateDemoCompareChart(ByRef oShape As Microsoft.Office.Interop.PowerPoint.Shape,
                            ByVal sTitle As String, ByVal sValues As String, ByVal NumberFormat As String, Optional ByVal bFirstTime As Boolean = False)

        Dim b_CultureSet As Boolean
        b_CultureSet = ControlModule.SetCulture

        Dim oChart As Microsoft.Office.Interop.Graph.Chart
        Dim pointcount As Double
        Dim SizeSeries As Integer
        Dim oDataSheet As Microsoft.Office.Interop.Graph.DataSheet
        Dim intSeries As Integer

        Try
            ' just building up the shape so we don't need to see it
            oShape.Visible = MsoTriState.msoFalse

            ' Get our chart object
            oChart = oShape.OLEFormat.Object

            ' The title is put on one line, since vertical tabs and line breaks would otherwise
            ' split the caption.
            sTitle = sTitle.Replace(vbVerticalTab, " ")
            sTitle = sTitle.Replace(Chr(13), " ")
            sTitle = sTitle.Replace(Chr(10), " ")
            sTitle = sTitle.Replace(vbCrLf, " ")
            ' Set the chart title
            If oChart.HasTitle Then
                ' Captions are capped at 100 characters. A 150-character title becomes its first
                ' 97 characters plus "...", which is exactly 100.
                If sTitle.Length <= 100 Then
                    oChart.ChartTitle.Caption = sTitle
                Else
                    sTitle = sTitle.Substring(0, 97) + "..."
                    oChart.ChartTitle.Caption = sTitle
                End If
            End If



            ' Only vertical tabs are replaced in the values. Tabs and line breaks stay because
            ' they split the pasted text into datasheet columns and rows.
            sValues = sValues.Replace(vbVerticalTab, " ")

            ' The value axis has to exist before its scale can be set.
            If oChart.HasAxis(Microsoft.Office.Interop.Graph.XlAxisType.xlValue) = False Then
                oChart.HasAxis(Microsoft.Office.Interop.Graph.XlAxisType.xlValue) = True
            End If

            ' The minimum and crossing point are set just below zero: one whole unit for the "0"
            ' format and a hundredth for other formats. The axis itself is then removed so it is
            ' not drawn.
            If NumberFormat = "0" Then
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).MinimumScale = -1
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).CrossesAt = -1
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).Delete()
            Else
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).MinimumScale = -0.01
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).CrossesAt = -0.01
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).Delete()
            End If



            ' Get our datasheet object
            oDataSheet = oChart.Application.DataSheet

            ' Clear out the datasheet
            oDataSheet.Cells.ClearContents()

            ' Get results values on the clipboard (we'll paste into the datasheet below)
            System.Windows.Forms.Clipboard.SetDataObject(sValues)

        Catch ex As Exception
            ' The error is shown, the culture is restored and the sub stops before the paste below.
            ControlModule.TPMessageBox(ex.ToString, "TurningPoint", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            If b_CultureSet = True Then
                RestoreCulture()
            End If
            Exit Sub
        End Try

        ' paste results values into datasheet
        oDataSheet.Cells(1, 1).paste()

        ' Only A1:J10 gets the number format. Data beyond ten rows or ten columns keeps its
        ' existing format.
        oDataSheet.Range("A1", "J10").NumberFormat = NumberFormat

        'Get our legend entry so we can force the font size and style
        Dim oLegendEntry As Microsoft.Office.Interop.Graph.LegendEntry

        ' If the user has specified custom chart pt colors, apply them.  Otherwise dont mess with
        ' what DemoComp originally set up
        If m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.UserDefined Then
            ' Colour indices are used one per legend entry, in order. The list needs at least as
            ' many entries as the legend has. Val turns a non-numeric entry into 0.
            Dim str() As String = m_oSettings.ChartColorIndices.Split(CChar(","))
            Dim nIndex As Integer = 0
            If oChart.HasLegend Then
                For Each oLegendEntry In oChart.Legend.LegendEntries()
                    oLegendEntry.LegendKey.Fill.ForeColor.SchemeColor = Val(str(nIndex))
                    nIndex = nIndex + 1
                Next oLegendEntry
            End If
            ReleaseCOMObjects(oLegendEntry)
        End If

        'Get the number of points we'll have to show in each series
        SizeSeries = oChart.SeriesCollection().Count

        'Default series labels to smaller font size if more than one series was charted
        Select Case bFirstTime
            ' Only the first population shows the readability warning. Later calls pick the same
            ' sizes without prompting.
            Case True
                If SizeSeries > 1 Then
                    'first show 8 point font
                    If (SizeSeries + (oChart.SeriesCollection(1).points.count)) > 14 Then
                        TPMessageBox(DISPLAYTEXT.Item("DemoComp-ReadabiltyWarning"), "TurningPoint 2008", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        pointcount = 8
                    ElseIf (SizeSeries + (oChart.SeriesCollection(1).points.count)) > 11 Then
                        TPMessageBox(DISPLAYTEXT.Item("DemoComp-ReadabiltyWarning"), "TurningPoint 2008", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        pointcount = 10
                    Else
                        pointcount = 14
                    End If
                Else
                    pointcount = 14
                End If
                'then show 14 point font
            Case False
                'then just use the predetermined point range based on number of series
                If SizeSeries > 1 Then
                    If (SizeSeries + (oChart.SeriesCollection(1).points.count)) > 14 Then
                        pointcount = 8
                    ElseIf (SizeSeries + (oChart.SeriesCollection(1).points.count)) > 11 Then
                        pointcount = 10
                    Else
                        pointcount = 14
                    End If
                Else
                    pointcount = 14
                End If
        End Select

        'Set data labels for the chart - Bold
        For intSeries = 1 To SizeSeries

            oChart.SeriesCollection(intSeries).hasdatalabels = True
            oChart.SeriesCollection(intSeries).datalabels.autoscalefont = True
            oChart.SeriesCollection(intSeries).datalabels.autotext = True
            ' The size is set after autoscale is switched on, so this value is the starting size.
            oChart.SeriesCollection(intSeries).datalabels.font.size = pointcount
            oChart.SeriesCollection(intSeries).datalabels.font.fontstyle = "Bold"

        Next

        'Format the legend entries if neccesary
        If oChart.HasLegend Then
            FormatLegEntryLength(oChart)
        End If

        ' in this one, number values aren't desired, only percents
        ' its all prformatted, so nothing to do here

        'Show the Chart
        oShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

        'Refresh the chart to prevent text overlapping problems:
        If Val(PPApp.Version) > 11 Then
            oChart.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End If
        oChart.Application.Update()
        ' The datasheet is updated and the Graph server quit before the references are released.
        ' Neither object is used after Quit.
        oChart.Application.Quit()
        ReleaseCOMObjects(oDataSheet)
        ReleaseCOMObjects(oChart)
        'Refresh the clipboard contents by clearing it
        System.Windows.Forms.Clipboard.SetDataObject("")

        ' bounce chart if we we're opening a saved presentation as required for PPT 2010
        If Val(PPApp.Version) > 11 Then
            ' The shape moves down a hundredth of a point and back, so its final position is
            ' unchanged.
            oShape.IncrementTop(0.01)
            oShape.IncrementTop(-0.01)
        End If

        ' Culture is restored only when SetCulture reported that this call changed it.
        If b_CultureSet = True Then
            RestoreCulture()
        End If

    End Sub

    '****************************************************************************************************
    'This sub Populates the Data and formats the 
    'Demo/Compare 2008
    'Chart shape with values from the quiz
    '****************************************************************************************************
    Public Sub PopulateDemoCompareChart2008(ByRef oShape As Microsoft.Office.Interop.PowerPoint.Shape,
                            ByVal sTitle As String, ByVal sValues As String, ByVal NumberFormat As String)

        Dim oChart As Microsoft.Office.Interop.Excel.Chart
        Dim SizeSeries As Integer
        Dim oWorkBook As Microsoft.Office.Interop.Excel.Workbook
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim intSeries As Integer

        Try



            ' The embedded object here is a workbook, and the chart is its active chart.
            oWorkBook = oShape.OLEFormat.Object
            oChart = oWorkBook.ActiveChart

            sTitle = sTitle.Replace(vbVerticalTab, " ")
            sTitle = sTitle.Replace(Chr(13), " ")
            sTitle = sTitle.Replace(Chr(10), " ")
            sTitle = sTitle.Replace(vbCrLf, " ")
            ' Set the chart title
            If oChart.HasTitle Then
                If sTitle.Length <= 100 Then
                    oChart.ChartTitle.Caption = sTitle
                Else
                    sTitle = sTitle.Substring(0, 97) + "..."
                    oChart.ChartTitle.Caption = sTitle
                End If
            End If

            oSheet = oWorkBook.Worksheets(1)
            oSheet.Cells.ClearContents()

        Catch ex As Exception
            ControlModule.TPMessageBox(ex.ToString, "TurningPoint", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try


        ' A1 is selected because Worksheet.Paste with no destination pastes at the selection.
        oSheet.Range("A1", "A1").Select()

        ' Get results values on the clipboard (we'll paste into the datasheet below)
        System.Windows.Forms.Clipboard.SetDataObject(sValues)

        ' Paste results values into the worksheet
        oSheet.Range("A1", "A1").Worksheet.Paste()

        oSheet.Range("A1", "J10").NumberFormat = NumberFormat

        'Get our legend entry so we can force the font size and style
        Dim oLegendEntry As Object

        If m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.UserDefined Then
            Dim str() As String = m_oSettings.ChartColorIndices.Split(CChar(","))
            Dim nIndex As Integer = 0
            ' No HasLegend check is made here, so this loop needs a legend.
            For Each oLegendEntry In oChart.Legend.LegendEntries()
                oLegendEntry.LegendKey.Fill.ForeColor.SchemeColor = Val(str(nIndex))
                nIndex = nIndex + 1
            Next oLegendEntry
            ReleaseCOMObjects(oLegendEntry)
        End If

        'Get the number of points we'll have to show in each series
        SizeSeries = oChart.SeriesCollection.Count

        For intSeries = 1 To SizeSeries
            oChart.SeriesCollection(intSeries).hasdatalabels = True
            oChart.SeriesCollection(intSeries).datalabels.numberformat = "@" 'this is text
            oChart.SeriesCollection(intSeries).datalabels.numberformat = "0%" 'this is percent in the string format
            oChart.SeriesCollection(intSeries).datalabels.autoscalefont = True
            oChart.SeriesCollection(intSeries).datalabels.autotext = True
        Next

        'Format the legend entries if neccesary
        FormatLegEntryLength2008(oShape, oChart)

        'Show the Chart
        oShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

        'Refresh the chart to prevent text overlapping problems:
        oChart.Refresh()
        ' The workbook is closed after the refresh so the redrawn chart is what stays on the
        ' slide.
        oWorkBook.Close()
        ReleaseCOMObjects(oSheet)
        ReleaseCOMObjects(oChart)

        ' Refresh the clipboard contents by clearing it
        System.Windows.Forms.Clipboard.SetDataObject("")

    End Sub


End Class
End Namespace
