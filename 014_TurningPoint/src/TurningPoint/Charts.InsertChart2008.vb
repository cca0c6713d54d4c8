' Builds or refreshes the Excel chart embedded on a PowerPoint slide from the lines in the slide's
' "TPAnswers" text box, then restores the chart's layout, colours, correct-answer indicator and
' animation. InsertChart2008 first decides whether to rebuild from scratch, using the class-level
' firstTime flag. A rebuild happens when the caller passes AnswersChanged = False or when no
' "TPChart" shape exists; it deletes any old chart, resets the answer box geometry and fonts, and
' calls AddChart2008. Otherwise the existing embedded workbook is reused and only its data,
' alignment and colours are refreshed. The answer count, capped at ten, sets the worksheet source
' range, the chart height tables and the bullets. Helpers such as SetBullets2008, the Format*2008
' methods, AlignChart2008 and SetChartColors2008 are called in a fixed order on the shared oChart
' and oShape, between turning screen updating off and back on.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.PowerPoint
Imports TurningPoint.CAnsIndicator
Imports TurningPoint.TPPresentationSettings


Namespace TurningPoint
Partial Public Class Charts

    ''' <summary>
    ''' Passing ChartType = Update keeps whatever type is stored in the existing chart's "ChartType"
    ''' tag. bFormatObjects decides whether a rebuild also resets answer box positions, font sizes
    ''' and paragraph cleanup. bIsBullet is passed only to FormatVertical2008, and bFIB and bCAgain
    ''' are not read in this method.
    ''' </summary>
    Public Sub InsertChart2008(ByRef CurSlide As PowerPoint.Slide, ByVal AnswersChanged As Boolean, ByVal ChartType As TPChartType, Optional ByVal bIsBullet As Boolean = False, Optional ByVal bFIB As Boolean = False, Optional ByVal bCAgain As Boolean = True, Optional ByVal bFormatObjects As Boolean = True)
        Dim bChanged As Boolean = True
        Dim bChartAlreadyPresent As Boolean = False
        Dim oldanimeffect As PowerPoint.MsoAnimEffect

        Dim oChart As Excel.Chart
        Dim oShape As PowerPoint.Shape = Nothing

        Dim oWorkbook As Excel.Workbook
        Dim oOtherSheet As Excel.Worksheet

        Dim scalefonts As Boolean = True
        Dim i As Integer
        Dim bStackedBarChart As Boolean = False
        Dim iNumberOfShapes As Integer
        Dim oldEffectIndex As Integer
        Dim newEffect As PowerPoint.Effect
        Dim bSequenceChanged As Boolean = False
        Dim LastValue As Double
        Dim TrimLast As Double
        Dim answerParagraphs As Integer
        Dim oldNumAnswers As Integer
        Dim ChartColors As TPChartColors
        Dim ChartColorIndices As String
        Dim charShapeType As CAnsIndicator.CAIndicator

        ' Screen updating stays off while the chart is deleted, rebuilt and moved, so intermediate
        ' states are not drawn. It is switched back on as the last step of the method.
        ControlModule.ShowScreenUpdating = False

        'check if at least one answer is removed/added/unchanged- if so, set first time to true
        firstTime = False

        ' The logic is inverted from the parameter name: a caller reporting AnswersChanged = False
        ' gets a full rebuild, and the chart on the slide is replaced.
        If AnswersChanged = False Then
            firstTime = True 'load a complete new chart, remove the one on the slide
        End If

        'get the old number of answers to boost correct indicators
        If firstTime Then
            oldNumAnswers = 0
        Else
            ' On an update, the answer count saved on TPAnswers at the end of the previous call is
            ' read back. A missing or non-numeric tag falls back to 0. The value is only forwarded
            ' to the colour routines so they can tell which points are new.
            Try
                oldNumAnswers = Integer.Parse(CurSlide.Shapes.Item("TPAnswers").Tags.Item("oldNumAnswers"))
            Catch ex As Exception
                oldNumAnswers = 0
            End Try
        End If
        'count the number of answers new
        answerParagraphs = CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
        ' -1 is the sentinel for no stored animation position. The effect is only moved back into
        ' place later when this is above -1.
        oldEffectIndex = -1  'by default no position for the chart animation

        ' The seven types listed here take the SetFusionChartBullets path and have no Excel
        ' workbook behind them. Every other type, including Update, leaves bStackedBarChart False
        ' for now; Update is classified again once the real type is read from the shape tag.
        Select Case ChartType
            Case Charts.TPChartType.ThreeDColumn
                bStackedBarChart = True
            Case Charts.TPChartType.TwoDColumn
                bStackedBarChart = True
            Case Charts.TPChartType.ThreeDPie
                bStackedBarChart = True
            Case Charts.TPChartType.TwoDPie
                bStackedBarChart = True
            Case Charts.TPChartType.ThreeDDoughnut
                bStackedBarChart = True
            Case Charts.TPChartType.TwoDDoughnut
                bStackedBarChart = True
            Case Charts.TPChartType.TwoDBar
                bStackedBarChart = True
        End Select

        'check if chart exists
        Try
            ' Looking up a missing shape by name throws, and the catch turns that into a rebuild.
            ' The found chart is hidden until the end of the method, so its intermediate sizes and
            ' data never show.
            oShape = CurSlide.Shapes.Item("TPChart")
            oShape.Visible = MsoTriState.msoFalse
            bChartAlreadyPresent = True
        Catch ex As Exception
            firstTime = True
            bChartAlreadyPresent = False
        End Try

        If bChartAlreadyPresent Then
            If ChartType = TPChartType.Update Then
                ' Update is resolved to the concrete type saved on the chart shape. From this
                ' point on, every branch in the method uses that resolved type.
                ChartType = CInt(Val(oShape.Tags.Item("ChartType")))
                Try
                    Select Case ChartType
                        Case Charts.TPChartType.ThreeDColumn
                            bStackedBarChart = True
                        Case Charts.TPChartType.TwoDColumn
                            bStackedBarChart = True
                        Case Charts.TPChartType.ThreeDPie
                            bStackedBarChart = True
                        Case Charts.TPChartType.TwoDPie
                            bStackedBarChart = True
                        Case Charts.TPChartType.ThreeDDoughnut
                            bStackedBarChart = True
                        Case Charts.TPChartType.TwoDDoughnut
                            bStackedBarChart = True
                        Case Charts.TPChartType.TwoDBar
                            bStackedBarChart = True
                    End Select

                    ' For workbook-backed types, bChanged reports whether the embedded chart's
                    ' Excel type differs from the one this TPChartType expects. For example,
                    ' Horizontal over an xlBarClustered chart gives bChanged = False. Any failure
                    ' while reading the workbook counts as changed.
                    If bStackedBarChart = False Then

                        oWorkbook = oShape.OLEFormat.Object
                        oChart = oWorkbook.ActiveChart
                        Select Case ChartType
                            Case Charts.TPChartType.DisPie
                                If oChart.ChartType = Excel.XlChartType.xl3DPieExploded Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                            Case Charts.TPChartType.Doughnut
                                If CInt(oChart.ChartType) = Excel.XlChartType.xlDoughnut Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                            Case Charts.TPChartType.Horizontal
                                If oChart.ChartType = Excel.XlChartType.xlBarClustered Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                            Case Charts.TPChartType.MMLine
                                If oChart.ChartType = Excel.XlChartType.xlLine Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                            Case Charts.TPChartType.Offset
                                If oChart.ChartType = Excel.XlChartType.xlCylinderBarClustered Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                            Case Charts.TPChartType.Pie
                                If CInt(oChart.ChartType) = Excel.XlChartType.xl3DPie Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                            Case Charts.TPChartType.RnkBubble
                                If oChart.ChartType = Excel.XlChartType.xlBubble3DEffect Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                            Case Charts.TPChartType.RnkXOnly
                                If CInt(oChart.ChartType) = Excel.XlChartType.xl3DColumn Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                            Case Charts.TPChartType.Vertical
                                If oChart.ChartType = Excel.XlChartType.xlCylinderColClustered Then
                                    bChanged = False
                                Else
                                    bChanged = True
                                End If
                        End Select
                    End If
                Catch ex As Exception
                    bChanged = True
                End Try
            End If
        End If

        ' A rebuild deletes the old chart so that AddChart2008 starts from an empty slot. Offset
        ' always gets the full layout reset, whatever the caller passed in bFormatObjects.
        If firstTime Then
            If ChartType = TPChartType.Offset Then
                bFormatObjects = True
            End If
            If bChartAlreadyPresent Then
                CurSlide.Shapes.Item("TPChart").Delete()
            End If
        End If
        'disallow autofit for answerbox
        CurSlide.Shapes.Item("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone


        'apply paragraph spacing settings
        With CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.ParagraphFormat
            ' With LineRule set to true, spacing is measured in lines. Offset gets one blank line
            ' after each answer. Every other type gets 0.2 lines before each paragraph, and
            ' because LineRuleAfter is false there, SpaceAfter = 0 means zero points.
            If ChartType = TPChartType.Offset Then
                .LineRuleWithin = MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = MsoTriState.msoTrue
                .SpaceBefore = 0
                .LineRuleAfter = MsoTriState.msoTrue
                .SpaceAfter = 1
            Else
                .LineRuleWithin = MsoTriState.msoTrue
                .SpaceWithin = 1
                .LineRuleBefore = MsoTriState.msoTrue
                .SpaceBefore = 0.2
                .LineRuleAfter = MsoTriState.msoFalse
                .SpaceAfter = 0
            End If
        End With


        'resize chart to defaults is slide has been newly created
        If firstTime Then
            ' Empty paragraphs are removed before the recount, so blank lines do not count as
            ' answers in the font, range and height decisions that follow.
            If bFormatObjects Then
                ClearEmptyParagraphs(CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1))
                answerParagraphs = CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count


                'making room for chart
                If ChartType <> TPChartType.Offset Then
                    ' The question is moved to the top-left corner to leave room for the chart.
                    ' Offset is excluded because it places the question at Top = 0 further down.
                    CurSlide.Shapes.Item("TPQuestion").Top = 21.625
                    CurSlide.Shapes.Item("TPQuestion").Left = 36
                End If


                If ChartType = Charts.TPChartType.Horizontal Then
                    With CurSlide.Shapes.Item("TPAnswers")
                        .Width = 648
                        .Left = 110
                        .Top = 126

                        .TextFrame.MarginTop = 3.6
                        .TextFrame.MarginBottom = 3.6
                        ' For Horizontal in versions above 9.0, fewer than 10 answers get a fixed
                        ' box height and 32 pt, and longer lists get 28 pt. Older versions switch
                        ' at 8 answers instead and also tighten line spacing to 0.9 when there are
                        ' more than 8 answers.
                        If Val(PPApp.Version) > 9.0 Then
                            ' check the number of answers as a protection against cropping
                            If .TextFrame.TextRange.Paragraphs().Count < 10 Then
                                .Height = 356.375
                                .TextFrame.TextRange.Paragraphs(-1, -1).Font.Size = 32
                            Else
                                .TextFrame.TextRange.Paragraphs(-1, -1).Font.Size = 28
                            End If
                        Else
                            If answerParagraphs > 8 Then
                                .TextFrame.TextRange.ParagraphFormat.SpaceWithin = 0.9
                            End If
                            If .TextFrame.TextRange.Paragraphs().Count < 8 Then
                                .TextFrame.TextRange.Paragraphs(-1, -1).Font.Size = 32
                            Else
                                .TextFrame.TextRange.Paragraphs(-1, -1).Font.Size = 28
                            End If
                        End If
                    End With 'resize
                Else
                    ' Other types in versions above 11.0 choose the font size by rendered line
                    ' count, not paragraph count, so wrapped answers also count. Ten lines or
                    ' fewer get 32 pt, more get 28 pt.
                    If Val(PPApp.Version) > 11.0 Then
                        ' check the number of answers as a protection against cropping
                        If CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Lines(-1, -1).Count <= 10 Then
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size = 32
                        Else
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size = 28
                        End If
                    End If
                End If

                ' This is a second adjustment for full lists in versions above 11.0. Horizontal
                ' with exactly 10 answers is capped at 28 pt. Vertical, pie and doughnut types
                ' drop to 30 pt at 9 answers and 27 pt at 10. Application.DoEvents processes
                ' pending messages after each of these font changes.
                If Val(PPApp.Version) > 11.0 Then
                    If ChartType = TPChartType.Horizontal Then
                        If answerParagraphs = 10 Then
                            If CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size > 28.0 Then
                                CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size = 28
                            End If
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    ElseIf ChartType = TPChartType.Vertical Or ChartType = TPChartType.DisPie Or ChartType = TPChartType.Doughnut Or ChartType = TPChartType.Pie Then
                        If answerParagraphs = 9 Then
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size = 30
                            System.Windows.Forms.Application.DoEvents()
                        ElseIf answerParagraphs = 10 Then
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size = 27
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If
                Else
                    ' In older versions, Horizontal lets the answer box grow to fit its text, with
                    ' 32 pt for up to nine answers and 28 pt above that.
                    If ChartType = TPChartType.Horizontal Then
                        If answerParagraphs <= 8 Then
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size = 32
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                        ElseIf answerParagraphs = 9 Then
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size = 32
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                        ElseIf answerParagraphs > 9 Then
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Size = 28
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If

                ' Vertical and pie-style charts keep the answers in the left half of the slide:
                ' width = half slide width minus Left, so a 720-wide slide gives 360 - 36 = 324.
                ' Horizontal turns off font scaling on a changed rebuild, or when the box sits
                ' anywhere other than Top 90 / Left 110. Offset fills the slide below the
                ' question, so 720 x 540 gives a 580 x 450 box.
                With CurSlide.Shapes.Item("TPAnswers")
                    Select Case ChartType
                        Case TPChartType.Vertical, TPChartType.Pie, TPChartType.DisPie, TPChartType.Doughnut
                            If bChanged Then
                                .Left = 36
                                .Top = 126
                                .Width = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - CurSlide.Shapes.Item("TPAnswers").Left
                            End If
                        Case Charts.TPChartType.Horizontal
                            If bChanged And firstTime Then
                                .Left = 110
                                scalefonts = False
                            ElseIf .Top <> 90 Or .Left <> 110 Then
                                scalefonts = False
                            End If
                        Case Charts.TPChartType.Offset
                            CurSlide.Shapes.Item("TPQuestion").Top = 0
                            .Width = PPApp.ActivePresentation.PageSetup.SlideWidth - 140
                            .Left = 110
                            .Top = 90
                            .Height = PPApp.ActivePresentation.PageSetup.SlideHeight - 90
                    End Select
                End With

            Else

                ' Without bFormatObjects, only Horizontal is touched: font scaling is turned off,
                ' and before version 12 the answer box autosizes to its text.
                If ChartType = TPChartType.Horizontal Then
                    If bChanged And firstTime Then
                        scalefonts = False
                        If Val(PPApp.Version) < 12.0 Then
                            CurSlide.Shapes.Item("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                        End If
                    End If
                End If
            End If

        End If

        If firstTime = True Then
            ControlModule.ShowScreenUpdating = False
            ' Later steps use oShape as the chart shape and read its embedded workbook, so on a
            ' rebuild they depend on this call producing the chart.
            AddChart2008(CurSlide, oShape, ChartType, answerParagraphs, bChanged, scalefonts)
        Else
            ' On an update, the chart's current animation position and effect type are saved and
            ' the effect is deleted, so it can be added again after the refresh with the same look
            ' and order. If the chart has no animation, the exception is swallowed,
            ' bSequenceChanged stays False, and Appear is used later.
            Try
                If Val(PPApp.Version) > 9.0 Then
                    'store old eff index
                    oldEffectIndex = m_oResponseReminders.GetEffectIndex(CurSlide.TimeLine, "TPChart")
                End If
                With CurSlide.TimeLine.MainSequence.FindFirstAnimationFor(CurSlide.Shapes.Item("TPChart"))
                    oldanimeffect = .EffectType
                    .Delete()
                End With
                bSequenceChanged = True
            Catch ex As Exception
            End Try
        End If


        ' Fusion-style types only need their bullets rebuilt. Workbook charts get their first
        ' sheet cleared and B1 set to a single space before SetBullets2008 writes the answers. An
        ' update keeps an existing B1 value, because the header cell is refilled only when it is
        ' empty.
        If bStackedBarChart Then
            SetFusionChartBullets(CurSlide, answerParagraphs, True)
        Else
            oWorkbook = oShape.OLEFormat.Object
            oChart = oWorkbook.ActiveChart
            oOtherSheet = oWorkbook.Worksheets(1)
            oOtherSheet.Cells.ClearContents()
            If firstTime Then
                oOtherSheet.Cells(1, 2).value = " "
            Else
                If oOtherSheet.Cells(1, 2).value = Nothing Then
                    oOtherSheet.Cells(1, 2).value = " "
                End If
            End If
            SetBullets2008(CurSlide, oChart, answerParagraphs, True, False)
        End If

        ' The cap is applied only after the bullets were written with the full count. The source
        ' range, the B2:K11 format range and the height tables below all cover at most ten
        ' answers.
        If (answerParagraphs > 10) Then
            answerParagraphs = 10
        End If

        ' A rebuild formats the data cells from the presentation setting and records that format
        ' on the slide when no ValueFormat tag exists yet. An update prefers the slide's tag, so a
        ' format chosen for this slide survives a refresh.
        With CurSlide
            If firstTime Then
                If Not bStackedBarChart Then
                    oOtherSheet.Range("B2:K11").NumberFormat = m_oSettings.PresentationSettings.ChartValueFormat
                End If
                If .Tags.Item("ValueFormat") = "" Then
                    .Tags.Add("ValueFormat", m_oSettings.PresentationSettings.ChartValueFormat)
                End If
            Else
                If Not bStackedBarChart Then
                    If Not .Tags.Item("ValueFormat") = "" Then
                        oOtherSheet.Range("B2:K11").NumberFormat = .Tags.Item("ValueFormat")
                    Else
                        oOtherSheet.Range("B2:K11").NumberFormat = m_oSettings.PresentationSettings.ChartValueFormat
                    End If
                End If
            End If
        End With

        ' Row 1 holds the headers and each answer adds one row, so n answers end at row n + 1. For
        ' example, 4 answers give A1:B5. Any error while setting the source or refreshing is
        ' ignored.
        Try
            Select Case answerParagraphs
                Case 1
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B2"))

                Case 2
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B3"))

                Case 3
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B4"))

                Case 4
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B5"))

                Case 5
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B6"))

                Case 6
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B7"))

                Case 7
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B8"))

                Case 8
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B9"))

                Case 9
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B10"))

                Case 10
                    oChart.SetSourceData(oOtherSheet.Range("A1", "B11"))

            End Select

            oChart.Refresh()

        Catch ex As Exception
        End Try


        ' The sheet and workbook references are released once the data is in place. oChart is
        ' still used for formatting and is released near the end.
        ReleaseCOMObjects(oOtherSheet)

        ReleaseCOMObjects(oWorkbook)

        ' Interpolating blanks and VaryByCategories gives each answer point its own colour.
        ' Trimming legend entries and the vertical alias step run only when the caller reports
        ' AnswersChanged.
        If Not bStackedBarChart Then
            With oChart
                .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
                .ChartGroups(1).VaryByCategories = True
            End With

            Try
                If oChart.HasLegend Then
                    If AnswersChanged Then
                        FormatLegEntryLength(CObj(oChart))
                    End If
                End If

                If ChartType = TPChartType.Vertical Then
                    If AnswersChanged Then
                        FormatVerticalChartAlias(CObj(oChart))
                    End If

                End If 'Vertical
            Catch ex As Exception
            End Try

        End If 'not stacked bar chart

        ' Type-specific formatting runs only on a rebuild, and MMLine has no formatting step. An
        ' update of a workbook chart only realigns it against the answers.
        If firstTime Then
            Select Case ChartType
                Case TPChartType.Vertical
                    FormatVertical2008(CurSlide, oChart, answerParagraphs, bIsBullet, scalefonts)
                Case TPChartType.Doughnut
                    FormatDoughnut2008(CurSlide, oChart, answerParagraphs, ChartType, AnswersChanged, scalefonts)
                Case TPChartType.DisPie, TPChartType.Pie
                    FormatPie2008(CurSlide, oChart, answerParagraphs, ChartType, AnswersChanged, scalefonts)
                Case TPChartType.Horizontal
                    FormatHorizontal2008(CurSlide, oChart, answerParagraphs, AnswersChanged, scalefonts)
                    AlignChart2008(CurSlide, oShape, ChartType, answerParagraphs, oChart)
                Case TPChartType.Offset
                    FormatOffSet2008(CurSlide, oChart, answerParagraphs, scalefonts)
                Case TPChartType.MMLine
            End Select
        Else
            If Not bStackedBarChart Then

                AlignChart2008(CurSlide, oShape, ChartType, answerParagraphs, oChart)
            End If

        End If

        ' Unlocking the aspect ratio lets the height tables below change the height without also
        ' scaling the width.
        If ChartType = TPChartType.Offset Or ChartType = TPChartType.Horizontal Then
            oShape.LockAspectRatio = MsoTriState.msoFalse
        End If

        'add correct indicators if needed
        For iNumberOfShapes = CurSlide.Shapes.Count To 1 Step -1

            ' Shapes are scanned from the top of the z-order down. The first shape tagged CorShape
            ' sets the indicator type from its ShapeType tag, falling back to CheckMark, and Exit
            ' For means only one indicator is re-added. Custom indicators pass True to
            ' AddIndicator.
            If CurSlide.Shapes.Item(iNumberOfShapes).Tags.Item("CorShape") = "True" Then
                Try
                    charShapeType = CInt(CurSlide.Shapes.Item(iNumberOfShapes).Tags.Item("ShapeType"))
                Catch
                    charShapeType = CAIndicator.CheckMark
                End Try
                If charShapeType = CAIndicator.Custom Then
                    m_oCAIndicators.AddIndicator(CurSlide, charShapeType, "", True)
                Else
                    m_oCAIndicators.AddIndicator(CurSlide, charShapeType, "", False)
                End If
                Exit For
            End If

        Next iNumberOfShapes

        ' Slide tags override the presentation-wide defaults, so a colour choice made for one
        ' slide is kept across refreshes.
        If CurSlide.Tags.Item("ChartColors") <> "" Then
            ChartColors = CInt(Val(CurSlide.Tags.Item("ChartColors")))
        Else
            ChartColors = m_oSettings.PresentationSettings.ChartColors
        End If
        If CurSlide.Tags.Item("ChartColorIndices") <> "" Then
            ChartColorIndices = CurSlide.Tags.Item("ChartColorIndices")
        Else
            ChartColorIndices = m_oSettings.ChartColorIndices
        End If

        ' On a rebuild, Vertical moves its plot area down by 50 while keeping the bottom edge in
        ' place. Horizontal sits 70 to the left of and 45 above the answers, and Offset sits 10
        ' below the answers' top. Height comes from the answer count, for example 3 answers give
        ' 200 for Horizontal and 260 for Offset.
        If firstTime Then
            If ChartType = TPChartType.Vertical Then
                oChart.PlotArea.Height = oChart.PlotArea.Height - 50
                oChart.PlotArea.Top = oChart.PlotArea.Top + 50
            ElseIf ChartType = TPChartType.Horizontal Then
                oShape.Left = CurSlide.Shapes.Item("TPAnswers").Left - 70
                oShape.Top = CurSlide.Shapes.Item("TPAnswers").Top - 45
                Select Case answerParagraphs
                    Case 1
                        oShape.Height = 110
                    Case 2
                        oShape.Height = 150
                    Case 3
                        oShape.Height = 200
                    Case 4
                        oShape.Height = 240
                    Case 5
                        oShape.Height = 290
                    Case 6
                        oShape.Height = 330
                    Case 7
                        oShape.Height = 380
                    Case 8
                        oShape.Height = 395
                    Case 9
                        oShape.Height = 400
                    Case 10
                        oShape.Height = 400
                End Select
            ElseIf ChartType = TPChartType.Offset Then
                oShape.Left = CurSlide.Shapes.Item("TPAnswers").Left - 70
                oShape.Top = CurSlide.Shapes.Item("TPAnswers").Top + 10
                Select Case answerParagraphs
                    Case 1
                        oShape.Height = 175
                    Case 2
                        oShape.Height = 190
                    Case 3
                        oShape.Height = 260
                    Case 4
                        oShape.Height = 340
                    Case 5
                        oShape.Height = 420
                    Case 6
                        oShape.Height = 440
                    Case 7
                        oShape.Height = 440
                    Case 8
                        oShape.Height = 420
                    Case 9
                        oShape.Height = 410
                    Case 10
                        oShape.Height = 410
                End Select
            End If
        End If
        ' Clearing the indices in colour-scheme mode means an empty value is saved to the slide
        ' tag, so the scheme is applied again on the next call. CorrectIncorrect colours points
        ' from the slide's "Values" tag. Any colouring error is ignored, and in that case the tag
        ' is not written.
        Try
            If ChartColors = TPChartColors.ColorScheme Then
                ChartColorIndices = ""  'so only color scheme settings are forced - next time even if color index defined they are overridden
                SetChartColors2008(oChart, ChartType, ChartColorIndices, oldNumAnswers)

                If ChartType = TPChartType.Horizontal And answerParagraphs > 5 Then
                    oChart.SeriesCollection(1).Points(6).Fill.ForeColor.SchemeColor = 10
                End If

            ElseIf ChartColors = TPChartColors.UserDefined Then
                SetChartColors2008(oChart, ChartType, ChartColorIndices, oldNumAnswers)
            ElseIf ChartColors = TPChartColors.CorrectIncorrect Then
                SetCorrectPoints2008(oChart, CurSlide.Tags.Item("Values"), ChartType, ChartColorIndices, oldNumAnswers)
            End If
            CurSlide.Tags.Add("ChartColorIndices", ChartColorIndices)
        Catch ex As Exception
        End Try
        ' The answer text is brought in front of the chart so overlapping chart areas cannot cover
        ' it.
        CurSlide.Shapes.Item("TPAnswers").ZOrder(MsoZOrderCmd.msoBringToFront)


        LastValue = 0
        ' LastValue is how far the doughnut's bottom edge extends past the slide. With top 200,
        ' height 400 and slide height 540, LastValue is 60. A tall chart that overshoots by more
        ' than 10 moves up by half of that, to 170, and the final check pulls it up another 30 so
        ' the bottom edge sits on the slide edge. In the else branch a negative LastValue moves
        ' the chart down until its bottom meets the slide edge.
        If ChartType = TPChartType.Doughnut Then
            LastValue = CurSlide.Shapes.Item("TPChart").Top + CurSlide.Shapes.Item("TPChart").Height - PPApp.ActivePresentation.PageSetup.SlideHeight
            If LastValue > 10 AndAlso CurSlide.Shapes.Item("TPChart").Height > 350 Then
                CurSlide.Shapes.Item("TPChart").Top = CurSlide.Shapes.Item("TPChart").Top - (LastValue / 2)
            Else
                CurSlide.Shapes.Item("TPChart").Top = CurSlide.Shapes.Item("TPChart").Top - LastValue
            End If
            If CurSlide.Shapes.Item("TPChart").Top + CurSlide.Shapes.Item("TPChart").Height > PPApp.ActivePresentation.PageSetup.SlideHeight Then
                TrimLast = CurSlide.Shapes.Item("TPChart").Top + CurSlide.Shapes.Item("TPChart").Height - PPApp.ActivePresentation.PageSetup.SlideHeight
                CurSlide.Shapes.Item("TPChart").Top = CurSlide.Shapes.Item("TPChart").Top - TrimLast
            End If
        End If

        'turn off autofit for the legend so it won't resize text,
        'dealing with the autofit property here gives better results than
        'setting it in the add method, just don't ask why.
        If Not bStackedBarChart Then
            Try
                If oChart.HasLegend = True Then
                    FormatLegEntryLength2008(oShape, oChart)
                End If
            Catch

            End Try
            ' For cylinder-column, clustered-bar and cylinder-bar charts, turning off the
            ' ChartScale setting pins the value axis to the range 0 to 1. Turning it on hands both
            ' limits back to Excel.
            If oChart.ChartType = Excel.XlChartType.xlCylinderColClustered Or oChart.ChartType = Excel.XlChartType.xlBarClustered Or oChart.ChartType = Excel.XlChartType.xlCylinderBarClustered Then

                If Not m_oSettings.PresentationSettings.ChartScale Then

                    'data starts at zero, make the value axis start at zero.
                    oChart.Axes(Excel.XlAxisType.xlValue).maximumscaleisauto = False
                    oChart.Axes(Excel.XlAxisType.xlValue).maximumscale = 1
                    oChart.Axes(Excel.XlAxisType.xlValue).minimumscaleisauto = False
                    oChart.Axes(Excel.XlAxisType.xlValue).minimumscale = 0
                Else
                    oChart.Axes(Excel.XlAxisType.xlValue).maximumscaleisauto = True
                    oChart.Axes(Excel.XlAxisType.xlValue).minimumscaleisauto = True
                End If

            End If
        End If
        ' Right-to-left alignment is applied while the chart is still hidden, just before it is
        ' shown.
        Language.RTLAlignShape(CurSlide, oShape)

        oShape.Visible = MsoTriState.msoTrue

        If Not bStackedBarChart Then

            oChart.Activate()
            oChart.Refresh()
        End If
        ' The re-added effect reuses the deleted effect's type when one was removed, and Appear
        ' otherwise, then returns to its saved position. Versions 9.0 and below use the older
        ' AnimationSettings object instead of the timeline.
        Try
            If Val(PPApp.Version) > 9.0 Then
                If bSequenceChanged Then
                    newEffect = CurSlide.TimeLine.MainSequence.AddEffect(CurSlide.Shapes.Item("TPChart"), oldanimeffect, 0, 1, -1)
                Else
                    newEffect = CurSlide.TimeLine.MainSequence.AddEffect(CurSlide.Shapes.Item("TPChart"), PowerPoint.MsoAnimEffect.msoAnimEffectAppear, 0, 1, -1)
                End If
                If oldEffectIndex > -1 Then
                    newEffect.MoveTo(oldEffectIndex)
                End If
            Else
                oShape.AnimationSettings.Animate = MsoTriState.msoTrue
                If oldEffectIndex > -1 Then
                    oShape.AnimationSettings.AnimationOrder = oldEffectIndex
                End If
            End If
        Catch
        End Try
        'reorder non-correct answers
        i = 0
        ' Each pass examines the first effect of the main sequence. When its shape is tagged
        ' CorShape, the effect moves to Count - i, so tagged effects collect at the end, each
        ' placed just before the ones moved earlier. Any error stops the reordering silently.
        Try
            For iNumberOfShapes = CurSlide.TimeLine.MainSequence.Count To 1 Step -1
                If CurSlide.TimeLine.MainSequence.Item(1).Shape.Tags.Item("CorShape") = "True" Then
                    CurSlide.TimeLine.MainSequence.Item(1).MoveTo(CurSlide.TimeLine.MainSequence.Count - i)
                    i += 1

                End If
            Next iNumberOfShapes
        Catch ex As Exception

        End Try

        ReleaseCOMObjects(oChart)
        ReleaseCOMObjects(oWorkbook)
        ReleaseCOMObjects(oShape)
        Try
            ' The capped count saved here becomes oldNumAnswers on the next call. Its tag is what
            ' separates new answers from existing ones when colours are applied.
            CurSlide.Shapes.Item("TPAnswers").Tags.Add("oldNumAnswers", CStr(answerParagraphs))
        Catch
        End Try


        Try
            ' Places an empty string on the system clipboard, ignoring any failure to open the
            ' clipboard.
            System.Windows.Forms.Clipboard.SetDataObject("")
        Catch
        End Try
        ' The chart is made visible again by name as well, and screen updating is restored, which
        ' ends the hidden-update window opened at the start.
        CurSlide.Shapes.Item("TPChart").Visible = Microsoft.Office.Core.MsoTriState.msoTrue
        ControlModule.ShowScreenUpdating = True

    End Sub

End Class
End Namespace
