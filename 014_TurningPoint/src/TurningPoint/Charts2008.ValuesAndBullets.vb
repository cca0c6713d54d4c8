' Formats Excel charts embedded in slides and loads their category labels. SetValueFormatting
' recolours the chart point of one changed answer, choosing the point index and fill by chart
' type. SetBullets builds label text from bullets or answer aliases and pastes it into the chart's
' first worksheet through the clipboard. It then sets the axis label angle and stores any aliases
' it had to fill in back on the slide. Both rely on the shared m_oSettings for the DEL1 delimiter.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class Charts2008

#Region "Methods"

    Public Sub SetCorrectPoints(ByRef CurChart As Microsoft.Office.Interop.Excel.Chart, _
            ByVal sAnswerValues As String, _
            ByVal ChartType As TPChartType, _
            ByVal ColorIndices As String, _
            Optional ByVal oldNumAnswers As Integer = 0)

    End Sub

    Public Sub SetChartColors(ByRef CurChart As Microsoft.Office.Interop.Excel.Chart, ByVal ChartType As TPChartType, ByVal ColorIndices As String, Optional ByVal oldNumAnswers As Integer = 0)

    End Sub

    Public Sub SetValueFormatting(ByRef CurChart As Microsoft.Office.Interop.Excel.Chart, _
            ByVal sAnswerValues As String, _
            ByVal ChartType As TPChartType, _
            ByVal ColorIndices As String, _
            ByVal iAnswerChanged As Integer)


        Dim iSeries As Integer
        Dim iPoint As Integer
        Dim iColor As Integer
        Dim iNumPoints As Integer
        Dim lColors() As String
        Dim lAnswerValues() As String


        iSeries = CurChart.SeriesCollection.Count
        lColors = Split(ColorIndices, ",")
        ' lColors(11) is read below in every chart-type branch, so ColorIndices needs at least
        ' twelve comma-separated entries or an index error is thrown.
        lAnswerValues = Split(sAnswerValues, m_oSettings.DEL1)

        'black, all others white
        For iPoint = 1 To iSeries

            'do the correct series/points color
            If iPoint > 1 Then
                CurChart.SeriesCollection(iPoint).Fill.ForeColor.SchemeColor = -4105 'black
            Else
                'get the number of points
                iNumPoints = CurChart.SeriesCollection(iPoint).Points.Count
                ' Pads the answer list so it has at least one slot per chart point; the
                ' Offset/Horizontal branch takes its length as the point count.
                If UBound(lAnswerValues) < iNumPoints - 1 Then
                    ReDim Preserve lAnswerValues(iNumPoints - 1)
                End If


                Select Case ChartType
                    Case TPChartType.Vertical
                        ' The point is hidden and whitened on the last series and recoloured on
                        ' the first; with a single series both target the same series.
                        CurChart.SeriesCollection(iSeries).Points(iAnswerChanged).Fill.Visible = False
                        CurChart.SeriesCollection(iSeries).Points(iAnswerChanged).Fill.ForeColor.SchemeColor = -4142   'WHITE
                        CurChart.SeriesCollection(iPoint).Points(iAnswerChanged).Fill.ForeColor.SchemeColor = Val(lColors(11))
                    Case TPChartType.Offset, TPChartType.Horizontal
                        iNumPoints = lAnswerValues.Length
                        ' Points are addressed in reverse answer order here, e.g. with 5 answer
                        ' values and iAnswerChanged = 2, point 4 is changed.
                        iColor = iNumPoints - iAnswerChanged + 1

                        CurChart.SeriesCollection(iSeries).Points(iColor).Fill.Visible = False
                        CurChart.SeriesCollection(iSeries).Points(iColor).Fill.ForeColor.SchemeColor = -4142    'white
                        CurChart.SeriesCollection(iPoint).Points(iColor).Fill.ForeColor.SchemeColor = lColors(11)
                    Case TPChartType.Pie, TPChartType.DisPie, TPChartType.Doughnut
                        If CurChart.HasLegend Then
                            CurChart.Legend.LegendEntries(iAnswerChanged).Font.ColorIndex = lColors(11)
                        End If


                        With CurChart.SeriesCollection(iPoint).Points(iAnswerChanged)
                            .Fill.Visible = False
                            .Fill.ForeColor.SchemeColor = -4142    'white
                            .Fill.BackColor.SchemeColor = -4105    'black
                            If ChartType = TPChartType.DisPie Then
                                ' A DisPie slice is exploded to 25 and the other pie types are set
                                ' to 0; the comparison skips the write when it already matches.
                                If .Explosion <> 25 Then .Explosion = 25
                            Else
                                If .Explosion <> 0 Then .Explosion = 0
                            End If
                        End With
                End Select
            End If
        Next
    End Sub

    Public Sub SetBullets(ByRef CurSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByRef oGraph As Microsoft.Office.Interop.Excel.Chart, ByVal iNumAnswers As Integer, Optional ByVal AddValues As Boolean = False, Optional ByVal QuitGraph As Boolean = False)
        Dim lBullets() As String
        Dim lAnswers() As String
        Dim iAns As Integer
        Dim sAnswers As String
        Dim sValues As String
        Dim oAnswersA As Microsoft.Office.Interop.PowerPoint.TextRange
        Dim oWorkbook As Microsoft.Office.Interop.Excel.Workbook
        Dim bIsDBCS As Boolean
        Dim bNeedsAliases As Boolean
        Dim bUseBullets As Boolean
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim iChartValue As Integer
        Dim bPasted As Boolean

        oAnswersA = CurSlide.Shapes("TPAnswers").TextFrame.TextRange
        ' The chart shape's OLE object is used as a workbook; labels go to its first worksheet.
        oWorkbook = CurSlide.Shapes("TPChart").OLEFormat.Object
        oSheet = oWorkbook.Worksheets.Item(1)
        bIsDBCS = False
        sValues = ""
        sAnswers = ""
        bNeedsAliases = False

        bUseBullets = IIf(m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets, True, False)
        ' A non-empty ChartLabels tag overrides the presentation setting: "0" turns bullets off
        ' and any other value turns them on.
        If CurSlide.Tags("ChartLabels") <> "" Then
            If CurSlide.Tags("ChartLabels") = "0" Then
                bUseBullets = False
            Else
                bUseBullets = True
            End If
        End If

        'is this slide zero-based? if so, answers are 0-9
        lBullets = m_oSlides.GetBullets(False, Nothing)
        If CurSlide.Tags("ZeroBased") = "True" Then
            ' This set has ten entries, so bullet labels for more than ten answers would index
            ' past its end.
            lBullets = New String() {"0", "1", "2", "3", "4", _
                "5", "6", "7", "8", "9"}
        End If

        lAnswers = Split(CurSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
        ' Fits the stored aliases to exactly iNumAnswers slots, dropping extras and leaving
        ' Nothing in new ones.
        ReDim Preserve lAnswers(iNumAnswers - 1)

        For iAns = 1 To iNumAnswers
            If lAnswers(iAns - 1) Is Nothing Or lAnswers(iAns - 1) = "" Then
                ' An empty alias falls back to that answer paragraph's text, with line breaks and
                ' tabs flattened to spaces.
                lAnswers((iAns - 1)) = oAnswersA.Paragraphs(iAns).Text.Replace(Chr(13) & Chr(10), " ").Replace(Chr(9), " ")
                bNeedsAliases = True
            End If

            ' Integer assignment rounds the percentage: 3 answers give 33.33 and store 33, and 8
            ' answers give 12.5, which rounds to even as 12.
            iChartValue = (1 / iNumAnswers) * 100

            'assign values to string to send
            If iAns = iNumAnswers Then
                ' The last entry gets no separator, so the paste fills exactly iNumAnswers rows.
                If AddValues = True Then sValues = sValues & iChartValue.ToString & "%"
                If bUseBullets = True Then
                    sAnswers = sAnswers & lBullets(iAns - 1)
                Else
                    sAnswers = sAnswers & " " & lAnswers(iAns - 1).Replace(Chr(13) & Chr(10), " ")
                End If
            Else
                If AddValues = True Then sValues = sValues & iChartValue.ToString() & "%" & Chr(13) & Chr(10)
                If bUseBullets = True Then
                    sAnswers = sAnswers & lBullets(iAns - 1) & vbCr
                Else
                    sAnswers = sAnswers & lAnswers(iAns - 1) & vbCr
                End If
            End If
        Next

        'transfer bullets into excel
        Try
            bIsDBCS = sAnswers.Contains("$")
            ' Pasting multi-line text at A2 fills one row per line, so labels start in A2 and
            ' values in B2.
            System.Windows.Forms.Clipboard.SetDataObject(sAnswers)
            oSheet.Paste(oSheet.Range("A2"))
            If AddValues = True Then
                System.Windows.Forms.Clipboard.SetDataObject(sValues)
                oSheet.Paste(oSheet.Range("B2"))
            End If
            bPasted = True
            If bIsDBCS = True Then
                oGraph.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory).TickLabels.Orientation = 0
            ElseIf bIsDBCS = False Then
                ' Labels are angled at 45 unless the text contains "$"; bullet labels always end
                ' up at 0 by the next line.
                oGraph.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory).TickLabels.Orientation = 45
            End If
            If bUseBullets = True Then oGraph.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory).TickLabels.Orientation = 0
        Catch ex As Exception
            ' A failed paste is reported; a chart without a category axis (pie, doughnut) fails on
            ' the orientation, which is left as it is.
            If Not bPasted Then TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

        End Try

        If bNeedsAliases = True Then
            sAnswers = ""

            For iAns = 0 To UBound(lAnswers)
                ' Each alias is prefixed by DEL1, e.g. aliases A and B give DEL1 A DEL1 B; the
                ' Substring below removes the leading delimiter.
                sAnswers = sAnswers & m_oSettings.DEL1 & lAnswers(iAns).Replace(Chr(13) & Chr(10), " ")
            Next

            CurSlide.Tags.Add("AnswersAlias", sAnswers.Substring(m_oSettings.DEL1.Length))
        End If

        'reactivate and refresh graph
        oGraph.Activate()
        ' The chart is refreshed only after the paste so the new worksheet labels are shown.
        oGraph.Refresh()

        If QuitGraph = True Then
            ' After release oGraph should not be used again by the caller.
            ReleaseCOMObjects(oGraph)
        End If

    End Sub

#End Region

End Class
End Namespace
