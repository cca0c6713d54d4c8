' Builds or rebuilds the results chart on a slide from the paragraphs of its "TPAnswers" text box.
' A call is a first-time build when AnswersChanged is False or no "TPChart" shape exists;
' otherwise it updates the existing chart. Each call resolves the chart type and checks whether an
' existing Graph chart already matches it, then lays out the answer box. It then creates the chart
' through AddChart or saves the chart's animation, refills bullets and number formats, and runs
' the type-specific formatters, correct-answer indicator, colors, axis scale and animation. State
' passes between calls through the class-level firstTime field and through slide and shape tags
' such as "ChartType", "ValueFormat", "ChartColors", "ChartColorIndices" and "oldNumAnswers".
' Screen updating and culture are switched at the start and restored at the end, and Option Strict
' Off allows the late-bound Graph calls.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Namespace TurningPoint
Partial Public Class Charts
    ''' <summary>
    ''' CurSlide must contain shapes named "TPAnswers" and "TPQuestion". ChartType Update means
    ''' reuse the type stored in the chart's "ChartType" tag. bFormatObjects and bResponsesOnly
    ''' control whether the answer and question boxes are repositioned and resized on a first-time
    ''' build.
    ''' </summary>
    Public Sub InsertChart(ByRef CurSlide As PowerPoint.Slide, ByVal AnswersChanged As Boolean, ByVal ChartType As TPChartType, Optional ByVal bIsBullet As Boolean = False, Optional ByVal bFIB As Boolean = False, Optional ByVal bCAgain As Boolean = True, Optional ByVal bFormatObjects As Boolean = True, Optional ByVal bResponsesOnly As Boolean = False)
        Dim oDS As Microsoft.Office.Interop.Graph.DataSheet
        Dim oChart As Microsoft.Office.Interop.Graph.Chart
        Dim oTPChart As PowerPoint.Shape
        ' Starts True and becomes False only when an existing Graph chart already has the Graph
        ' type that matches the requested type, so layout that depends on a type change is
        ' skipped.
        Dim bChartTypeChanged As Boolean = True
        Dim bOldChartExists As Boolean = False
        Dim bIsChartFusion As Boolean = False
        Dim iReturn As Integer
        ' Holds the indicator kind read from the "ShapeType" tag of the slide's correct-answer
        ' shape, so the indicator can be recreated after the chart changes.
        Dim bOldIsCorrect As CAnsIndicator.CAIndicator
        Dim dHeight As Double
        Dim bNeedToMoveDown As Boolean
        Dim bIsPCS As Boolean
        Dim iOldOrder As Integer = 0
        Dim iNewOrder As Integer = 0
        Dim bDoHorizontal As Boolean = True
        Dim bColorFirstPointGray As Boolean
        Dim bHasEffect As Boolean = False
        Dim eOldEffectType As PowerPoint.MsoAnimEffect
        Dim iChartIndex As Integer = -1
        Dim sOldValueFormat As String = ""
        Dim sNewValueFormat As String = ""

        ControlModule.ShowScreenUpdating = False
        ' The result is kept so RestoreCulture runs at the end only when SetCulture reported True.
        bIsPCS = ControlModule.SetCulture
        firstTime = False
        ' A call with AnswersChanged False is treated as a full rebuild; firstTime can also be
        ' forced True below when no chart shape exists.
        If AnswersChanged = False Then firstTime = True
        Dim oldNumAnswers As Integer
        If firstTime = True Then
            oldNumAnswers = 0
        Else
            ' A missing or non-numeric "oldNumAnswers" tag gives 0; the tag is written at the end
            ' of this method and is later passed to the color routines as the previous answer
            ' count.
            Try
                'finds current number of answers
                oldNumAnswers = Integer.Parse(CurSlide.Shapes("TPAnswers").Tags("oldNumAnswers"))
            Catch ex As Exception
                oldNumAnswers = 0
            End Try
        End If
        Dim iNumAnswers2 As Integer
        Dim iNumAnswers As Integer

        'Gets number of paragraphs / answers
        iNumAnswers = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
        iChartIndex = -1
        ' These types are drawn as fusion charts; every other type is an embedded Graph OLE chart
        ' reached through OLEFormat.Object.
        Select Case ChartType
            Case TPChartType.ThreeDColumn
                bIsChartFusion = True
            Case TPChartType.TwoDColumn
                bIsChartFusion = True
            Case TPChartType.ThreeDPie
                bIsChartFusion = True
            Case TPChartType.TwoDPie
                bIsChartFusion = True
            Case TPChartType.ThreeDDoughnut
                bIsChartFusion = True
            Case TPChartType.TwoDDoughnut
                bIsChartFusion = True
            Case TPChartType.TwoDBar
                bIsChartFusion = True
        End Select

        'Checks if chart exists
        Try
            ' Looking up a missing shape name throws, and the catch turns the call into a
            ' first-time build; the chart stays hidden until it is shown near the end.
            oTPChart = CurSlide.Shapes("TPChart")
            oTPChart.Visible = False
            bOldChartExists = True
        Catch ex As Exception
            firstTime = True
            bOldChartExists = False
        End Try

        If bOldChartExists = True Then
            If ChartType = TPChartType.Update Then
                'if a chart exists and the chart type is being passed in as update
                ChartType = CInt(Val(oTPChart.Tags("ChartType")))
                Try
                    Select Case ChartType
                        Case TPChartType.ThreeDColumn
                            bIsChartFusion = True
                        Case TPChartType.TwoDColumn
                            bIsChartFusion = True
                        Case TPChartType.ThreeDPie
                            bIsChartFusion = True
                        Case TPChartType.TwoDPie
                            bIsChartFusion = True
                        Case TPChartType.ThreeDDoughnut
                            bIsChartFusion = True
                        Case TPChartType.TwoDDoughnut
                            bIsChartFusion = True
                        Case TPChartType.TwoDBar
                            bIsChartFusion = True
                    End Select
                    ' Each Graph type maps to one native chart type, for example Horizontal to
                    ' xlBarClustered; when they are equal the existing chart already has the right
                    ' shape and bChartTypeChanged becomes False.
                    If bIsChartFusion = False Then
                        oChart = oTPChart.OLEFormat.Object
                        Select Case ChartType
                            Case TPChartType.DisPie
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xl3DPieExploded Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                            Case TPChartType.Doughnut
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlDoughnut Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                            Case TPChartType.Horizontal
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlBarClustered Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                            Case TPChartType.MMLine
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlLine Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                            Case TPChartType.Offset
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlCylinderBarClustered Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                            Case TPChartType.Pie
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xl3DPie Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                            Case TPChartType.RnkBubble
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlBubble3DEffect Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                            Case TPChartType.RnkXOnly
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xl3DColumn Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                            Case TPChartType.Vertical
                                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlCylinderColClustered Then
                                    bChartTypeChanged = False
                                Else
                                    bChartTypeChanged = True
                                End If
                        End Select
                    End If
                Catch ex As Exception
                    ' Any failure while reading the OLE chart is treated as a type change, so the
                    ' full layout path runs.
                    bChartTypeChanged = True
                End Try
            End If
        End If

        If firstTime = True Then
            ' Offset charts and responses-only mode always get their objects formatted on a
            ' first-time build, whatever the caller passed.
            If ChartType = TPChartType.Offset Or bResponsesOnly = True Then
                bFormatObjects = True
            End If
            If bOldChartExists = True Then
                'if old chart exists, delete it
                CurSlide.Shapes("TPChart").Delete()
            End If
            If bResponsesOnly = True Then
                CurSlide.Shapes("TPPercentages").Delete()
            End If
        End If
        ' Auto-size is switched off so the explicit sizes and positions set below are not undone
        ' by PowerPoint refitting the box.
        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone

        Dim oPF As PowerPoint.ParagraphFormat
        oPF = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
        ' With LineRule set to msoTrue the spacing values are in lines: Offset gets no space
        ' before and one line after, other types get 0.2 lines before, and LineRuleAfter msoFalse
        ' makes the after-spacing zero points.
        If ChartType = TPChartType.Offset Then
            oPF.LineRuleWithin = MsoTriState.msoTrue
            oPF.SpaceWithin = 1
            oPF.LineRuleBefore = MsoTriState.msoTrue
            oPF.SpaceBefore = 0
            oPF.LineRuleAfter = MsoTriState.msoTrue
            oPF.SpaceAfter = 1
        Else
            oPF.LineRuleWithin = MsoTriState.msoTrue
            oPF.SpaceWithin = 1
            oPF.LineRuleBefore = MsoTriState.msoTrue
            oPF.SpaceBefore = 0.2
            oPF.LineRuleAfter = MsoTriState.msoFalse
            oPF.SpaceAfter = 0
        End If
        oPF = Nothing
        ' The layout block runs only for a first-time build that formats objects; otherwise the
        ' else branch makes only the Horizontal adjustment.
        If firstTime = True AndAlso (bFormatObjects = True Or bResponsesOnly = True) Then
            Dim oTR As PowerPoint.TextRange
            oTR = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1)
            ' Empty paragraphs are removed and the answers recounted, so iNumAnswers matches the
            ' visible answers for the font and size rules below.
            ControlModule.ClearEmptyParagraphs(oTR)
            iNumAnswers = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
            If ChartType <> TPChartType.Offset Then
                CurSlide.Shapes("TPQuestion").Top = 21.625
                CurSlide.Shapes("TPQuestion").Left = 36
            End If
            If ChartType = TPChartType.Horizontal Then 'resize answer font
                CurSlide.Shapes("TPAnswers").Width = 648
                CurSlide.Shapes("TPAnswers").Left = 110
                CurSlide.Shapes("TPAnswers").Top = 126
                CurSlide.Shapes("TPAnswers").TextFrame.MarginTop = 3.6
                CurSlide.Shapes("TPAnswers").TextFrame.MarginBottom = 3.6
                ' Val of PPApp.Version compares the major version number. On version 10 or later
                ' fewer than 10 answer paragraphs get a fixed height and 32 pt, otherwise 28 pt;
                ' older versions tighten line spacing above 8 answers.
                If Val(PPApp.Version) > 9 Then
                    'ver 10 or higher
                    If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count < 10 Then
                        CurSlide.Shapes("TPAnswers").Height = 356.375
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Font.Size = 32
                    Else
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Font.Size = 28
                    End If
                Else
                    If iNumAnswers > 8 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceWithin = 0.9
                    End If
                    If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count < 8 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Font.Size = 32
                    Else
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Font.Size = 28
                    End If
                End If
            Else
                ' For non-horizontal types on version 12 or later, the count is wrapped lines
                ' rather than paragraphs, so a few long answers can still drop the size to 28 pt.
                If Val(PPApp.Version) > 11 Then
                    'ver 12 or higher
                    If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Lines(-1).Count <= 10 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                    Else
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 28
                    End If
                End If
            End If
            ' These are fine-tuning rules on top of the sizes above, for example 9 answers on a
            ' pie gives 30 pt and 10 gives 27 pt; DoEvents lets PowerPoint re-lay out the text
            ' before later code reads sizes.
            If Val(PPApp.Version) > 11 Then
                If ChartType = TPChartType.Horizontal Then
                    If iNumAnswers = 10 Then
                        If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size > 28 Then
                            CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 28
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End If
                ElseIf ChartType = TPChartType.Vertical Or ChartType = TPChartType.DisPie Or ChartType = TPChartType.Doughnut Or ChartType = TPChartType.Pie Then
                    If iNumAnswers = 9 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 30
                        System.Windows.Forms.Application.DoEvents()
                    ElseIf iNumAnswers = 10 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 27
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
            Else
                ' On versions before 12 the horizontal layout sizes the font by answer count and
                ' then lets the box shrink or grow to fit its text.
                If ChartType = TPChartType.Horizontal Then
                    If iNumAnswers <= 8 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    ElseIf iNumAnswers = 9 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    ElseIf iNumAnswers > 9 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 28
                        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If
            Dim oShp As PowerPoint.Shape = CurSlide.Shapes("TPAnswers")
            Select Case ChartType
                ' When the type changed, the answers take the left half of the slide, for example
                ' 720 / 2 − 36 = 324 points wide on a 720-point slide, leaving the right half for
                ' the chart.
                Case TPChartType.Doughnut, TPChartType.Pie, TPChartType.Vertical, TPChartType.DisPie
                    If bChartTypeChanged = True Then
                        oShp.Left = 36
                        oShp.Top = 126
                        oShp.Width = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - CurSlide.Shapes("TPAnswers").Left
                    End If
                Case TPChartType.Horizontal
                    ' bDoHorizontal stays True only when the answer box already sits at Top 90 and
                    ' Left 110; it is passed to AddChart and the formatters.
                    If bChartTypeChanged = True And firstTime = True Then
                        oShp.Left = 110
                        bDoHorizontal = False
                    ElseIf oShp.Top <> 90 Or oShp.Left <> 110 Then
                        bDoHorizontal = False
                    End If
                Case TPChartType.Offset
                    ' The Offset layout moves the question to the top and stretches the answers
                    ' from 90 points down to the slide bottom, for example 580 × 450 on a 720 ×
                    ' 540 slide.
                    CurSlide.Shapes("TPQuestion").Top = 0
                    oShp.Width = PPApp.ActivePresentation.PageSetup.SlideWidth - 140
                    oShp.Left = 110
                    oShp.Top = 90
                    oShp.Height = PPApp.ActivePresentation.PageSetup.SlideHeight - 90
            End Select
            oShp = Nothing
        Else
            ' Reached by updates and by first-time builds that skip formatting; only a first-time
            ' Horizontal build changes anything here.
            If ChartType = TPChartType.Horizontal Then
                If bChartTypeChanged = True And firstTime = True Then
                    bDoHorizontal = False
                    If Val(PPApp.Version) < 12 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                    End If
                End If
            End If
        End If

        If firstTime = True Then
            ControlModule.ShowScreenUpdating = False
            ' The steps that follow use oTPChart and the "TPChart" shape, so this call must leave
            ' both in place for a first-time build.
            Me.AddChart(CurSlide, oTPChart, ChartType, iNumAnswers, bChartTypeChanged, bDoHorizontal)
        Else
            'gets effect type
            Dim oAnimEffect As PowerPoint.Effect
            ' On an update the chart's animation is saved and then deleted: its position in the
            ' main sequence (version 10 or later) and its effect type. Both are restored after the
            ' chart is rebuilt; when there is no effect, the catch leaves bHasEffect False.
            Try
                If Val(PPApp.Version) > 9 Then
                    iChartIndex = ControlModule.m_oResponseReminders.GetEffectIndex(CurSlide.TimeLine, "TPChart")
                End If

                oAnimEffect = CurSlide.TimeLine.MainSequence.FindFirstAnimationFor(CurSlide.Shapes("TPChart"))
                eOldEffectType = oAnimEffect.EffectType
                oAnimEffect.Delete()
                bHasEffect = True

            Catch ex As Exception
                
            End Try
        End If
        ' Both the held reference and the shape found by name are hidden, which covers a new chart
        ' created by AddChart.
        oTPChart.Visible = False
        CurSlide.Shapes("TPChart").Visible = False
        If bIsChartFusion = True Then
            ' Fusion charts get their bullets set directly. For Graph charts every datasheet cell
            ' is cleared first so values for removed answers do not remain before SetBullets
            ' refills them.
            SetFusionChartBullets(CurSlide, iNumAnswers, True)
        Else
            Try
                oChart = oTPChart.OLEFormat.Object
                oDS = oChart.Application.DataSheet
                oDS.Cells.ClearContents()

                ' The datasheet reference is released here and fetched again below when the number
                ' format is applied.
                ControlModule.ReleaseCOMObjects(oDS)
                oDS = Nothing


                SetBullets(CurSlide, oChart, iNumAnswers, True, False)
            Catch ex As Exception
            End Try
        End If

        ' The count is capped after the bullets are set, so formatting, alignment and the saved
        ' "oldNumAnswers" tag see at most 10, matching the A1:J10 datasheet range; for example 12
        ' answers become 10.
        If iNumAnswers > 10 Then iNumAnswers = 10
        If firstTime = True Then
            If bIsChartFusion = False Then
                oDS = oChart.Application.DataSheet
                ' A first-time build applies the presentation default format, but records it on
                ' the slide only when the slide has no "ValueFormat" tag yet, so an existing slide
                ' format is kept for later updates.
                oDS.Range("A1:J10").NumberFormat = ControlModule.m_oSettings.PresentationSettings.ChartValueFormat
            End If
            If CurSlide.Tags("ValueFormat") = "" Then CurSlide.Tags.Add("ValueFormat", ControlModule.m_oSettings.PresentationSettings.ChartValueFormat)
        Else
            ' Updates prefer the slide's own "ValueFormat" tag and fall back to the presentation
            ' default.
            Try
                If bIsChartFusion = False Then
                    oDS = oChart.Application.DataSheet
                    If CurSlide.Tags("ValueFormat") <> "" Then
                        oDS.Range("A1:J10").NumberFormat = CurSlide.Tags("ValueFormat")
                    Else
                        oDS.Range("A1:J10").NumberFormat = ControlModule.m_oSettings.PresentationSettings.ChartValueFormat
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        ControlModule.ReleaseCOMObjects(oDS)
        If bIsChartFusion = False Then
            Try
                With oChart
                    ' Blanks are interpolated, and varying colors by category gives each answer's
                    ' point its own color.
                    .DisplayBlanksAs = Microsoft.Office.Interop.Graph.XlDisplayBlanksAs.xlInterpolated
                    .ChartGroups(1).VaryByCategories = True    ' set vary colors by categories
                End With
                If oChart.HasLegend = True Then
                    ' Legend entry lengths and the vertical-axis labels are reformatted here only
                    ' when the answers changed; legend length is formatted again unconditionally
                    ' further down.
                    If AnswersChanged = True Then FormatLegEntryLength(oChart)
                End If
                If ChartType = TPChartType.Vertical Then
                    If AnswersChanged = True Then FormatVerticalChartAlias(oChart)
                End If
            Catch ex As Exception
            End Try
        End If


        ' Type-specific formatting runs only on a first-time build; updates of a Graph chart only
        ' realign it. Fusion types have no case here.
        If firstTime = True Then
            Select Case ChartType
                Case TPChartType.Vertical
                    FormatVertical(CurSlide, oChart, iNumAnswers, bIsBullet, bDoHorizontal)
                Case TPChartType.Doughnut
                    FormatDoughnut(CurSlide, oChart, iNumAnswers, ChartType, AnswersChanged, bDoHorizontal)
                Case TPChartType.Pie, TPChartType.DisPie
                    FormatPie(CurSlide, oChart, iNumAnswers, ChartType, AnswersChanged, bDoHorizontal)
                Case TPChartType.Horizontal
                    FormatHorizontal(CurSlide, oChart, iNumAnswers, AnswersChanged, bDoHorizontal)
                    AlignChart(CurSlide, oTPChart, ChartType, iNumAnswers, oChart)
                Case TPChartType.Offset
                    FormatOffSet(CurSlide, oChart, iNumAnswers, bDoHorizontal)
            End Select
        ElseIf bIsChartFusion = False AndAlso Not oChart Is Nothing Then
            Try
                AlignChart(CurSlide, oTPChart, ChartType, iNumAnswers, oChart)
            Catch ex As Exception
            End Try
        End If
        If ChartType = TPChartType.Offset Or ChartType = TPChartType.Horizontal Then
            ' Aspect ratio is unlocked for Offset and Horizontal so their width and height can be
            ' set independently later.
            oTPChart.LockAspectRatio = False
        End If

        Dim i As Integer
        'find the cor ind
        i = CurSlide.Shapes.Count
        While i >= 1
            If CurSlide.Shapes(i).Tags("CorShape") = "True" Then
                Try
                    bOldIsCorrect = CType(CurSlide.Shapes(i).Tags("ShapeType"), CAnsIndicator.CAIndicator)
                Catch ex As Exception
                    bOldIsCorrect = CAnsIndicator.CAIndicator.CheckMark
                End Try
                If bOldIsCorrect = CAnsIndicator.CAIndicator.Custom Then
                    ControlModule.m_oCAIndicators.AddIndicator(CurSlide, bOldIsCorrect, "", True)
                Else
                    ControlModule.m_oCAIndicators.AddIndicator(CurSlide, bOldIsCorrect, "", False)
                End If
                Exit While
            End If
            i = i - 1
        End While

        Dim oChartColor As TPPresentationSettings.TPChartColors
        ' Slide tags override the presentation-wide chart color mode and color indices.
        If CurSlide.Tags("ChartColors") <> "" Then
            oChartColor = Val(CurSlide.Tags("ChartColors"))
        Else
            oChartColor = ControlModule.m_oSettings.PresentationSettings.ChartColors
        End If
        Dim sColorIndices As String

        If CurSlide.Tags("ChartColorIndices") <> "" Then
            sColorIndices = CurSlide.Tags("ChartColorIndices")
        Else
            sColorIndices = ControlModule.m_oSettings.ChartColorIndices
        End If
        Try
            ' The ColorScheme mode clears the indices, so the "ChartColorIndices" tag saved below
            ' becomes empty. On versions before 12, a horizontal chart with more than 5 answers
            ' has point 6 changed from scheme color 22 to 10.
            If oChartColor = TPPresentationSettings.TPChartColors.ColorScheme Then
                sColorIndices = ""
                If bIsChartFusion = False Then
                    SetChartColors(oChart, ChartType, sColorIndices, oldNumAnswers)
                    If Val(PPApp.Version) < 12 Then
                        'only if version is earlier than 2007
                        If ChartType = TPChartType.Horizontal Then
                            If iNumAnswers > 5 Then
                                If oChart.SeriesCollection(1).Points(6).Fill.ForeColor.SchemeColor = 22 Then
                                    oChart.SeriesCollection(1).Points(6).Fill.ForeColor.SchemeColor = 10
                                End If
                            End If
                        End If
                    End If
                End If


            ElseIf oChartColor = TPPresentationSettings.TPChartColors.UserDefined Then
                If bIsChartFusion = False Then
                    SetChartColors(oChart, ChartType, sColorIndices, oldNumAnswers)
                End If
            ElseIf oChartColor = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                ' The CorrectIncorrect mode colors points from the slide's "Values" tag.
                If bIsChartFusion = False Then SetCorrectPoints(oChart, CurSlide.Tags("Values"), ChartType, sColorIndices, oldNumAnswers)
            End If
            ' The indices are saved only when the color step did not throw, because a failure
            ' jumps past this line.
            CurSlide.Tags.Add("ChartColorIndices", sColorIndices)

        Catch ex As Exception
        End Try
        ' The answer text is brought in front of the chart so the chart cannot cover it.
        CurSlide.Shapes("TPAnswers").ZOrder(MsoZOrderCmd.msoBringToFront)

        Dim fBounds As Double = 0
        Dim fTopAdj As Double
        If ChartType = TPChartType.Doughnut Then
            'Check for the Click to add question box
            fBounds = CurSlide.Shapes("TPChart").Top + CurSlide.Shapes("TPChart").Height - PPApp.ActivePresentation.PageSetup.SlideHeight

            If fBounds > 10 AndAlso CurSlide.Shapes("TPChart").Height > 350 Then
                CurSlide.Shapes("TPChart").Top = CurSlide.Shapes("TPChart").Top - (fBounds / 2)
            Else
                ' A negative fBounds moves the chart down; in both branches the chart bottom ends
                ' level with the slide bottom, for example top 100, height 300 gives −140 and a
                ' new top of 240.
                CurSlide.Shapes("TPChart").Top = CurSlide.Shapes("TPChart").Top - fBounds
            End If

            If CurSlide.Shapes("TPChart").Top + CurSlide.Shapes("TPChart").Height > PPApp.ActivePresentation.PageSetup.SlideHeight Then
                fTopAdj = CurSlide.Shapes("TPChart").Top + CurSlide.Shapes("TPChart").Height - PPApp.ActivePresentation.PageSetup.SlideHeight
                CurSlide.Shapes("TPChart").Top = CurSlide.Shapes("TPChart").Top - fTopAdj

            End If
        End If

        If bIsChartFusion = False Then
            Try
                If oChart.HasLegend = True Then
                    FormatLegEntryLength(oChart)
                End If
            Catch ex As Exception
            End Try

            If Not oChart Is Nothing Then
                ' For column and bar types, when ChartScale is False the value axis is fixed to
                ' 0–1; when it is True, Graph picks the limits.
                If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlCylinderColClustered _
                Or oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlBarClustered _
                Or oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlCylinderBarClustered Then
                    If ControlModule.m_oSettings.PresentationSettings.ChartScale = False Then
                        oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).maximumscaleisauto = False
                        oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).maximumscale = 1
                        oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).minimumscaleisauto = False
                        oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).minimumscale = 0
                    Else
                        oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).maximumscaleisauto = True
                        oChart.Axes(Microsoft.Office.Interop.Graph.XlAxisType.xlValue).minimumscaleisauto = True

                    End If
                End If
            End If


        End If
        Language.RTLAlignShape(CurSlide, oTPChart)
        oTPChart.Visible = True
        If bIsChartFusion = False Then
            If Not oChart Is Nothing Then
                If Val(PPApp.Version) > 11 Then
                    ' Refresh (version 12 or later) and Update push the changes into the embedded
                    ' object before the Graph application is closed with Quit.
                    oChart.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                End If
                oChart.Application.Update()

                oChart.Application.Quit()

            End If
        End If
        Try
            ' The chart's animation is re-added on click with the saved effect type, or Appear
            ' when none was saved, and moved back to its saved position; versions 9 and earlier
            ' use AnimationSettings instead.
            If Val(PPApp.Version) > 9 Then
                Dim existingAnimEffect As PowerPoint.Effect
                If bHasEffect Then
                    existingAnimEffect = CurSlide.TimeLine.MainSequence.AddEffect(CurSlide.Shapes("TPChart"), eOldEffectType, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                Else
                    existingAnimEffect = CurSlide.TimeLine.MainSequence.AddEffect(CurSlide.Shapes("TPChart"), PowerPoint.MsoAnimEffect.msoAnimEffectAppear, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                End If

                If iChartIndex > -1 Then
                    existingAnimEffect.MoveTo(iChartIndex)
                End If
            Else
                oTPChart.AnimationSettings.Animate = True
                If iChartIndex > -1 Then oTPChart.AnimationSettings.AnimationOrder = iChartIndex
            End If
        Catch ex As Exception
            
        End Try


        'keep the correct answer indicator effects at the end of the sequence
        Dim j As Integer = 0
        Try
            ' The sequence is walked from the end, and each effect on a shape tagged "CorShape" is
            ' moved to Count − j, so these effects gather at the end in their original order. For
            ' example, effects A1 C2 A3 C4 A5 become A1 A3 A5 C2 C4.
            i = CurSlide.TimeLine.MainSequence.Count
            While i >= 1
                If CurSlide.TimeLine.MainSequence.Item(i).Shape.Tags("CorShape") = "True" Then
                    CurSlide.TimeLine.MainSequence.Item(i).MoveTo(CurSlide.TimeLine.MainSequence.Count - j)
                    j = j + 1
                End If
                i = i - 1
            End While
        Catch ex As Exception
            
        End Try

        ' The references are released here; the chart is still shown later through its shape name.
        ReleaseCOMObjects(oChart)
        ReleaseCOMObjects(oTPChart)


        Try
            ' The capped answer count is saved for the next call's oldNumAnswers.
            CurSlide.Shapes("TPAnswers").Tags.Add("oldNumAnswers", iNumAnswers)  'add new value
        Catch ex As Exception
            
        End Try


        Try
            ' The clipboard is overwritten with an empty string, and any failure is ignored.
            System.Windows.Forms.Clipboard.SetDataObject("")
        Catch ex As Exception
        End Try
        ' The chart is shown by name, culture is restored only if SetCulture reported True, and
        ' screen updating is switched back on.
        CurSlide.Shapes("TPChart").Visible = True
        If bIsPCS = True Then ControlModule.RestoreCulture()
        ControlModule.ShowScreenUpdating = True
    End Sub
End Class
End Namespace
