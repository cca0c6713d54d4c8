''' <summary>
''' A Windows Forms panel that paints its own background: a white fill, a thick dark orange border,
''' and an inner anti-aliased rounded outline in lighter orange. The parameterless constructor runs
''' the designer setup and turns on double-buffered user painting to cut flicker. The container
''' constructor chains to it and then registers the control. OnPaintBackground draws the border and
''' calls DrawRoundedRectangle, which can also be used on its own. Every size change forces a full
''' repaint.
''' </summary>
Public Class TPOrangePanel

#Region "Constructors"

    ' Constructors, so that you can create instances of the class either way

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor first, so designer setup and
        ' styles are in place before the control joins the container.
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Forms Designer.
        InitializeComponent()

        ' Get rid of flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.OptimizedDoubleBuffer Or _
                 ControlStyles.UserPaint Or _
                 ControlStyles.ResizeRedraw Or _
                 ControlStyles.Selectable Or _
                 ControlStyles.StandardClick, True)
    End Sub

#End Region

#Region "Drawing code"

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' With either dimension zero there is nothing to paint, and the inset rectangle below
        ' would get negative size.
        If Me.ClientRectangle.Width = 0 Or Me.ClientRectangle.Height = 0 Then Exit Sub

        Dim gfx As Graphics = e.Graphics()

        ' draw the background.
        Dim panelRectangle As Rectangle = New Rectangle(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

        gfx.FillRectangle(Brushes.White, panelRectangle)

        'Set up to create the first line to be a 3D effect of the rounded panel.
        Dim newPen As System.Drawing.Pen = New System.Drawing.Pen(Color.FromArgb(230, 116, 5))
        ' The pen is centred on the rectangle's edge at the client border, so about 9 of its 18
        ' pixels fall inside the panel and the rest are clipped.
        newPen.Width = 18

        gfx.DrawRectangle(newPen, panelRectangle)
        ' Pens hold GDI resources, so each is disposed right after use.
        newPen.Dispose()

        'Second line of the 3D rounded panel.
        Dim newPen2 As System.Drawing.Pen = New System.Drawing.Pen(Color.FromArgb(244, 149, 59))
        newPen2.Width = 5

        ' Insetting by 6 and shrinking by 13 keeps the lighter line inside the thick border; a
        ' 200x100 panel gives a box from (6,6) to (193,93) with 25-pixel corners.
        DrawRoundedRectangle(gfx, 6, 6, Me.ClientRectangle.Width - 13, Me.ClientRectangle.Height - 13, 25, newPen2)
        newPen2.Dispose()

    End Sub

    Public Sub DrawRoundedRectangle(ByVal oGraphics As System.Drawing.Graphics, _
                                    ByVal x As Integer, _
                                    ByVal y As Integer, _
                                    ByVal iWidth As Integer, _
                                    ByVal iHeight As Integer, _
                                    ByVal iDiameter As Integer, _
                                    ByVal oPen As Pen)

        ' The smoothing mode stays set on the passed Graphics for any drawing that follows.
        oGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim oRectangle As RectangleF = New RectangleF(x, y, iWidth, iHeight)
        ' One diameter-sized square is moved to each corner in turn, so the later X and Y changes
        ' depend on this order.
        Dim oCorner As RectangleF = New RectangleF(oRectangle.Location, New SizeF(iDiameter, iDiameter))

        'top left corner
        oGraphics.DrawArc(oPen, oCorner, 180, 90)
        ' Straight edges start and end half a diameter in from each corner; CInt(25/2) rounds to
        ' even, giving 12.
        oGraphics.DrawLine(oPen, x + CInt(iDiameter / 2), y, x + iWidth - CInt(iDiameter / 2), y)

        ' top right corner
        oCorner.X = oRectangle.Right - iDiameter
        oGraphics.DrawArc(oPen, oCorner, 270, 90)
        oGraphics.DrawLine(oPen, x + iWidth, y + CInt(iDiameter / 2), x + iWidth, (y + iHeight) - CInt(iDiameter / 2))

        'bottom right corner
        oCorner.Y = oRectangle.Bottom - iDiameter
        oGraphics.DrawArc(oPen, oCorner, 0, 90)
        oGraphics.DrawLine(oPen, x + CInt(iDiameter / 2), y + iHeight, (x + iWidth) - CInt(iDiameter / 2), y + iHeight)

        'bottom left corner
        oCorner.X = oRectangle.Left
        oGraphics.DrawArc(oPen, oCorner, 90, 90)
        oGraphics.DrawLine(oPen, x, y + CInt(iDiameter / 2), x, (y + iHeight) - CInt(iDiameter / 2))
    End Sub


#End Region


    Private Sub TPOrangePanel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Repaints the whole control so the border and corners are redrawn at the new size.
        Refresh()
    End Sub

End Class
