' Refills the ranking chart on a slide from the ranking group named in the slide's RankId tag, or
' cycles which bubble labels it shows. The slide tags select the group and the bubble flag, and
' they set which titles are present, where the rotation starts, how many items to show, the number
' format and label visibility. Presentation settings fill in any tag that is empty. Data reaches
' the Graph datasheet as tab-delimited text pasted from the clipboard. Axes and labels are then
' formatted, Graph is updated and closed, and the culture is restored.
Option Strict Off
Option Explicit On

Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.Drawing
Imports Microsoft.VisualBasic

Namespace TurningPoint
Partial Public Class Charts


#Region "Ranking Charts"

    ''' <summary>
    ''' Returns the ranking group index that was used, or -1 when the RankId tag or the TPChart
    ''' shape cannot be resolved. Any -1 return happens before the culture is changed.
    ''' </summary>
    Function PopulateRankingChart(ByRef CurSlide As PowerPoint.Slide, ByVal Original As Boolean, Optional ByVal ToggleLabels As Boolean = False) As Integer
        Dim SlideHasScale As Boolean = False

        Dim bCultureChanged As Boolean

        Dim Series As Graph.Series
        Dim DataSheet As Graph.DataSheet

        Dim oChart As Graph.Chart

        Dim NameString As String
        Dim CatString As String
        Dim ValueString As String

        Dim i As Integer
        Dim k As Integer
        Dim lIndex As Integer

        Dim dScale As Integer = 0

        Dim isXY As Boolean
        Dim isBubble As Boolean

        Dim bNameVisible As Boolean
        Dim bSizeVisible As Boolean
        Dim bShowLabel As Boolean

        Dim lStart As Integer
        Dim lGrouping As Integer

        Dim lGroupIndex As Integer
        Dim arrRankIDs() As String
        Dim sTitles() As String

        Dim bXOnly As Boolean
        Dim bXYOnly As Boolean

        ' RankId is split on DEL1. Its first part is looked up in GroupIndex, and a second part
        ' equal to "2" marks a bubble chart. An empty tag, a tag with only one part, or an unknown
        ' id returns -1.
        If CurSlide.Tags("RankId") <> "" Then
            arrRankIDs = Split(CurSlide.Tags("RankId"), m_oSettings.DEL1)
            If arrRankIDs.Length > 1 Then
                Try
                    lGroupIndex = Array.IndexOf(m_oData.m_oRanking.GroupIndex, arrRankIDs(0))
                Catch ex As Exception
                    Return -1
                End Try
                If arrRankIDs(1) = "2" Then isBubble = True
                If lGroupIndex = -1 Then Return -1
            Else
                Return -1
            End If
        Else
            Return -1
        End If

        Try
            oChart = CType(CurSlide.Shapes("TPChart").OLEFormat.Object, Graph.Chart)
        Catch ex As Exception
            Return -1
        End Try

        ' The return flag is kept so that the culture is restored at the end only if it was
        ' actually changed here.
        bCultureChanged = ControlModule.SetCulture()

        sTitles = New String() {CurSlide.Tags("XTitle"), CurSlide.Tags("YTitle"), CurSlide.Tags("ZTitle")}

        m_oData.m_oRanking.Group(lGroupIndex).XTitle = sTitles(0)
        m_oData.m_oRanking.Group(lGroupIndex).YTitle = sTitles(1)
        m_oData.m_oRanking.Group(lGroupIndex).ZTitle = sTitles(2)

        ' Title presence chooses the layout. With no Y and no Z title the chart is X-only. With
        ' only the Z title missing it is X/Y, and every bubble then gets size 1.
        If sTitles(1) = "" And sTitles(2) = "" Then
            bXOnly = True
        ElseIf sTitles(2) = "" Then
            bXYOnly = True
        End If

        'Label Visibility
        If CurSlide.Tags("BubbleNameVisible") <> "" Then
            ' A slide tag overrides the presentation default. Both flags are also the starting
            ' state for the label toggle below.
            bNameVisible = CType(CurSlide.Tags("BubbleNameVisible"), Boolean)
        Else
            bNameVisible = m_oSettings.PresentationSettings.BubbleNameVisible
        End If

        'Size Visibility
        If CurSlide.Tags("BubbleSizeVisible") <> "" Then
            bSizeVisible = CType(CurSlide.Tags("BubbleSizeVisible"), Boolean)
        Else
            bSizeVisible = m_oSettings.PresentationSettings.BubbleSizeVisible
        End If

        If ToggleLabels = False Then

            If Original = False Then
                'Starting Point
                If CurSlide.Tags("BubbleIndex") <> "" Then
                    ' The saved start position wraps to 0 once it is past the last item.
                    lStart = CInt(Val(CurSlide.Tags("BubbleIndex")))
                    If lStart > UBound(m_oData.m_oRanking.Group(lGroupIndex).Item) Then lStart = 0
                End If


                'Grouping
                If CurSlide.Tags("BubbleGrouping") <> "" Then
                    lGrouping = CInt(Val(CurSlide.Tags("BubbleGrouping")))
                Else
                    lGrouping = m_oSettings.PresentationSettings.BubbleGrouping
                End If

                ' Caps the number shown at the item count; for example, 5 items with a grouping of
                ' 8 shows 5.
                If lGrouping > UBound(m_oData.m_oRanking.Group(lGroupIndex).Item) + 1 Then
                    lGrouping = UBound(m_oData.m_oRanking.Group(lGroupIndex).Item) + 1
                End If

            End If

            If bXYOnly = True Then
                ' Every X/Y bubble has size 1, so a fixed bubble scale keeps them uniform.
                oChart.ChartGroups(1).bubblescale = 15
            End If
            DataSheet = oChart.Application.DataSheet

            With DataSheet
                .Cells.ClearContents()
            End With
            If bXOnly = False Then
                'put in data
                'can loop through data array to build the two strings for copy and paste
                For i = lStart To UBound(m_oData.m_oRanking.Group(lGroupIndex).Item)
                    ' dScale tracks the largest X or Y value pasted and is used later for the axis
                    ' maximum.
                    If m_oData.m_oRanking.Group(lGroupIndex).Item(i).X > dScale Then dScale = CInt(m_oData.m_oRanking.Group(lGroupIndex).Item(i).X)
                    If m_oData.m_oRanking.Group(lGroupIndex).Item(i).Y > dScale Then dScale = CInt(m_oData.m_oRanking.Group(lGroupIndex).Item(i).Y)
                    NameString = NameString & vbTab & m_oData.m_oRanking.Group(lGroupIndex).Item(i).X
                    CatString = ""

                    ' The loop runs lIndex + 1 times, so the first item's values land in column 2,
                    ' the second's in column 3, and so on.
                    For k = 0 To lIndex
                        CatString = CatString & vbTab
                    Next

                    ValueString += vbCrLf & m_oData.m_oRanking.Group(lGroupIndex).Item(i).Name & CatString & m_oData.m_oRanking.Group(lGroupIndex).Item(i).Y & vbCrLf & CatString & IIf(bXYOnly, 1, m_oData.m_oRanking.Group(lGroupIndex).Item(i).Z)

                    lIndex += 1


                    ' When rotating, the loop stops after lGrouping items or once every item is
                    ' used. At the last item, i is set to -1 so Next wraps it to 0. Example: 5
                    ' items, start 3, grouping 4 gives items 3, 4, 0, 1.
                    If Original = False Then
                        If lIndex = lGrouping Or lIndex > UBound(m_oData.m_oRanking.Group(lGroupIndex).Item) Then
                            Exit For
                        ElseIf i = UBound(m_oData.m_oRanking.Group(lGroupIndex).Item) Then
                            i = -1
                        End If
                    End If
                Next i

                ' Pasting at A1 fills the whole grid in a single step instead of writing cells one
                ' at a time.
                Clipboard.SetDataObject(NameString & ValueString)

                DataSheet.Cells(1, 1).paste()
            Else

                ' X-only pastes Name and X pairs from row 2, so row 1 holds no titles. dScale
                ' starts at -1 so that any X value can become the maximum.
                dScale = -1
                'if x only then put in 2 collums and no titles
                For i = lStart To UBound(m_oData.m_oRanking.Group(lGroupIndex).Item)
                    NameString = NameString & m_oData.m_oRanking.Group(lGroupIndex).Item(i).Name & vbTab & m_oData.m_oRanking.Group(lGroupIndex).Item(i).X & vbCrLf
                    If dScale < m_oData.m_oRanking.Group(lGroupIndex).Item(i).X Then dScale = CInt(m_oData.m_oRanking.Group(lGroupIndex).Item(i).X)
                Next
                Clipboard.SetDataObject(NameString)
                DataSheet.Cells(2, 1).paste()

            End If


            ' Stores the item after the last one shown, so the next call continues the rotation.
            ' If the loop ran to its end, i is past the last item, and the next call resets to 0.
            CurSlide.Tags.Add("BubbleIndex", (i + 1).ToString)

            If CurSlide.Tags("BubbleValueFormat") <> "" Then
                ' The tagged number format wins over the presentation default.
                DataSheet.Range("A0", "ZZ999").NumberFormat = CurSlide.Tags("BubbleValueFormat")
            Else
                DataSheet.Range("A0", "ZZ999").NumberFormat = m_oSettings.PresentationSettings.BubbleValueFormat
            End If

            If isBubble = True And bXOnly = False Then
                ' Adds 10% headroom. Both axes run from 0 to dScale and cross at the midpoint,
                ' giving four quadrants. Example: a maximum of 80 becomes 88, with major unit 44,
                ' crossing at 44 and minor unit 5.
                dScale = CInt(dScale * 1.1)
                For i = 1 To 2

                    oChart.Axes(i).minimumscale = 0
                    oChart.Axes(i).maximumscale = dScale
                    oChart.Axes(i).majorunit = (dScale / 2)
                    oChart.Axes(i).CrossesAt = (dScale / 2)

                    Select Case dScale
                        Case Is > 999
                            oChart.Axes(i).minorunit = 100
                        Case Is > 499
                            oChart.Axes(i).minorunit = 50
                        Case Is > 249
                            oChart.Axes(i).minorunit = 25
                        Case Is > 100
                            oChart.Axes(i).minorunit = 10
                        Case Is < 51
                            oChart.Axes(i).minorunit = 1
                        Case Is < 101
                            oChart.Axes(i).minorunit = 5
                        Case Else
                            oChart.Axes(i).minorunit = dScale / 2
                    End Select

                Next
            ElseIf bXOnly = True Then

                ' When an X-only chart has more than five series, the sixth series gets scheme
                ' colour 10.
                If oChart.SeriesCollection().count > 5 Then

                    oChart.SeriesCollection(6).Fill.ForeColor.SchemeColor = 10
                End If
            End If

            Try
                ' Records the axis maximum Graph actually uses. If reading it fails, the computed
                ' dScale is kept instead.
                m_oData.m_oRanking.Group(lGroupIndex).Scale = oChart.Axes(1, ).MaximumScale
            Catch ex As Exception
                m_oData.m_oRanking.Group(lGroupIndex).Scale = dScale
            End Try

            oChart.HasLegend = True
            oChart.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom
            ' Clears the clipboard of the pasted chart text.
            Clipboard.SetDataObject("")


            ReleaseCOMObjects(DataSheet)
        Else
            ' Cycles the labels: both, then size only, then name only, then neither, then both
            ' again. The result is saved to the tags so the next toggle carries on from it.
            If bSizeVisible = True And bNameVisible = True Then
                bSizeVisible = True
                bNameVisible = False
            ElseIf bSizeVisible = True And bNameVisible = False Then
                bSizeVisible = False
                bNameVisible = True
            ElseIf bNameVisible = True And bSizeVisible = False Then
                bSizeVisible = False
                bNameVisible = False
            Else
                bSizeVisible = True
                bNameVisible = True
            End If

            CurSlide.Tags.Add("BubbleNameVisible", bNameVisible.ToString)
            CurSlide.Tags.Add("BubbleSizeVisible", bSizeVisible.ToString)
        End If
        '------------------Formatting Chart---------------------------

        'Label formats
        For Each Series In oChart.SeriesCollection

            ' For X-only charts, a toggle flips each series' labels on or off. Otherwise labels
            ' stay on, and the size and name flags decide what they show.
            If ToggleLabels = True Then
                bShowLabel = Not Series.HasDataLabels
            Else
                bShowLabel = True
            End If

            ' Labels are switched on first so their DataLabels settings can be applied.
            Series.HasDataLabels = True
            If bXOnly = False Then

                Series.DataLabels.Position = Graph.XlDataLabelPosition.xlLabelPositionCenter

                ' Bubble-size and series-name label options are set only when the PowerPoint
                ' version is above 9.
                If Val(PPApp.Version) > 9 Then
                    Series.DataLabels.ShowBubbleSize = bSizeVisible
                    Series.DataLabels.ShowSeriesName = bNameVisible
                    Series.DataLabels.showvalue = False
                End If
            Else

                Series.HasDataLabels = bShowLabel

            End If
        Next

        ReleaseCOMObjects(Series)
        If Val(PPApp.Version) > 11 Then
            oChart.Refresh()
            ' DoEvents lets the refresh be drawn, except while the chart is being toggled.
            If m_bTogglingChart = False Then
                Application.DoEvents()

            End If

        End If

        '01/06/11 Wouldn't Quit
        oChart.Application.Update()

        oChart.Application.Quit()

        ReleaseCOMObjects(oChart)
        Try
            If Val(PPApp.Version) > 11 Then
                'Refresh Chart
                CurSlide.Shapes("TPChart").IncrementTop(0.01)
                CurSlide.Shapes("TPChart").IncrementTop(-0.01)
            End If
        Catch ex As Exception
        End Try
        If bCultureChanged Then RestoreCulture()

        Return lGroupIndex

    End Function


#End Region


End Class
End Namespace
