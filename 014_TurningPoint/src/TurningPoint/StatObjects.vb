' Keeps mean, median, variance and standard-deviation boxes on question slides in step with the
' responses given. AddStatObject builds one box per statistic kind. Each box is a rounded
' rectangle grouped with a label shape, named "StatObject" plus the enum value and tagged with
' that value as "Style". UpdateStatObjects parses a response string into m_iData, then rewrites
' the label of every such box with the matching Calc* result. The Calc* helpers read m_iData, so a
' response string must be parsed before they are used, and CalcMedian also sorts m_iData in place.
Option Compare Text
Option Explicit On

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Namespace TurningPoint
Public Class StatObjects

    ''' <summary>
    ''' Holds one integer per parsed response, filled by UpdateStatObjects and read by all four
    ''' Calc* helpers. It is Nothing when no numeric response was found.
    ''' </summary>
    Private m_iData() As Integer
    ''' <summary>
    ''' Set to True for the length of AddStatObject and back to False at its end.
    ''' </summary>
    Private m_bAddingStat As Boolean = False
    ''' <summary>
    ''' The numeric value of each kind is appended to "StatObject" to name the group and is stored
    ''' as its "Style" tag, so Mean becomes "StatObject0".
    ''' </summary>
    Public Enum TPStatObjectType
        None = -1 'This should ONLY be used if you're referencing something that should NOT be a stat object
        Mean = 0
        Median = 1
        Variance = 2
        Stand_Dev = 3
    End Enum

    ''' <summary>
    ''' Arithmetic mean of m_iData. For example, {2, 4, 9} gives 15 / 3 = 5.
    ''' </summary>
    Private Function CalcMean() As Double
        Dim dTotal As Double = 0
        Dim iCount As Integer = 0

        For iCount = 0 To m_iData.Length - 1
            dTotal = dTotal + m_iData(iCount)
        Next

        Return dTotal / m_iData.Length
    End Function
    ''' <summary>
    ''' Sorts m_iData, then takes the middle item for an odd count or averages the two middle items
    ''' for an even count. For example, {3, 1, 4, 2} sorts to {1, 2, 3, 4}, and items 2 and 1 give
    ''' (3 + 2) / 2 = 2.5.
    ''' </summary>
    Private Function CalcMedian() As Double
        Array.Sort(m_iData)

        If m_iData.Length Mod 2 = 1 Then
            Return m_iData((m_iData.Length - 1) / 2)
        End If

        Return (m_iData(m_iData.Length / 2) + m_iData(m_iData.Length / 2 - 1)) / 2
    End Function
    ''' <summary>
    ''' Population variance, dividing by the count and not by count - 1. For example, {2, 4, 9} has
    ''' mean 5 and squared deviations 9 + 1 + 16 = 26, giving 26 / 3 ≈ 8.6667.
    ''' </summary>
    Private Function CalcVariance() As Double
        Dim dTotal As Double = 0
        Dim iCount As Integer
        Dim dMean As Double

        dMean = CalcMean()

        For iCount = 0 To m_iData.Length - 1
            dTotal = dTotal + System.Math.Pow(m_iData(iCount) - dMean, 2)
        Next

        Return dTotal / m_iData.Length
    End Function
    ''' <summary>
    ''' Square root of the population variance, taken as a power of 0.5.
    ''' </summary>
    Private Function CalcStandDev() As Double
        Return System.Math.Pow(CalcVariance(), 0.5)
    End Function
    ''' <summary>
    ''' Replaces the box for the given statistic on a question slide. An existing box of that kind
    ''' passes its position, size and animation slot to the new one, so redrawing it does not move
    ''' it or change its place in the build order.
    ''' </summary>
    Public Sub AddStatObject(ByRef oSlide As PowerPoint.Slide, ByVal Stat As TPStatObjectType)
        Dim NewShape As PowerPoint.Shape
        Dim CatShape As PowerPoint.Shape
        Dim TextShape As PowerPoint.Shape
        Dim bFlag As Boolean = False

        'Don't add any Stat objects to special slides because they don't need to be updated nor show up in the results.
        If oSlide.Tags.Item("SlideGUID") = "" Or oSlide.Tags.Item("SlideType") <> "Q" Then
            Exit Sub
        End If

        ' Slide size in points, used to put a new box at the bottom centre of the slide.
        Dim SlideHeight As Integer = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight)
        Dim SlideWidth As Integer = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth)
        Dim iAnimationEffectIndex As Integer
        Dim iDeletedStatObject As Integer = -1
        Dim Top As Integer
        Dim iCount As Integer
        Dim Left As Integer
        Dim Height As Integer
        Dim Width As Integer

        m_bAddingStat = True
        ' -1 means the old box had no animation to carry over.
        iAnimationEffectIndex = -1
        'Delete the old stat object if it exists.

        For iCount = oSlide.Shapes.Count To 1 Step -1
            ' Drops the last character of the name and compares the rest, so "StatObject0" through
            ' "StatObject9" match. Option Compare Text makes the comparison ignore case.
            If oSlide.Shapes(iCount).Name.Substring(0, oSlide.Shapes(iCount).Name.Length - 1) = "StatObject" Then
                iDeletedStatObject = CInt(oSlide.Shapes(iCount).Tags.Item("Style"))
                If iDeletedStatObject = Stat Then
                    bFlag = True
                    If oSlide.Shapes(iCount).AnimationSettings.Animate = Microsoft.Office.Core.MsoTriState.msoTrue Then
                        ' A version number of 10 or more reads the effect's place in the slide
                        ' timeline's main sequence. Lower versions read the shape's own animation
                        ' order.
                        If (Val(PPApp.Version) >= 10) Then
                            'Use PPT 2007 code
                            iAnimationEffectIndex = GetEffectIndex(oSlide.TimeLine, "StatObject" & CInt(Stat))
                        Else
                            'Use PPT 2003 code
                            iAnimationEffectIndex = oSlide.Shapes(iCount).AnimationSettings.AnimationOrder
                        End If
                    End If
                    ' Captured before the delete so the replacement can take the same geometry
                    ' further down.
                    Top = CInt(oSlide.Shapes(iCount).Top)
                    Left = CInt(oSlide.Shapes(iCount).Left)
                    Height = CInt(oSlide.Shapes(iCount).Height)
                    Width = CInt(oSlide.Shapes(iCount).Width)
                    ' Deletes by the name built from Stat rather than by index.
                    oSlide.Shapes("StatObject" & CInt(Stat)).Delete()
                    Exit For
                End If
            End If

        Next

        Dim fWidth As Single

        ' The label box is wider when the display language is anything other than English.
        If DISPLAYTEXT("CurLanguage") = "English" Then fWidth = 250.0# Else fWidth = 350.0#

        'Draw cat text rectangle
        TextShape = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle, -1000, -1000, fWidth, 35)
        ' Temporary names that the Range call uses to pick both shapes for grouping.
        TextShape.Name = "STText"
        TextShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
        TextShape.TextFrame.AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
        TextShape.TextFrame.TextRange.Text = ""

        'set the props
        TextShape.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
        ' The label shows only the caption and " = " until UpdateStatObjects adds a value.
        Select Case Stat
            Case StatObjects.TPStatObjectType.Mean
                TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Mean") & " = "
            Case StatObjects.TPStatObjectType.Median
                TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Median") & " = "
            Case StatObjects.TPStatObjectType.Variance
                TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Variance") & " = "
            Case StatObjects.TPStatObjectType.Stand_Dev
                TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-StdDev") & " = "
        End Select

        'Draw rectangle
        CatShape = oSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle, -1000, -1000, fWidth, 35)

        With TextShape.TextFrame.TextRange
            .Font.Size = 24
            .Font.Color.RGB = RGB(0, 0, 0)
            .Font.Bold = MsoTriState.msoTrue
        End With

        'Set Top and Left of shapes
        CatShape.Top = SlideHeight - CatShape.Height - 10
        CatShape.Left = (SlideWidth / 2) - (CatShape.Width / 2)

        TextShape.Top = CatShape.Top
        TextShape.Left = (SlideWidth / 2) - (TextShape.Width / 2)

        TextShape.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
        TextShape.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter
        TextShape.ZOrder(MsoZOrderCmd.msoBringToFront)

        'Set the line weight and name of the rectangle
        CatShape.Line.Weight = 2
        CatShape.Name = "STShape"

        'Group the shapes
        NewShape = oSlide.Shapes.Range(New String(1) {"STShape", "STText"}).Group
        ' After grouping, only the group carries the "StatObject" name, which the scans in this
        ' class search for.
        NewShape.Name = "StatObject" & CInt(Stat)
        NewShape.Fill.Transparency = 0.5 '50% trans

        'If an old category text object is deleted, then lt the new cat text object use its position/size
        If bFlag = True Then
            ' Applied after grouping so that the old box's size overrides the default size.
            NewShape.Left = Left
            NewShape.Top = Top
            NewShape.Height = Height
            NewShape.Width = Width
        End If

        ' UpdateStatObjects and Clear read this tag back to choose the caption and statistic.
        NewShape.Tags.Add("Style", CStr(CInt(Stat)))

        'Animate if necessary
        If Val(PPApp.Version) >= 10 Then
            ' Adds an on-click appear effect and moves it to the index taken from the deleted
            ' box's effect.
            If iAnimationEffectIndex > -1 Then
                Dim objEffect As PowerPoint.Effect
                objEffect = oSlide.TimeLine.MainSequence.AddEffect(NewShape, PowerPoint.MsoAnimEffect.msoAnimEffectAppear, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                objEffect.MoveTo(iAnimationEffectIndex)
            End If
        Else
            If iAnimationEffectIndex > -1 Then
                NewShape.AnimationSettings.Animate = MsoTriState.msoTrue
                NewShape.AnimationSettings.AnimationOrder = iAnimationEffectIndex
            End If
        End If

        RTLAlignShape(oSlide, NewShape)

        'Release all PowerPoint objects from memory

        Call ReleaseCOMObjects(CatShape)
        Call ReleaseCOMObjects(TextShape)
        Call ReleaseCOMObjects(NewShape)

        m_bAddingStat = False

    End Sub

    ''' <summary>
    ''' Resets a stat box's label to its caption and " = " with no value, and is used when there are
    ''' no numeric responses.
    ''' </summary>
    Public Sub Clear(ByRef StatObjectShape As PowerPoint.Shape)
        Dim iCount As Integer
        Dim Style As TPStatObjectType
        Dim TextShape As PowerPoint.Shape
        Style = CType(StatObjectShape.Tags.Item("Style"), TPStatObjectType)

        ' Picks the group member named "STText". If there are several, the last one found is used.
        For iCount = 1 To StatObjectShape.GroupItems.Count
            If StatObjectShape.GroupItems(iCount).Name = "STText" Then TextShape = StatObjectShape.GroupItems(iCount)
        Next iCount

        'set the props
        Select Case Style
            Case StatObjects.TPStatObjectType.Mean
                TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Mean") & " = "
            Case StatObjects.TPStatObjectType.Median
                TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Median") & " = "
            Case StatObjects.TPStatObjectType.Variance
                TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Variance") & " = "
            Case StatObjects.TPStatObjectType.Stand_Dev
                TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-StdDev") & " = "
        End Select

        TextShape = Nothing

    End Sub

    ''' <summary>
    ''' Parses semicolon-separated responses into m_iData, then rewrites every stat box on the slide
    ''' with its computed value.
    ''' </summary>
    Public Sub UpdateStatObjects(ByRef oSlide As PowerPoint.Slide, ByRef Responses As String)
        Dim TextShape As PowerPoint.Shape
        Dim CatShape As PowerPoint.Shape
        Dim sResponses() As String = Split(Responses, ";")  'These are in the form 1,2,3,7;1,2,3,4;1,2,0;
        Dim sResponse As String
        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim Style As TPStatObjectType
        Dim iIndex As Integer = 0
        Dim iSubIndex As Integer

        'Convert string to integer array
        Erase m_iData

        ' Only entries that IsNumeric accepts get a slot, so empty pieces such as the one after a
        ' trailing ";" are skipped.
        For Each sResponse In sResponses
            If IsNumeric(sResponse) Then
                ReDim Preserve m_iData(iIndex)

                ' Every character writes into the same slot, so the value kept comes from the last
                ' character. For example, "3" stores 3.
                For iSubIndex = 0 To sResponse.Length - 1
                    ' Unless the slide is tagged ZeroBased as "True", a "0" character stands for
                    ' choice 10.
                    If sResponse(iSubIndex) = "0" And oSlide.Tags.Item("ZeroBased") <> "True" Then
                        m_iData(iIndex) = 10 'GroupID is two digits......
                    Else
                        m_iData(iIndex) = Val(sResponse(iSubIndex))
                    End If
                Next

                iIndex = iIndex + 1
            End If
        Next

        'Update text objects
        For iCount = 1 To oSlide.Shapes.Count
            ' Uses the same name test as AddStatObject.
            If oSlide.Shapes(iCount).Name.Substring(0, oSlide.Shapes(iCount).Name.Length - 1) = "StatObject" Then
                CatShape = oSlide.Shapes(iCount)
                Style = CType(oSlide.Shapes(iCount).Tags.Item("Style"), TPStatObjectType)

                ' With no numeric responses there is no value to show, so only the label is kept.
                If m_iData Is Nothing Then
                    Clear(CatShape)
                    Continue For
                End If

                ' Finds the label shape inside the group so that only its text changes.
                For iCount2 = 1 To CatShape.GroupItems.Count
                    If CatShape.GroupItems(iCount2).Name = "STText" Then TextShape = CatShape.GroupItems(iCount2)
                Next iCount2

                'set the props
                Select Case Style
                    Case StatObjects.TPStatObjectType.Mean
                        ' Values are rounded to 4 decimals, with halves rounded away from zero.
                        ' For example, 8.66666… is shown as 8.6667.
                        TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Mean") & " = " & Math.Round(CalcMean, 4, MidpointRounding.AwayFromZero)
                    Case StatObjects.TPStatObjectType.Median
                        TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Median") & " = " & Math.Round(CalcMedian, 4, MidpointRounding.AwayFromZero)
                    Case StatObjects.TPStatObjectType.Variance
                        TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-Variance") & " = " & Math.Round(CalcVariance, 4, MidpointRounding.AwayFromZero)
                    Case StatObjects.TPStatObjectType.Stand_Dev
                        TextShape.TextFrame.TextRange.Text = DISPLAYTEXT("Stats-StdDev") & " = " & Math.Round(CalcStandDev, 4, MidpointRounding.AwayFromZero)
                End Select

            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the main-sequence index of the first effect whose shape has the given name, or -1 if
    ''' no effect matches. Effects without a shape are skipped.
    ''' </summary>
    Public Function GetEffectIndex(ByRef CurTimeline As PowerPoint.TimeLine, ByVal ShapeName As String) As Integer
        For Each oMainSequenceEffect As PowerPoint.Effect In CurTimeline.MainSequence
            If Not oMainSequenceEffect.Shape Is Nothing Then
                If oMainSequenceEffect.Shape.Name = ShapeName Then
                    Return oMainSequenceEffect.Index
                End If
            End If
        Next

        Return -1
    End Function

End Class
End Namespace
