Option Strict Off
Option Explicit On


Imports System.Windows.Forms

Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports Graph = Microsoft.Office.Interop.Graph

Namespace TurningPoint
Partial Public Class Charts

#Region "Bullets2008"

    ''' <summary>
    ''' Fills column A of the slide's embedded workbook with one label per answer, and optionally
    ''' column B with equal percentages. It uses bullets or answer text, then refreshes the chart.
    ''' The slide must have shapes named TPAnswers and TPChart.
    ''' </summary>
    Public Sub SetBullets2008(ByRef CurSlide As PowerPoint.Slide, ByRef oExcelGraph As Excel.Chart, ByVal iNumAnswers As Integer, Optional ByVal AddValues As Boolean = False, Optional ByVal QuitGraph As Boolean = False)
        '---for 2008---
        Dim xoWorkBook As Excel.Workbook
        Dim xoWorkSheet As Excel.Worksheet
        Dim i As Integer
        Dim PctNumeric As Integer
        Dim arrAnswers() As String
        Dim tr As PowerPoint.TextRange
        Dim AnswerList As String
        Dim ValueList As String
        Dim HasDollar As Boolean
        Dim HasBlanks As Boolean
        Dim UseNumbers As Boolean
        Dim ChartBullet() As String
        Dim bPasted As Boolean

        tr = CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange
        xoWorkBook = CurSlide.Shapes.Item("TPChart").OLEFormat.Object
        xoWorkSheet = xoWorkBook.Worksheets.Item(1)
        HasDollar = False
        AnswerList = ""
        ValueList = ""
        HasBlanks = False
        ' The presentation setting is the default. A non-empty ChartLabels tag on the slide
        ' overrides it: "0" selects answer text and any other value selects bullets.
        UseNumbers = IIf(m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets, True, False)
        If CurSlide.Tags.Item("ChartLabels") <> "" Then
            If CurSlide.Tags.Item("ChartLabels") = "0" Then
                UseNumbers = False
            Else
                UseNumbers = True
            End If
        End If
        ChartBullet = m_oSlides.GetBullets(False, Nothing)
        ' A zero-based poll overrides the bullet style with ten digits, so with UseNumbers set the
        ' answer count must not exceed ten.
        If CurSlide.Tags.Item("ZeroBased") = "True" Then
            '---current preference is to always use numbers for zerobased polls
            ChartBullet = New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        End If
        arrAnswers = Split(CurSlide.Tags.Item("AnswersAlias"), m_oSettings.DEL1)
        ' Padding to iNumAnswers makes missing trailing aliases Nothing, so the loop fills them
        ' from the answer paragraphs instead of indexing past the end of the array.
        If arrAnswers.Length < iNumAnswers Then
            ReDim Preserve arrAnswers(iNumAnswers - 1)
        End If

        For i = 1 To iNumAnswers
            If arrAnswers(i - 1) Is Nothing Or arrAnswers(i - 1) = "" Then
                ' Line breaks and tabs become spaces so one answer pastes into exactly one cell.
                arrAnswers(i - 1) = tr.Paragraphs(i, -1).Text.Replace(vbCrLf, " ").Replace(vbTab, " ")
                HasBlanks = True
            End If

            ' PctNumeric is an Integer, so the Double result of 100 / iNumAnswers is rounded on
            ' assignment. With 3 answers each value is 33%, and with 6 answers each is 17%, so the
            ' column need not add up to 100. Zero answers never reach this line because the loop
            ' does not run.
            PctNumeric = 100 / iNumAnswers
            ' The last entry gets no trailing break, so the paste does not add an empty row.
            If i = iNumAnswers Then
                If AddValues Then
                    ValueList = ValueList & PctNumeric.ToString & "%"
                End If
                If UseNumbers Then
                    AnswerList = AnswerList & ChartBullet(i - 1)
                Else
                    AnswerList = AnswerList & arrAnswers(i - 1).Replace(vbCrLf, " ")
                End If
            Else
                If AddValues Then
                    ValueList = ValueList & PctNumeric.ToString & "%" & vbCrLf
                End If
                If UseNumbers Then
                    AnswerList = AnswerList & ChartBullet(i - 1) & vbCr
                Else
                    AnswerList = AnswerList & arrAnswers(i - 1) & vbCr
                End If
            End If
        Next

        ' A failure in pasting is reported and one in axis formatting is swallowed; the alias tag
        ' update and the chart refresh below still run.
        Try
            HasDollar = AnswerList.Contains("$")
            ' The clipboard contents are replaced. Each line break starts a new row, so labels
            ' fill column A from row 2 down, and row 1 is left untouched.
            Clipboard.SetDataObject(AnswerList)
            xoWorkSheet.Paste(xoWorkSheet.Range("A2"))
            If AddValues Then
                Clipboard.SetDataObject(ValueList)
                xoWorkSheet.Paste(xoWorkSheet.Range("B2"))
            End If
            bPasted = True
            ' Labels containing "$" are drawn horizontally, and all other text labels are tilted
            ' 45 degrees.
            If HasDollar Then
                oExcelGraph.Axes(Excel.XlAxisType.xlCategory).TickLabels.Orientation = 0
            ElseIf Not HasDollar Then
                oExcelGraph.Axes(Excel.XlAxisType.xlCategory).TickLabels.Orientation = 45
            End If

            ' This must stay after the "$" check, because bullet labels are always horizontal
            ' whatever the text contains.
            If UseNumbers Then
                oExcelGraph.Axes(Excel.XlAxisType.xlCategory).TickLabels.Orientation = 0
            End If
        Catch excError As Exception
            If Not bPasted Then TPMessageBox(excError.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End Try

        ' The AnswersAlias tag is rewritten only when a blank alias was filled from the slide
        ' text, so later legend code finds every answer. Padded entries filled here are stored
        ' too.
        If HasBlanks Then
            '---check for any missing (automatically generated) alias labels, and capture them for the chart legends
            AnswerList = ""

            ' Each entry gets a leading DEL1, and the Substring below removes only the first one.
            ' For entries A and B this builds DEL1 & "A" & DEL1 & "B" and stores "A" & DEL1 & "B".
            For i = 0 To UBound(arrAnswers)
                AnswerList = AnswerList & m_oSettings.DEL1 & arrAnswers(i).Replace(vbCrLf, " ")
            Next

            CurSlide.Tags.Add("AnswersAlias", AnswerList.Substring(CInt(m_oSettings.DEL1.Length)))
        End If

        ' When QuitGraph is set, oExcelGraph is handed to ReleaseCOMObjects as the final step, so
        ' nothing here uses it afterward.
        oExcelGraph.Activate()
        oExcelGraph.Refresh()
        If QuitGraph Then ReleaseCOMObjects(oExcelGraph)
    End Sub

#End Region

#Region "FormatCharts"

    ''' <summary>
    ''' Shortens labels in datasheet row 0, columns A to J. A label over 15 characters keeps its
    ''' first 15 and gets "...", so a 20-character label becomes 18 characters.
    ''' </summary>
    Public Sub FormatVerticalChartAlias(ByRef oGraph As Graph.Chart)

        'description: loops through each value in row 0, and trims down long labels
        'parameters: the current graph object

        'NOTE TO SELF: The graph has an error if any 1 alias is > 17 characters long

        Dim bInternationalization As Boolean
        Dim cell As Graph.Range
        Dim sTemp As String
        Dim sValue As String

        With oGraph.Application.DataSheet

            ' RestoreCulture runs only when SetCulture returned True, so the culture is put back
            ' only if it was changed.
            bInternationalization = SetCulture()

            For Each cell In .Range("A0:J0")
                ' Empty cells come back as Nothing and are skipped. Option Strict Off lets numeric
                ' cells convert to String.
                sValue = cell.Value
                If Not sValue Is Nothing Then
                    If sValue.Length > 15 Then 'please do not change the char length (15) without making changes to the Graph2007 code too
                        sTemp = Microsoft.VisualBasic.Left(sValue, 15)  'please do not change the char length (15) without making changes to the Graph2007 code too
                        sTemp = sTemp & "..."
                        ' Vertical tabs in the kept text become spaces, so the shortened label
                        ' carries no vertical-tab breaks.
                        sTemp = sTemp.Replace(vbVerticalTab, " ")
                        cell.Value = sTemp
                        sTemp = ""
                    End If
                End If
            Next

            If (bInternationalization) Then Call RestoreCulture()

        End With
        cell = Nothing

    End Sub


    ''' <summary>
    ''' Caps the legend font, then shortens long series and category labels in the datasheet. The
    ''' limit depends on chart type and legend position.
    ''' </summary>
    Public Sub FormatLegEntryLength(ByRef oGraph As Graph.Chart)
        Dim bInternationalization As Boolean
        Dim currentColumnValue As String
        Dim i As Integer
        Dim j As Integer
        Dim sTemp As String
        Dim cell As Graph.Range

        With oGraph.Application.DataSheet

            ' The font is only capped at 12 and never enlarged. The truncation lengths below
            ' assume this size.
            If oGraph.Legend.Font.Size > 12 Then
                oGraph.Legend.Font.Size = 12
            End If

            ' Row 1 is the label row for the numeric Cells path. A larger value would skip a
            ' heading row there.
            i = 1 'could be set to > 1 to ignore a top heading cell

            bInternationalization = SetCulture()

            ' Reading Position here only probes it. If the read throws, the legend is placed on
            ' the left so the branches below see a known position.
            Try
                If oGraph.Legend.Position = 2 Then
                End If
            Catch ex As Exception
                oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionLeft
            End Try

            ' Val reads the leading number of the version string, so "12.0" gives 12. Versions
            ' above 9 address the datasheet with "A0:J0" ranges, and older ones use numeric
            ' Cells(row, column).
            If Val(PPApp.Version) > 9 Then
                If oGraph.ChartType = Graph.XlChartType.xlColumnClustered Or oGraph.ChartType = Graph.XlChartType.xlColumnStacked Then

                    '---vertical columns---
                    If oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionLeft Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionTop Then
                        For Each cell In .Range("A0:J0")
                            currentColumnValue = cell.Value
                            If Not currentColumnValue Is Nothing Then
                                ' Each threshold is paired with a kept length two lower, so a
                                ' shortened label is one character over the threshold. For
                                ' example, a 21-character label becomes 18 characters plus "...",
                                ' which is 21 in all.
                                If currentColumnValue.Length > 20 Then '--------< Change this figure if you change the formatting
                                    'so it will fit into the graph legend space.

                                    'so strings may be broken into several lines, do not put "See Aliases" at the end
                                    'of the sentence.
                                    sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 18)
                                    sTemp = sTemp & "..."
                                    sTemp = sTemp.Replace(vbVerticalTab, " ")
                                    cell.Value = sTemp
                                    sTemp = ""
                                End If
                            End If
                        Next cell
                    ElseIf oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionRight Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionCorner Then
                        '---horizonal columns---
                        For Each cell In .Range("A0:J0")
                            currentColumnValue = cell.Value
                            If Not currentColumnValue Is Nothing Then
                                If currentColumnValue.Length > 15 Then '--------< Change this figure if you change the formatting
                                    'so it will fit into the graph legend space.

                                    'so strings may be broken into several lines, do not put "See Aliases" at the end
                                    'of the sentence.
                                    sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 13)
                                    sTemp = sTemp & "..."
                                    sTemp = sTemp.Replace(vbVerticalTab, " ")
                                    cell.Value = sTemp
                                    sTemp = ""
                                End If
                            End If
                        Next cell
                    End If
                ElseIf oGraph.ChartType = Graph.XlChartType.xlBarClustered Then
                    If oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionLeft Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionTop Then
                        For Each cell In .Range("A0:J0")
                            currentColumnValue = cell.Value
                            If Not currentColumnValue Is Nothing Then
                                If currentColumnValue.Length > 13 Then '--------< Change this figure if you change the formatting
                                    'so it will fit into the graph legend space.

                                    'so strings may be broken into several lines, do not put "See Aliases" at the end
                                    'of the sentence.
                                    sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 11)
                                    sTemp = sTemp & "..."
                                    sTemp = sTemp.Replace(vbVerticalTab, " ")
                                    cell.Value = sTemp
                                    sTemp = ""
                                End If
                            End If
                        Next cell
                    ElseIf oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionRight Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionCorner Then
                        For Each cell In .Range("A0:J0")
                            currentColumnValue = cell.Value
                            If Not currentColumnValue Is Nothing Then
                                If currentColumnValue.Length > 13 Then '--------< Change this figure if you change the formatting
                                    'so it will fit into the graph legend space.

                                    'so strings may be broken into several lines, do not put "See Aliases" at the end
                                    'of the sentence.
                                    sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 11)
                                    sTemp = sTemp & "..."
                                    sTemp = sTemp.Replace(vbVerticalTab, " ")
                                    cell.Value = sTemp
                                    sTemp = ""
                                End If
                            End If
                        Next cell
                    End If
                ElseIf oGraph.ChartType = Graph.XlChartType.xlDoughnutExploded Then
                    '---this includes both the pie and the gauge charts
                    For Each cell In .Range("A0:J0")
                        currentColumnValue = cell.Value
                        If Not currentColumnValue Is Nothing Then
                            If currentColumnValue.Length > 20 Then '--------< Change this figure if you change the formatting
                                'so it will fit into the graph legend space.

                                'so strings may be broken into several lines, do not put "See Aliases" at the end
                                'of the sentence.
                                sTemp = Microsoft.VisualBasic.Left(currentColumnValue, (18))
                                sTemp = sTemp & "..."
                                sTemp = sTemp.Replace(vbVerticalTab, " ")
                                cell.Value = sTemp
                                sTemp = ""
                            End If
                        End If
                    Next cell

                    '---horizontal---
                    For Each cell In .Range("00:010")
                        currentColumnValue = cell.Value
                        If Not currentColumnValue Is Nothing Then
                            If currentColumnValue.Length > 13 Then '--------< Change this figure if you change the formatting
                                'so it will fit into the graph legend space.

                                'so strings may be broken into several lines, do not put "See Aliases" at the end
                                'of the sentence.
                                sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 11)
                                sTemp = sTemp & "..."
                                sTemp = sTemp.Replace(vbVerticalTab, " ")
                                cell.Value = sTemp
                                sTemp = ""
                            End If
                        End If
                    Next cell
                Else
                    '---line/area charts (set to same as horizonal columns, does not work for vertical lists)
                    For Each cell In .Range("A0:J0")
                        currentColumnValue = cell.Value
                        If Not currentColumnValue Is Nothing Then
                            If currentColumnValue.Length > 13 Then '--------< Change this figure if you change the formatting
                                'so it will fit into the graph legend space.

                                'so strings may be broken into several lines, do not put "See Aliases" at the end
                                'of the sentence.
                                sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 11)
                                sTemp = sTemp & "..."
                                sTemp = sTemp.Replace(vbVerticalTab, " ")
                                cell.Value = sTemp
                                sTemp = ""
                            End If
                        End If
                    Next cell
                End If
            Else
                If oGraph.ChartType = Graph.XlChartType.xlColumnClustered Or oGraph.ChartType = Graph.XlChartType.xlColumnStacked Then

                    '---vertical columns---
                    If oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionLeft Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionTop Then
                        ' i stays 1 here, so row 1 columns 2 to 11 give the same ten cells as
                        ' A0:J0.
                        For j = 2 To 11
                            currentColumnValue = .Cells(i, j).value
                            If Not currentColumnValue Is Nothing Then
                                If currentColumnValue.Length > 20 Then '--------< Change this figure if you change the formatting
                                    'so it will fit into the graph legend space.

                                    'so strings may be broken into several lines, do not put "See Aliases" at the end
                                    'of the sentence.
                                    sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 18)
                                    sTemp = sTemp & "..."
                                    sTemp = sTemp.Replace(vbVerticalTab, " ")
                                    .Cells(i, j).value = sTemp
                                    sTemp = ""
                                End If
                            End If
                        Next j
                    ElseIf oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionRight Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionCorner Then
                        '---horizonal columns---
                        For j = 2 To 11
                            currentColumnValue = .Cells(i, j).value
                            If Not currentColumnValue Is Nothing Then
                                If currentColumnValue.Length > 15 Then '--------< Change this figure if you change the formatting
                                    'so it will fit into the graph legend space.

                                    'so strings may be broken into several lines, do not put "See Aliases" at the end
                                    'of the sentence.
                                    sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 13)
                                    sTemp = sTemp & "..."
                                    sTemp = sTemp.Replace(vbVerticalTab, " ")
                                    .Cells(i, j).value = sTemp
                                    sTemp = ""
                                End If
                            End If
                        Next j
                    End If
                ElseIf oGraph.ChartType = Graph.XlChartType.xlBarClustered Then
                    If oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionLeft Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionTop Then
                        For j = 2 To 11
                            currentColumnValue = .Cells(i, j).value
                            If Not currentColumnValue Is Nothing Then
                                If currentColumnValue.Length > 13 Then '--------< Change this figure if you change the formatting
                                    'so it will fit into the graph legend space.

                                    'so strings may be broken into several lines, do not put "See Aliases" at the end
                                    'of the sentence.
                                    sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 11)
                                    sTemp = sTemp & "..."
                                    sTemp = sTemp.Replace(vbVerticalTab, " ")
                                    .Cells(i, j).value = sTemp
                                    sTemp = ""
                                End If
                            End If
                        Next j
                    ElseIf oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionRight Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionBottom Or oGraph.Legend.Position = Graph.XlLegendPosition.xlLegendPositionCorner Then
                        For j = 2 To 11
                            currentColumnValue = .Cells(i, j).value
                            If Not currentColumnValue Is Nothing Then
                                If currentColumnValue.Length > 13 Then '--------< Change this figure if you change the formatting
                                    'so it will fit into the graph legend space.

                                    'so strings may be broken into several lines, do not put "See Aliases" at the end
                                    'of the sentence.
                                    sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 11)
                                    sTemp = sTemp & "..."
                                    sTemp = sTemp.Replace(vbVerticalTab, " ")
                                    .Cells(i, j).value = sTemp
                                    sTemp = ""
                                End If
                            End If
                        Next j
                    End If
                ElseIf oGraph.ChartType = Graph.XlChartType.xlDoughnutExploded Then

                    '---this includes both the pie and the gauge charts
                    For j = 2 To 11
                        currentColumnValue = .Cells(i, j).value
                        If Not currentColumnValue Is Nothing Then
                            If currentColumnValue.Length > 20 Then '--------< Change this figure if you change the formatting
                                'so it will fit into the graph legend space.

                                'so strings may be broken into several lines, do not put "See Aliases" at the end
                                'of the sentence.
                                sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 18)
                                sTemp = sTemp & "..."
                                sTemp = sTemp.Replace(vbVerticalTab, " ")
                                .Cells(i, j).value = sTemp
                                sTemp = ""
                            End If
                        End If
                    Next j

                    '---now do the "horizontal values---
                    For i = 2 To 10
                        currentColumnValue = .Cells(i, 1).value
                        If Not currentColumnValue Is Nothing Then
                            If currentColumnValue.Length > 13 Then '--------< Change this figure if you change the formatting
                                'so it will fit into the graph legend space.

                                'so strings may be broken into several lines, do not put "See Aliases" at the end
                                'of the sentence.
                                sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 11)
                                sTemp = sTemp & "..."
                                sTemp = sTemp.Replace(vbVerticalTab, " ")
                                .Cells(i, 1).value = sTemp
                                sTemp = ""
                            End If
                        End If
                    Next i
                Else
                    '---line/area charts
                    For j = 2 To 11
                        currentColumnValue = .Cells(i, j).value
                        If Not currentColumnValue Is Nothing Then
                            If currentColumnValue.Length > 13 Then '--------< Change this figure if you change the formatting
                                'so it will fit into the graph legend space.

                                'so strings may be broken into several lines, do not put "See Aliases" at the end
                                'of the sentence.
                                sTemp = Microsoft.VisualBasic.Left(currentColumnValue, 11)
                                sTemp = sTemp & "..."
                                sTemp = sTemp.Replace(vbVerticalTab, " ")
                                .Cells(i, j).value = sTemp
                                sTemp = ""
                            End If
                        End If
                    Next j
                End If
            End If

            If bInternationalization Then Call RestoreCulture()

        End With

    End Sub

#End Region

End Class
End Namespace
