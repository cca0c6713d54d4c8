' Adds short text-message callouts to PowerPoint slides and finds where a named shape sits in a
' slide's main animation sequence. AddTextMessage reads the slide's tags to decide whether to act.
' It then builds a callout plus a hidden rectangle, groups them under the first unused "MessageN"
' name, and stores the full text in a tag on the group. InsertEffect and GetEffectIndex both walk
' the main sequence in order and act on the first effect whose shape name matches. Option Compare
' Text makes the "=" and Select Case string tests here case-insensitive.
Option Compare Text
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class ResponseReminders
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Auto lets the runtime choose ANSI or Unicode marshalling for the sound name string.
    ''' </summary>
    Private Declare Auto Function PlaySound Lib "winmm.dll" Alias "PlaySound" (ByVal ByVallpszSoundName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer

    Private m_iTimeLimit As Integer
    Private m_bCountDownPaused As Boolean
    Public m_bCountingDown As Boolean
    Private m_bAddingReminder As Boolean
    Dim m_iSecondsRemaining As Integer

    Private spSound As SoundProcess


#Region "Reminder Procedures"

    Public Sub AddTextMessage(ByRef oSlide As PowerPoint.Slide, ByVal Message As String)

        Dim iCount As Integer
        Dim alShapes As New ArrayList
        ' A slide whose SlideGUID tag is empty is left unchanged.
        If oSlide.Tags.Item("SlideGUID") = "" Then
            Exit Sub
        End If
        ' Because of Option Compare Text, "tb" or "Pb" select the same cases as the upper-case
        ' literals.
        Select Case oSlide.Tags.Item("SlideType")
            Case "TB"
                'add to Toolbar
            Case "PB"
                Exit Sub
            Case Else

                Dim oMsgGroup As PowerPoint.Shape
                Dim oMessage, oOtherShape As PowerPoint.Shape

                ' Shapes is 1-based, so the loop runs from 1 to Count. Any name containing
                ' "Message" is collected, but only exact "MessageN" names matter below.
                For iCount = 1 To oSlide.Shapes.Count
                    If oSlide.Shapes(iCount).Name.IndexOf("Message") > -1 Then
                        alShapes.Add(oSlide.Shapes(iCount).Name)
                    End If
                Next
                iCount = 1
                ' This finds the lowest free number rather than one past the highest. For example,
                ' with Message1, Message2 and Message4 present, iCount stops at 3.
                While alShapes.Contains("Message" & iCount.ToString)
                    iCount = iCount + 1
                End While
                ' The shape is created at top -500, off the slide, and the group is only moved
                ' into view at 5,5 after it is assembled.
                oMessage = oSlide.Shapes.AddShape(Microsoft.[Office].Core.MsoAutoShapeType.msoShapeRoundedRectangularCallout, 5, -500, 64, 16)
                oMessage.TextFrame.WordWrap = Microsoft.[Office].Core.MsoTriState.msoTrue
                oMessage.TextFrame.VerticalAnchor = Microsoft.[Office].Core.MsoVerticalAnchor.msoAnchorMiddle
                oMessage.TextFrame.HorizontalAnchor = Microsoft.[Office].Core.MsoHorizontalAnchor.msoAnchorCenter
                oMessage.Line.ForeColor.RGB = RGB(0, 0, 0)
                oMessage.Fill.ForeColor.RGB = RGB(255, 255, 255)
                With oMessage.TextFrame.TextRange.ParagraphFormat
                    .LineRuleWithin = True
                    .SpaceWithin = 1
                    .LineRuleBefore = True
                    .LineRuleAfter = True
                    .SpaceAfter = 0
                    .Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
                End With
                With oMessage.TextFrame.TextRange
                    ' Only seven characters fit in the callout. For example, "Attendance" becomes
                    ' "Attenda...", while the untruncated text goes into the group's TextMessage
                    ' tag.
                    If Message.Length > 7 Then
                        .Text = Message.Substring(0, 7) & "..."
                    Else
                        .Text = Message
                    End If
                    With .Font
                        .Name = "Arial"
                        .Size = 8
                        .Bold = False
                        .Italic = False
                        ' These three font properties are set only when the version string's
                        ' leading number is below 12.
                        If Val(PPApp.Version) < 12 Then
                            .Underline = False
                            .Shadow = False
                            .Emboss = False
                        End If
                        .BaselineOffset = 0
                        .AutoRotateNumbers = False
                        .Color.RGB = RGB(0, 0, 0)
                    End With
                End With
                ' These temporary names let Shapes.Range pick both shapes by name for grouping.
                ' The group is renamed right after.
                oMessage.Name = "MessageText"

                oOtherShape = oSlide.Shapes.AddShape(Microsoft.[Office].Core.MsoAutoShapeType.msoShapeRectangle, 5, -500, 64, 16)
                oOtherShape.Visible = Microsoft.[Office].Core.MsoTriState.msoFalse
                oOtherShape.Name = "MessageOther"

                oMsgGroup = oSlide.Shapes.Range(New String() {"MessageText", "MessageOther"}).Group

                oMsgGroup.Name = "Message" & iCount.ToString
                oMsgGroup.Tags.Add("TextMessage", Message)

                oMsgGroup.Top = 5
                oMsgGroup.Left = 5

                Language.RTLAlignShape(oSlide, oMsgGroup)

                ' Clearing the references releases the COM shape wrappers promptly.
                oMessage = Nothing
                oOtherShape = Nothing
                oMsgGroup = Nothing

        End Select

    End Sub

    ''' <summary>
    ''' It is assumed that it is not currently on the main sequence
    ''' </summary>
    ''' <remarks>Timer tick should not be enabled when inserting effects due to PowerPoint Timeline crashes that can spur 
    ''' when a timer tick occures while an effect is being added. </remarks>
    Public Function InsertEffect(ByRef CurTimeline As PowerPoint.TimeLine, ByVal ShapeName As String, ByRef NewEffect As PowerPoint.Effect) As Boolean
        Dim oEffect As PowerPoint.Effect
        ' Effects with no shape are skipped. If nothing matches, False is returned and NewEffect
        ' keeps its current position.
        For Each oEffect In CurTimeline.MainSequence
            If oEffect.Shape IsNot Nothing Then
                If oEffect.Shape.Name = ShapeName Then
                    NewEffect.MoveBefore(oEffect)
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' This returns the Index of the first main-sequence effect on the named shape. Effect indexes
    ''' start at 1, so -1 means no match.
    ''' </summary>
    Public Function GetEffectIndex(ByRef CurTimeline As PowerPoint.TimeLine, ByVal ShapeName As String) As Integer
        Dim oEffect As PowerPoint.Effect
        For Each oEffect In CurTimeline.MainSequence
            If oEffect.Shape IsNot Nothing Then
                If oEffect.Shape.Name = ShapeName Then
                    Return oEffect.Index
                End If
            End If
        Next
        Return -1
    End Function


#End Region


End Class
End Namespace
