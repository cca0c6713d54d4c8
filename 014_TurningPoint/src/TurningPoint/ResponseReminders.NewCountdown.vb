' Builds a countdown-timer badge on a PowerPoint slide and wires it into the slide's animation
' sequence. Each method stacks a picture and a seconds textbox, plus a caption textbox in the
' translated variant. It groups them as "CountdownNew", parks the group in the slide's
' bottom-right corner and gives it a click-triggered Appear effect. Any existing "CountdownNew"
' group is deleted first, and its animation slot is reused. Slide tags drive the work: SlideGUID
' and SlideType gate it, CountdownSeconds is read and written back, and ResponsesOnly picks where
' the effect goes. Option Compare Text makes every tag comparison below case-insensitive.
Option Compare Text
Option Explicit On
Option Strict Off
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Public Class ResponseReminders

    ''' <summary>
    ''' Adds the countdown group with an extra caption textbox taken from DISPLAYTEXT, and flips the
    ''' picture for right-to-left layouts. iAnimationOrder, when 0 or more, is the position the new
    ''' effect is moved to; an existing animated "CountdownNew" overrides whatever the caller
    ''' passes.
    ''' </summary>
    Public Sub AddTranslatedCountdown(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, Optional ByVal iAnimationOrder As Integer = -1)

        'Do not add reminders to Numeric responses
        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" Or oSlide.Tags("SlideType") = "PB" Or oSlide.Tags("SlideType") = "V" Then
            Exit Sub
        End If

        Dim iLoop As Integer
        Dim lSlideHeight As Integer
        Dim lSlideWidth As Integer

        ' Slide size is in points and is converted to Integer here; it is used at the end to push
        ' the finished group into the bottom-right corner.
        lSlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        lSlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        ' Screen updating and m_bAddingReminder are switched back only at the end of the method,
        ' so an exception part-way leaves both in their changed state.
        ShowScreenUpdating = False

        'Sets the flag that says "we've clicked OK with no changes. Don't apply changes"
        m_bAddingReminder = True

        'Sets the flag that identifies that the user has added a response. If they don't want to make the change, then we turn this response back off (remove the tag).
        oSlide.Tags.Add("RestoreCountdownTimer", "False")

        Dim lButton As Integer

        Dim lCountdownSeconds As Integer

        ' Val turns a missing, non-numeric or "0" tag into 0. For example, "45" gives 45 and is
        ' kept, while "abc" gives 0 and falls through to the default.
        If oSlide.Tags("CountdownSeconds") <> "" Then lCountdownSeconds = Val(oSlide.Tags("CountdownSeconds"))
        If lCountdownSeconds = 0 Then
            ' The default from presentation settings is written back to the slide, so later calls
            ' read it from the tag.
            lCountdownSeconds = m_oSettings.PresentationSettings.CountdownSeconds
            oSlide.Tags.Add("CountdownSeconds", lCountdownSeconds)
        End If

        Dim lShapeCount As Integer
        Dim oLastEffect As Microsoft.Office.Interop.PowerPoint.Effect
        Dim oCountdownGroup As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oCountdownNumberSeconds As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oCountdownMVPShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oCountdownTextbox As Microsoft.Office.Interop.PowerPoint.Shape

        Dim oCountdownTimeline As Microsoft.Office.Interop.PowerPoint.TimeLine

        ' Shapes.Count is read once at loop start; Exit For after the delete stops the loop before
        ' it indexes past the shrunken collection.
        For iLoop = 1 To oSlide.Shapes.Count
            If oSlide.Shapes(iLoop).Name = "CountdownNew" Then
                If oSlide.Shapes(iLoop).AnimationSettings.Animate = MsoTriState.msoTrue Then
                    ' Version 10 and later look the effect up on the slide timeline; older
                    ' versions read the legacy AnimationSettings order.
                    If Val(PPApp.Version) >= 10 Then
                        iAnimationOrder = GetEffectIndex(oSlide.TimeLine, "CountdownNew")
                    Else
                        iAnimationOrder = oSlide.Shapes.Item(iLoop).AnimationSettings.AnimationOrder
                    End If
                End If

                ' The old group is removed before new shapes are made, so "CountdownNew" names
                ' only the group built below.
                oSlide.Shapes("CountdownNew").Delete()
                Exit For
            End If
        Next

        'CDText
        oCountdownNumberSeconds = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        oCountdownNumberSeconds.Name = "CDText"
        oCountdownNumberSeconds.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        oCountdownNumberSeconds.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
        ' Option Strict Off lets the Integer become the textbox text, e.g. 30 becomes "30".
        oCountdownNumberSeconds.TextFrame.TextRange.Text = lCountdownSeconds
        oCountdownNumberSeconds.TextFrame.TextRange.Paragraphs(Start:=1, Length:=1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter

        ' This size is overwritten in the With block below, which leaves 20 for values above 99
        ' (e.g. 120) and 24 otherwise (e.g. 99).
        If lCountdownSeconds > 99 Then
            oCountdownNumberSeconds.TextFrame.TextRange.Font.Size = 18
        Else
            oCountdownNumberSeconds.TextFrame.TextRange.Font.Size = 24
        End If

        'CDTransText
        oCountdownTextbox = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        oCountdownTextbox.Name = "CDTransText"
        oCountdownTextbox.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        oCountdownTextbox.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
        ' The caption text comes from DISPLAYTEXT under the "TBar-CDown" key, so it follows the
        ' current display language.
        oCountdownTextbox.TextFrame.TextRange.Text = DISPLAYTEXT("TBar-CDown")
        oCountdownTextbox.TextFrame.TextRange.Paragraphs(Start:=1, Length:=1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
        oCountdownTextbox.TextFrame.TextRange.Font.Size = 18
        oCountdownTextbox.ZOrder(MsoZOrderCmd.msoBringToFront)

        ' These font settings replace the size 18 set just above, so the caption ends up 9 pt bold
        ' white with a shadow.
        With oCountdownTextbox.TextFrame.TextRange
            .Font.Name = "Tahoma"
            .Font.Size = 9
            .Font.Bold = MsoTriState.msoTrue
            .Font.Color.RGB = RGB(255, 255, 255)
            .Font.Shadow = MsoTriState.msoTrue
        End With

        ' The picture is embedded rather than linked, so the presentation keeps it without the
        ' placeholders folder.
        oCountdownMVPShape = oSlide.Shapes.AddPicture(FileName:=m_oSettings.GetPath(Settings.TurningPointPaths.Placeholders) & "\countdown.png", LinkToFile:=MsoTriState.msoFalse, SaveWithDocument:=MsoTriState.msoTrue, Left:=-1000, Top:=-1000, Width:=100, Height:=80)

        ' Only this translated variant mirrors the picture for right-to-left languages.
        If m_bRightToLeft Then
            oCountdownMVPShape.Flip(MsoFlipCmd.msoFlipHorizontal)
        End If
        oCountdownMVPShape.ZOrder(MsoZOrderCmd.msoSendToBack)

        With oCountdownNumberSeconds.TextFrame.TextRange
            .Font.Name = "Tahoma"
            If lCountdownSeconds > 99 Then
                .Font.Size = 20
            Else
                .Font.Size = 24
            End If
            .Font.Bold = MsoTriState.msoTrue
            .Font.Color.RGB = RGB(0, 0, 0)
        End With


        'Set height, width
        oCountdownMVPShape.Top = 475
        oCountdownMVPShape.Left = 655

        oCountdownNumberSeconds.Height = 40
        oCountdownNumberSeconds.Width = 95

        'Set top, left
        oCountdownNumberSeconds.Top = 475
        oCountdownNumberSeconds.Left = 655 + 3

        oCountdownTextbox.Height = 35
        oCountdownTextbox.Width = 100
        ' The caption sits 45 points below the top of the number box, under the 40-point-high
        ' number.
        oCountdownTextbox.Top = 475 + 45
        oCountdownTextbox.Left = 655

        'Center the text
        oCountdownNumberSeconds.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        oCountdownNumberSeconds.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter
        oCountdownNumberSeconds.ZOrder(MsoZOrderCmd.msoBringToFront)

        oCountdownMVPShape.Name = "CDShape"

        'Group shapes together
        oCountdownGroup = oSlide.Shapes.Range(New String() {"CDShape", "CDText", "CDTransText"}).Group()
        oCountdownGroup.Tags.Add("CDType", "Style_Gemstone")

        'This is needed so the group appears correclty once placed on the screen. The location is wrong initially, then it moves and size changes.
        oCountdownGroup.Visible = MsoTriState.msoFalse
        oCountdownGroup.Top = lSlideHeight - oCountdownGroup.Height
        oCountdownGroup.Left = lSlideWidth - oCountdownGroup.Width
        oCountdownGroup.Visible = MsoTriState.msoTrue

        ' This name is what the delete loop above searches for on the next call, which makes
        ' repeated calls replace rather than stack groups.
        oCountdownGroup.Name = "CountdownNew"
        oCountdownGroup.ZOrder(MsoZOrderCmd.msoBringToFront)

        'Apply animation to the coutdown shape
        oLastEffect = oSlide.TimeLine.MainSequence.AddEffect(oCountdownGroup, MsoAnimEffect.msoAnimEffectAppear, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
        If iAnimationOrder > -1 Then
            oLastEffect.MoveTo(iAnimationOrder)
        Else
            If oSlide.Tags("ResponsesOnly").ToUpper = "TRUE" Then
                oLastEffect.MoveTo(1)
            Else
                InsertEffect(oSlide.TimeLine, "TPChart", oLastEffect)
            End If
        End If

        'Now that the shapes are grouped, set the RTL alignment
        Language.RTLAlignShape(oSlide, oCountdownGroup)

        ' Both state changes from the start of the method are undone only on this normal exit
        ' path.
        m_bAddingReminder = False

        ShowScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Builds the same countdown group as the translated variant but with only the picture and the
    ''' seconds textbox. The picture is taller and narrower, and it is never flipped for
    ''' right-to-left layouts.
    ''' </summary>
    Public Sub AddNewCountdown(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, Optional ByVal iAnimationOrder As Integer = -1)

        'Do not add reminders to Numeric responses
        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" Or oSlide.Tags("SlideType") = "PB" Or oSlide.Tags("SlideType") = "V" Then
            Exit Sub
        End If

        Dim iLoop As Integer
        Dim lSlideHeight As Integer
        Dim lSlideWidth As Integer

        lSlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        lSlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        ShowScreenUpdating = False

        'Sets the flag that says "we've clicked OK with no changes. Don't apply changes"
        m_bAddingReminder = True

        'Sets the flag that identifies that the user has added a response. If they don't want to make the change, then we turn this response back off (remove the tag).
        oSlide.Tags.Add("RestoreCountdownTimer", "False")

        Dim lButton As Integer

        Dim lCountdownSeconds As Integer

        ' Same rule as above: 0 from Val, whether from an empty, non-numeric or "0" tag, selects
        ' the settings default, which is then stored on the slide.
        If oSlide.Tags("CountdownSeconds") <> "" Then lCountdownSeconds = Val(oSlide.Tags("CountdownSeconds"))
        If lCountdownSeconds = 0 Then
            lCountdownSeconds = m_oSettings.PresentationSettings.CountdownSeconds
            oSlide.Tags.Add("CountdownSeconds", lCountdownSeconds)
        End If

        Dim lShapeCount As Integer
        Dim oLastEffect As Microsoft.Office.Interop.PowerPoint.Effect
        Dim oCountdownGroup As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oCountdownNumberSeconds As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oCountdownMVPShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim oCountdownTimeline As Microsoft.Office.Interop.PowerPoint.TimeLine

        ' Deleting ends the loop at once, so only the first shape named "CountdownNew" is replaced
        ' and its animation position reused.
        For iLoop = 1 To oSlide.Shapes.Count
            If oSlide.Shapes(iLoop).Name = "CountdownNew" Then

                If oSlide.Shapes(iLoop).AnimationSettings.Animate = MsoTriState.msoTrue Then
                    If Val(PPApp.Version) >= 10 Then
                        iAnimationOrder = GetEffectIndex(oSlide.TimeLine, "CountdownNew")
                    Else
                        iAnimationOrder = oSlide.Shapes.Item(iLoop).AnimationSettings.AnimationOrder
                    End If
                End If

                oSlide.Shapes("CountdownNew").Delete()
                Exit For
            End If
        Next


        'CDText
        oCountdownNumberSeconds = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        oCountdownNumberSeconds.Name = "CDText"
        oCountdownNumberSeconds.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        oCountdownNumberSeconds.TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone
        ' The font size chosen here is superseded by the With block below: 20 above 99 seconds,
        ' otherwise 24.
        oCountdownNumberSeconds.TextFrame.TextRange.Text = lCountdownSeconds
        oCountdownNumberSeconds.TextFrame.TextRange.Paragraphs(Start:=1, Length:=1).ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
        If lCountdownSeconds > 99 Then
            oCountdownNumberSeconds.TextFrame.TextRange.Font.Size = 18
        Else
            oCountdownNumberSeconds.TextFrame.TextRange.Font.Size = 24
        End If


        ' The 70x90 picture frames the seconds box, which is set to 66x50 below and offset 3
        ' points in from its left edge.
        oCountdownMVPShape = oSlide.Shapes.AddPicture(FileName:=m_oSettings.GetPath(Settings.TurningPointPaths.Placeholders) & "\countdown.png", LinkToFile:=MsoTriState.msoFalse, SaveWithDocument:=MsoTriState.msoTrue, Left:=-1000, Top:=-1000, Width:=70, Height:=90)

        With oCountdownNumberSeconds.TextFrame.TextRange
            .Font.Name = "Tahoma"
            If lCountdownSeconds > 99 Then
                .Font.Size = 20
            Else
                .Font.Size = 24
            End If
            .Font.Bold = MsoTriState.msoTrue
            .Font.Color.RGB = RGB(0, 0, 0)
        End With


        'Set height, width
        oCountdownMVPShape.Top = 475
        oCountdownMVPShape.Left = 655

        oCountdownNumberSeconds.Height = 50
        oCountdownNumberSeconds.Width = 66

        'Set top, left
        oCountdownNumberSeconds.Top = 475
        oCountdownNumberSeconds.Left = 655 + 3

        'Center the text
        oCountdownNumberSeconds.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        oCountdownNumberSeconds.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter
        oCountdownNumberSeconds.ZOrder(MsoZOrderCmd.msoBringToFront)

        oCountdownMVPShape.Name = "CDShape"

        'Group shapes together
        oCountdownGroup = oSlide.Shapes.Range(New String() {"CDShape", "CDText"}).Group()
        oCountdownGroup.Tags.Add("CDType", "Style_Gemstone")

        'This is needed so the group appears correclty once placed on the screen. The location is wrong initially, then it moves and size changes.
        oCountdownGroup.Visible = MsoTriState.msoFalse
        oCountdownGroup.Top = lSlideHeight - oCountdownGroup.Height
        oCountdownGroup.Left = lSlideWidth - oCountdownGroup.Width
        oCountdownGroup.Visible = MsoTriState.msoTrue

        oCountdownGroup.Name = "CountdownNew"
        oCountdownGroup.ZOrder(MsoZOrderCmd.msoBringToFront)

        'Apply animation to the fade timer
        oLastEffect = oSlide.TimeLine.MainSequence.AddEffect(oCountdownGroup, MsoAnimEffect.msoAnimEffectAppear, MsoAnimateByLevel.msoAnimateLevelNone, MsoAnimTriggerType.msoAnimTriggerOnPageClick)
        ' The effect is placed by the same rules as in the translated variant: reused slot, first
        ' for ResponsesOnly, otherwise relative to "TPChart".
        If iAnimationOrder > -1 Then
            oLastEffect.MoveTo(iAnimationOrder)
        Else
            If oSlide.Tags("ResponsesOnly").ToUpper = "TRUE" Then
                oLastEffect.MoveTo(1)
            Else
                InsertEffect(oSlide.TimeLine, "TPChart", oLastEffect)
            End If
        End If

        'Now that the shapes are grouped, set the RTL alignment
        Language.RTLAlignShape(oSlide, oCountdownGroup)


        ' Reset last, after the group, tags and animation are all in place.
        m_bAddingReminder = False

        ShowScreenUpdating = True

    End Sub


End Class
End Namespace
