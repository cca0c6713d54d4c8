' Paints a white background with a thick dark orange frame and a thinner light orange rounded
' border inside it. The panel repaints whenever its size changes. DrawRoundedRectangle builds the
' border from four corner arcs joined by straight sides, and it works on any Graphics.
Imports System.Drawing.Drawing2D
Public Class TPOrangePanel

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' A zero width or height leaves nothing to paint.
        If Me.ClientRectangle.Width = 0 Or Me.ClientRectangle.Height = 0 Then Exit Sub

        Dim g As Graphics = e.Graphics

        Dim rcFill As New System.Drawing.Rectangle(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

        'fill the bg 
        g.FillRectangle(Brushes.White, rcFill)

        'this will draw the OUTERMOST orange edge
        Dim p As Pen = New Pen(System.Drawing.Color.FromArgb(230, 116, 5))
        p.Width = 18
        ' The 18-pixel pen is centred on the outline, so only about 9 pixels of orange show inside
        ' the client area.
        g.DrawRectangle(p, rcFill)
        p.Dispose()

        'this will draw the light orange border
        p = New Pen(System.Drawing.Color.FromArgb(244, 149, 59))
        p.Width = 5
        ' On a 200x100 panel the rounded box spans 6 to 193 across and 6 to 93 down.
        DrawRoundedRectangle(g, 6, 6, Me.ClientRectangle.Width - 13, Me.ClientRectangle.Height - 13, 25, p)
        p.Dispose()

    End Sub

    Public Sub DrawRoundedRectangle(ByVal oGraphics As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal iDiameter As Integer, ByVal oPen As Pen)
        ' Smooth graphics is nice.  
        oGraphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim BaseRect As New RectangleF(x, y, iWidth, iHeight)
        ' This is the diameter-sized box for one corner arc. It starts at top left and is moved to
        ' each corner in turn.
        Dim RectToDraw As New RectangleF(BaseRect.Location, New SizeF(iDiameter, iDiameter))

        ' Top left corner  
        oGraphics.DrawArc(oPen, RectToDraw, 180, 90)
        ' Each side begins half a diameter in from the corners, where the arcs end. With diameter
        ' 25, CInt(12.5) rounds to even, giving 12.
        oGraphics.DrawLine(oPen, x + CInt(iDiameter / 2), y, x + iWidth - CInt(iDiameter / 2), y)

        ' Top right corner  
        RectToDraw.X = BaseRect.Right - iDiameter
        oGraphics.DrawArc(oPen, RectToDraw, 270, 90)
        oGraphics.DrawLine(oPen, x + iWidth, y + CInt(iDiameter / 2), x + iWidth, y + iHeight - CInt(iDiameter / 2))

        ' Bottom right corner  
        RectToDraw.Y = BaseRect.Bottom - iDiameter
        ' GDI+ measures angles clockwise from the positive x axis, so 0 to 90 sweeps the bottom
        ' right quarter.
        oGraphics.DrawArc(oPen, RectToDraw, 0, 90)
        oGraphics.DrawLine(oPen, x + CInt(iDiameter / 2), y + iHeight, x + iWidth - CInt(iDiameter / 2), y + iHeight)

        ' Bottom left corner  
        RectToDraw.X = BaseRect.Left
        oGraphics.DrawArc(oPen, RectToDraw, 90, 90)
        oGraphics.DrawLine(oPen, x, y + CInt(iDiameter / 2), x, y + iHeight - CInt(iDiameter / 2))
    End Sub

    Private Sub TPOrangePanel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' A full repaint redraws the frame at the new edges.
        Me.Refresh()
    End Sub

End Class
