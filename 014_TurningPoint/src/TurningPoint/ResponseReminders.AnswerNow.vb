' Adds an "answer now" reminder to a question slide: a styled autoshape grouped with a centred
' text box, placed near the bottom centre of the slide. AddAnswerNow first skips slides that lack
' a SlideGUID tag or whose SlideType is TB, PB or V. It then removes any existing AnswerNow group,
' remembering its bounds, its Style tag and its animation position. A Select Case on the requested
' style builds the new pair, and the group is renamed AnswerNow so the next call can find it. The
' new group takes over the old animation slot. The shared flag m_bAddingReminder is held True
' while shapes are added by code.
Option Compare Text
Option Strict Off
Option Explicit On
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core
Imports Microsoft.Office.Core
Namespace TurningPoint
Partial Public Class ResponseReminders

    ''' <summary>
    ''' Rebuilds the reminder on one slide. Because Option Compare Text is on, every tag and name
    ''' comparison here ignores case, so a SlideType of "tb" is skipped just like "TB". Style must
    ''' match one of the Case branches, because ShAnswerNow is assigned only inside them.
    ''' </summary>
    Public Sub AddAnswerNow(ByRef oSlide As PowerPoint.Slide, ByVal Style As AnswerNowStyle)
        ' Cleared by the Bolt and Sun branches when they set their own language-specific font
        ' size, so the later step that forces size 16 does not overwrite it.
        Dim bNeedAutofit As Boolean = True

        ' The early exit comes before m_bAddingReminder is set, so no reset of the flag is needed
        ' on this path. A missing tag reads as an empty string, which is why an untagged slide is
        ' skipped.
        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" Or oSlide.Tags("SlideType") = "PB" Or oSlide.Tags("SlideType") = "V" Then Exit Sub

        Dim iIndex As Integer
        Dim ShAnswerNow As PowerPoint.Shape
        Dim shText As PowerPoint.Shape
        Dim ANIndex As Integer
        Dim thisTop As Integer
        Dim thisHeight As Integer
        Dim thisLeft As Integer
        Dim thisWidth As Integer
        Dim OldStyle As Integer
        Dim g As PowerPoint.Shape
        Dim animation As PowerPoint.Effect
        Dim oSlideHeight As Integer
        Dim oSlideWidth As Integer

        ' SlideHeight and SlideWidth are Singles; storing them in Integers rounds them. For
        ' example, a 720 x 540 point slide keeps 720 and 540, and those values drive every
        ' placement below.
        oSlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        oSlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        Dim bNonEnglishSlide As Boolean
        ' Any language other than English selects the wider shape and text widths in most branches
        ' below.
        bNonEnglishSlide = (m_eLangSelection <> LangSelection.English)

        'set global so we can know when shapes are being added programatically
        m_bAddingReminder = True

        ' -1 means "no old animation found"; the animation step at the end only acts when this has
        ' been set to a real position.
        ANIndex = -1
        ' -1 never equals an AnswerNowStyle value used here, so the old bounds are reused only
        ' when a tagged old group is found.
        OldStyle = -1

        'loop through existing shapes, remove older answernow and save the animation value
        For iIndex = 1 To oSlide.Shapes.Count
            ' Only the first shape named AnswerNow is handled. Exit For is required because
            ' deleting a shape shortens the collection and would shift the indexes under the loop.
            If oSlide.Shapes(iIndex).Name = "AnswerNow" Then
                ' Position is captured only when the old group was animated; an unanimated old
                ' group leaves the new one unanimated too.
                If oSlide.Shapes(iIndex).AnimationSettings.Animate = MsoTriState.msoTrue Then
                    ' Val reads the leading number of the version string, so "16.0" gives 16.
                    If Val(PPApp.Version) >= 10 Then
                        'PP2002(10)+ animation build order
                        ANIndex = GetEffectIndex(oSlide.TimeLine, "AnswerNow")
                    Else
                        'PP2000 just builds order as we build shapes
                        ANIndex = oSlide.Shapes(iIndex).AnimationSettings.AnimationOrder
                    End If
                End If
                'also knowing the old style would be good for style patience vs. cd
                thisTop = oSlide.Shapes(iIndex).Top
                ' Bounds are stored in Integers, so fractional positions are rounded when they are
                ' reapplied.
                thisLeft = oSlide.Shapes(iIndex).Left
                thisHeight = oSlide.Shapes(iIndex).Height
                thisWidth = oSlide.Shapes(iIndex).Width
                ' The tag string is converted to Integer implicitly under Option Strict Off. Its
                ' value is the style written by g.Tags.Add on an earlier call; a shape without
                ' the tag keeps -1.
                If oSlide.Shapes(iIndex).Tags("Style") <> "" Then
                    OldStyle = oSlide.Shapes(iIndex).Tags("Style")
                End If
                ' The delete goes by name rather than by index. It removes the old group before a
                ' new one with the same name is created.
                oSlide.Shapes("AnswerNow").Delete()
                Exit For
            End If
        Next

        ' The text box is created far off the slide at -1000,-1000 with a temporary size; every
        ' Case branch sets its final height, width and position.
        shText = oSlide.Shapes.AddTextbox(Office.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        ' The names ANText and ANShape are what the Range call uses to group the pair after the
        ' Select Case.
        shText.Name = "ANText"
        shText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
        ' Autosize is turned off so that the fixed heights set in each branch stick instead of
        ' shrinking to fit the text.
        shText.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
        ' The wording comes from the presentation settings; if it is empty, HasText is false and
        ' the size-16 step is skipped.
        shText.TextFrame.TextRange.Text = m_oSettings.PresentationSettings.ANText
        shText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter 'Centered

        ' Each branch picks a shape, a font and sizes, then centres the pair horizontally and sets
        ' its distance from the bottom edge. Shapes are added off-slide first so their Height can
        ' be read when the Top is computed.
        Select Case Style
            Case AnswerNowStyle.Style_Bevel
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeBevel, -1000, -1000, 180, 35)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeBevel, -1000, -1000, 240, 35)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Garamond"
                    .Font.Size = 24
                    .Font.Bold = MsoTriState.msoTrue
                End With
                ' Worked example on a 720 x 540 slide: Top = 540 - 35 - 10 = 495, and Left = 720/2
                ' - 180/2 = 270.
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Height = 35
                If Not bNonEnglishSlide Then
                    shText.Width = 180
                Else
                    shText.Width = 240
                End If
                shText.Top = oSlideHeight - ShAnswerNow.Height - 10
                ' The text width equals the shape width in this branch, so using the shape's width
                ' gives the text the same left edge.
                shText.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Marquis
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeOval, -1000, -1000, 175, 35)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeOval, -1000, -1000, 280, 35)
                End If
                ShAnswerNow.Line.DashStyle = MsoLineDashStyle.msoLineRoundDot
                With shText.TextFrame.TextRange
                    .Font.Name = "Broadway"
                    .Font.Size = 20
                    .Font.Bold = MsoTriState.msoFalse
                End With
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Height = 35
                If Not bNonEnglishSlide Then
                    shText.Width = 175
                Else
                    shText.Width = 280
                End If
                shText.Top = oSlideHeight - ShAnswerNow.Height - 10
                shText.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_LeftExplosion
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeExplosion2, -1000, -1000, 300, 75)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeExplosion2, -1000, -1000, 450, 75)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Comic Sans MS"
                    .Font.Size = 24
                    .Font.Bold = MsoTriState.msoTrue
                End With
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                ' The text is tilted to follow the burst. It is narrower than the 300 or 450 point
                ' shape, so the Left below centres it on its own width.
                shText.Rotation = 353
                shText.Height = 35
                If Not bNonEnglishSlide Then
                    shText.Width = 175
                Else
                    shText.Width = 275
                End If
                ' Sits lower than the shape's top: with a 540 slide the shape top is 540 - 75 - 10
                ' = 455 and the text top is 540 - 75 + 11 = 476, so the 35 point box lands near
                ' the shape's middle.
                shText.Top = oSlideHeight - ShAnswerNow.Height + 11
                shText.Left = oSlideWidth / 2 - shText.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_RightExplosion
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeExplosion1, -1000, -1000, 300, 75)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeExplosion1, -1000, -1000, 450, 75)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Comic Sans MS"
                    .Font.Size = 24
                    .Font.Bold = MsoTriState.msoTrue
                End With
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Rotation = 3
                shText.Height = 35
                If Not bNonEnglishSlide Then
                    shText.Width = 175
                Else
                    shText.Width = 275
                End If
                ' The opposite tilt from the left burst, with a +9 offset in place of +11;
                ' otherwise the layout matches.
                shText.Top = oSlideHeight - ShAnswerNow.Height + 9
                shText.Left = oSlideWidth / 2 - shText.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Scroll
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeHorizontalScroll, -1000, -1000, 220, 65)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeHorizontalScroll, -1000, -1000, 300, 65)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Old English Text MT"
                    .Font.Size = 32
                    .Font.Bold = MsoTriState.msoFalse
                End With
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Height = 65
                If Not bNonEnglishSlide Then
                    shText.Width = 220
                Else
                    shText.Width = 300
                End If
                shText.Top = oSlideHeight - ShAnswerNow.Height - 10
                ' Text and shape share width and height, so they overlap exactly.
                shText.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Bolt
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeLightningBolt, -1000, -1000, 175, 175)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeLightningBolt, -1000, -1000, 275, 275)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Castellar"
                    .Font.Size = 18
                    .Font.Bold = MsoTriState.msoTrue
                End With
                ' These four languages get a smaller font, and autofit is turned off so the later
                ' size-16 override does not replace 14.
                If m_eLangSelection = LangSelection.Dutch Or m_eLangSelection = LangSelection.French Or m_eLangSelection = LangSelection.Portuguese Or m_eLangSelection = LangSelection.Spanish Then
                    shText.TextFrame.TextRange.Font.Size = 14
                    bNeedAutofit = False
                End If
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Rotation = 50
                shText.Height = 175
                If Not bNonEnglishSlide Then
                    shText.Width = 175
                    shText.Top = oSlideHeight - ShAnswerNow.Height - 10
                    shText.Left = oSlideWidth / 2 - shText.Width / 2
                Else
                    shText.Width = 300
                    ' Non-English text is 300 wide and moves down. With a 540 slide the 275 point
                    ' shape's top is 540 - 275 - 10 = 255, and the text top is 540 - 275 + 35 =
                    ' 300.
                    shText.Top = oSlideHeight - ShAnswerNow.Height + 35
                    shText.Left = oSlideWidth / 2 - shText.Width / 2
                End If
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Prompt
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeOvalCallout, -1000, -1000, 125, 75)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeOvalCallout, -1000, -1000, 250, 75)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Impact"
                    .Font.Size = 24
                    .Font.Bold = MsoTriState.msoFalse
                End With
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 30
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Height = 75
                If Not bNonEnglishSlide Then
                    shText.Width = 120
                Else
                    shText.Width = 250
                End If
                shText.Top = oSlideHeight - ShAnswerNow.Height - 30
                shText.Left = oSlideWidth / 2 - shText.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Moon
                If Not bNonEnglishSlide Then
                    ' Both language branches use the same 45 x 85 size; only the text width
                    ' differs.
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeMoon, -1000, -1000, 45, 85)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeMoon, -1000, -1000, 45, 85)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Jokerman"
                    .Font.Size = 24
                    .Font.Bold = MsoTriState.msoTrue
                End With

                'alignment will have to be done in this case with the ShAnswerNow stationary
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                shText.Height = 85
                If Not bNonEnglishSlide Then
                    shText.Width = 180
                Else
                    shText.Width = 280
                End If
                shText.Top = oSlideHeight - ShAnswerNow.Height - 10
                ' Here the text is centred first and the shape follows it. With a 720 slide and
                ' 180 wide text, the text left is 360 - 90 = 270 and the moon left is 280.
                shText.Left = oSlideWidth / 2 - shText.Width / 2
                ShAnswerNow.Left = shText.Left + 10
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Sun
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeSun, -1000, -1000, 200, 165)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeSun, -1000, -1000, 525, 165)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Jokerman"
                    .Font.Size = 24
                    .Font.Bold = MsoTriState.msoTrue
                End With
                ' French is not in this list, so French text falls through to the later step that
                ' sets size 16. Japanese gets 16 here, with autofit turned off.
                If m_eLangSelection = LangSelection.Dutch Or m_eLangSelection = LangSelection.Portuguese Or m_eLangSelection = LangSelection.Spanish Then
                    shText.TextFrame.TextRange.Font.Size = 12
                    bNeedAutofit = False
                ElseIf m_eLangSelection = LangSelection.Japanese Then
                    shText.TextFrame.TextRange.Font.Size = 16
                    bNeedAutofit = False
                End If
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Height = 150
                If Not bNonEnglishSlide Then
                    shText.Width = 150
                Else
                    shText.Width = 300
                End If
                ' No bottom margin is subtracted for the text, so it starts at the shape's top and
                ' is 150 high inside the 165 point sun.
                shText.Top = oSlideHeight - ShAnswerNow.Height
                shText.Left = oSlideWidth / 2 - shText.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Banner
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeCurvedDownRibbon, -1000, -1000, 350, 40)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeCurvedDownRibbon, -1000, -1000, 600, 40)
                End If
                With shText.TextFrame.TextRange
                    .Font.Name = "Stencil"
                    .Font.Size = 24
                    .Font.Bold = MsoTriState.msoFalse
                End With
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Height = 40
                If Not bNonEnglishSlide Then
                    shText.Width = 350
                Else
                    shText.Width = 450
                End If
                shText.Top = oSlideHeight - ShAnswerNow.Height - 5
                shText.Left = oSlideWidth / 2 - shText.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Smiley
                ' This style ignores the language setting. Its size and 350 point text width are
                ' the same for every language.
                ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeSmileyFace, -1000, -1000, 25, 25)
                ShAnswerNow.Shadow.Type = MsoShadowType.msoShadow14
                ShAnswerNow.Fill.Solid()
                ShAnswerNow.Fill.Transparency = 0
                ShAnswerNow.Fill.ForeColor.RGB = RGB(255, 255, 0)
                ' Above version 11 the fill ends up solid yellow. Otherwise a yellow-to-orange
                ' gradient from the centre is built from the fore and back colours.
                If Val(PPApp.Version) > 11 Then 'ppAppVer11
                    ShAnswerNow.Fill.BackColor.RGB = RGB(255, 255, 0)
                Else
                    ShAnswerNow.Fill.BackColor.RGB = RGB(255, 153, 0)
                    ShAnswerNow.Fill.TwoColorGradient(Office.MsoGradientStyle.msoGradientFromCenter, 1)
                End If
                With shText.TextFrame.TextRange
                    .Font.Size = 24
                    .Font.Bold = MsoTriState.msoFalse
                End With
                shText.Shadow.Type = MsoShadowType.msoShadow14

                ' The small face sits 40 points above the bottom: with a 540 slide, its top is 540
                ' - 25 - 40 = 475. The text box spans 490 to 530.
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 40
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Height = 40
                shText.Width = 350
                shText.Top = oSlideHeight - 50
                shText.Left = oSlideWidth / 2 - shText.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

            Case AnswerNowStyle.Style_Twilight
                If Not bNonEnglishSlide Then
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle, -1000, -1000, 175, 35)
                Else
                    ShAnswerNow = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle, -1000, -1000, 280, 35)
                End If
                ' The preset gradient replaces any solid fill, which is why the text colour is
                ' forced to white below.
                ShAnswerNow.Fill.PresetGradient(MsoGradientStyle.msoGradientHorizontal, 1, MsoPresetGradientType.msoGradientNightfall)
                With shText.TextFrame.TextRange
                    .Font.Size = 24
                    .Font.Color.RGB = RGB(255, 255, 255)
                    .Font.Bold = MsoTriState.msoTrue
                End With
                ShAnswerNow.Top = oSlideHeight - ShAnswerNow.Height - 10
                ShAnswerNow.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.Height = 35
                If Not bNonEnglishSlide Then
                    shText.Width = 175
                Else
                    shText.Width = 280
                End If
                shText.Top = oSlideHeight - ShAnswerNow.Height - 10
                shText.Left = oSlideWidth / 2 - ShAnswerNow.Width / 2
                shText.TextFrame.VerticalAnchor = Office.MsoVerticalAnchor.msoAnchorMiddle
                shText.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter
        End Select

        ' Despite the flag's name, this only forces size 16 for Dutch, French, Portuguese and
        ' Spanish; other languages keep the branch's font size.
        If bNeedAutofit AndAlso shText.TextFrame.HasText = MsoTriState.msoTrue Then
            If m_eLangSelection = LangSelection.Dutch Or m_eLangSelection = LangSelection.French Or m_eLangSelection = LangSelection.Portuguese Or m_eLangSelection = LangSelection.Spanish Then
                shText.TextFrame.TextRange.Font.Size = 16
            End If
        End If

        ' The text box was added before the shape, so it starts lower in the z-order. It must be
        ' brought forward, or the filled shape would hide it inside the group.
        shText.ZOrder( _
            Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)

        ShAnswerNow.Line.Weight = 2
        'group the text with the new answer now shape
        ShAnswerNow.Name = "ANShape"
        ' Grouping replaces the two shapes with one group. Renaming it AnswerNow is what lets the
        ' removal loop find and delete it on the next call.
        g = oSlide.Shapes.Range(New String() {"ANShape", "ANText"}).Group
        g.Name = "AnswerNow"

        ' The smiley keeps the opaque fill set in its branch; every other style is made half
        ' transparent through the group.
        If Style <> AnswerNowStyle.Style_Smiley Then
            g.Fill.Transparency = 0.5
        End If

        ' Reapplying the stored bounds only when the style is unchanged keeps the position and
        ' size the old group had, even if a user moved or resized it. A style change keeps the
        ' freshly computed layout.
        If Style = OldStyle Then
            'if the old style is the same as the new style, re-use the old shapes size, etc.
            g.Left = thisLeft
            g.Top = thisTop
            g.Height = thisHeight
            g.Width = thisWidth
        End If

        ' The style is stored as a tag string; the removal loop reads it back into OldStyle on the
        ' next call.
        g.Tags.Add("Style", Style)
        'apply animation to the new answernow shape
        If Val(PPApp.Version) >= 10 Then
            'PP2002 and later
            'apply appear animation
            If ANIndex > -1 Then
                ' On version 10 and later, an Appear-on-click effect is added at the end of the
                ' main sequence and then moved to the slot the old group held.
                animation = oSlide.TimeLine.MainSequence.AddEffect(g, PowerPoint.MsoAnimEffect.msoAnimEffectAppear, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                'place in order
                animation.MoveTo(ANIndex)
            End If
        Else
            If ANIndex > -1 Then
                g.AnimationSettings.Animate = Microsoft.Office.Core.MsoTriState.msoTrue
                ' On older versions the build order is set directly to the saved order number.
                g.AnimationSettings.AnimationOrder = ANIndex
            End If
        End If

        ' Called after grouping, placement and animation, so the helper works on the final group.
        Language.RTLAlignShape(oSlide, g)

        ' Releases the COM references held by this method; the shapes remain on the slide.
        ReleaseCOMObjects(ShAnswerNow)
        ReleaseCOMObjects(shText)
        ReleaseCOMObjects(g)

        ' Cleared only on this path, since the early exit at the top returns before the flag is
        ' ever set.
        m_bAddingReminder = False
    End Sub

End Class
End Namespace
