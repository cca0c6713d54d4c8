' Draws a five-bar signal meter whose bars grow taller from left to right. SetSignal, or the
' TestSignal setter, maps a strength value to a count of lit bars, and OnPaint draws that count in
' one colour chosen by the count.
Imports System.Drawing.Drawing2D

Namespace TurningPoint
Public Class SignalStrength
    ''' <summary>
    ''' Normally 0 to 5 as set by SetSignal; it is public, so writing it directly skips the repaint
    ''' check.
    ''' </summary>
    Public iBarCount As Integer = 0
    Public iOldBarCt As Integer = 0
    Private dStrength As Double

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Call DrawSignal(e)
    End Sub

    Private Sub DrawSignal(ByRef e As System.Windows.Forms.PaintEventArgs)
        ' "/" divides as floating point and the Integer assignment rounds to nearest: a width of
        ' 50 gives 47/5 = 9.4, so 9. Widths under 6 give 0, and nothing is drawn then, since the
        ' gradient brush below cannot take a zero-width rectangle.
        Dim BarWidth As Integer = (Me.Width - 3) / 5
        ' Heights round the same way; bar n is n times BarHeight tall and sits on the bottom edge.
        Dim BarHeight As Integer = (Me.Height - 3) / 5
        If BarWidth <= 0 OrElse BarHeight <= 0 Then Exit Sub
        For iNum As Integer = 1 To 5
            Dim BarColor1 As Color
            Dim BarColor2 As Color
            ' All lit bars share the colour picked by the total count: 4 or 5 is green, 2 or 3 is
            ' yellow, 1 is red, and unlit bars are grey.
            If iBarCount >= iNum Then
                If iBarCount >= 4 Then
                    BarColor1 = Color.LightGreen
                    BarColor2 = Color.Green
                ElseIf iBarCount >= 2 Then
                    BarColor1 = Color.Yellow
                    BarColor2 = Color.Goldenrod
                Else
                    BarColor1 = Color.Red
                    BarColor2 = Color.Maroon
                End If
            Else
                BarColor1 = Color.Gainsboro
                BarColor2 = Color.Gainsboro
            End If

            ' The brush is defined over the first bar only; the brush's default tiling repeats the
            ' same gradient across every later bar.
            Dim RectBar As New RectangleF(0, 0, BarWidth, Me.Height)

            Dim GradBrush As New LinearGradientBrush(RectBar, BarColor1, BarColor2, LinearGradientMode.Horizontal)
            Dim pen As New Pen(Color.Black)
            pen.Width = 2
            ' With a width of 50 and a height of 53, BarWidth is 9 and BarHeight is 10, so bar 3
            ' fills x 18, y 23, width 9, height 30.
            e.Graphics.FillRectangle(GradBrush, New RectangleF((iNum - 1) * BarWidth, Me.Height - (iNum * BarHeight), BarWidth, iNum * BarHeight))
            e.Graphics.DrawRectangle(pen, (iNum - 1) * BarWidth, Me.Height - (iNum * BarHeight), BarWidth, (iNum * BarHeight))
            GradBrush.Dispose()
            pen.Dispose()
            BarColor1 = Nothing
            BarColor2 = Nothing
        Next
    End Sub

    Public Property TestSignal() As Double
        Get
            Return dStrength
        End Get
        Set(ByVal value As Double)
            dStrength = value
            Call SetSignal(dStrength)
        End Set
    End Property

    ''' <summary>
    ''' Each 0.2 step lights one more bar: 0.5 gives 2 and 0.95 gives 4. Any value of 1.0 or more
    ''' gives 5, and negatives give 0.
    ''' </summary>
    Public Sub SetSignal(ByVal dStrength As Double)
        iOldBarCt = iBarCount
        If dStrength < 0.2 Then
            iBarCount = 0
        ElseIf dStrength < 0.4 Then
            iBarCount = 1
        ElseIf dStrength < 0.6 Then
            iBarCount = 2
        ElseIf dStrength < 0.8 Then
            iBarCount = 3
        ElseIf dStrength < 1.0 Then
            iBarCount = 4
        Else
            iBarCount = 5
        End If

        ' The control repaints only when the count changes, so small moves within one step cost no
        ' redraw.
        If iOldBarCt <> iBarCount Then Me.Refresh()
    End Sub
End Class
End Namespace
