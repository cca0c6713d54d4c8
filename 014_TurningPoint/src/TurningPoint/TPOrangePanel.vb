' Paints a white panel with an orange frame and a lighter orange rounded outline, and repaints
' immediately on each resize. OnPaintBackground does all the drawing and calls
' DrawRoundedRectangle for the outline.
Namespace TurningPoint
Public Class TPOrangePanel

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs the parameterless constructor so style setup happens once; the instance
        ' is then added to the given container, if there is one, which disposes it along with the
        ' container.
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.StandardClick Or ControlStyles.Selectable, True)

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Returns when either dimension is zero, so nothing is drawn on a collapsed panel.
        If Me.ClientRectangle.Width = 0 Or Me.ClientRectangle.Height = 0 Then
            Exit Sub
        End If
        Dim G As Graphics = e.Graphics
        'Paint the background
        Dim BackRect As Rectangle = New Rectangle(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        G.FillRectangle(Brushes.White, BackRect)

        ' Draw Shadow
        Dim Pen As Pen
        Pen = New Pen(Color.FromArgb(230, 116, 5))
        ' The 18-pixel pen is centered on the rectangle's edges, so about 9 pixels of orange frame
        ' show inside the left and top edges.
        Pen.Width = 18
        G.DrawRectangle(Pen, BackRect)
        Pen.Dispose()


        Pen = New Pen(Color.FromArgb(244, 149, 59))
        Pen.Width = 5

        ' 3 * 4 + 1 is 13. For a 200x100 panel the outline box is at (6,6) with size 187x87, so
        ' its right edge lands at 193 and leaves a gap of about 6 pixels on each side. 25 is the
        ' corner arc diameter.
        DrawRoundedRectangle(G, 6, 6, Me.ClientRectangle.Width - (3 * 4 + 1), Me.ClientRectangle.Height - (3 * 4 + 1), 25, Pen)
        Pen.Dispose()

    End Sub

    Public Sub DrawRoundedRectangle(ByVal oGraphics As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal iDiameter As Integer, ByVal oPen As Pen)
        ' Sets antialiasing on the caller's Graphics, and it stays set after this method returns.
        oGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim oArcRectangle As RectangleF

        Dim rect As RectangleF = New RectangleF(x, y, iWidth, iHeight)
        oArcRectangle = New RectangleF(rect.Location, New SizeF(iDiameter, iDiameter))
        'top left arc
        oGraphics.DrawArc(oPen, oArcRectangle, 180, 90)
        ' Each straight edge runs between the half-diameter points of the neighbouring arcs; with
        ' iDiameter 25, CInt(25 / 2) rounds 12.5 to even and gives 12.
        oGraphics.DrawLine(oPen, x + CInt(iDiameter / 2), y, x + iWidth - CInt(iDiameter / 2), y)
        'top right arc
        oArcRectangle.X = rect.Right - iDiameter
        oGraphics.DrawArc(oPen, oArcRectangle, 270, 90)
        oGraphics.DrawLine(oPen, x + iWidth, y + CInt(iDiameter / 2), x + iWidth, y + iHeight - CInt(iDiameter / 2))
        ' bottom right arc
        oArcRectangle.Y = rect.Bottom - iDiameter
        oGraphics.DrawArc(oPen, oArcRectangle, 0, 90)
        oGraphics.DrawLine(oPen, x + CInt(iDiameter / 2), y + iHeight, x + iWidth - CInt(iDiameter / 2), y + iHeight)
        ' bottom left arc
        oArcRectangle.X = rect.Left
        oGraphics.DrawArc(oPen, oArcRectangle, 90, 90)
        oGraphics.DrawLine(oPen, x, y + CInt(iDiameter / 2), x, y + iHeight - CInt(iDiameter / 2))
    End Sub

    ''' <summary>
    ''' Refresh invalidates and repaints at once, so the frame is redrawn at the new size as soon as
    ''' the size changes.
    ''' </summary>
    Private Sub TPOrangePanel_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Me.Refresh()
    End Sub

End Class
End Namespace
