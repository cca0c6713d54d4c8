' Fills a Microsoft Graph chart embedded in a PowerPoint shape with comparative-link results,
' which arrive as tab- and carriage-return-separated text. The shape is hidden while the title,
' value axis and datasheet are reset. The text then goes onto the clipboard and is pasted into the
' datasheet, after which colours and data labels are reapplied and the shape is shown again. The
' culture change from ControlModule.SetCulture is undone at the end, or in the catch path if setup
' fails. The constructor sets up a 200 ms update timer and leaves it disabled.
Imports TurningPoint.Core
Imports QPData
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core

Namespace TurningPoint
Partial Public Class Charts
    Inherits System.Object

#Region " Enumerations "

    ''' <summary>
    ''' Members without an explicit value take the previous value plus one, so Pie is 1, RnkBubble
    ''' is 22 and TwoDColumn through TwoDBar are 51 to 56.
    ''' </summary>
    Public Enum TPChartType
        Vertical = 0
        Pie
        DisPie
        Horizontal
        Offset
        RnkXOnly = 21
        RnkBubble
        MMLine = 8
        Doughnut = 9
        Update = -1
        StackedHorizontal = 10
        ThreeDColumn = 50
        TwoDColumn
        ThreeDPie
        TwoDPie
        ThreeDDoughnut
        TwoDDoughnut
        TwoDBar
    End Enum

#End Region ' Enumerations

#Region " Declarations "

    Private m_bUpdate As Boolean = False
    Private firstTime As Boolean = True
    Public WithEvents tmrGraphUpdate As New System.Windows.Forms.Timer
#End Region

#Region " Functions "

    Public Sub PopulateComparativeLinkChart(ByRef oShape As PowerPoint.Shape, ByVal sTitle As String, ByVal sValues As String, ByVal NumberFormat As String, Optional ByVal bFirstTime As Boolean = False)
        ' Returns before SetCulture is called, so an empty input needs no culture restore.
        If sValues Is Nothing = True Or sValues = "" Then Return
        ' The returned flag records whether the culture was changed, and it decides below whether
        ' RestoreCulture runs.
        Dim bIntSeparator As Boolean = ControlModule.SetCulture
        Dim oChart As Microsoft.Office.Interop.Graph.Chart = Nothing
        Dim oDataSheet As Microsoft.Office.Interop.Graph.DataSheet = Nothing

        Try
            oShape.Visible = Office.MsoTriState.msoFalse
            oChart = oShape.OLEFormat.Object
            If sTitle <> "" Then
                sTitle = sTitle.Replace(Chr(11), " ") ' convert vertical tabs to normal spaces for long line breaks
                sTitle = sTitle.Replace(Chr(13), " ") ' convert carriage returns to normal spaces for line breaks
                sTitle = sTitle.Replace(Chr(10), " ") ' convert new lines to normal spaces for line breaks
                sTitle = sTitle.Replace(Chr(13) + Chr(10), " ") ' convert carriage return and new lines to normal spaces for line breaks
                If oChart.HasTitle = True Then
                    ' Longer titles are cut to 97 characters plus "...", so the caption never
                    ' exceeds 100 characters.
                    If sTitle.Length <= 100 Then
                        oChart.ChartTitle.Caption = sTitle
                    Else
                        sTitle = sTitle.Substring(0, 97) & "..."
                        oChart.ChartTitle.Caption = sTitle
                    End If
                End If
            Else
                ' Without a given title, the localized default text is used.
                sTitle = DISPLAYTEXT("Compare-CompSlide")
                If oChart.HasTitle = True Then oChart.ChartTitle.Caption = sTitle
            End If
            If oChart.HasAxis(Microsoft.Office.Interop.Graph.XlAxisType.xlValue) = False Then
                oChart.HasAxis(Microsoft.Office.Interop.Graph.XlAxisType.xlValue) = True
            End If
            ' For whole-number data, the minimum is scaled to the largest value; for example, a
            ' maximum of 40 sets the minimum and the crossing point to -0.4. The axis is then
            ' deleted, so only the scale setting remains.
            If NumberFormat = "0" Then
                Dim asValues() As String = Split(sValues, Chr(13))
                Dim sValuesMax() As String
                Dim i As Integer
                Dim j As Integer
                Dim iMax As Integer = 0
                ' Starts at index 1 in both loops, which skips the header row and the first column
                ' of row labels; non-numeric cells are ignored.
                For i = 1 To asValues.Length - 1
                    sValuesMax = Split(asValues(i), Chr(9))
                    For j = 1 To sValuesMax.Length - 1
                        If IsNumeric(sValuesMax(j)) Then
                            If CInt(sValuesMax(j)) > iMax Then iMax = CInt(sValuesMax(j))
                        End If
                    Next
                Next
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).MinimumScale = -0.01 * iMax
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).CrossesAt = -0.01 * iMax
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).Delete()
            Else
                ' For other formats, a fixed offset of -0.01 is used.
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).MinimumScale = -0.01
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).CrossesAt = -0.01
                oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).Delete()
            End If

            sValues = sValues.Replace(Chr(11), " ") ' convert vertical tabs to normal spaces for long line breaks
            oDataSheet = oChart.Application.DataSheet
            oDataSheet.Cells.ClearContents()
            ' The text is passed through the clipboard so the paste into cell A1 below can fill
            ' rows and columns from the tab and line separators.
            Clipboard.SetDataObject(sValues)

        Catch ex As Exception
            ' On failure, the shape is made visible again and the culture is restored before
            ' returning, without touching the datasheet.
            oShape.Visible = Office.MsoTriState.msoTrue
            If bIntSeparator Then ControlModule.RestoreCulture()
            Return
        End Try

        oDataSheet.Cells(1, 1).paste()

        ' The number format is applied to the block A1:J10.
        oDataSheet.Range("A1", "J10").NumberFormat = NumberFormat

        'Reset the colours because paste special overrides some chart settings
        If ControlModule.m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.UserDefined Then
            ' The i-th comma-separated colour index is applied to the i-th legend entry, in legend
            ' order.
            Dim asCXString() As String = ControlModule.m_oSettings.ChartColorIndices.Split(",")
            Dim oSerieEntry As Microsoft.Office.Interop.Graph.LegendEntry = Nothing
            Dim i As Integer = 0
            If oChart.HasLegend Then
                For Each oSerieEntry In oChart.Legend.LegendEntries
                    oSerieEntry.LegendKey.Fill.ForeColor.SchemeColor = CInt(Val(asCXString(i)))
                    i += 1
                Next
            End If
            ControlModule.ReleaseCOMObjects(oSerieEntry)
        End If

        Dim iSeries As Integer
        iSeries = oChart.SeriesCollection.Count()
        Dim dSize As Double
        ' The font size drops as series count plus the first series' point count grows; for
        ' example, 3 series with 10 points gives 13, which selects size 10.
        If iSeries > 1 Then
            If iSeries + oChart.SeriesCollection(1).points.count > 14 Then
                dSize = 8
            ElseIf iSeries + oChart.SeriesCollection(1).points.count > 11 Then
                dSize = 10
            Else
                dSize = 14
            End If
        Else
            dSize = 14
        End If
        For i As Integer = 1 To iSeries
            oChart.SeriesCollection(i).hasdatalabels = True
            oChart.SeriesCollection(i).datalabels.autoscalefont = True
            oChart.SeriesCollection(i).datalabels.autotext = True
            oChart.SeriesCollection(i).datalabels.font.size = dSize
            oChart.SeriesCollection(i).datalabels.font.fontstyle = "Bold"
        Next

        oShape.Visible = Office.MsoTriState.msoTrue

        'Reposition etc
        If Val(PPApp.Version) > 11 Then
            oChart.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End If
        ' The Graph application is updated before Quit, so the pasted data is kept in the embedded
        ' object.
        oChart.Application.Update()
        oChart.Application.Quit()

        ReleaseCOMObjects(oDataSheet)
        ReleaseCOMObjects(oChart)

        ' Clears the clipboard text used for the paste.
        Clipboard.SetDataObject("")

        If Val(PPApp.Version) > 11 Then
            ' Moves the shape down and back by the same amount, so its net position is unchanged.
            oShape.IncrementTop(0.01)
            oShape.IncrementTop(-0.01)
        End If

        If bIntSeparator Then ControlModule.RestoreCulture()
    End Sub

#End Region ' Functions

    ''' <summary>
    ''' The timer is created with the field and starts disabled here, with a 200 ms interval.
    ''' </summary>
    Public Sub New()
        tmrGraphUpdate.Enabled = False
        tmrGraphUpdate.Interval = 200
    End Sub

End Class

End Namespace
