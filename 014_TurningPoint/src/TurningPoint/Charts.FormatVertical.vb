Imports Microsoft
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Graph

Namespace TurningPoint
Partial Public Class Charts

#Region "Chart Helper Functions"

    Public Sub AlignChart2008(ByRef CurSlide As PowerPoint.Slide, ByRef oShape As PowerPoint.Shape, _
                                             ByVal ChartType As Charts.TPChartType, ByVal iNumAnswers As Integer, _
                                             ByVal oChart As Excel.Chart)


    End Sub

    Private Sub FormatVertical(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Graph.Chart, _
                               ByVal NumAnswers As Integer, Optional ByVal bIsBullet As Boolean = False, _
                               Optional ByVal bMvSt As Boolean = True)
        With CurChart
            .ChartArea.ClearFormats()
            .DisplayBlanksAs = Graph.XlDisplayBlanksAs.xlInterpolated
            .ChartGroups(1).VaryByCategories = True 'Each answer is vary by category
            .ChartType = Graph.XlChartType.xlCylinderColClustered 'Explicitly set it so an Answer Slide label can override it right at slideshow time
            .Rotation = 0 'Sureally, but this is necessary or an error results on setting the .Elevation property below.
            .Elevation = 0 'Elevation must be taken back to zero to avoid a nasty PowerPoint "Floating Point Overflow" error
            .Perspective = 60 'Change back to the default perspective
            .PlotArea.Top = 50
            .PlotArea.Left = 0

            'Chart aesthetics
            .Axes(Graph.XlAxisType.xlValue).Border.LineStyle = Graph.XlLineStyle.xlLineStyleNone
            .Axes(Graph.XlAxisType.xlValue).TickLabelPosition = Graph.XlTickLabelPosition.xlTickLabelPositionNone
            .Axes(Graph.XlAxisType.xlCategory).Border.LineStyle = Graph.XlLineStyle.xlLineStyleNone
        End With

        'Set the font size depending on the number of answers and the language
        Dim FontSize As Integer
        ' The label size is a quarter of the plot width per answer; for example a width of 480
        ' with 4 answers gives 480 / 8 / 2 = 30, clamped to 24, and with 12 answers gives 20.
        ' NumAnswers must be positive: zero makes the quotient infinite and CInt throws
        ' OverflowException.
        FontSize = GetClosestFont(CInt(CurChart.PlotArea.Width / (NumAnswers * 2) / 2))

        ' Fewer than 8 answers get 12 point category labels; 8 or more drop to 10, or to 9 when
        ' the language is not English.
        If NumAnswers < 8 Then
            CurChart.Axes(Graph.XlAxisType.xlCategory).TickLabels.Font.Size = 12
        Else
            If m_eLangSelection <> LangSelection.English Then
                CurChart.Axes(Graph.XlAxisType.xlCategory).TickLabels.Font.Size = 9
            Else
                CurChart.Axes(Graph.XlAxisType.xlCategory).TickLabels.Font.Size = 10
            End If
        End If

        If bIsBullet Then       'Bullet chart - horizontal labels
            CurChart.Axes(Graph.XlAxisType.xlCategory).TickLabels.Orientation = 0
        Else
            With CurChart.Application.DataSheet
                Dim bHasToolTipChartLabel As Boolean = False
                ' The slide must contain a shape named TPAnswers even when the tag supplies every
                ' answer, because this lookup runs before the tag is read.
                Dim oTextRange As PowerPoint.TextRange = CurSlide.Shapes("TPAnswers").TextFrame.TextRange
                Dim sAnswerTxt As String = ""
                Dim i As Integer = 0
                Dim arrAnswer As String()

                arrAnswer = Split(CurSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
                'If Answers have test string already these are used for the chart
                'otherwise they are pulled from the slide ANS object or TPAnswers = Default shape

                If arrAnswer.Length < NumAnswers Then
                    ' Any answers missing from the tag are padded with Nothing, and the loop below
                    ' fills them from the TPAnswers paragraphs.
                    ReDim Preserve arrAnswer(NumAnswers - 1)
                End If

                For i = 1 To NumAnswers
                    If String.IsNullOrEmpty(arrAnswer(i - 1)) Then
                        ' Paragraphs are numbered from 1 while the array starts at 0, hence i
                        ' against i - 1. Line breaks and tabs become spaces so each answer stays
                        ' on one label line.
                        arrAnswer(i - 1) = oTextRange.Paragraphs(i).Text.Replace(ControlChars.CrLf, " ").Replace(vbTab, " ")
                    End If
                    ' One answer containing "$" is enough to keep every category label horizontal,
                    ' so the scan stops there and later entries are left as they are.
                    If arrAnswer(i - 1).Contains("$") Then
                        bHasToolTipChartLabel = True
                        Exit For
                    End If
                Next i

                If bHasToolTipChartLabel Then
                    CurChart.Axes(Graph.XlAxisType.xlCategory).TickLabels.Orientation = 0
                Else
                    CurChart.Axes(Graph.XlAxisType.xlCategory).TickLabels.Orientation = 45
                End If
            End With
        End If

        'Add labels that are larger
        Dim calcFont As Integer
        Dim oSeries As Graph.Series
        For Each oSeries In CurChart.SeriesCollection
            oSeries.HasDataLabels = True
            oSeries.DataLabels().font.size = FontSize
            For calcFont = 1 To oSeries.DataLabels().count
                ' Each label is moved up by its own font size in points, so a larger label sits
                ' higher above its column.
                oSeries.DataLabels().item(calcFont).top -= oSeries.DataLabels().font.size
            Next
        Next
        ReleaseCOMObjects(oSeries)
    End Sub
    '------------------ 2008 -----------------------------------------

    Private Sub FormatVertical2008(ByRef CurSlide As PowerPoint.Slide, ByRef CurChart As Excel.Chart, _
                               ByVal NumAnswers As Integer, Optional ByVal bIsBullet As Boolean = False, _
                               Optional ByVal bMvSt As Boolean = True)
        ' The paragraph spacing of TPAnswers is only reset when bMvSt is True, which is the
        ' default.
        If bMvSt Then
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                'First set the line starting rule that takes a long time
                .LineRuleWithin = True      'Line Spacing Multiple

                'Now these otherwise fast property assignments don't add much overhead
                .SpaceWithin = 1
                .LineRuleBefore = True      'Space Before using Lines
                .SpaceBefore = 0.2          'Lines Before 0.2
                .LineRuleAfter = False      'Space After using Points
                .SpaceAfter = 0             'Points After 0
            End With
        End If

        With CurChart
            .ChartArea.ClearFormats()
            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
            .ChartGroups(1).VaryByCategories = True 'Each answer is vary by category
            .ChartType = Excel.XlChartType.xlCylinderColClustered 'Explicitly set it so an Answer Slide label can override it right at slideshow time
            .Rotation = 0 'Sureally, but this is necessary or an error results on setting the .Elevation property below.
            .Elevation = 0 'Elevation must be taken back to zero to avoid a nasty PowerPoint "Floating Point Overflow" error
            .Perspective = 60 'Change back to the default perspective
            .PlotArea.Top = 50
            .PlotArea.Left = 0

            'Chart aesthetics
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).Border.LineStyle = Excel.XlLineStyle.xlLineStyleNone
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNone
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).Border.LineStyle = Excel.XlLineStyle.xlLineStyleNone
            .HasLegend = False
            .HasTitle = False
        End With

        With CurChart
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasMajorGridlines = False
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasMinorGridlines = False
            .Floor.Interior.ColorIndex = 2
        End With

        ' Unlike the older engine, this version has no smaller size for languages other than
        ' English.
        If NumAnswers < 8 Then
            CurChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Font.Size = 12
        Else
            CurChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Font.Size = 10
        End If

        If bIsBullet Then       'Bullet chart - horizontal labels
            CurChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Orientation = 0
        Else

            Dim bHasToolTipChartLabel As Boolean = False
            Dim oTextRange As PowerPoint.TextRange = CurSlide.Shapes("TPAnswers").TextFrame.TextRange
            Dim sAnswerTxt As String = ""
            Dim i As Integer = 0
            Dim arrAnswer As String()

            arrAnswer = Split(CurSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
            'If Answers have test string already these are used for the chart
            'otherwise they are pulled from the slide ANS object or TPAnswers = Default shape

            If arrAnswer.Length < NumAnswers Then
                ReDim Preserve arrAnswer(NumAnswers - 1)
            End If

            For i = 1 To NumAnswers
                If String.IsNullOrEmpty(arrAnswer(i - 1)) Then
                    arrAnswer(i - 1) = oTextRange.Paragraphs(i).Text.Replace(ControlChars.CrLf, " ").Replace(vbTab, " ")
                End If
                If arrAnswer(i - 1).Contains("$") Then
                    bHasToolTipChartLabel = True
                    Exit For
                End If
            Next i

            If bHasToolTipChartLabel Then
                CurChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Orientation = 0
            Else
                CurChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Orientation = 45
            End If
        End If

        Dim FontSize As Integer

        ' Same derivation as the older engine, but it is read after the label orientation is set,
        ' so it uses the plot width at that point.
        FontSize = GetClosestFont(CInt(CurChart.PlotArea.Width / (NumAnswers * 2) / 2))

        Dim xlSeriez As Excel.Series
        For Each xlSeriez In CurChart.SeriesCollection
            For Each oPoint As Excel.Point In xlSeriez.Points
                oPoint.HasDataLabel = True
                oPoint.DataLabel.Font.Size = FontSize
                oPoint.DataLabel.NumberFormat = "@"
                ' Only this last assignment stays in effect, so data labels show as whole
                ' percentages.
                oPoint.DataLabel.NumberFormat = "0%"
            Next
        Next
        ReleaseCOMObjects(xlSeriez)
    End Sub
    '/------------------ 2008 -----------------------------------------

    ''' <summary>
    ''' Takes a size number and returns or finds the available closest font numbers to use
    ''' so charts can have a more intelligent resize on them, rounds up or down on the fly.
    ''' Only numbers of 8-24 are workable so the function stops when it hits those.
    ''' </summary>
    Private Function GetClosestFont(ByVal Value As Integer) As Integer
        ' Zero rounds down and any non-zero value rounds up.
        Dim iDirection As Integer   'Direction 0=down / -1=up

        'If number already in range no need to dig in
        If Value <= 8 Then Return 8
        If Value >= 24 Then Return 24

        'Do math to see if closer to rounding down or up
        If Value < 24 Then iDirection = -1

        ' Every value from 9 to 23 reaching this loop has iDirection set to -1, so it always steps
        ' up to the next listed size: 13 becomes 14, 15 becomes 16 and 23 becomes 24. The loop
        ' cannot run past 24 because 24 is in the list.
        Do
            Select Case Value
                Case 8, 9, 10, 11, 12, 14, 16, 18, 20, 22, 24
                    Return Value
                Case Else
                    If iDirection Then
                        Value = Value + 1
                    Else
                        Value = Value - 1
                    End If
            End Select
        Loop
    End Function
#End Region

End Class
End Namespace
