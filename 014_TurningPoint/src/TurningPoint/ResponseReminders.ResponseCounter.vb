' Builds a response counter graphic on a PowerPoint slide, replacing any counter already there.
' The slide's tags decide whether it qualifies. The shape named "ResponseCounter" is scanned for
' its position, size, animation slot and stored style, then deleted. One of six styles is
' assembled from temporary named shapes, grouped, tagged and renamed "ResponseCounter", and placed
' near the bottom-left. It takes the old geometry only when the style is unchanged. The animation
' slot is rebuilt and the group tagged with its style. The flag m_bAddingReminder is held true for
' the duration. Option Compare Text makes every string comparison in the file case-insensitive,
' including the tag and shape name checks.
Option Compare Text

Imports PPT = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Public Class ResponseReminders

#Region "Public Methods"

    ''' <summary>
    ''' The slide is passed ByRef but only its contents change. Style selects one of the Case
    ''' branches below, and the counter text comes from the presentation's RCFormat setting and
    ''' m_iRCMaxValue.
    ''' </summary>
    Public Sub AddResponseCounter(ByRef oSlide As PPT.Slide, _
                                    ByVal Style As RespCounterStyle)
        ' PowerPoint returns an empty string for a tag that was never set, so slides without a
        ' SlideGUID are skipped, as are TB, PB and V slide types (matched in any letter case
        ' because of Option Compare Text). Or is not short-circuiting, so all four tag reads
        ' always run.
        If oSlide.Tags("SlideGUID") = "" Or _
            oSlide.Tags("SlideType") = "TB" Or _
            oSlide.Tags("SlideType") = "PB" Or _
            oSlide.Tags("SlideType") = "V" Then Exit Sub

        Dim i As Integer
        Dim iAnimOrder As Integer
        Dim iHeight, iLeft As Integer
        Dim iExstingStyle As Integer
        Dim iSHeight, iSWidth As Integer
        Dim iTop, iWidth As Integer
        Dim oShpRC As PPT.Shape
        Dim oShape As PPT.Shape
        Dim oTextBox As PPT.Shape

        ' Only the slide height is used later, to anchor each group a fixed gap above the bottom
        ' edge. The Single point values are stored as Integer, so they are rounded.
        iSHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        iSWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        ' Raised before any shape is deleted or added and lowered again only at the very end of
        ' the method.
        m_bAddingReminder = True

        ' -1 is the "nothing found" marker for both values. The re-animation block tests
        ' iAnimOrder > -1, and the geometry restore compares iExstingStyle with Style.
        iAnimOrder = -1
        iExstingStyle = -1
        ' The loop bound is evaluated once, which is why the loop must exit right after the Delete
        ' below.
        For i = 1 To oSlide.Shapes.Count
            ' Look for an existing Response Counter shape
            If oSlide.Shapes(i).Name = "ResponseCounter" Then
                ' If the RC is animated, get its animation order
                ' so we can re-animate into the same position
                If oSlide.Shapes(i).AnimationSettings.Animate = Microsoft.Office.Core.MsoTriState.msoTrue Then
                    ' Get the position in the timeline based on the click order. 
                    ' Animation order extension does not work for Powerpoint 2007. 
                    If Val(PPApp.Version) >= 10 Then
                        ' Val reads the leading number of the version string, so "12.0" gives 12
                        ' and takes this timeline-based path. Earlier versions fall back to the
                        ' legacy AnimationOrder property.
                        iAnimOrder = GetEffectIndex(oSlide.TimeLine, "ResponseCounter")
                    Else
                        ' Legacy click order from AnimationSettings; it is written back through
                        ' the same property further down for these versions.
                        iAnimOrder = oSlide.Shapes(i).AnimationSettings.AnimationOrder
                    End If
                End If
                ' Geometry of the old counter is captured before deletion so it can be reapplied
                ' if the same style is rebuilt. The Integer variables round any fractional point
                ' values.
                iTop = oSlide.Shapes(i).Top
                iLeft = oSlide.Shapes(i).Left
                iHeight = oSlide.Shapes(i).Height
                iWidth = oSlide.Shapes(i).Width
                ' Get the current style in case we need it - we are
                ' about to delete this shape
                If oSlide.Shapes(i).Tags("Style") <> "" Then
                    ' The Style tag holds the numeric enum value written at the end of this
                    ' method, so text such as "3" converts back to 3 here.
                    iExstingStyle = oSlide.Shapes(i).Tags("Style")
                End If
                ' Deleting shrinks the Shapes collection, so Exit For is required; continuing
                ' would index past the original count. Only the first counter found is replaced.
                oSlide.Shapes("ResponseCounter").Delete()
                Exit For
            End If
        Next i

        ' Build the Response Counter

        Select Case Style
            ' Every branch follows the same pattern. Parts are created far off-slide at
            ' -1000,-1000 and then positioned, and each gets a fixed temporary name so
            ' Shapes.Range can collect them by name for grouping. The finished group is renamed
            ' "ResponseCounter", which is what the search loop above looks for next time.
            Case RespCounterStyle.Style_FlagPole
                ' Flag pole: a half-transparent wave carries the current value and starts at zero.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeWave, -1000, -1000, 100, 60)
                With oShape
                    .Top = 445
                    .Left = 34
                    .Name = "RCFlag"
                    .Fill.Transparency = 0.5
                    ' Count shows "0", Percent shows "0%", and Both stacks the percentage above
                    ' the count on two lines.
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = "0"
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "0%" & vbCrLf & "0"
                    End Select
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 14
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                End With
                ' The small oval at the top of the pole shows the maximum. For example, with
                ' m_iRCMaxValue 50 it reads "50", "100%", or "100%" over "50".
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, -1000, -1000, 30, 20)
                With oShape
                    .Top = 83
                    .Left = 15
                    .Name = "RCTop"
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = m_iRCMaxValue
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "100%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "100%" & vbCrLf & m_iRCMaxValue
                    End Select
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Fill.Solid()
                    .Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent1
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 7
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                    .TextFrame.TextRange.Font.Color.RGB = System.Drawing.Color.White.ToArgb
                End With
                ' Solid base block at the foot of the pole, in the same accent colour as the top
                ' oval.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, -1000, -1000, 32, 10)
                With oShape
                    .Top = 500
                    .Left = 15
                    .Name = "RCBottom"
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Fill.Solid()
                    .Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent1
                End With
                ' The pole runs vertically from y 100 to y 500 at x 30. Sending it to the back
                ' keeps the flag, top oval and base drawn over it.
                oShape = oSlide.Shapes.AddLine(30, 100, 30, 500)
                With oShape
                    .Name = "RCPole"
                    .Line.Weight = 5
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With
                ' Grouping by name relies on these four names being present on the slide. Group
                ' returns a single shape that the rest of the method treats as the counter.
                oShpRC = oSlide.Shapes.Range(New String() {"RCFlag", "RCBottom", "RCTop", "RCPole"}).Group
                oShpRC.Tags.Add("RCType", "Style_FlagPole")
                ' The group is hidden while it is moved and shown again afterwards. Top is slide
                ' height minus (group height + 10). For example, a 540 pt slide with a 427 pt tall
                ' group gives Top 103, leaving a 10 pt gap at the bottom.
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oShpRC.Top = iSHeight - (oShpRC.Height + 10)
                oShpRC.Left = 10
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oShpRC.Name = "ResponseCounter"
                ' Applies only to versions above 11; Val("11.0") is 11 and so keeps the grouped
                ' width.
                If Val(PPApp.Version) > 11 Then
                    oShpRC.Width = 162
                End If
            Case RespCounterStyle.Style_Meter
                ' Meter: an unfilled 304x25 frame carries the label, such as "0 <Reminder-Of text>
                ' 50" for Count. Both puts the percentage first, separated by spaces.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, -1000, -1000, 304, 25)
                With oShape
                    .Top = 500
                    .Left = 15
                    .Name = "RCFrame"
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = "0 " & DISPLAYTEXT("Reminder-Of") & " " & m_iRCMaxValue
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "0%     0 " & DISPLAYTEXT("Reminder-Of") & " " & m_iRCMaxValue
                    End Select
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 14
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                    ' Black text is forced only on versions above 11; older versions keep the
                    ' default text colour.
                    If Val(PPApp.Version) > 11 Then
                        .TextFrame.TextRange.Font.Color.RGB = RGB(0, 0, 0)
                    End If
                End With
                ' The 300x20 bar at 17,503 sits 2 pt inside the 304x25 frame at 15,500 on the
                ' left, right and top, and 2 pt short of the bottom (523 against 525). Sending it
                ' to the back keeps the frame's text visible above it.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, -1000, -1000, 300, 20)
                With oShape
                    .Top = 503
                    .Left = 17
                    .Name = "RCFill"
                    ' Both branches apply the same dark vertical pattern. Newer versions then
                    ' override its two colours with fixed RGB values, while older ones keep the
                    ' scheme colours.
                    If Val(PPApp.Version) > 11 Then
                        .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                        .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                        .Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppFill
                        .Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppBackground
                        .Fill.Patterned(Microsoft.Office.Core.MsoPatternType.msoPatternDarkVertical)
                        .Fill.BackColor.RGB = RGB(198, 226, 255)
                        .Fill.ForeColor.RGB = RGB(255, 255, 255)
                        .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                    Else
                        .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                        .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                        .Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppFill
                        .Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppBackground
                        .Fill.Patterned(Microsoft.Office.Core.MsoPatternType.msoPatternDarkVertical)
                        .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                    End If
                End With
                ' The meter group is tagged and placed exactly like the flag pole, 10 pt above the
                ' bottom edge at Left 10.
                oShpRC = oSlide.Shapes.Range(New String() {"RCFrame", "RCFill"}).Group
                oShpRC.Tags.Add("RCType", "Style_Meter")
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oShpRC.Top = iSHeight - (oShpRC.Height + 10)
                oShpRC.Left = 10
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oShpRC.Name = "ResponseCounter"
            Case RespCounterStyle.Style_Bubble
                ' Bubble: two identical 75x75 ovals are stacked at the same spot. The outer one
                ' supplies the diagonal two-colour gradient.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, -1000, -1000, 75, 75)
                With oShape
                    .Top = 420
                    .Left = 20
                    .Name = "RCOuter"
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent1
                    .Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppFill
                    .Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientDiagonalDown, 2)
                End With
                ' The inner oval has no fill or line, so it only carries the text over the
                ' gradient. Its text formats match the meter's.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, -1000, -1000, 75, 75)
                With oShape
                    .Top = 420
                    .Left = 20
                    .Name = "RCInner"
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = "0 " & DISPLAYTEXT("Reminder-Of") & " " & m_iRCMaxValue
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "0%     0 " & DISPLAYTEXT("Reminder-Of") & " " & m_iRCMaxValue
                    End Select
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 14
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                End With
                ' The outer and inner ovals are grouped so they move and resize as one bubble.
                oShpRC = oSlide.Shapes.Range(New String() {"RCOuter", "RCInner"}).Group
                oShpRC.Tags.Add("RCType", "Style_Bubble")
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oShpRC.Top = iSHeight - (oShpRC.Height + 10)
                oShpRC.Left = 10
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oShpRC.Name = "ResponseCounter"
            Case RespCounterStyle.Style_Gauge
                ' Gauge: a left-pointing arrow shows the current value and is given a metal 3D
                ' extrusion. It is brought to the front so it stays above the two text boxes.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeLeftArrow, -1000, -1000, 100, 20)
                With oShape
                    .Top = 435
                    .Left = 15
                    .Name = "RCArrow"
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .Fill.Solid()
                    ' The arrow's text is left-aligned; the top and bottom text boxes are centred
                    ' instead.
                    .TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PPT.PpParagraphAlignment.ppAlignLeft
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = "0"
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "0%" & vbCrLf & "0"
                    End Select
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 12
                    .TextFrame.TextRange.Font.Color.SchemeColor = PPT.PpColorSchemeIndex.ppAccent2
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                    .ThreeD.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .ThreeD.RotationY = -90
                    .ThreeD.RotationX = -90
                    .ThreeD.SetExtrusionDirection(Microsoft.Office.Core.MsoPresetExtrusionDirection.msoExtrusionLeft)
                    .ThreeD.Depth = 5
                    .ThreeD.PresetMaterial = Microsoft.Office.Core.MsoPresetMaterial.msoMaterialMetal
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
                End With
                ' Bottom label with the zero value. AutoSize is switched off so the box keeps its
                ' 50x20 size whatever text is set.
                oTextBox = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 50, 20)
                With oTextBox
                    .Top = 498
                    .Left = 39
                    .Name = "RCTextBottom"
                    .TextFrame.TextRange.ParagraphFormat.Bullet.Type = PPT.PpBulletType.ppBulletNone
                    .TextFrame.AutoSize = PPT.PpAutoSize.ppAutoSizeNone
                    .TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PPT.PpParagraphAlignment.ppAlignCenter
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = "0"
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "0%" & vbCrLf & "0"
                    End Select
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 12
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                End With
                ' Top label with the maximum, built the same way as the flag pole's top oval text.
                ' Its box is 60 wide.
                oTextBox = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 60, 20)
                With oTextBox
                    .Top = 370
                    .Left = 33
                    .Name = "RCTextTop"
                    .TextFrame.TextRange.ParagraphFormat.Bullet.Type = PPT.PpBulletType.ppBulletNone
                    .TextFrame.AutoSize = PPT.PpAutoSize.ppAutoSizeNone
                    .TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PPT.PpParagraphAlignment.ppAlignCenter
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = m_iRCMaxValue
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "100%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "100%" & vbCrLf & m_iRCMaxValue
                    End Select
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 12
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                End With
                ' This is the only style placed 25 pt above the bottom edge and 25 pt from the
                ' left, instead of 10 and 10.
                oShpRC = oSlide.Shapes.Range(New String() {"RCArrow", "RCTextTop", "RCTextBottom"}).Group
                oShpRC.Tags.Add("RCType", "Style_Gauge")
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oShpRC.Top = iSHeight - (oShpRC.Height + 25)
                oShpRC.Left = 25
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oShpRC.Name = "ResponseCounter"
            Case RespCounterStyle.Style_Liquid
                ' Liquid: a 40x200 half-transparent can from y 317 to 517. The text stacks up to
                ' four lines in Both mode: percent, count, the Reminder-Of text and the maximum.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCan, -1000, -1000, 40, 200)
                With oShape
                    .Top = 317
                    .Left = 23
                    .Name = "RCCan"
                    .Adjustments.Item(1) = 0.1
                    .Fill.Transparency = 0.5
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = "0" & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "0%" & vbCrLf & "0" & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
                    End Select
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 12
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                End With
                ' The top and bottom ovals are both sent to the back behind the can. Each has an
                ' accent-coloured foreground and a white background colour.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, -1000, -1000, 40, 19)
                With oShape
                    .Top = 498
                    .Left = 23
                    .Name = "RCLiquidTop"
                    .Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent2
                    .Fill.BackColor.RGB = RGB(255, 255, 255)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, -1000, -1000, 50, 23)
                With oShape
                    .Top = 500
                    .Left = 18
                    .Name = "RCBottom"
                    .Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent2
                    .Fill.BackColor.RGB = RGB(255, 255, 255)
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With
                ' The liquid is a borderless rectangle with zero height at y 515, near the can's
                ' base. The counter therefore starts visually empty.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, -1000, -1000, 40, 0)
                With oShape
                    .Top = 515
                    .Left = 23
                    .Name = "RCLiquid"
                    .Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent2
                    .Fill.BackColor.RGB = RGB(255, 255, 255)
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                End With
                ' All four Liquid parts are grouped; RCBottom is reused as a name from the flag
                ' pole style, which is fine because only one style exists on the slide at a time.
                oShpRC = oSlide.Shapes.Range(New String() {"RCCan", "RCBottom", "RCLiquidTop", "RCLiquid"}).Group
                oShpRC.Tags.Add("RCType", "Style_Liquid")
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oShpRC.Top = iSHeight - (oShpRC.Height + 10)
                oShpRC.Left = 10
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oShpRC.Name = "ResponseCounter"
            Case RespCounterStyle.Style_Tube
                ' Tube: same can geometry as Liquid but more transparent (0.65). Versions above 11
                ' use the Daybreak preset gradient; older ones use a two-colour vertical gradient.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCan, -1000, -1000, 40, 200)
                With oShape
                    .Top = 317
                    .Left = 23
                    .Name = "RCCan"
                    .Adjustments.Item(1) = 0.1
                    .Fill.Transparency = 0.65
                    If Val(PPApp.Version) > 11 Then
                        oShape.Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppBackground
                        oShape.Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppFill
                        oShape.Fill.PresetGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientVertical, 4, Microsoft.Office.Core.MsoPresetGradientType.msoGradientDaybreak)
                    Else
                        oShape.Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppBackground
                        oShape.Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppFill
                        oShape.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientVertical, 4)
                    End If
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            .TextFrame.TextRange.Text = "0" & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
                        Case RespCounterFormat.Percent
                            .TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            .TextFrame.TextRange.Text = "0%" & vbCrLf & "0" & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
                    End Select
                    .TextFrame.TextRange.Font.Name = "Tahoma"
                    .TextFrame.TextRange.Font.Size = 12
                    .TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoFalse
                End With
                ' The 38x40 float at top 477 ends at y 517, exactly the tube's bottom (317 + 200),
                ' so it starts resting at the base.
                oShape = oSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCan, -1000, -1000, 38, 40)
                With oShape
                    .Top = 477
                    .Left = 24
                    .Name = "RCFloat"
                    ' Both branches apply the same shadow-colour gradient. Newer versions then set
                    ' a fixed grey colour, and only older versions send the float behind the tube.
                    If Val(PPApp.Version) > 11 Then
                        oShape.Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppShadow
                        oShape.Fill.OneColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientDiagonalDown, 1, 0.79)
                        oShape.Fill.ForeColor.RGB = RGB(112, 128, 144)
                        .Adjustments.Item(1) = 0.5
                    Else
                        oShape.Fill.ForeColor.SchemeColor = PPT.PpColorSchemeIndex.ppShadow
                        oShape.Fill.OneColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientDiagonalDown, 1, 0.79)
                        .Adjustments.Item(1) = 0.5
                        .ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
                    End If
                End With
                ' The tube and float are grouped and placed 10 pt above the bottom edge like the
                ' other styles.
                oShpRC = oSlide.Shapes.Range(New String() {"RCCan", "RCFloat"}).Group
                oShpRC.Tags.Add("RCType", "Style_Tube")
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                oShpRC.Top = iSHeight - (oShpRC.Height + 10)
                oShpRC.Left = 10
                oShpRC.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                oShpRC.Name = "ResponseCounter"
        End Select

        'If we didn't add a new style, restore the
        'existing position and size:
        If Style = iExstingStyle Then
            ' Runs only when the rebuilt style equals the stored one, so a counter the user moved
            ' or resized keeps its place. For example, a stored tag "3" and Style 3 restore the
            ' old geometry. A different style keeps the default placement, because the old size
            ' belonged to a different shape.
            oShpRC.Left = iLeft
            oShpRC.Top = iTop
            oShpRC.Height = iHeight
            oShpRC.Width = iWidth
        End If

        ' Animate the new shape if the deleted shape was animated:
        ' Animation order extension does not work for Powerpoint 2007. 
        If Val(PPApp.Version) >= 10 Then
            ' For version 10 and later, the new group gets an Appear-on-click effect appended at
            ' the end of the main sequence (index -1). It is then moved to the timeline slot the
            ' old counter occupied. The original effect type is not carried over.
            Dim oEffectX As PPT.Effect
            If iAnimOrder > -1 Then
                oEffectX = oSlide.TimeLine.MainSequence.AddEffect(oShpRC, PPT.MsoAnimEffect.msoAnimEffectAppear, PPT.MsoAnimateByLevel.msoAnimateLevelNone, PPT.MsoAnimTriggerType.msoAnimTriggerOnPageClick, -1)
                ' Move the newly added effect to its original position.
                oEffectX.MoveTo(iAnimOrder)
            End If
        Else
            ' For older versions, the group's legacy AnimationSettings are switched on, and it
            ' takes the old click order directly.
            If iAnimOrder > -1 Then
                oShpRC.AnimationSettings.Animate = True
                oShpRC.AnimationSettings.AnimationOrder = iAnimOrder
            End If
        End If

        'Add a style tag so we can retrieve it on subsequent attempts
        'to add a Response Row to this slide (e.g. after the user has
        'changed style via the options dialog)
        oShpRC.Tags.Add("Style", Style)

        ' Align Shapes based on text direction
        Call RTLAlignShape(oSlide, oShpRC)

        ' Releases the references still held at this point: the last part created, the last text
        ' box (set only by the Gauge style) and the group.
        ReleaseCOMObjects(oShape)
        ReleaseCOMObjects(oTextBox)
        ReleaseCOMObjects(oShpRC)

        ' Lowered only after the counter is fully built, animated, tagged and aligned.
        m_bAddingReminder = False
    End Sub

#End Region

End Class
End Namespace
