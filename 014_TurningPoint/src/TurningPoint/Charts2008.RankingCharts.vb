' Fills and formats the embedded Excel ranking chart on a PowerPoint slide from the ranking group
' that the slide's tags name. PopulateRankingChart finds the group from the RankId tag and copies
' the axis titles into that group. It picks an X-only, X-Y or three-value layout from which titles
' are empty, writes the items as tab-separated text to the chart's first worksheet through the
' clipboard, then sets data labels on every series. Slide tags carry state between calls:
' BubbleIndex remembers where the next rotating subset starts, and
' BubbleNameVisible/BubbleSizeVisible hold the label mode that the toggle path cycles. The two
' Format routines apply a 3D column style or a bubble style to a chart passed in.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices

Namespace TurningPoint
Partial Public Class Charts2008

#Region "Original 2007"

    ''' <summary>
    ''' Styles a single-value ranking as a 3D column chart with the legend at the bottom and an
    ''' empty title; -4142 is Excel's xlNone value, so the category axis shows neither tick marks
    ''' nor tick labels and items are told apart by the legend.
    ''' </summary>
    Private Sub FormatRnkXOnly(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart)

        With CurChart

            .ChartArea.ClearFormats()
            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
            .ChartType = Excel.XlChartType.xl3DColumn
            .Rotation = 50
            .Elevation = 15
            .RightAngleAxes = True
            .GapDepth = 0

            .Walls.Border.Weight = 1

            .HasLegend = True
            .HasTitle = True

            With .Legend
                .Font.Size = 12
                .Position = Excel.XlLegendPosition.xlLegendPositionBottom
            End With

            With .ChartTitle
                .Font.Size = 24
                .Text = ""
            End With

            With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                .MajorTickMark = -4142
                .TickLabelPosition = -4142
            End With

            With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                .HasMajorGridlines = True
                .TickLabels.Font.size = 18
            End With

        End With

    End Sub

    ''' <summary>
    ''' Styles a chart as 3D bubbles with a continuous plot-area border and cross tick marks on both
    ''' axes, with tick labels placed at the low end so they stay outside the plot when the axes
    ''' cross inside it.
    ''' </summary>
    Private Sub FormatRnkXY(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart)

        With CurChart

            .ChartArea.ClearFormats()
            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
            .ChartType = Excel.XlChartType.xlBubble3DEffect

            .PlotArea.Border.LineStyle = 1

            With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                .MajorTickMark = Excel.XlTickMark.xlTickMarkCross
                .MinorTickMark = Excel.XlTickMark.xlTickMarkCross
                .TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionLow
                .CrossesAt = 5 'This means that it will cross the y axis at point 5, but at the same time 5 is the maximum on that axis so it will display as an external arrow
            End With

            With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                .MajorTickMark = Excel.XlTickMark.xlTickMarkCross
                .MinorTickMark = Excel.XlTickMark.xlTickMarkCross
                .TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionLow
                .CrossesAt = 5 'This means that it will cross the y axis at point 5, but at the same time 5 is the maximum on that axis so it will display as an external arrow
            End With

        End With

    End Sub
    'ToggleLabels switches between showing the name and/or value of bubbles
    Public Function PopulateRankingChart(ByRef CurSlide As PowerPoint.Slide, ByVal Original As Boolean, Optional ByVal ToggleLabels As Boolean = False) As Integer

        Dim bName As Boolean
        Dim bValue As Boolean
        Dim bDataLabels As Boolean

        Dim bXAxisOnly As Boolean
        Dim bXYAxis As Boolean
        Dim bZAxis As Boolean

        Dim lCount As Integer
        Dim lLastData As Integer = 0
        Dim lGroupCount As Integer
        Dim lBubid As Integer

        Dim CurChart As Excel.Chart
        Dim s As String
        Dim sTemp As String
        Dim sHead As String
        Dim lSpace As Integer
        Dim lSpaceCount As Integer
        Dim lGroupId As Integer
        Dim sSplit() As String
        ' Set when the second RankId part is "2"; it turns on the quadrant scaling of both axes
        ' further down.
        Dim bLineText As Boolean = False
        Dim lTempScale As Integer

        Dim aTitles() As String
        Dim oSeries As Excel.Series

        Dim bNameTemp As Boolean
        Dim bValueTemp As Boolean
        Dim bDataLabelsTemp As Boolean
        Dim bFirstSeries As Boolean

        'get rank chart and check rank to populate
        If CurSlide.Tags("RankId") <> "" Then

            ' RankId holds the group key and a mode separated by DEL1; a missing tag, a missing
            ' second part or an unknown key returns -1 before any chart is touched.
            sSplit = Split(CurSlide.Tags("RankId"), m_oSettings.DEL1)
            If sSplit.Length > 1 Then
                lGroupId = Array.IndexOf(m_oData.m_oRanking.GroupIndex, sSplit(0))
                If sSplit(1) = "2" Then bLineText = True
                If lGroupId = -1 Then Return -1
            Else
                Return -1
            End If

        Else
            Return -1
        End If

        Try
            ' The chart lives in the OLE workbook of the shape named TPChart; a slide without that
            ' shape, or one whose object is not a workbook, returns -1.
            CurChart = CType(CurSlide.Shapes("TPChart").OLEFormat.Object, Excel.Workbook).ActiveChart
        Catch ex As Exception
            Return -1
        End Try

        aTitles = New String() {CurSlide.Tags("XTitle"), CurSlide.Tags("YTitle"), CurSlide.Tags("ZTitle")}
        ' The slide's titles overwrite the group's titles on every call, so the slide tags decide
        ' them.
        m_oData.m_oRanking.Group(lGroupId).XTitle = aTitles(0)
        m_oData.m_oRanking.Group(lGroupId).YTitle = aTitles(1)
        m_oData.m_oRanking.Group(lGroupId).ZTitle = aTitles(2)

        ' Empty Y and Z titles mean one value per item (X only); an empty Z alone means X-Y
        ' bubbles of equal size; otherwise Z gives each bubble's size.
        If aTitles(1) = "" And aTitles(2) = "" Then
            bXAxisOnly = True
        ElseIf aTitles(2) = "" Then ' y axis only
            bXYAxis = True
        End If

        'get slide variables, then default
        If CurSlide.Tags("BubbleNameVisible") <> "" Then
            ' Per-slide tags override the presentation defaults; CBool reads the True/False text
            ' that the toggle path writes back.
            bNameTemp = CBool(CurSlide.Tags("BubbleNameVisible"))
        Else
            bNameTemp = m_oSettings.PresentationSettings.BubbleNameVisible
        End If

        If CurSlide.Tags("BubbleSizeVisible") <> "" Then
            bValueTemp = CBool(CurSlide.Tags("BubbleSizeVisible"))
        Else
            bValueTemp = m_oSettings.PresentationSettings.BubbleSizeVisible
        End If

        ' Toggle mode skips the data rebuild entirely and only cycles the label flags.
        If Not ToggleLabels Then
            If Not Original Then
                ' Only a non-original call rotates: it resumes at the saved BubbleIndex, wrapping
                ' to 0 once that passes the last item, and shows at most BubbleGrouping items,
                ' clamped to the item count. An original call leaves both at 0 and shows every
                ' item from the first.
                If CurSlide.Tags("BubbleIndex") <> "" Then
                    lBubid = CInt(Val(CurSlide.Tags("BubbleIndex")))
                    If lBubid > UBound(m_oData.m_oRanking.Group(lGroupId).Item) Then lBubid = 0 ' Start new sequence
                End If
    
                If CurSlide.Tags("BubbleGrouping") <> "" Then
                    lGroupCount = CInt(Val(CurSlide.Tags("BubbleGrouping")))
                Else
                    lGroupCount = m_oSettings.PresentationSettings.BubbleGrouping
                End If
                If lGroupCount > UBound(m_oData.m_oRanking.Group(lGroupId).Item) + 1 Then lGroupCount = UBound(m_oData.m_oRanking.Group(lGroupId).Item) + 1
            End If
    
            ' X-Y charts are given a bubble size of 1 for every item, so a fixed bubble scale of
            ' 15 keeps them small and equal.
            If bXYAxis = True Then CurChart.ChartGroups(1).bubblescale = 15
    
            Dim oWorkBook As Excel.Workbook
            Dim oWorksheet As Excel.Worksheet
            Dim oException As Exception
            oWorkBook = CType(CurSlide.Shapes("TPChart").OLEFormat.Object, Excel.Workbook)
            oWorksheet = CType(oWorkBook.Worksheets(1), Excel.Worksheet)
            ' Clearing first stops cells from a larger earlier data set leaking into the new
            ' series.
            oWorksheet.Cells.ClearContents()
    
            If Not bXAxisOnly Then
                For lCount = lBubid To UBound(m_oData.m_oRanking.Group(lGroupId).Item)
                    ' lLastData keeps the largest X or Y seen, converted to an integer, for the
                    ' axis scaling below.
                    If m_oData.m_oRanking.Group(lGroupId).Item(lCount).X > lLastData Then lLastData = CInt(m_oData.m_oRanking.Group(lGroupId).Item(lCount).X)
                    If m_oData.m_oRanking.Group(lGroupId).Item(lCount).Y > lLastData Then lLastData = CInt(m_oData.m_oRanking.Group(lGroupId).Item(lCount).Y)
                    ' Each item gets its own column so it becomes its own series: row 1 holds the
                    ' X values, and item k's name sits in column A with Y, then Z (or 1) a row
                    ' lower, in column k+2. For items A(3,4,2) and B(1,2,5) the rows are:
                    ' blank,3,1 / A,4 / blank,2 / B,blank,2 / blank,blank,5.
                    s = s & vbTab & m_oData.m_oRanking.Group(lGroupId).Item(lCount).X
                    sHead = ""
                    For lSpaceCount = 0 To lSpace
                        sHead &= vbTab
                    Next

                    sTemp = sTemp & vbCrLf & m_oData.m_oRanking.Group(lGroupId).Item(lCount).Name & sHead & _
                        m_oData.m_oRanking.Group(lGroupId).Item(lCount).Y & vbCrLf & sHead & IIf(bXYAxis = True, 1, _
                        m_oData.m_oRanking.Group(lGroupId).Item(lCount).Z)

                    lSpace += 1
                    If Not Original Then
                        ' When rotating, the loop stops after lGroupCount items or once every item
                        ' is used; setting lCount to -1 at the last item makes Next continue at 0.
                        ' With 5 items, BubbleIndex 3 and grouping 3, items 3, 4 and 0 are shown
                        ' and the loop exits with lCount 0, so BubbleIndex becomes 1.
                        If lSpace = lGroupCount Or lSpace > UBound(m_oData.m_oRanking.Group(lGroupId).Item) Then Exit For    ' If not all then get grouping chart
                        If lCount = UBound(m_oData.m_oRanking.Group(lGroupId).Item) Then lCount = -1
                    End If

                Next

                ' The text reaches the worksheet through the clipboard and a paste at A1, which
                ' splits tabs into columns and line breaks into rows.
                Clipboard.SetDataObject(s & sTemp)
                oWorksheet.Cells(1, 1).paste()

            Else

                ' In X-only mode each item is one row of name and X starting at row 2, leaving row
                ' 1 as an empty header; there is no wrap or grouping, so the loop runs from lBubid
                ' to the last item.
                lLastData = -1

                For lCount = lBubid To UBound(m_oData.m_oRanking.Group(lGroupId).Item)

                    s = s & m_oData.m_oRanking.Group(lGroupId).Item(lCount).Name & vbTab & m_oData.m_oRanking.Group(lGroupId).Item(lCount).X & vbCrLf
                    If lLastData < m_oData.m_oRanking.Group(lGroupId).Item(lCount).X Then lLastData = CInt(m_oData.m_oRanking.Group(lGroupId).Item(lCount).X)

                Next

                Clipboard.SetDataObject(s)
                oWorksheet.Cells(2, 1).paste()

            End If
    
            ' The next start is one past where the loop stopped; after a full pass lCount is
            ' already one past the last index, so the saved value exceeds the upper bound and the
            ' next rotating call restarts at 0.
            CurSlide.Tags.Add("BubbleIndex", (lCount + 1).ToString)

            If CurSlide.Tags("BubbleValueFormat") <> "" Then
                ' The number format covers the whole pasted block, taken from the slide tag if
                ' present, else from the presentation default.
                oWorksheet.Range("A1", "ZZ999").NumberFormat = CurSlide.Tags("BubbleValueFormat")
            Else
                oWorksheet.Range("A1", "ZZ999").NumberFormat = m_oSettings.PresentationSettings.BubbleValueFormat
            End If

            If bLineText And Not bXAxisOnly Then
                ' Both axes run from 0 to 110% of the largest value and cross at half of it,
                ' splitting the plot into four quadrants. For a largest value of 90 the maximum
                ' becomes 99, the major unit and crossing point 49.5, and the minor unit 5: above
                ' 999 gives 100, above 499 gives 50, above 249 gives 25, 101 to 249 gives 10, up
                ' to 50 gives 1, and 51 to 100 gives 5.
                lLastData = CInt(lLastData * 1.1)
                For lCount = 1 To 2
                    With CurChart.Axes(lCount)
                        .minimumscale = 0
                        .maximumscale = lLastData
                        .majorunit = lLastData / 2
                        .CrossesAt = lLastData / 2
                        Select Case lLastData
                            Case Is > 999
                                .minorunit = 100
                            Case Is > 499
                                .minorunit = 50
                            Case Is > 249
                                .minorunit = 25
                            Case Is > 100
                                .minorunit = 10
                            Case Is < 51
                                .minorunit = 1
                            Case Is < 101
                                .minorunit = 5
                            Case Else
                                .minorunit = lLastData / 2
                        End Select
                    End With
                Next
            End If
    
            Try
                ' The group's Scale records the category axis maximum the chart ends up using;
                ' where reading it throws, the largest data value is stored instead.
                m_oData.m_oRanking.Group(lGroupId).Scale = CurChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).MaximumScale
            Catch oException
                m_oData.m_oRanking.Group(lGroupId).Scale = lLastData ' Check whether 3D chart
            End Try
    
            CurChart.HasLegend = True
            CurChart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom

            ' Setting empty text replaces the pasted chart data still held on the clipboard.
            Clipboard.SetDataObject("")
            ReleaseCOMObjects(oWorksheet)
            ReleaseCOMObjects(oWorkBook)
        Else
            'these are for the toggle functionality of name and value
            If bValueTemp And bNameTemp Then
                bValueTemp = True
                bNameTemp = False
            ElseIf bValueTemp And Not bNameTemp Then
                bValueTemp = False
                bNameTemp = True
            ElseIf bNameTemp And Not bValueTemp Then
                bValueTemp = False
                bNameTemp = False
            Else
                bValueTemp = True
                bNameTemp = True
            End If
            CurSlide.Tags.Add("BubbleNameVisible", bNameTemp.ToString)
            CurSlide.Tags.Add("BubbleSizeVisible", bValueTemp.ToString)

        End If

        'goes over the series on the chart and sets the labels of each
        For Each oSeries In CurChart.SeriesCollection
            If ToggleLabels Then
                ' On the toggle path bFirstSeries is the inverse of whether the series currently
                ' shows labels, otherwise True. It only takes effect for X-only charts, where it
                ' becomes the label visibility, so a toggle flips each series' labels on or off.
                bFirstSeries = Not oSeries.HasDataLabels
            Else
                bFirstSeries = True
            End If
            oSeries.HasDataLabels = True

            If Not bXAxisOnly Then
                oSeries.DataLabels.Position = Excel.XlDataLabelPosition.xlLabelPositionCenter
                ' Bubble-size and series-name label options are set only when the PowerPoint
                ' version number is above 9; the plain value is hidden so the label shows just the
                ' chosen parts.
                If Val(PPApp.Version) > 9 Then
                    oSeries.DataLabels.ShowBubbleSize = bValueTemp
                    oSeries.DataLabels.ShowSeriesName = bNameTemp
                    oSeries.DataLabels.showvalue = False
                End If
            Else
                oSeries.HasDataLabels = bFirstSeries
            End If
        Next

        ReleaseCOMObjects(oSeries)
        CurChart.Refresh()
        ReleaseCOMObjects(CurChart)

        ' Success returns the group's index in GroupIndex; each early failure above returns -1.
        Return lGroupId

    End Function

#End Region

End Class
End Namespace
