Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports XL = Microsoft.Office.Interop.Excel

Namespace TurningPoint
Partial Public Class Charts2008

    ''' <summary>
    ''' Styles a poll result as face-on 3D cylinders with one colour per answer and percentage
    ''' labels. NumAnswers must be at least 1, because zero makes the label-size quotient infinite
    ''' and that cannot convert to Integer. The slide must hold a shape named TPAnswers.
    ''' </summary>
    Private Sub FormatVertical(ByRef CurSlide As PPT.Slide, ByRef CurChart As XL.Chart, ByVal NumAnswers As Integer, Optional ByVal bIsBullet As Boolean = False, Optional ByVal bMvSt As Boolean = True)

        ' This function will format all of the Vertical Bar Charts
        Dim CurSer As XL.Series
        Dim CurPoint As XL.Point
        Dim NewFontSize As Integer

        ' We're using a custom slide layout that will need vertical spacing
        If bMvSt Then
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                ' -1 is msoTrue, so within and before spacing count in lines. After spacing, set
                ' with 0, counts in points.
                .LineRuleWithin = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceBefore = 0.2
                .LineRuleAfter = Microsoft.Office.Core.MsoTriState.msoFalse
                .SpaceAfter = 0
            End With
        End If

        With CurChart

            ' Clear out any existing settings in the chart area
            .ChartArea.ClearFormats()
            .DisplayBlanksAs = XL.XlDisplayBlanksAs.xlInterpolated
            ' Explode the bars so that they are different colors and are not connected to one another
            .ChartGroups(1).VaryByCategories = True

            ' Set up remainder of the chart type and basic look and feel
            .ChartType = XL.XlChartType.xlCylinderColClustered
            ' Zero rotation and elevation show the cylinders face-on.
            .Rotation = 0
            .Elevation = 0
            .Perspective = 60
            .PlotArea.Top = 50
            .PlotArea.Left = 0
            .Axes(XL.XlAxisType.xlValue).Border.LineStyle = -4142
            .Axes(XL.XlAxisType.xlValue).TickLabelPosition = -4142
            .Axes(XL.XlAxisType.xlCategory).Border.LineStyle = -4142
            .HasLegend = False
            .HasTitle = False

        End With

        With CurChart
            ' Remove the gridlines on the Y Axis
            .Axes(XL.XlAxisType.xlValue).HasMajorGridlines = False
            .Axes(XL.XlAxisType.xlValue).HasMinorGridlines = False
            .Floor.Interior.ColorIndex = 2
        End With

        ' Category labels use 12 points for up to seven answers and 10 points for eight or more.
        If NumAnswers < 8 Then
            CurChart.Axes(XL.XlAxisType.xlCategory).TickLabels.Font.Size = 12
        Else
            CurChart.Axes(XL.XlAxisType.xlCategory).TickLabels.Font.Size = 10
        End If

        If bIsBullet Then
            ' See if we need to turn on the horizontal orientation
            CurChart.Axes(XL.XlAxisType.xlCategory).TickLabels.Orientation = 0
        Else
            Dim HoldHorizontal As Boolean = False
            Dim HoldRange As PPT.TextRange
            Dim HoldText As String = ""
            Dim i As Integer = 0
            Dim AnswerText() As String

            HoldRange = CurSlide.Shapes("TPAnswers").TextFrame.TextRange
            ' Tag entries pair with answers by position. When the tag has fewer entries than
            ' NumAnswers, the padded slots stay Nothing and are filled from the matching TPAnswers
            ' paragraph.
            AnswerText = Split(CurSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
            If AnswerText.Length < NumAnswers Then
                ReDim Preserve AnswerText(NumAnswers - 1)
            End If

            For i = 1 To NumAnswers
                If String.IsNullOrEmpty(AnswerText(i - 1)) Then
                    ' Paragraphs is 1-based and the array is 0-based, hence i - 1.
                    AnswerText(i - 1) = HoldRange.Paragraphs(i).Text.Replace(vbCrLf, " ").Replace(vbTab, " ")
                End If
                ' One answer containing "$" keeps every label horizontal. The scan stops at that
                ' answer, so later slots may stay Nothing.
                If AnswerText(i - 1).Contains("$") Then
                    HoldHorizontal = True
                    Exit For
                End If
            Next

            If HoldHorizontal Then
                ' See if we need to turn on the horizontal orientation
                CurChart.Axes(XL.XlAxisType.xlCategory).TickLabels.Orientation = 0
            Else
                ' Orientation is in degrees.
                CurChart.Axes(XL.XlAxisType.xlCategory).TickLabels.Orientation = 45
            End If
        End If

        ' Get the close font to size things
        NewFontSize = Me.GetClosestFont((CurChart.PlotArea.Width / (2 * NumAnswers)) / 2)

        For Each CurSer In CurChart.SeriesCollection()
            For Each CurPoint In CurSer.Points()
                CurPoint.HasDataLabel = True
                CurPoint.DataLabel.Font.Size = NewFontSize
                CurPoint.DataLabel.NumberFormat = "@"
                ' The last format applied is "0%", so a value of 0.25 shows as 25%.
                CurPoint.DataLabel.NumberFormat = "0%"
            Next
        Next

        ReleaseCOMObjects(CurSer)

    End Sub

    ''' <summary>
    ''' Snaps a size onto the list 8 to 12, 14, 16, and so on up to 24. Callers pass plot width / (2
    ''' * answers) / 2, so a 480-point plot with 6 answers gives 20. The argument is rounded to an
    ''' Integer first. Anything at or below 8 returns 8, and anything at or above 24 returns 24.
    ''' </summary>
    Private Function GetClosestFont(ByVal Value As Integer) As Integer
        Dim Increment As Integer

        ' If we're too small or too large, then give them the max or min values
        If Value <= 8 Then Return 8
        If Value >= 24 Then Return 24

        If Value < 24 Then
            Increment = -1
        End If

        ' Increment is always -1 by this point, so values only move upward. An odd value from 13
        ' to 23 becomes the next even size, so 13 becomes 14 and 21 becomes 22.
        While True
            Select Case Value
                Case 9, 10, 11, 12, 14, 16, 18, 20, 22, 24, 8
                    ' This is the number we want if we hit one of these
                    Return Value
                Case Else
                    ' Increment until we find the closest
                    If Increment <> 0 Then
                        Value += 1
                    Else
                        Value -= 1
                    End If
            End Select
        End While

    End Function

    Private Sub FormatHorizontal(ByRef CurSlide As PPT.Slide, ByRef CurChart As XL.Chart, ByVal NumAnswers As Integer, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)

        ' This function will format all of the horizontal bar charts
        Dim NewFontSize As Integer

        If bMvSt Then
            CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PPT.PpAutoSize.ppAutoSizeNone

            ' We're using a custom slide layout that will need vertical spacing
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                .LineRuleWithin = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceBefore = 0.2
                .LineRuleAfter = Microsoft.Office.Core.MsoTriState.msoFalse
                .SpaceAfter = 0
            End With

            CurSlide.Shapes("TPAnswers").Left = 110
        ElseIf CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.LineRuleAfter = Microsoft.Office.Core.MsoTriState.msoTrue Then
            ' The bar charts don't allow for vertical alignment or auto-sizing in PPT2007
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                ' Puts after-spacing back in points and before-spacing in lines, matching the
                ' spacing set when bMvSt is true.
                .LineRuleAfter = Microsoft.Office.Core.MsoTriState.msoFalse
                .LineRuleBefore = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceBefore = 0.2
            End With
        End If

        With CurChart
            ' Clear out any existing settings in the chart area
            .ChartArea.ClearFormats()
            .DisplayBlanksAs = XL.XlDisplayBlanksAs.xlInterpolated
            ' Explode the bars so that they are different colors and are not connected to one another
            .ChartGroups(1).VaryByCategories = True
            ' Remove the legend
            .HasLegend = False
            ' Set up the new chart type
            .ChartType = XL.XlChartType.xlBarClustered
            ' Set the bar spacing and gap width
            .ChartGroups(1).GapWidth = 20
            .ChartGroups(1).Overlap = 0
            ' Set the borders so that they go away
            .Axes(XL.XlAxisType.xlCategory).Border.LineStyle = -4142
            .Axes(XL.XlAxisType.xlValue).Border.LineStyle = -4142
            ' Set the tick labels so they don't show
            .Axes(XL.XlAxisType.xlCategory).TickLabelPosition = -4142
            .Axes(XL.XlAxisType.xlValue).TickLabelPosition = -4142
        End With

        With CurChart
            ' Remove the gridlines on the Y Axis
            .Axes(XL.XlAxisType.xlValue).HasMajorGridlines = False
            .Axes(XL.XlAxisType.xlValue).HasMinorGridlines = False
        End With

        ' Get the close font to size things
        NewFontSize = Me.GetClosestFont((CurChart.PlotArea.Width / (2 * NumAnswers)) / 2)

        ' Add data labels
        With CurChart
            ' Show data labels on the series
            .SeriesCollection(1).HasDataLabels = True
            .SeriesCollection(1).DataLabels.font.size = NewFontSize
            .SeriesCollection(1).DataLabels.Position = 4
            ' Make the series not have a border
            .SeriesCollection(1).Border.LineStyle = -4142
        End With

    End Sub

    Private Sub FormatPie(ByRef CurSlide As PPT.Slide, ByRef CurChart As XL.Chart, ByVal NumAnswers As Integer, ByVal ChartType As TPChartType, ByVal AnswersChanged As Boolean, Optional ByVal bMvSt As Boolean = True)

        ' This function will format all of the pie charts
        Dim CurSer As XL.Series
        Dim NewFontSize As Integer


        If bMvSt Then
            ' We're using a custom slide layout that will need vertical spacing
            With CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                .LineRuleWithin = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = Microsoft.Office.Core.MsoTriState.msoTrue
                .SpaceBefore = 0.2
                .LineRuleAfter = Microsoft.Office.Core.MsoTriState.msoFalse
                .SpaceAfter = 0
            End With
        End If

        ' Any other chart type leaves the current type unchanged.
        Select Case ChartType
            Case TPChartType.Pie
                CurChart.ChartType = XL.XlChartType.xl3DPie
            Case TPChartType.DisPie
                CurChart.ChartType = XL.XlChartType.xl3DPieExploded
        End Select

        ' Show the legend at the bottom
        With CurChart
            .HasLegend = True
            .Legend.Position = XL.XlLegendPosition.xlLegendPositionBottom
        End With

        ' Turn off auto font scaling
        With CurChart
            .Legend.AutoScaleFont = False
            .Legend.Font.Size = 12
        End With

        ' Widens the plot by 20 points per pass until it reaches 230 or stops growing. DoEvents
        ' lets PowerPoint process each resize before Width is read again.
        Do While CurChart.PlotArea.Width < 230
            Dim PrevWidth As Double = CurChart.PlotArea.Width
            System.Windows.Forms.Application.DoEvents()
            With CurChart
                ' Increase the size of the new chart
                .PlotArea.Width += 20
                ' Moving left by half the growth keeps the plot centred.
                .PlotArea.Left -= 10
                .PlotArea.Top = 20
            End With

            ' 10 Answers always seem to be an issue with the layout
            If NumAnswers = 10 And CurChart.Legend.Height = 152 Then
                ' Grows the chart 10 points and reapplies the bottom position and the height until
                ' the height reads back as 178.
                Do While CurChart.Legend.Height <> 178
                    CurChart.ChartArea.Height += 10
                    CurChart.Legend.Position = XL.XlLegendPosition.xlLegendPositionBottom
                    CurChart.Legend.Height = 178
                Loop
            End If

            If CurChart.PlotArea.Width <= PrevWidth Then Exit Do
        Loop

        With CurChart
            ' We want to remove the border
            .PlotArea.Border.LineStyle = -4142
        End With

        ' Get the close font to size things
        NewFontSize = Me.GetClosestFont((CurChart.PlotArea.Width / (2 * NumAnswers)) / 2)

        For Each CurSer In CurChart.SeriesCollection()

            ' Display the data labels
            CurSer.HasDataLabels = True
            CurSer.DataLabels.Position = XL.XlDataLabelPosition.xlLabelPositionBestFit
            CurSer.DataLabels.AutoScaleFont = False
            CurSer.DataLabels.VerticalAlignment = -4160
            ' Pie labels use one and a half times the computed size, snapped again. For example,
            ' 12 gives 18, 14 gives 22, and 16 or more gives 24.
            CurSer.DataLabels.font.size = Me.GetClosestFont(NewFontSize * 1.5)

        Next

        CurChart.HasTitle = False

        ' Clean-up 
        ReleaseCOMObjects(CurSer)
    End Sub

End Class
End Namespace
