' Paints the panel as a rounded rectangle filled with a vertical gradient. OnPaintBackground first
' lets the base fill the client area with BackColor, then builds a brush from TransparentColor at
' the top to dark gray at the bottom and hands it to DrawRoundRect, so BackColor shows only
' outside the rounded shape; setting either color repaints at once.
Imports System.Drawing.Drawing2D

Namespace TurningPoint
''' <summary>
''' Panel with round corners
''' </summary>
Public Class GridPanel
    Inherits Panel

    Private oTransparentColor As Color = Color.Black

    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackColor = value
            Me.Refresh()
        End Set
    End Property


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

    End Sub

    ''' <summary>
    ''' Draws a panel with rounded corners
    ''' </summary>
    ''' <param name="oGraphics">graphics surface on which to draw the rectangle</param>
    ''' <param name="oBrush">Color or pattern to fill the rectangle</param>
    Public Sub DrawRoundRect(ByVal oGraphics As Graphics, ByVal oBrush As Brush)

        Dim iHeight As Integer = Me.Height
        Dim iWidth As Integer = Me.Width
        Dim iX As Integer = 0
        Dim iY As Integer = 0
        ' The corner size is a quarter of the height. The / operator gives a Double, which Integer
        ' assignment rounds half to even, so height 100 gives 25 and height 50 gives 12.
        Dim iRadius As Integer = Me.Height / 4


        Dim oPath As New GraphicsPath()

        oGraphics.SmoothingMode = SmoothingMode.AntiAlias

        ' The path goes clockwise from the top edge, and each straight edge is followed by a 90
        ' degree arc that turns toward the next edge, starting at 270, 0, 90 and 180 degrees in
        ' turn.
        oPath.AddLine(iX + iRadius, iY, iX + iWidth - iRadius, iY)
        oPath.AddArc(iX + iWidth - iRadius, iY, iRadius, iRadius, 270, 90)
        oPath.AddLine(iX + iWidth, iY + iRadius, iX + iWidth, iY + iHeight - iRadius)
        oPath.AddArc(iX + iWidth - iRadius, iY + iHeight - iRadius, iRadius, iRadius, 0, 90)
        oPath.AddLine(iX + iWidth - iRadius, iY + iHeight, iX + iRadius, iY + iHeight)
        oPath.AddArc(iX, iY + iHeight - iRadius, iRadius, iRadius, 90, 90)
        oPath.AddLine(iX, iY + iHeight - iRadius, iX, iY + iRadius)
        oPath.AddArc(iX, iY, iRadius, iRadius, 180, 90)
        oPath.CloseFigure()

        oGraphics.FillPath(oBrush, oPath)
        oPath.Dispose()

    End Sub

    Public Property TransparentColor() As Color
        Get
            Return oTransparentColor
        End Get
        Set(ByVal value As Color)
            oTransparentColor = value
            Me.Refresh()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(pevent)

        Dim oBrush As Brush

        ' The bottom color keeps TransparentColor's alpha, so a partly transparent top color stays
        ' equally transparent down the whole gradient.
        Dim TransparentChange As Color = Color.FromArgb(oTransparentColor.A, 64, 64, 64)
        oBrush = New LinearGradientBrush(Me.ClientRectangle, oTransparentColor, TransparentChange, LinearGradientMode.Vertical)

        Me.DrawRoundRect(pevent.Graphics, oBrush)
        oBrush.Dispose()
    End Sub

    Public Sub New()

        Me.DoubleBuffered = True

    End Sub
End Class
End Namespace
