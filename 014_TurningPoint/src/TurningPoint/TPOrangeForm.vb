' Draws an orange surface with a rounded white inner shape and a single line of title text.
' OnPaintBackground clears the control to orange, fills and strokes the rounded shape, then
' shrinks a rectangle until it fits inside that shape and stores it in contentRect. OnPaint later
' draws TitleText inside that stored rectangle, so the background pass must run first in each
' paint cycle. The property setters store a value and call Invalidate, which schedules that
' two-step repaint. RoundRectangle builds the rounded outline, and the color helpers scale RGB
' channels by a percentage.
Option Explicit On
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Namespace TurningPoint
Public Class TPOrangeForm

#Region "Local Enums"
#Region "Corners"
    ''' <summary>
    ''' Each corner is its own bit so values combine with Or; All is 15, and RoundRectangle tests a
    ''' corner by masking with its bit.
    ''' </summary>
    <Flags()> _
    Public Enum PillBoxFormCorners
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = TopLeft Or TopRight Or BottomLeft Or BottomRight
    End Enum
#End Region
#End Region

#Region "Local Variables"
    ''' <summary>
    ''' Text area computed during OnPaintBackground and read by DrawText and DrawFocus; it stays an
    ''' empty rectangle until the first background paint.
    ''' </summary>
    Private contentRect As Rectangle
    Private m_DisplayText As String
    Private m_CornerRadius As Integer = 8
    Private m_RoundCorners As PillBoxFormCorners
    Private m_DrawPill As Boolean = True
    Private m_TextAlign As ContentAlignment = ContentAlignment.MiddleCenter
#End Region

#Region "Properties"

    Public Property DrawPill() As Boolean
        Get
            Return m_DrawPill
        End Get
        Set(ByVal Value As Boolean)
            m_DrawPill = Value
            Invalidate()
        End Set
    End Property

#Region "Appearance"

    <Category("Appearance"), DefaultValue(8)> _
    <Description("Defines the radius of the controls RoundedCorners.")> _
    Public Property CornerRadius() As Integer
        Get
            Return m_CornerRadius
        End Get
        Set(ByVal Value As Integer)
            ' Only a changed value calls Invalidate, so assigning the same radius again queues no
            ' repaint.
            If m_CornerRadius <> Value Then
                m_CornerRadius = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Description("Gets/sets the display text."), Editor(GetType(TPButtonRoundCornersEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TitleText() As String
        Get
            Return m_DisplayText
        End Get
        Set(ByVal Value As String)
            ' Equal strings return early so no repaint is queued.
            If m_DisplayText = Value Then
                Return
            End If
            m_DisplayText = Value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(GetType(Corners), "None")> _
    <Description("Gets/sets the corners of the control to round."), Editor(GetType(TPButtonRoundCornersEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property RoundCorners() As PillBoxFormCorners
        Get
            Return m_RoundCorners
        End Get
        Set(ByVal Value As PillBoxFormCorners)
            If m_RoundCorners = Value Then
                Return
            End If
            m_RoundCorners = Value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(ContentAlignment), "MiddleCenter")> _
    <Description("The alignment of the text that will be displayed in the face of the control.")> _
    Public Property TextAlign() As ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            ' IsDefined accepts only the nine declared members, so an Or-combination of alignments
            ' or any other integer is rejected with InvalidEnumArgumentException before the field
            ' changes.
            If Not [Enum].IsDefined(GetType(ContentAlignment), value) Then
                Throw New InvalidEnumArgumentException("value", CInt(value), GetType(ContentAlignment))
            End If

            If m_TextAlign <> value Then
                m_TextAlign = value
                Invalidate()
            End If
        End Set
    End Property

#End Region
#End Region

#Region "Constructor"
    Sub New()

        InitializeComponent()

        ' UserPaint with AllPaintingInWmPaint routes both OnPaintBackground and OnPaint through
        ' WM_PAINT, and ResizeRedraw repaints the whole surface on resize so contentRect is
        ' recomputed for the new size.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.DoubleBuffer Or ControlStyles.StandardClick Or ControlStyles.Selectable Or ControlStyles.SupportsTransparentBackColor, True)

    End Sub
#End Region

#Region "Overridden Methods"

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)

        ' The container is ended before any drawing, so the calls below draw in the original,
        ' untranslated client coordinates.
        Dim container As GraphicsContainer = pevent.Graphics.BeginContainer()
        Dim r As Rectangle = Me.Bounds

        ' Offset the drawing by the top-left coordinate
        pevent.Graphics.TranslateTransform(-Me.Left, -Me.Top)

        Dim pea As New PaintEventArgs(pevent.Graphics, r)

        pevent.Graphics.ResetTransform()
        pevent.Graphics.EndContainer(container)

        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        ' Clear fills the whole clip with opaque orange, so the area outside the rounded shape
        ' keeps that color.
        pevent.Graphics.Clear(Color.FromArgb(255, 230, 116, 5))

        Dim borderColor As Object = Color.FromArgb(255, 244, 149, 59)
        Dim cr As Rectangle = ClientRectangle
        ' Five pixels come off every side before the path is built; a 5-pixel pen is centered on
        ' the outline, so the stroke reaches about 2.5 pixels outward into that margin.
        cr.Inflate(-5, -5)

        ' Both paths use a fixed arc size of 20 and round all four corners.
        Dim borderpath As GraphicsPath = RoundRectangle(cr, 20, PillBoxFormCorners.All)
        Dim controlsPath As GraphicsPath = RoundRectangle(cr, 20, PillBoxFormCorners.All)

        Dim backgroundBrush As New SolidBrush(If(borderColor, borderColor))
        Dim controlsBackBrush As New SolidBrush(Color.White)

        ' Borders.
        Dim borderPen As New Pen(backgroundBrush)
        borderPen.Width = 5
        ' The white fill comes before the stroke so the border pen draws over the fill's edge.
        pevent.Graphics.FillPath(controlsBackBrush, controlsPath)
        pevent.Graphics.DrawPath(borderPen, controlsPath)
        borderPen.Dispose()
        backgroundBrush.Dispose()
        controlsBackBrush.Dispose()

        ' Shrinks cr one pixel per side per pass until all four of its corners lie inside the
        ' rounded path. cr is inflated once more after the hit, so the stored rectangle is one
        ' pixel smaller per side than the first one that fits. The loop also stops when width or
        ' height drops below 1, so a very small control leaves a degenerate contentRect.
        Dim hitRegion As Boolean = False

        While Not hitRegion AndAlso cr.Width >= 1 AndAlso cr.Height >= 1
            If controlsPath.IsVisible(cr.Left, cr.Top) AndAlso controlsPath.IsVisible(cr.Right, cr.Top) AndAlso controlsPath.IsVisible(cr.Left, cr.Bottom) AndAlso controlsPath.IsVisible(cr.Right, cr.Bottom) Then
                hitRegion = True
            End If

            cr.Inflate(-1, -1)
        End While

        contentRect = cr

        ' Both paths are disposed here since only contentRect outlives this call.
        controlsPath.Dispose()
        borderpath.Dispose()

    End Sub

    ''' <summary>
    ''' ToArgb returns the packed ARGB as a signed Integer, so opaque colors are negative.
    ''' Color.Black gives -16777216, below the threshold, so it gets white text; Color.White gives
    ''' -1, so it gets black text. A value of exactly 0, fully transparent black, also gets white.
    ''' </summary>
    Protected Function GetTextColor(ByVal NewColor As Color) As Color
        If NewColor.ToArgb < -8000000 OrElse NewColor.ToArgb = 0 Then
            Return Color.White
        Else
            Return Color.Black
        End If
    End Function

    ''' <summary>
    ''' Text is drawn before the base OnPaint, so any Paint event handlers draw on top of it.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        DrawText(e.Graphics)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Queues a repaint whenever the inherited Text property changes.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        Invalidate()
    End Sub

#End Region

#Region "Local Drawing Methods"

    Private Sub DrawText(ByVal g As Graphics)
        ' The text color is chosen from BackColor by GetTextColor so that it contrasts with the
        ' background.
        Dim foreBrush As New SolidBrush(GetTextColor(BackColor))
        If Not Enabled Then
            foreBrush.Color = SystemColors.GrayText
        End If

        ' NoWrap keeps the title on one line, and NoClip lets glyphs extend past the layout
        ' rectangle instead of being cut off.
        Dim format As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)

        ' Mnemonic ampersands are underlined only while Windows is showing keyboard cues;
        ' otherwise the prefix character is hidden.
        If ShowKeyboardCues Then
            format.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        Else
            format.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Hide
        End If

        ' Maps each ContentAlignment to a horizontal Alignment and a vertical LineAlignment, where
        ' Near, Center and Far mean left/top, middle and right/bottom. TextAlign always holds one
        ' of these nine values because its setter rejects anything else.
        Select Case TextAlign
            Case ContentAlignment.TopLeft
                format.Alignment = StringAlignment.Near
                format.LineAlignment = StringAlignment.Near
                Exit Select

            Case ContentAlignment.TopCenter
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Near
                Exit Select

            Case ContentAlignment.TopRight
                format.Alignment = StringAlignment.Far
                format.LineAlignment = StringAlignment.Near
                Exit Select

            Case ContentAlignment.MiddleLeft
                format.Alignment = StringAlignment.Near
                format.LineAlignment = StringAlignment.Center
                Exit Select

            Case ContentAlignment.MiddleCenter
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Center
                Exit Select

            Case ContentAlignment.MiddleRight
                format.Alignment = StringAlignment.Far
                format.LineAlignment = StringAlignment.Center
                Exit Select

            Case ContentAlignment.BottomLeft
                format.Alignment = StringAlignment.Near
                format.LineAlignment = StringAlignment.Far
                Exit Select

            Case ContentAlignment.BottomCenter
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Far
                Exit Select

            Case ContentAlignment.BottomRight
                format.Alignment = StringAlignment.Far
                format.LineAlignment = StringAlignment.Far
                Exit Select
        End Select

        ' Pads the text 10 pixels on each side within contentRect: a contentRect at X=20 with
        ' Width 200 gives a layout rectangle at X=30 with Width 180.
        Dim cr As Rectangle = contentRect
        cr.Width -= 20
        cr.X += 10

        If Enabled Then
            g.DrawString(m_DisplayText, Font, foreBrush, cr, format)
        Else
            ' Disabled text is drawn by ControlPaint in an etched style derived from BackColor, so
            ' foreBrush is not used on this branch.
            ControlPaint.DrawStringDisabled(g, m_DisplayText, Font, BackColor, cr, format)
        End If

        foreBrush.Dispose()
        format.Dispose()
    End Sub

    Private Sub DrawFocus(ByVal g As Graphics)
        Dim cr As Rectangle = contentRect
        ' The focus rectangle sits one pixel outside the text area and is drawn only when the
        ' control is focused, focus cues are showing and it is a tab stop.
        cr.Inflate(1, 1)

        If Focused AndAlso ShowFocusCues AndAlso Me.TabStop Then
            ControlPaint.DrawFocusRectangle(g, cr, ForeColor, BackColor)
        End If
    End Sub

    ''' <summary>
    ''' radius is used as the width and height of each corner arc's bounding box, so it acts as the
    ''' arc's diameter.
    ''' </summary>
    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer, ByVal corners As PillBoxFormCorners) As GraphicsPath
        ' Width and height shrink by one so the right and bottom edges fall inside the original
        ' rectangle; a 100x50 rectangle becomes 99x49.
        r.Width -= 1
        r.Height -= 1

        ' Clamps the arc size to the shrunken dimensions so no arc overruns the shape; radius 20
        ' on a 10x40 rectangle becomes 9.
        If radius > r.Width Then
            radius = r.Width
        End If

        If radius > r.Height Then
            radius = r.Height
        End If

        Dim path As New GraphicsPath()

        ' A zero or negative radius yields a plain rectangle path.
        If radius <= 0 Then
            path.AddRectangle(r)
        Else
            ' Top Left
            If (corners And PillBoxFormCorners.TopLeft) = PillBoxFormCorners.TopLeft Then
                path.AddArc(r.Left, r.Top, radius, radius, 180, 90)
            Else
                path.AddLine(r.Left, r.Top, r.Left, r.Top)
            End If

            ' Top Right
            If (corners And PillBoxFormCorners.TopRight) = PillBoxFormCorners.TopRight Then
                path.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
            Else
                path.AddLine(r.Right, r.Top, r.Right, r.Top)
            End If

            ' Bottom Right
            If (corners And PillBoxFormCorners.BottomRight) = PillBoxFormCorners.BottomRight Then
                path.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
            Else
                path.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
            End If

            ' Bottom Left 
            If (corners And PillBoxFormCorners.BottomLeft) = PillBoxFormCorners.BottomLeft Then
                path.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
            Else
                path.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
            End If

            path.CloseFigure()
        End If

        Return path
    End Function

    ''' <summary>
    ''' Moves each RGB channel toward 0 by percent of its current value and keeps alpha: R=200 at 25
    ''' percent becomes 200-50=150. A percent outside 0..100 throws.
    ''' </summary>
    Private Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        Dim r As Integer, g As Integer, b As Integer
        Dim a As Integer = colorIn.A

        r = colorIn.R - CInt(colorIn.R / 100.0 * percent)
        g = colorIn.G - CInt(colorIn.G / 100.0 * percent)
        b = colorIn.B - CInt(colorIn.B / 100.0 * percent)

        Return Color.FromArgb(a, r, g, b)
    End Function

    ''' <summary>
    ''' Moves each channel toward 255 by percent of the remaining distance: R=200 at 25 percent adds
    ''' CInt(13.75)=14, giving 214.
    ''' </summary>
    Private Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If

        Dim r As Integer, g As Integer, b As Integer
        Dim a As Integer = colorIn.A

        r = colorIn.R + CInt((255 - colorIn.R) / 100.0 * percent)
        g = colorIn.G + CInt((255 - colorIn.G) / 100.0 * percent)
        b = colorIn.B + CInt((255 - colorIn.B) / 100.0 * percent)

        Return Color.FromArgb(a, r, g, b)
    End Function
#End Region

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
' End of Class
End Namespace
