' Builds a TurningPoint countdown graphic on a PowerPoint slide in one of several drawing styles,
' replacing any countdown already on that slide. AddCountDown first works out the countdown length
' from the slide's tags and the presentation settings. It then finds and deletes the existing
' shape named Countdown, remembering its animation slot, geometry and Style tag. Next it draws the
' parts for the chosen style, groups them under the name Countdown, tags the group with its type,
' and adds it to the slide animation through either the timeline or the legacy AnimationSettings
' model, depending on PPApp.Version. The shared flag m_bAddingReminder is raised and screen
' updating is turned off while this work runs. Under Option Compare Text, string comparisons in
' this file, including shape names and tag values, ignore case.
Option Compare Text

Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports TurningPoint


Namespace TurningPoint
Partial Public Class ResponseReminders
#Region "TPA Powerpoint Countdown Functions"

#Region "Add Countdown Feature"
    ''' <summary>
    ''' Rebuilds the slide's countdown for the given Style. Shapes are first created off-slide or at
    ''' fixed build coordinates, then grouped, and the group is placed relative to the slide size.
    ''' The final position therefore depends on the group's measured bounds, not on the coordinates
    ''' used while building.
    ''' </summary>
    Sub AddCountDown(ByRef oSlide As PowerPoint.Slide, ByVal Style As CountdownStyle)
        Dim i As Integer
        ' lTop, lleft, lHeight and lWidth hold the deleted countdown's geometry. They are Integer,
        ' so geometry restored from them is rounded to whole points.
        Dim lTop As Integer
        Dim lleft As Integer
        Dim lSlideWidth As Integer
        Dim lSlideHeight As Integer
        Dim oFreeForm As PowerPoint.FreeformBuilder
        ' oGroup is the finished Countdown group. Every later step (placement, animation, RTL
        ' alignment, the Style tag, release) acts on it.
        Dim oGroup As PowerPoint.Shape
        Dim oShape As PowerPoint.Shape
        ' oTextShape is the shared CDText number box. It is created once for the styles that use
        ' it and then restyled and moved by each style's branch.
        Dim oTextShape As PowerPoint.Shape
        Dim lHeight As Integer
        Dim lWidth As Integer
        Dim bLocalized As Boolean
        Dim lCountdownSeconds As Integer
        ' nIndex is the animation position of the deleted countdown, or -1 when none was animated.
        ' It decides whether the new effect goes back into that slot.
        Dim nIndex As Integer

        Dim sSound As String
        ' lStyle is the style integer read from the deleted countdown's Style tag. It stays -1
        ' when no earlier countdown carried that tag.
        Dim lStyle As Integer

        ' PowerPoint Tags return an empty string for a missing tag, so a slide without SlideGUID
        ' is skipped, as are slides of type TB, PB or V. This exit comes before the flag or screen
        ' updating are touched, so nothing has to be undone.
        If ((oSlide.Tags("SlideGUID") = "") Or (oSlide.Tags("SlideType") = "TB") Or (oSlide.Tags("SlideType") = "PB") Or (oSlide.Tags("SlideType") = "V")) Then Exit Sub

        ' SlideHeight and SlideWidth are Single values, and assigning them to Integer rounds them
        ' to whole points. A 540 by 720 slide stays 540 and 720; a height of 540.5 becomes 540
        ' because VB rounds halves to even.
        lSlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        lSlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        bLocalized = False
        ' bLocalized only changes font sizes below: German in the NoVote label and Portuguese in
        ' the Sunset cloud, and both only on PowerPoint versions above 11.
        If m_eLangSelection <> LangSelection.English Then
            bLocalized = True
        End If

        ' This is shared class state. It is set here and cleared at the very end of the method, so
        ' it stays up for the whole rebuild.
        m_bAddingReminder = True
        ' -1 means no earlier countdown was found. It serves as the marker for both the animation
        ' index and the style.
        nIndex = -1
        lStyle = -1

        sSound = "No TPCDSound"
        ' Screen updating stays off while shapes are created, moved and grouped. It is turned back
        ' on only after animation and RTL alignment are done.
        ShowScreenUpdating = False

        lCountdownSeconds = 0

        ' Val parses the leading number of the tag, so "45" gives 45. A non-numeric value gives 0,
        ' which then falls through to the presentation default.
        If oSlide.Tags("CountdownSeconds") <> "" Then
            lCountdownSeconds = Val(oSlide.Tags("CountdownSeconds"))
        End If

        ' A zero count, whether from a missing, zero or unreadable tag, is replaced by the
        ' presentation-wide CountdownSeconds. That value is written back to the slide tag, so the
        ' slide records the length it was drawn with.
        If lCountdownSeconds = 0 Then
            lCountdownSeconds = m_oSettings.PresentationSettings.CountdownSeconds
            oSlide.Tags.Add("CountdownSeconds", lCountdownSeconds)
        End If

        ' Looks for the current countdown by name, with the comparison ignoring case. Only the
        ' first match is used, because the loop exits after handling it.
        For i = 1 To oSlide.Shapes.Count
            If oSlide.Shapes.Item(i).Name = "Countdown" Then
                ' The animation slot is recorded only when the old countdown is animated. From
                ' version 10 on, the slot comes from the timeline effect list through
                ' GetEffectIndex; earlier versions use the shape's AnimationOrder.
                If oSlide.Shapes.Item(i).AnimationSettings.Animate = Microsoft.Office.Core.MsoTriState.msoTrue Then
                    If Val(PPApp.Version) >= 10 Then
                        nIndex = GetEffectIndex(oSlide.TimeLine, "Countdown")
                    Else
                        nIndex = oSlide.Shapes.Item(i).AnimationSettings.AnimationOrder
                    End If

                End If

                If oSlide.Shapes.Item(i).AnimationSettings.SoundEffect.Type <> Microsoft.Office.Interop.PowerPoint.PpSoundEffectType.ppSoundNone Then

                    If oSlide.Shapes.Item(i).AnimationSettings.SoundEffect.Name = "TurningPointSound.Wav" Then
                        sSound = oSlide.Tags("TPSoundFile")
                    Else
                        sSound = oSlide.Shapes.Item(i).AnimationSettings.SoundEffect.Name
                    End If

                End If

                ' Position and size are captured before deletion so they can be reapplied if the
                ' same style is rebuilt.
                lTop = oSlide.Shapes.Item(i).Top
                lleft = oSlide.Shapes.Item(i).Left
                lHeight = oSlide.Shapes.Item(i).Height
                lWidth = oSlide.Shapes.Item(i).Width
                ' The Style tag holds the integer text written by CStr(Style) at the end of this
                ' method, for example "3". CInt turns it back into a number that can be compared
                ' with Style.
                If oSlide.Shapes.Item(i).Tags("Style") <> "" Then
                    lStyle = CInt(oSlide.Shapes.Item(i).Tags("Style"))
                End If

                ' The old group is deleted by name, and the loop stops at once. The Shapes
                ' collection has shrunk, so index i no longer lines up with the remaining items.
                oSlide.Shapes.Item("Countdown").Delete()
                Exit For
            End If
        Next

        ' Every style except BallDrop, Sunset and NoVote shows the number in a shared text box
        ' named CDText, which each style's branch then restyles and places. Those three styles
        ' draw their own text or show none.
        If (Style <> CountdownStyle.Style_BallDrop) And (Style <> CountdownStyle.Style_Sunset) And (Style <> CountdownStyle.Style_NoVote) Then

            ' Created at -1000, -1000 so it sits off the slide until its style's branch moves it
            ' into place.
            oTextShape = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
            oTextShape.Name = "CDText"

            ' With no bullet and no autosize, the box keeps the fixed size each style assigns, and
            ' the centred number stays inside it.
            oTextShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
            oTextShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
            ' The integer is converted to text implicitly; for example, 30 shows as "30".
            oTextShape.TextFrame.TextRange.Text = lCountdownSeconds
            oTextShape.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
            ' Counts above 99 (three digits) get a smaller default font: 120 uses 18 points, 60
            ' uses 24. Most styles then set their own sizes.
            If lCountdownSeconds > 99 Then
                oTextShape.TextFrame.TextRange.Font.Size = 18
            Else
                oTextShape.TextFrame.TextRange.Font.Size = 24
            End If

        End If

        ' Each branch names its parts, groups them by those names, tags the group with CDType, and
        ' names the group Countdown so the next call can find and replace it. Parts must be named
        ' before grouping, because Shapes.Range selects them by name.
        Select Case Style
            Case CountdownStyle.Style_NoVote
                ' NoVote draws an oval labelled with the localized Reminder-Vote text, a red
                ' no-symbol to its right and an invisible frame. No seconds value is shown in this
                ' style.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, 328, 440, 85, 85)
                With oShape
                    .Name = "CDSign"
                    .ThreeD.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .ThreeD.RotationY = 0
                    .ThreeD.SetExtrusionDirection(Microsoft.Office.Core.MsoPresetExtrusionDirection.msoExtrusionLeft)
                    .ThreeD.Depth = 3
                    .ThreeD.PresetMaterial = Microsoft.Office.Core.MsoPresetMaterial.msoMaterialPlastic
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Text = DISPLAYTEXT("Reminder-Vote")
                    .TextFrame.TextRange.Font.Size = 15
                    .TextFrame.TextRange.Font.Bold = True
                End With

                ' The label shrinks to 8 points only for German on versions above 11; every other
                ' case keeps 15 points.
                If Val(PPApp.Version) > 11 Then
                    If bLocalized Then
                        If m_eLangSelection = LangSelection.German Then
                            oShape.TextFrame.TextRange.Font.Size = 8
                        End If
                    End If
                End If

                ' The no-symbol is tilted by a -63 degree Y rotation with a 5-point extrusion. It
                ' is brought to the front and given a solid red fill.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, 653, 440, 85, 85)
                With oShape
                    .Name = "CDNo"
                    .ThreeD.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .ThreeD.RotationY = -63
                    .ThreeD.SetExtrusionDirection(Microsoft.Office.Core.MsoPresetExtrusionDirection.msoExtrusionLeft)
                    .ThreeD.Depth = 5
                    .ThreeD.PresetMaterial = Microsoft.Office.Core.MsoPresetMaterial.msoMaterialPlastic
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                    .Fill.ForeColor.RGB = RGB(255, 0, 0)
                End With


                ' CDNVFrame has neither line nor fill, so it is invisible, but it still becomes
                ' part of the group and its bounds.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 328, 440 + 10, 325, 5)
                With oShape
                    .Name = "CDNVFrame"
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                ' The group is hidden while Top and Left are set, then shown again. Top is the
                ' slide height minus the group height minus a 10-point margin. Left centres the
                ' group: a 720-wide slide and a 410-wide group give 360 - 205 = 155.
                oGroup = oSlide.Shapes.Range(New String() {"CDSign", "CDNo", "CDNVFrame"}).Group()
                oGroup.Tags.Add("CDType", "Style_NoVote")
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = lSlideHeight - oGroup.Height - 10
                oGroup.Left = (lSlideWidth / 2) - (oGroup.Width / 2)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_Sunset
                ' Sunset draws a yellow sun above a white cloud callout that spells out the time
                ' left, plus an invisible thin frame. The number is not shown in CDText here.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeSun, 585, 5, 66, 66)
                With oShape
                    .Name = "CDSun"
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                    .Fill.ForeColor.RGB = RGB(255, 255, 0)
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCloudCallout, 585, 105, 146, 104)
                With oShape
                    .Name = "CDCloud"
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    .Fill.ForeColor.RGB = RGB(255, 255, 255)
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    ' Exactly 1 selects the singular Reminder-Second text, and every other count
                    ' takes the plural key. For example, 30 gives "30 " followed by the
                    ' Reminder-Seconds text, a line break and the Reminder-Remaining text.
                    If lCountdownSeconds <> 1 Then
                        .TextFrame.TextRange.Text = lCountdownSeconds & " " & DISPLAYTEXT("Reminder-Seconds") & vbNewLine & DISPLAYTEXT("Reminder-Remaining")
                    Else
                        .TextFrame.TextRange.Text = lCountdownSeconds & " " & DISPLAYTEXT("Reminder-Second") & vbNewLine & DISPLAYTEXT("Reminder-Remaining")

                    End If
                    .TextFrame.TextRange.Font.Size = 14

                    ' Portuguese on versions above 11 drops the cloud text to 13 points; all other
                    ' cases stay at 14.
                    If Val(PPApp.Version) > 11 Then
                        If bLocalized Then
                            If m_eLangSelection = LangSelection.Portuguese Then
                                .TextFrame.TextRange.Font.Size = 13
                            End If
                        End If
                    End If

                    .TextFrame.TextRange.Font.Color.RGB = RGB(0, 0, 0)

                    .TextFrame.TextRange.Font.Bold = True
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 585, 5, 5, 100)
                With oShape
                    .Name = "CDSSFrame"
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                ' The sunset group sits 10 points from the top and right edges. Left is the slide
                ' width minus the group width minus 10, so a 720-wide slide and a 146-wide group
                ' give 720 - 156 = 564.
                oGroup = oSlide.Shapes.Range(New String() {"CDSun", "CDCloud", "CDSSFrame"}).Group()
                oGroup.Tags.Add("CDType", "Style_Sunset")
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = 10
                oGroup.Left = lSlideWidth - (oGroup.Width + 10)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_Candle
                ' Candle is built from a wick line, a freeform flame, a stick, a hexagon holder, a
                ' trapezoid base, a donut ring, the CDText number and an invisible frame.
                oShape = oSlide.Shapes.AddLine(670, 447.75, 670, 457.75)
                oShape.Name = "CDWick"
                oShape.Line.Weight = 3
                oShape.Line.ForeColor.RGB = RGB(0, 0, 0)
                oShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)

                ' The flame path is drawn at negative coordinates, and only its outline matters:
                ' the finished shape is rotated 180 degrees, resized to 12 by 36 and moved to 665,
                ' 417.25. The last node returns to the start point -520.88, -401.62, which closes
                ' the outline.
                oFreeForm = oSlide.Shapes.BuildFreeform(Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -520.88, -401.62)

                With oFreeForm
                    .AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentCurve, Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -512, -398.62, -513.88, -400, -509.62, -391.5)
                    .AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentCurve, Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -510.62, -378, -511.38, -368.88, -523.12, -361.12)
                    .AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentCurve, Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -523.38, -360.25, -525, -352.38, -526.5, -361.12)
                    .AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentCurve, Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -526.75, -362.25, -525.75, -363.38, -525.38, -364.5)
                    .AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentCurve, Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -526.88, -373.62, -525.75, -369.12, -528.75, -378)
                    .AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentCurve, Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -529.5, -380.25, -531, -384.75, -531, -384.75)
                    .AddNodes(Microsoft.Office.Core.MsoSegmentType.msoSegmentCurve, Microsoft.Office.Core.MsoEditingType.msoEditingCorner, -529.62, -393, -528.75, -397.75, -520.88, -401.62)
                    ' ConvertToShape adds the freeform path to the slide as a real shape, which is
                    ' then named CDFlame so it can be grouped.
                    oShape = .ConvertToShape()
                    oShape.Rotation = 180
                End With

                oShape.Name = "CDFlame"
                ' The flame is filled with the preset fire gradient, running horizontally.
                oShape.Fill.PresetGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 1, Microsoft.Office.Core.MsoPresetGradientType.msoGradientFire)
                oShape.Width = 12
                oShape.Height = 36
                oShape.Left = 665

                oShape.Top = 417.25

                ' The stick's two-colour gradient uses the slide's fill and background scheme
                ' colours, so it follows the colour scheme instead of fixed RGB values.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 663, 457, 15, 33)
                oShape.Name = "CDStick"
                oShape.Fill.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppFill
                oShape.Fill.BackColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppBackground
                oShape.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientVertical, 1)

                ' The grey-to-dark-red holder is brought to the front so it overlaps the bottom of
                ' the stick.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeHexagon, 651, 491, 38, 25)
                oShape.Name = "CDHolder"
                oShape.Fill.ForeColor.RGB = RGB(128, 128, 128)
                oShape.Fill.BackColor.RGB = RGB(115, 6, 5)
                oShape.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 2)
                oShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeTrapezoid, 649, 517, 42, 10)
                oShape.Name = "CDBase"
                oShape.Fill.ForeColor.RGB = RGB(128, 128, 128)
                oShape.Fill.BackColor.RGB = RGB(192, 192, 192)
                oShape.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientDiagonalUp, 2)
                oShape.Rotation = 180


                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeDonut, 688, 493, 20, 20)
                oShape.Name = "CDRing"
                oShape.Fill.ForeColor.RGB = RGB(128, 128, 128)
                oShape.Fill.BackColor.RGB = RGB(115, 6, 5)
                oShape.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientDiagonalUp, 2)

                ' The number sits over the holder. Counts above 99 use 20 points and sit 2.5
                ' points lower (Top 488 instead of 485.5).
                With oTextShape
                    .Height = 30
                    .Width = 50
                    .Left = 645.25
                    .TextFrame.TextRange.Font.Name = "Times New Roman"
                    If lCountdownSeconds > 99 Then
                        .TextFrame.TextRange.Font.Size = 20
                        .Top = 488
                    Else
                        .TextFrame.TextRange.Font.Size = 24
                        .Top = 485.5
                    End If
                    .TextFrame.TextRange.Font.Bold = True
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With


                ' CDCFrame repeats the stick's rectangle with no line and no fill, so it is
                ' invisible and sent to the back.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 663, 457, 15, 33)
                With oShape
                    .Name = "CDCFrame"
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                ' All eight candle parts, including the shared CDText, go into one group. The
                ' group is anchored 10 points from the bottom-right corner of the slide.
                oGroup = oSlide.Shapes.Range(New String() {"CDFlame", "CDStick", "CDWick", "CDHolder", "CDBase", "CDCFrame", "CDRing", "CDText"}).Group()
                oGroup.Tags.Add("CDType", "Style_Candle")
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = lSlideHeight - oGroup.Height - 10
                oGroup.Left = lSlideWidth - (oGroup.Width + 10)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
                ' Drops the builder reference now that the flame shape exists.
                oFreeForm = Nothing
            Case CountdownStyle.Style_BallDrop
                ' BallDrop draws a star that carries the number itself, with no CDText, over a
                ' 300-point vertical line running from y 150 to 450.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShape24pointStar, -1000, -1000, 94, 94)
                oShape.Fill.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppAccent3
                oShape.Fill.BackColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppFill
                oShape.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientFromCenter, 2)
                With oShape.TextFrame.TextRange
                    .Font.Name = "Tahoma"
                    .ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
                    .Text = lCountdownSeconds
                    .Font.Bold = True

                    ' On versions above 11, the star text here and the line below are set to black
                    ' explicitly; older versions keep their default colours.
                    If Val(PPApp.Version) > 11 Then
                        .Font.Color.RGB = RGB(0, 0, 0)
                    End If

                End With
                With oShape
                    .Top = 61
                    .Left = 628
                    .Name = "CDBall"
                    .TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
                End With
                ' The 5-point line is sent to the back so the star stays drawn over it.
                oShape = oSlide.Shapes.AddLine(675, 150, 675, 450)
                oShape.Name = "CDLine"
                oShape.Line.Weight = 5

                If Val(PPApp.Version) > 11 Then
                    oShape.Line.ForeColor.RGB = RGB(0, 0, 0)
                End If

                oShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)

                ' The ball-drop group is centred vertically and kept 10 points from the right
                ' edge. A 540-high slide and a 390-high group give 270 - 195 = 75.
                oGroup = oSlide.Shapes.Range(New String() {"CDBall", "CDLine"}).Group()
                oGroup.Tags.Add("CDType", "Style_BallDrop")
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = lSlideHeight / 2 - oGroup.Height / 2
                oGroup.Left = lSlideWidth - (oGroup.Width + 10)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_Letter
                ' Letter draws a parchment-textured vertical scroll behind the CDText number in a
                ' blackletter font, at 20 points for counts above 99 and 34 points otherwise.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeVerticalScroll, -1000, -1000, 85, 65)
                oShape.Fill.PresetTextured(Microsoft.Office.Core.MsoPresetTexture.msoTextureParchment)

                With oTextShape.TextFrame.TextRange
                    .Font.Name = "Old English Text MT"
                    If lCountdownSeconds > 99 Then
                        .Font.Size = 20
                    Else
                        .Font.Size = 34
                    End If
                    .Font.Bold = True
                End With

                oShape.Top = 450
                oShape.Left = 610

                With oTextShape
                    .Height = 40
                    .Width = 55
                    .Top = 465
                    .Left = 625
                    ' The text box gets a 50% transparent fill in the background scheme colour and
                    ' an outline in the foreground scheme colour. Its text is anchored at the
                    ' centre both ways.
                    .Fill.Solid()
                    .Fill.Transparency = 0.5
                    .Fill.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppBackground
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Line.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppForeground
                    .Line.BackColor.RGB = RGB(255, 255, 255)
                    .TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                    .TextFrame.HorizontalAnchor = Microsoft.Office.Core.MsoHorizontalAnchor.msoAnchorCenter
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With

                oShape.Name = "CDScroll"

                ' Unlike the other styles, the letter group is pinned to the top-left corner at
                ' 10, 10.
                oGroup = oSlide.Shapes.Range(New String() {"CDScroll", "CDText"}).Group()
                oGroup.Tags.Add("CDType", "Style_Letter")
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = 10
                oGroup.Left = 10
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_Clock
                ' Clock draws a dark grey cube with a semi-transparent dark red box in front that
                ' shows the count after a colon, plus a 3-point line across the cube's top.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCube, -1000, -1000, 100, 50)
                With oTextShape.TextFrame.TextRange
                    .Font.Name = "Tahoma"
                    .Font.Size = 24
                    .Font.Bold = True
                End With

                With oShape
                    .Top = 460
                    .Left = 605
                    .Fill.Solid()
                    .Fill.ForeColor.RGB = RGB(51, 51, 51)
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Line.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppForeground
                    .Line.BackColor.RGB = RGB(255, 255, 255)
                    .Name = "CDCube"
                End With

                With oTextShape
                    .Height = 30
                    .Width = 70
                    .Top = 476
                    .Left = 613
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Fill.Solid()
                    .Fill.ForeColor.RGB = RGB(128, 0, 0)
                    .Fill.Transparency = 0.5
                    ' This replaces the text set when CDText was created, adding a colon in front;
                    ' for example, 30 becomes ":30". The size stays at 24 points whatever the
                    ' count.
                    .TextFrame.TextRange.Text = ":" & lCountdownSeconds
                    .TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                    .TextFrame.HorizontalAnchor = Microsoft.Office.Core.MsoHorizontalAnchor.msoAnchorCenter
                    .TextFrame.TextRange.Font.Color.RGB = RGB(255, 0, 0)
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    .Line.BackColor.RGB = RGB(255, 255, 255)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With

                oShape = oSlide.Shapes.AddLine(630, 468, 670, 468)
                oShape.Name = "CDLine"
                oShape.Line.Weight = 3
                oShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)

                oGroup = oSlide.Shapes.Range(New String() {"CDCube", "CDText", "CDLine"}).Group()
                oGroup.Tags.Add("CDType", "Style_Clock")
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = lSlideHeight - (oGroup.Height + 10)
                oGroup.Left = lSlideWidth - (oGroup.Width + 10)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_Timer
                ' Timer draws a 50-point bevel with the CDText number laid exactly over it at 655,
                ' 475, at the same size and centred both ways.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeBevel, -1000, -1000, 50, 50)

                With oTextShape.TextFrame.TextRange
                    .Font.Name = "Tahoma"
                    If lCountdownSeconds > 99 Then
                        .Font.Size = 18
                    Else
                        .Font.Size = 24
                    End If
                    .Font.Bold = True
                End With

                oShape.Top = 475
                oShape.Left = 655

                With oTextShape
                    .Height = 50
                    .Width = 50
                    .Top = 475
                    .Left = 655
                    .TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                    .TextFrame.HorizontalAnchor = Microsoft.Office.Core.MsoHorizontalAnchor.msoAnchorCenter
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With

                oShape.Name = "CDShape"

                oGroup = oSlide.Shapes.Range(New String() {"CDShape", "CDText"}).Group()
                oGroup.Tags.Add("CDType", "Style_Timer")
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = lSlideHeight - (oGroup.Height + 10)
                oGroup.Left = lSlideWidth - (oGroup.Width + 10)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_Hourglass
                ' Hourglass draws two mahogany trapezoid caps, with the bottom one rotated 180
                ' degrees, and two pentagon glass halves rotated 90 and 270 degrees so they point
                ' at each other. The CDText number is placed above the top cap.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeTrapezoid, -1000, -1000, 42, 12)
                With oShape
                    .Top = 435.75
                    .Left = 47.25
                    .Name = "CDCapTop"
                    .Shadow.Type = Microsoft.Office.Core.MsoShadowType.msoShadow14
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Fill.Solid()
                    .Fill.PresetGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 1, Microsoft.Office.Core.MsoPresetGradientType.msoGradientMahogany)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapePentagon, -1000, -1000, 30, 21)
                With oShape
                    .Top = 453
                    .Left = 53.25
                    .Rotation = 90
                    .Name = "CDGlassTop"
                    .Shadow.Type = Microsoft.Office.Core.MsoShadowType.msoShadow14
                    ' The upper glass is fully opaque (transparency 0) while the lower glass is
                    ' fully transparent (transparency 1).
                    .Fill.Transparency = 0
                    .Fill.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppFill
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeTrapezoid, -1000, -1000, 42, 12)

                With oShape
                    .Top = 509.25
                    .Left = 47.25
                    .Name = "CDCapBottom"
                    .Shadow.Type = Microsoft.Office.Core.MsoShadowType.msoShadow14
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Fill.Solid()
                    .Fill.PresetGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 1, Microsoft.Office.Core.MsoPresetGradientType.msoGradientMahogany)
                    .Rotation = 180
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapePentagon, -1000, -1000, 30, 21)
                With oShape
                    .Top = 483
                    .Left = 53.25
                    .Rotation = 270
                    .Name = "CDGlassBottom"
                    .Shadow.Type = Microsoft.Office.Core.MsoShadowType.msoShadow14
                    .Fill.Transparency = 1
                    .Fill.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppFill
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                With oTextShape.TextFrame.TextRange
                    .Font.Name = "Times New Roman"
                    .Font.Size = 28
                    .Font.Bold = True
                End With

                With oTextShape
                    ' The number box is moved to 36, 402, which lies above the top cap at 435.75,
                    ' so the group's height covers both the number and the glass.
                    .Height = 40.875
                    .Width = 66
                    .Top = 402
                    .Left = 36
                End With

                oGroup = oSlide.Shapes.Range(New String() {"CDCapTop", "CDCapBottom", "CDGlassTop", "CDGlassBottom", "CDText"}).Group()
                oGroup.Tags.Add("CDType", "Style_Hourglass")
                ' Hourglass, TurningPoint and SecondHand groups also store the count in
                ' CDTimeLimit; the other styles do not.
                oGroup.Tags.Add("CDTimeLimit", lCountdownSeconds)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = lSlideHeight - (oGroup.Height + 10)
                oGroup.Left = lSlideWidth - (oGroup.Width + 10)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_TurningPoint
                ' TurningPoint draws four coloured 21-point squares in a 2 by 2 grid over a black
                ' rounded square. An unfilled rounded square with a 4-point black outline frames
                ' them, and the number sits on top in white.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, -1000, -1000, 21, 21)

                With oShape
                    .Top = 507.25
                    .Left = 655
                    .Rotation = 90
                    .Name = "CDTP2"
                    .Fill.ForeColor.RGB = RGB(0, 102, 51)
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, -1000, -1000, 21, 21)
                With oShape
                    .Top = 482.625
                    .Left = 655
                    .Rotation = 90
                    .Name = "CDTP3"
                    .Fill.ForeColor.RGB = RGB(255, 102, 0)
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, -1000, -1000, 21, 21)
                With oShape
                    .Top = 482.625
                    .Left = 679.125
                    .Rotation = 90
                    .Name = "CDTP4"
                    .Fill.ForeColor.RGB = RGB(153, 51, 51)
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, -1000, -1000, 21, 21)
                With oShape
                    .Top = 507.25
                    .Left = 679.125
                    .Rotation = 90
                    .Name = "CDTP5"
                    .Fill.ForeColor.RGB = RGB(255, 204, 51)
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle, -1000, -1000, 50, 50)
                With oShape
                    .Top = 480
                    .Left = 652.5
                    .Rotation = 90
                    .Name = "CDTP6"
                    .Fill.ForeColor.RGB = RGB(0, 0, 0)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                ' CDTP1 is brought to the front after the squares were sent back, so its outline
                ' lies over them. CDText is brought forward afterwards and stays above everything.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle, -1000, -1000, 50, 50)
                With oShape
                    .Top = 480
                    .Left = 652.5
                    .Rotation = 90
                    .Name = "CDTP1"
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .Line.Weight = 4
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With

                With oTextShape.TextFrame.TextRange
                    .Font.Name = "Tahoma"
                    If lCountdownSeconds > 99 Then
                        .Font.Size = 20
                    Else
                        .Font.Size = 28
                    End If
                    .Font.Bold = True
                    .Font.Color.RGB = RGB(255, 255, 255)
                End With

                With oTextShape
                    .Height = 36
                    .Width = 54
                    .Top = 486
                    .Left = 650.25
                    .TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                    .TextFrame.HorizontalAnchor = Microsoft.Office.Core.MsoHorizontalAnchor.msoAnchorCenter
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With

                oGroup = oSlide.Shapes.Range(New String() {"CDTP1", "CDTP2", "CDTP3", "CDTP4", "CDTP5", "CDTP6", "CDText"}).Group()
                oGroup.Tags.Add("CDType", "Style_TurningPoint")
                oGroup.Tags.Add("CDTimeLimit", lCountdownSeconds)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = lSlideHeight - (oGroup.Height + 10)
                oGroup.Left = lSlideWidth - (oGroup.Width + 10)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_SecondHand
                ' SecondHand draws a moon shape rotated 90 degrees, with its first adjustment set
                ' to 0.7464 and a one-colour white vertical gradient, behind a large shadowed
                ' Impact number.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeMoon, -1000, -1000, 97.375, 5.875)
                With oShape
                    .Top = 471.75
                    .Left = 602.375
                    .Rotation = 90
                    .Name = "CDSH1"
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .Adjustments.Item(1) = 0.7464
                    .Fill.ForeColor.RGB = RGB(255, 255, 255)
                    .Fill.OneColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientVertical, 1, 0.23)


                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With

                With oTextShape.TextFrame.TextRange
                    .Font.Name = "Impact"
                    ' Counts above 99 drop from 40 to 30 points so three digits fit the 66-wide
                    ' box.
                    If lCountdownSeconds > 99 Then
                        .Font.Size = 30
                    Else
                        .Font.Size = 40
                    End If
                    .Font.Shadow = True
                    .Font.Color.RGB = RGB(51, 153, 255)
                End With

                With oTextShape
                    .Height = 55.25
                    .Width = 66
                    .Top = 447
                    .Left = 618.125
                    .TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                    .TextFrame.HorizontalAnchor = Microsoft.Office.Core.MsoHorizontalAnchor.msoAnchorCenter
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With

                oGroup = oSlide.Shapes.Range(New String() {"CDSH1", "CDText"}).Group()
                oGroup.Tags.Add("CDType", "Style_SecondHand")
                oGroup.Tags.Add("CDTimeLimit", lCountdownSeconds)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                ' This group keeps a 25-point margin from the bottom and right edges instead of
                ' the 10 points used by the other styles.
                oGroup.Top = lSlideHeight - (oGroup.Height + 25)
                oGroup.Left = lSlideWidth - (oGroup.Width + 25)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
            Case CountdownStyle.Style_Gemstone
                ' Gemstone draws an oval filled with a diagonal gradient from the title to the
                ' accent1 scheme colours. The number over it is drawn in the background scheme
                ' colour.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, -1000, -1000, 66, 48)
                oShape.Fill.ForeColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppTitle
                oShape.Fill.BackColor.SchemeColor = PowerPoint.PpColorSchemeIndex.ppAccent1
                oShape.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientDiagonalUp, 1)

                With oTextShape.TextFrame.TextRange
                    .Font.Name = "Tahoma"
                    If lCountdownSeconds > 99 Then
                        .Font.Size = 20
                    Else
                        .Font.Size = 24
                    End If
                    .Font.Bold = True
                    .Font.Color.SchemeColor = PowerPoint.PpColorSchemeIndex.ppBackground
                End With

                ' The oval and the number box share the same top-left corner, 655, 475, and the
                ' box is brought to the front.
                With oShape
                    .Top = 475
                    .Left = 655
                End With

                With oTextShape
                    .Height = 50
                    .Width = 66
                    .Top = 475
                    .Left = 655
                    .TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                    .TextFrame.HorizontalAnchor = Microsoft.Office.Core.MsoHorizontalAnchor.msoAnchorCenter
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With
                oShape.Name = "CDShape"

                oGroup = oSlide.Shapes.Range(New String() {"CDShape", "CDText"}).Group()
                oGroup.Tags.Add("CDType", "Style_Gemstone")
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oGroup.Top = lSlideHeight - (oGroup.Height + 10)
                oGroup.Left = lSlideWidth - (oGroup.Width + 10)
                oGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oGroup.Name = "Countdown"
        End Select

        ' When the rebuilt style matches the Style tag of the deleted countdown, its old position
        ' and size are restored, which keeps any manual placement. A different style, or no
        ' earlier countdown (lStyle still -1), keeps the default placement from the branch. For
        ' example, an old Timer group at 600, 470 stays there when Timer is chosen again.
        If Style = lStyle Then
            oGroup.Left = lleft
            oGroup.Top = lTop
            oGroup.Height = lHeight
            oGroup.Width = lWidth
        End If


        ' From version 10 on, the timeline object model is used; older versions fall back to the
        ' per-shape AnimationSettings.
        If Val(PPApp.Version) > 9 Then
            Dim oEffect As PowerPoint.Effect
            ' The group appears on a mouse click through a single Appear effect. The effect is
            ' added to the main sequence first and then moved into place.
            oEffect = oSlide.TimeLine.MainSequence.AddEffect(oGroup, Microsoft.Office.Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Microsoft.Office.Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            ' A recorded slot puts the new effect where the old countdown's effect was. Otherwise
            ' a slide tagged ResponsesOnly TRUE gets the effect first, and any other slide passes
            ' it to InsertEffect with the TPChart name.
            If nIndex > -1 Then
                oEffect.MoveTo(nIndex)
            Else
                If oSlide.Tags("ResponsesOnly").ToUpper = "TRUE" Then
                    oEffect.MoveTo(1)
                Else
                    InsertEffect(oSlide.TimeLine, "TPChart", oEffect)
                End If
            End If
        Else
            ' In the legacy model, animation is switched on and the old order is reused if one was
            ' recorded.
            oGroup.AnimationSettings.Animate = Microsoft.Office.Core.MsoTriState.msoTrue
            If nIndex > -1 Then
                oGroup.AnimationSettings.AnimationOrder = nIndex
            Else
                ' With no recorded order, the countdown takes the animated TPChart's order number
                ' whenever its own order is later, so it is never ordered after the chart. With no
                ' animated TPChart, the order PowerPoint assigned is kept.
                For i = 1 To oSlide.Shapes.Count
                    If oSlide.Shapes.Item(i).Name = "TPChart" Then
                        If oSlide.Shapes.Item("TPChart").AnimationSettings.Animate = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            While oGroup.AnimationSettings.AnimationOrder > oSlide.Shapes.Item("TPChart").AnimationSettings.AnimationOrder
                                oGroup.AnimationSettings.AnimationOrder = oSlide.Shapes.Item("TPChart").AnimationSettings.AnimationOrder
                            End While
                        End If
                    End If
                Next
            End If
        End If

        ' Runs only after the group's final size, position and animation are set.
        Language.RTLAlignShape(oSlide, oGroup)

        ShowScreenUpdating = True
        ' The style is stored as its integer text. The search loop reads it back with CInt on the
        ' next call to decide whether to restore this group's geometry.
        oGroup.Tags.Add("Style", CStr(Style))

        ' Releases the COM references: the last created part, the shared text box, the group and
        ' the freeform builder. oShape refers only to the last part created in the branch.
        ReleaseCOMObjects(oShape)
        ReleaseCOMObjects(oTextShape)
        ReleaseCOMObjects(oGroup)
        ReleaseCOMObjects(oFreeForm)
        ' Cleared last, after screen updating is restored and every reference has been released.
        m_bAddingReminder = False
    End Sub
#End Region

#End Region

End Class
End Namespace
