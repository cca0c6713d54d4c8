' Places markers beside the answers flagged as correct on a PowerPoint slide and wires them into
' the slide's animation. AddIndicator first clears earlier markers, found by their CorShape tag.
' It then reads the slide's Values tag, matches each entry to a paragraph of the TPAnswers text
' box, and draws one marker in the chosen style for each Correct entry. Each marker built is
' tagged and named CorShape plus a running count, and those names let later markers be ordered
' after earlier ones. InsertEffect does that ordering by moving a new effect to follow the effect
' of a named shape, such as TPChart or the previous marker.
Option Explicit On

Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core


Namespace TurningPoint
Public Class CAnsIndicator
    ''' <summary>
    ''' The numbers are stored as text in each marker's ShapeType tag and compared as text when
    ''' markers are cleared, so renumbering would stop markers on existing slides from being
    ''' recognised.
    ''' </summary>
    Public Enum CAIndicator
        Rectangle = 1
        CheckMark = 2
        Smiley = 3
        Star = 4
        Arrow = 5
        RectBlink = 6
        Custom = 7
    End Enum

    ''' <summary>
    ''' CurSlide must hold a shape named TPAnswers and a Values tag. CustomFile is the picture path
    ''' for the Custom style. MoveCustom repositions existing custom markers instead of rebuilding
    ''' them: it copies them to the clipboard, deletes them and pastes one back beside each correct
    ''' answer, with no new animation.
    ''' </summary>
    Public Sub AddIndicator(ByRef CurSlide As PowerPoint.Slide, ByVal IndicatorType As CAnsIndicator.CAIndicator, Optional ByVal CustomFile As String = "", Optional ByVal MoveCustom As Boolean = False)
        Dim i As Integer
        Dim iFigureNum As Integer
        Dim o As PowerPoint.Shape = Nothing
        ' Stays False until the first RectBlink marker gets its blink effect, so that blink waits
        ' for the previous effect and later blinks run with it.
        Dim RepeatShp As Boolean
        ' Divisor for the height of the rectangle styles. It is set to 2 for charts of type 4 and
        ' is not reset for the rest of the call.
        Dim xHeight As Double = 1
        Dim iMarkerSize As Integer
        Dim ansValues As String
        Dim Tf As PowerPoint.TextRange
        Dim stadd As PowerPoint.Effect
        Dim p As PowerPoint.Shape
        Dim oShp As PowerPoint.Shape = Nothing

        ' Walks backwards so deleting a shape does not shift the indices still to be visited.
        For i = CurSlide.Shapes.Count To 1 Step -1
            If CurSlide.Shapes(i).Tags.Item("CorShape") = "True" Then
                If MoveCustom Then
                    If CurSlide.Shapes(i).Tags.Item("ShapeType") = CStr(CAnsIndicator.CAIndicator.Custom) Then
                        ' RepeatShp is still False here, so each custom marker is copied before it
                        ' is deleted. The clipboard ends up holding the last one copied, which has
                        ' the lowest index, and the Custom branch pastes that one back.
                        If Not RepeatShp Then
                            CurSlide.Shapes(i).Copy()
                        End If
                        CurSlide.Shapes(i).Delete()
                    End If
                Else
                    ' Markers are kept when Custom is requested without a file, so choosing Custom
                    ' with no picture leaves the current markers in place.
                    If ((IndicatorType = CAIndicator.Custom) AndAlso (CustomFile <> "")) OrElse (Not (IndicatorType = CAIndicator.Custom)) Then
                        CurSlide.Shapes(i).Delete()
                    End If
                End If
            End If
        Next
        iFigureNum = 0
        p = CurSlide.Shapes("TPAnswers")
        oShp = Nothing
        Tf = CurSlide.Shapes("TPAnswers").TextFrame.TextRange
        o = Nothing

        ansValues = CurSlide.Tags.Item("Values")
        ' Values holds one entry per answer, split on the configured delimiter. Entry k belongs to
        ' paragraph k+1.
        Dim ansArray() As String = Split(ansValues, m_oSettings.DEL1)
        ' Paragraphs(-1) spans all paragraphs, so Count is the number of answer lines. With 4
        ' lines and 2 values the array grows to 4 slots; the added slots are never Correct, so
        ' those lines get no marker.
        If UBound(ansArray) < (Tf.Paragraphs(-1).Count - 1) Then
            ReDim Preserve ansArray(Tf.Paragraphs(-1).Count - 1)
        End If

        For i = 1 To UBound(ansArray) + 1
            If ansArray(i - 1) = "Correct" Then
                ' Values may list more entries than there are paragraphs; the extra entries are
                ' skipped.
                If Tf.Paragraphs(-1).Count >= i Then
                    iFigureNum = iFigureNum + 1
                    ' Marker size is 60 percent of the line height, so a 40 point line gives 24.
                    ' For versions above 11, the first answer uses the second line's height when
                    ' there is a second line.
                    If Val(PPApp.Version) > 11 AndAlso i = 1 AndAlso Tf.Paragraphs(-1).Count > 1 Then
                        iMarkerSize = CInt(Tf.Paragraphs(2).BoundHeight * 0.6)
                        ' A missing TPChart shape throws, and the Try leaves the size unchanged.
                        ' With chart type 4 the size halves, from 24 to 12, and the rectangle
                        ' styles become half the line height.
                        Try
                            If (CurSlide.Shapes("TPChart")) Is Nothing = False Then
                                If CurSlide.Shapes("TPChart").Tags("ChartType") = "4" Then
                                    iMarkerSize = CInt(iMarkerSize / 2)
                                    xHeight = 2
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        iMarkerSize = CInt(Tf.Paragraphs(i).BoundHeight * 0.6)
                        Try
                            If Val(PPApp.Version) > 11 Then
                                If (CurSlide.Shapes("TPChart")) Is Nothing = False Then
                                    If CurSlide.Shapes("TPChart").Tags("ChartType") = "4" Then
                                        iMarkerSize = CInt(iMarkerSize / 2)
                                        xHeight = 2
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    Select Case IndicatorType
                        Case CAIndicator.Arrow
                            ' Left-to-right, the marker's left edge sits 0.8 of its size left of
                            ' TPAnswers, so it overlaps the box by a fifth: with Left 100 and size
                            ' 24 it starts at 80.8. Right-to-left, it starts at the box's right
                            ' edge. Top is the line top plus a third of the size.
                            If m_bRightToLeft Then
                                oShp = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeLeftArrow, p.Left + CurSlide.Shapes("TPAnswers").Width, CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3), iMarkerSize, iMarkerSize)
                            Else
                                oShp = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRightArrow, CSng(p.Left - iMarkerSize * 0.8), CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3), iMarkerSize, iMarkerSize)
                            End If
                            ' The numbered name lets the next marker's effect be placed after this
                            ' one.
                            oShp.Name = "CorShape" & iFigureNum
                            oShp.Tags.Add("CorShape", "True")
                            oShp.Tags.Add("ShapeType", CStr(CInt(IndicatorType)))
                            oShp.Shadow.Type = MsoShadowType.msoShadow14
                            oShp.Line.Visible = MsoTriState.msoFalse
                            With oShp.Fill
                                .ForeColor.RGB = RGB(0, 128, 0)
                                .BackColor.RGB = RGB(0, 255, 0)
                                .TwoColorGradient(MsoGradientStyle.msoGradientVertical, 2)
                            End With
                            With CurSlide.Shapes.Range(oShp.Name)
                                .Adjustments.Item(1) = 0.4919
                                .Adjustments.Item(2) = 0.2801
                            End With
                        Case CAIndicator.CheckMark
                            Dim myBuilder As PowerPoint.FreeformBuilder
                            ' The outline is drawn at fixed coordinates, then rotated, resized to
                            ' the marker size and moved, so only its proportions matter. It is
                            ' built through the active presentation's slide at CurSlide's index,
                            ' so CurSlide is expected to belong to that presentation.
                            myBuilder = PPApp.ActivePresentation.Slides(CurSlide.SlideIndex).Shapes.BuildFreeform(MsoEditingType.msoEditingCorner, -48, -426)
                            With myBuilder
                                .AddNodes(MsoSegmentType.msoSegmentLine, MsoEditingType.msoEditingAuto, -30, -468)
                                .AddNodes(MsoSegmentType.msoSegmentLine, MsoEditingType.msoEditingAuto, -78, -510)
                                .AddNodes(MsoSegmentType.msoSegmentLine, MsoEditingType.msoEditingAuto, -150, -396)
                                .AddNodes(MsoSegmentType.msoSegmentLine, MsoEditingType.msoEditingAuto, -150, -372)
                                .AddNodes(MsoSegmentType.msoSegmentLine, MsoEditingType.msoEditingAuto, -72, -468)
                                .AddNodes(MsoSegmentType.msoSegmentLine, MsoEditingType.msoEditingAuto, -48, -426)
                                oShp = .ConvertToShape()
                                oShp.Rotation = 180
                                oShp.Height = iMarkerSize
                                oShp.Width = iMarkerSize
                                oShp.Fill.ForeColor.RGB = RGB(0, 200, 0)
                                oShp.Line.ForeColor.RGB = 0
                                oShp.Line.Visible = MsoTriState.msoFalse
                            End With

                            oShp.Name = "CorShape" & iFigureNum
                            oShp.Shadow.Type = MsoShadowType.msoShadow14
                            If m_bRightToLeft Then
                                oShp.Left = CSng(p.Left + CurSlide.Shapes("TPAnswers").Width)
                            Else
                                oShp.Left = CSng(p.Left - iMarkerSize * 0.8)
                            End If
                            oShp.Top = CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3)
                            oShp.ZOrder(MsoZOrderCmd.msoBringToFront)
                            oShp.Tags.Add("CorShape", "True")
                            oShp.Tags.Add("ShapeType", CStr(CInt(IndicatorType)))
                            myBuilder = Nothing
                        Case CAIndicator.Rectangle
                            ' Outlines the answer line itself, starting 2 points left of it and 2
                            ' points wider, so the right edge matches the text's right edge.
                            oShp = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle,
                                            Tf.Paragraphs(i).BoundLeft - 2,
                                            Tf.Paragraphs(i).BoundTop,
                                            Tf.Paragraphs(i).BoundWidth + 2,
                                            Tf.Paragraphs(i).BoundHeight / xHeight)
                            oShp.Name = "CorShape" & iFigureNum
                            oShp.Tags.Add("CorShape", "True")
                            oShp.Tags.Add("ShapeType", CStr(CInt(IndicatorType)))
                            oShp.Fill.Visible = MsoTriState.msoFalse
                            oShp.Line.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppAccent3
                            oShp.Line.Weight = 2
                        Case CAIndicator.Smiley
                            If m_bRightToLeft Then
                                oShp = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeSmileyFace, p.Left + CurSlide.Shapes("TPAnswers").Width, CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3), iMarkerSize, iMarkerSize)
                            Else
                                oShp = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeSmileyFace, CSng(p.Left - iMarkerSize * 0.8), CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3), iMarkerSize, iMarkerSize)
                            End If
                            oShp.Name = "CorShape" & iFigureNum
                            oShp.Tags.Add("CorShape", "True")
                            oShp.Tags.Add("ShapeType", CStr(CInt(IndicatorType)))
                            oShp.Shadow.Type = MsoShadowType.msoShadow14
                            oShp.Fill.Solid()
                            oShp.Fill.Transparency = 0
                            oShp.Fill.ForeColor.RGB = RGB(255, 255, 0)
                            ' Older versions get a gradient from the centre; newer ones keep a
                            ' solid yellow fill.
                            If Val(PPApp.Version) > 11 Then
                                oShp.Fill.BackColor.RGB = RGB(255, 153, 0)
                            Else
                                oShp.Fill.BackColor.RGB = RGB(255, 153, 0)
                                oShp.Fill.TwoColorGradient(MsoGradientStyle.msoGradientFromCenter, 1)
                            End If
                        Case CAIndicator.Star
                            If m_bRightToLeft Then
                                oShp = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShape5pointStar, p.Left + CurSlide.Shapes("TPAnswers").Width, CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3), iMarkerSize, iMarkerSize)
                            Else
                                oShp = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShape5pointStar, CSng(p.Left - iMarkerSize * 0.8), CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3), iMarkerSize, iMarkerSize)
                            End If
                            oShp.Name = "CorShape" & iFigureNum
                            oShp.Tags.Add("CorShape", "True")
                            oShp.Tags.Add("ShapeType", CStr(CInt(IndicatorType)))
                            oShp.Shadow.Type = MsoShadowType.msoShadow14
                            oShp.Line.Visible = MsoTriState.msoFalse
                            oShp.Fill.ForeColor.RGB = RGB(255, 255, 0)
                            oShp.Fill.BackColor.RGB = RGB(255, 204, 0)
                            oShp.Fill.TwoColorGradient(MsoGradientStyle.msoGradientFromCenter, 1)
                        Case CAIndicator.RectBlink
                            oShp = CurSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle,
                                            Tf.Paragraphs(i).BoundLeft - 2,
                                            Tf.Paragraphs(i).BoundTop,
                                            Tf.Paragraphs(i).BoundWidth + 2,
                                            Tf.Paragraphs(i).BoundHeight / xHeight)
                            oShp.Name = "CorShape" & iFigureNum
                            oShp.Tags.Add("CorShape", "True")
                            oShp.Tags.Add("ShapeType", CStr(CInt(IndicatorType)))
                            oShp.Fill.Visible = MsoTriState.msoFalse
                            oShp.Line.Weight = 2
                            oShp.Line.ForeColor.RGB = RGB(0, 200, 0)
                        Case CAIndicator.Custom
                            If MoveCustom Then
                                ' Paste appends the shape, so the last index is the pasted marker.
                                ' It is hidden while it is moved and shown again at the new spot.
                                CurSlide.Shapes.Paste()
                                oShp = CurSlide.Shapes(CurSlide.Shapes.Count)
                                oShp.Visible = MsoTriState.msoFalse
                                If m_bRightToLeft Then
                                    oShp.Left = CSng(p.Left + CurSlide.Shapes("TPAnswers").Width)
                                Else
                                    oShp.Left = CSng(p.Left - iMarkerSize * 0.8)
                                End If
                                oShp.Top = CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3)
                                oShp.Visible = MsoTriState.msoTrue
                            Else
                                ' If the file does not exist, no picture is added for this answer.
                                If ((CustomFile <> "") AndAlso (System.IO.File.Exists(CustomFile))) Then
                                    oShp = CurSlide.Shapes.AddPicture(CustomFile, MsoTriState.msoFalse, MsoTriState.msoTrue,
                                                    CSng(If(m_bRightToLeft, p.Left + CurSlide.Shapes("TPAnswers").Width, p.Left - iMarkerSize * 0.8)),
                                                    CSng(Tf.Paragraphs(i).BoundTop + iMarkerSize / 3),
                                                    iMarkerSize,
                                                    iMarkerSize)
                                    oShp.Name = "CorShape" & iFigureNum
                                    oShp.Tags.Add("CorShape", "True")
                                    oShp.Tags.Add("ShapeType", CStr(CInt(IndicatorType)))
                                    oShp.Fill.Visible = MsoTriState.msoFalse
                                    oShp.Line.Weight = 2
                                End If
                            End If
                    End Select
                    ' Animation is added only to newly built markers: not when moving custom
                    ' markers, and not when the picture file is missing.
                    If Not MoveCustom AndAlso Not (IndicatorType = CAIndicator.Custom AndAlso Not System.IO.File.Exists(CustomFile)) Then
                        ' Versions above 9 use the timeline; older ones fall back to per-shape
                        ' AnimationSettings below.
                        If Val(PPApp.Version) > 9 Then
                            stadd = CurSlide.TimeLine.MainSequence.AddEffect(oShp, PowerPoint.MsoAnimEffect.msoAnimEffectFly, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)

                            ' The first marker flies in on a click. It goes to the end of the
                            ' sequence on responses-only slides, or right after the chart's effect
                            ' otherwise. Each later marker follows the previous marker's effect
                            ' and starts after it, so all markers arrive from that one click.
                            If iFigureNum <= 1 Then
                                If CurSlide.Tags("ResponsesOnly").ToUpper = "TRUE" Then
                                    stadd.MoveTo(CurSlide.TimeLine.MainSequence.Count)
                                Else
                                    InsertEffect(CurSlide.TimeLine, "TPChart", stadd, False)
                                End If
                            Else
                                InsertEffect(CurSlide.TimeLine, "CorShape" & (iFigureNum - 1), stadd, True)
                            End If
                            ' Each RectBlink marker also flashes 10 times. The first flash waits
                            ' for the previous effect and later flashes start with it, so all
                            ' rectangles blink together at the end of the sequence.
                            If (IndicatorType = CAIndicator.RectBlink And RepeatShp) Then
                                stadd = CurSlide.TimeLine.MainSequence.AddEffect(oShp, PowerPoint.MsoAnimEffect.msoAnimEffectFlashBulb, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                                stadd.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious
                                stadd.Timing.RepeatCount = 10
                            ElseIf (IndicatorType = CAIndicator.RectBlink And Not RepeatShp) Then
                                stadd = CurSlide.TimeLine.MainSequence.AddEffect(oShp, PowerPoint.MsoAnimEffect.msoAnimEffectFlashBulb, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                                stadd.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious
                                stadd.Timing.RepeatCount = 10
                                RepeatShp = True
                            End If
                        Else
                            ' Legacy path: the loop searches the shapes for the chart or the
                            ' previous marker and flies this marker in from the bottom only when
                            ' that shape animates. Later markers advance on time with zero delay,
                            ' so they follow at once.
                            oShp.AnimationSettings.Animate = MsoTriState.msoTrue
                            For r As Integer = 1 To CurSlide.Shapes.Count
                                Select Case iFigureNum
                                    Case 1
                                        If CurSlide.Shapes(r).Name = "TPChart" Then
                                            If CurSlide.Shapes("TPChart").AnimationSettings.Animate = MsoTriState.msoTrue Then
                                                oShp.AnimationSettings.EntryEffect = PowerPoint.PpEntryEffect.ppEffectFlyFromBottom
                                            End If
                                        End If
                                    Case Is > 1
                                        If CurSlide.Shapes(r).Name = "CorShape" & (iFigureNum - 1) Then
                                            If CurSlide.Shapes("CorShape" & (iFigureNum - 1)).AnimationSettings.Animate = MsoTriState.msoTrue Then
                                                oShp.AnimationSettings.EntryEffect = PowerPoint.PpEntryEffect.ppEffectFlyFromBottom
                                                oShp.AnimationSettings.AdvanceMode = PowerPoint.PpAdvanceMode.ppAdvanceOnTime
                                                oShp.AnimationSettings.AdvanceTime = 0
                                            End If
                                        End If
                                End Select
                            Next
                        End If
                    End If
                End If
            End If
        Next

        ' Releases the COM references held in the method's variables. oShp refers only to the last
        ' marker handled.
        ReleaseCOMObjects(o)
        ReleaseCOMObjects(oShp)
        ReleaseCOMObjects(Tf)
        ReleaseCOMObjects(p)

    End Sub

    ''' <summary>
    ''' Scans the main sequence in order and stops at the first effect whose shape is named
    ''' ShapeName. If that shape has several effects, the new one lands right after its earliest:
    ''' with two RectBlink markers, the second fly-in goes after the first fly-in, ahead of the
    ''' first flash. Effects with no shape are skipped. Returns False when nothing matches, leaving
    ''' NewEffect where it was.
    ''' </summary>
    Public Function InsertEffect(ByRef CurTimeline As PowerPoint.TimeLine, ByVal ShapeName As String, ByRef NewEffect As PowerPoint.Effect, ByVal AfterPrevious As Boolean) As Boolean
        For Each ShpEff As PowerPoint.Effect In CurTimeline.MainSequence
            If Not ShpEff.Shape Is Nothing AndAlso ShpEff.Shape.Name = ShapeName Then
                NewEffect.MoveAfter(ShpEff)
                ' AfterPrevious makes the moved effect start once the matched effect finishes
                ' instead of waiting for its own click.
                If AfterPrevious Then
                    NewEffect.Timing.TriggerType = PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious
                End If
                Return True
            End If
        Next
        Return False
    End Function
End Class
End Namespace
