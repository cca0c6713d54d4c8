Option Strict On
Option Explicit On

Imports System.Windows.Forms.PaintEventArgs
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Control
Imports System.Windows.Forms.ControlStyles

''' <summary>
''' Panel painting a white fill, an orange frame and a lighter rounded line inside it.
''' </summary>
Public Class TPOrangePanel

#Region "Constructors"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New makes this class's constructor run, so the paint styles are always set.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            ' The owning form's components container then disposes the panel with the form.
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' UserPaint with AllPaintingInWmPaint sends all background drawing through
        ' OnPaintBackground; double buffering keeps the redraw from flickering.
        Call Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or _
            ControlStyles.ResizeRedraw Or _
            ControlStyles.UserPaint Or _
            ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.Selectable Or _
            ControlStyles.StandardClick, True)
        'Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Public Methods"

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim oG As Graphics
        Dim oPen As Pen
        Dim oRect As Rectangle

        'if there is no space to draw, just ignore
        If Me.ClientRectangle.Width = 0 Or Me.ClientRectangle.Height = 0 Then
            Exit Sub
        End If

        oG = e.Graphics

        'Draw a white color inside the border.
        oRect = New Rectangle(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        oG.FillRectangle(Brushes.White, oRect)

        'Draw an orange border around the panel.
        oPen = New Pen(Color.FromArgb(230, 116, 5))
        oPen.Width = 18.0F
        ' The 18-pixel pen is centred on the edge, so only about 9 pixels of it fall inside the
        ' panel.
        oG.DrawRectangle(oPen, oRect)
        oPen.Dispose()

        'Draw a light orange line inside the border
        oPen = New Pen(Color.FromArgb(244, 149, 59))
        oPen.Width = 5.0F

        ' Example: a 529x226 panel gives a 516x213 outline starting 6 px in, lying over the orange
        ' band.
        DrawRoundedRectangle(oG, 6, 6, Me.ClientRectangle.Width - 13, Me.ClientRectangle.Height - 13, 25, oPen)
        oPen.Dispose()

    End Sub
    ''' <summary>
    ''' Draws four 90-degree arcs joined by straight edges; iDiameter is the corner diameter and
    ''' should not exceed iWidth or iHeight. CInt(25 / 2) rounds half to even, giving 12.
    ''' </summary>
    Public Sub DrawRoundedRectangle(ByVal oGraphics As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal iDiameter As Integer, ByVal oPen As System.Drawing.Pen)

        ' Draw smoothly.
        oGraphics.SmoothingMode = SmoothingMode.AntiAlias

        ' Make the rectangle.
        Dim theRectF As New RectangleF(x, y, iWidth, iHeight)

        ' Make the RectangleF used to draw
        ' the arc at the rectangle's left corners.
        Dim arcRectF As New RectangleF(theRectF.Location, New SizeF(iDiameter, iDiameter))

        ' Draw the upper left corner.
        oGraphics.DrawArc(oPen, arcRectF, 180, 90)

        ' Draw the top edge.
        oGraphics.DrawLine(oPen, x + CInt(iDiameter / 2), y, x + iWidth - CInt(iDiameter / 2), y)

        ' Draw the upper right corner.
        arcRectF.X = theRectF.Right - iDiameter
        ' Angles run clockwise from the positive x axis: 180 upper left, 270 upper right, 0 lower
        ' right, 90 lower left.
        oGraphics.DrawArc(oPen, arcRectF, 270, 90)

        ' Draw the right edge.
        oGraphics.DrawLine(oPen, x + iWidth, y + CInt(iDiameter / 2), x + iWidth, y + iHeight - CInt(iDiameter / 2))

        ' Draw the lower right corner.
        arcRectF.Y = theRectF.Bottom - iDiameter
        oGraphics.DrawArc(oPen, arcRectF, 0, 90)

        ' Draw the bottom edge.
        oGraphics.DrawLine(oPen, x + CInt(iDiameter / 2), y + iHeight, x + iWidth - CInt(iDiameter / 2), y + iHeight)

        ' Draw the lower left corner.
        arcRectF.X = theRectF.Left
        oGraphics.DrawArc(oPen, arcRectF, 90, 90)

        ' Draw the left edge.
        oGraphics.DrawLine(oPen, x, y + CInt(iDiameter / 2), x, y + iHeight - CInt(iDiameter / 2))
    End Sub

#End Region

#Region "Private Methods"

    Private Sub TPOrangePanel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' The frame depends on size, so repaint at once after a resize.
        Me.Refresh()
    End Sub


#End Region

End Class
