' Paints a panel whose background is a two-tone vertical gradient made from the shared TPStyle
' back color, with an optional rounded pill outline inset from the edges. Each appearance property
' stores its value and invalidates, and all drawing happens in OnPaintBackground. On every paint
' that method rebuilds the paths, brushes and colors from the current size and settings.
' RoundRectangle builds the paths, DarkenColor and LightenColor derive four shades of the back
' color, and the pill rectangle from the last paint is kept in contentRect.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Design

Namespace TurningPoint
Public Class TPPanel
    Inherits Panel

#Region " Fields "
    '--- rectangular area inside of rounded borders
    Private contentRect As Rectangle
    Private m_DisplayText As String
    Private m_CornerRadius As Integer = 8
    ''' <summary>
    ''' Pill height in pixels. When FillArea is on, painting overwrites it with the client height
    ''' minus twice PillInset, so any value set earlier is replaced.
    ''' </summary>
    Private m_PillHeight As Integer = 8
    Private m_RoundCorners As TPFormCorners
    Private m_TextAlign As ContentAlignment = ContentAlignment.MiddleRight
    Private m_DrawPill As Boolean = True
    Private m_FillArea As Boolean = False
    ''' <summary>
    ''' Backs PillInset: the gap in pixels between the panel edge and the pill on the top, left and
    ''' right.
    ''' </summary>
    Private m_BorderSize As Integer = 15
    Private m_GradientOffset As Integer = 0
    ''' <summary>
    ''' The shared object from GetInstance, so every panel reads the same FormBackColor and a change
    ''' to it shows on each panel's next repaint.
    ''' </summary>
    Private m_tpStyle As TPStyle = TPStyle.GetInstance()
#End Region

#Region " UI Elements "

    ''' <summary>
    ''' Bit flags that can be combined; All (15) is the sum of the four corner bits, and
    ''' RoundRectangle tests each bit on its own.
    ''' </summary>
    <Flags()> _
    Public Enum TPFormCorners
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = 15
    End Enum

#End Region

#Region " Properties "

    <Category("Appearance"), DefaultValue(8), Description("Defines thw height of the PillBox.")> _
    Public Property PillHeight() As Integer
        Get
            Return m_PillHeight
        End Get
        Set(ByVal Value As Integer)
            ' Returning on an equal value avoids a needless repaint; every setter in this region
            ' uses the same guard.
            If (m_PillHeight = Value) Then
                Return
            End If
            m_PillHeight = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Pixels added to half the height of the background's top band, which moves the boundary
    ''' between the two fills down when positive and up when negative.
    ''' </summary>
    <Category("Appearance"), DefaultValue(0), Description("Defines the X offset of the pill.")> _
    Public Property PillGradientOffset() As Integer
        Get
            Return m_GradientOffset
        End Get
        Set(ByVal Value As Integer)
            If (m_GradientOffset = Value) Then
                Return
            End If
            m_GradientOffset = Value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(15), Description("Defines the border around the PillBox.")> _
    Public Property PillInset() As Integer
        Get
            Return m_BorderSize
        End Get
        Set(ByVal Value As Integer)
            If (m_BorderSize = Value) Then
                Return
            End If
            m_BorderSize = Value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(30), Description("Draw the pill")> _
    Public Property DrawPill() As Boolean
        Get
            Return m_DrawPill
        End Get
        Set(ByVal Value As Boolean)
            If (m_DrawPill = Value) Then
                Return
            End If
            m_DrawPill = Value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(30), Description("Fill the entire form with the pill")> _
    Public Property FillArea() As Boolean
        Get
            Return m_FillArea
        End Get
        Set(ByVal Value As Boolean)
            If (m_FillArea = Value) Then
                Return
            End If
            m_FillArea = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Passed to RoundRectangle for the pill outline, where it is clamped to the pill's size and
    ''' used as the width of each corner arc's bounding square.
    ''' </summary>
    <Category("Appearance"), DefaultValue(8), Description("Defines the radius of the controls RoundedCorners.")> _
    Public Property CornerRadius() As Integer
        Get
            Return m_CornerRadius
        End Get
        Set(ByVal Value As Integer)
            If (m_CornerRadius = Value) Then
                Return
            End If
            m_CornerRadius = Value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("Gets/sets the display text.")> _
    Public Property PillText() As String
        Get
            Return m_DisplayText
        End Get
        Set(ByVal Value As String)
            If (m_DisplayText = Value) Then
                Return
            End If
            m_DisplayText = Value

            Invalidate()
        End Set
    End Property

    <Description("Gets/sets the corners of the control to round."), Editor(GetType(TPButtonRoundCornersEditor), GetType(UITypeEditor)), Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(GetType(TurningPoint.TPPanel.TPFormCorners), "None")> _
    Public Property RoundCorners() As TPFormCorners
        Get
            Return m_RoundCorners
        End Get
        Set(ByVal Value As TPFormCorners)
            If (m_RoundCorners = Value) Then
                Return
            End If
            m_RoundCorners = Value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(ContentAlignment), "MiddleRight"), Description("The alignment of the text that will be displayed in the face of the control.")> _
    Public Property TextAlign() As ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            ' Enum.IsDefined accepts only the nine named alignments, so a bitwise combination of
            ' them throws InvalidEnumArgumentException before anything is stored.
            If Not [Enum].IsDefined(GetType(ContentAlignment), Value) Then
                Throw New InvalidEnumArgumentException("value", Value, GetType(ContentAlignment))
            End If
            If (m_TextAlign = Value) Then
                Return
            End If
            m_TextAlign = Value
            Invalidate()
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' UserPaint with AllPaintingInWmPaint sends background and content painting through the
        ' paint message, and DoubleBuffer draws off-screen to limit flicker. ResizeRedraw repaints
        ' on every resize, so the pill is recomputed from the new size.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.StandardClick Or _
            ControlStyles.SupportsTransparentBackColor Or _
            ControlStyles.UserPaint Or _
            ControlStyles.ResizeRedraw Or _
            ControlStyles.DoubleBuffer Or _
            ControlStyles.Selectable, True)
    End Sub

#End Region

#Region " Rendering "

    ''' <summary>
    ''' Draws the whole face in three layers: a full-area gradient, a top band over it, then the
    ''' optional pill outline.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As Windows.Forms.PaintEventArgs)
        Dim clearBox As Boolean
        ' Reading the shared style on each paint keeps the panel in step with FormBackColor.
        Me.BackColor = m_tpStyle.FormBackColor
        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim pillBlend As Blend
        Dim pillBrect As Rectangle
        Dim pillBrush As LinearGradientBrush
        ' Four shades of the back color, with g3 and g4 darker and g1 and g2 lighter. For a red
        ' component of 200, g1 gets 200 + CInt(55 / 100 * 50) = 228.
        Dim g4 As Color = DarkenColor(Me.BackColor, 10)
        Dim g3 As Color = DarkenColor(Me.BackColor, 25)
        Dim g2 As Color = LightenColor(Me.BackColor, 25)
        Dim g1 As Color = LightenColor(Me.BackColor, 50)

        Dim pillColor0 As Color = g2
        Dim pillColor1 As Color = g3
        Dim contentRectEx As Rectangle = Me.ClientRectangle
        ' Growing by one pixel on each side keeps the fills covering the whole client area after
        ' RoundRectangle trims a pixel. A 200 x 100 client area becomes X=-1, Y=-1, 202 x 102.
        contentRectEx.Inflate(1, 1)
        pillBrect = contentRectEx
        ' The top band is half the inflated height plus PillGradientOffset; with 102 pixels and an
        ' offset of 0 it is 51 pixels tall.
        pillBrect.Height = contentRectEx.Height / 2 + PillGradientOffset

        ' A radius of 0 makes RoundRectangle return plain rectangles for the two background fills.
        Dim path As GraphicsPath = RoundRectangle(contentRectEx, 0, TPFormCorners.All)
        Dim pathPill As GraphicsPath = RoundRectangle(pillBrect, 0, TPFormCorners.All)
        ' FillArea stretches the pill to the client height less the inset at top and bottom, so a
        ' 100-pixel panel with the default inset gets 100 - 2 * 15 = 70.
        If FillArea Then
            m_PillHeight = Me.ClientRectangle.Height - 2 * PillInset
        End If
        ' For the 202-wide example the pill sits at (14, 14), is 172 wide and m_PillHeight tall.
        Dim pillRect As Rectangle = New Rectangle(contentRectEx.X + PillInset, contentRectEx.Y + PillInset, contentRectEx.Width - PillInset * 2, m_PillHeight)
        Dim pillPath As GraphicsPath = RoundRectangle(pillRect, m_CornerRadius, TPFormCorners.All)

        Dim pillTopBrush As New LinearGradientBrush(contentRectEx, g1, Me.BackColor, LinearGradientMode.Vertical)
        pillBrush = New LinearGradientBrush(contentRectEx, g1, g2, LinearGradientMode.Vertical)
        Dim pillBrush0 As LinearGradientBrush = New LinearGradientBrush(pillRect, g3, g1, LinearGradientMode.Vertical)

        pillBlend = New Blend()
        ' Factors 0, 0, 1, 1 at positions 0, 0.3, 0.7, 1 hold the top 30 percent at g1 and the
        ' bottom 30 percent at BackColor, so the change happens only in the middle 40 percent.
        pillBlend.Positions = New Single() {0.0F, 0.3F, 0.7F, 1F}
        pillBlend.Factors = New Single() {0.0F, 0.0F, 1.0F, 1.0F}
        pillTopBrush.Blend = pillBlend

        pillBlend = New Blend()
        pillBlend.Positions = New Single() {0.0F, 0.3F, 0.7F, 1.0F}
        pillBlend.Factors = New Single() {0.0F, 0.0F, 1.0F, 1.0F}

        Dim pillBlend1 As Blend = New Blend()
        pillBlend1.Positions = New Single() {0.0F, 0.4F, 0.6F, 1.0F}
        pillBlend1.Factors = New Single() {0.0F, 0.5F, 0.5F, 1.0F}

        Dim pillPen As Object
        ' The order matters: the full area is filled first, the top band is painted over it, and
        ' the pill outline is drawn last so that it stays on top.
        pevent.Graphics.FillPath(pillTopBrush, path)
        pillTopBrush.Dispose()
        ' pillBrush spans the full inflated height but fills only the top band, so the band shows
        ' just the part of the g1-to-g2 gradient that falls inside it.
        pevent.Graphics.FillPath(pillBrush, pathPill)
        pillBrush.Dispose()

        If DrawPill Then
            ' The pen's gradient is sized to the pill rectangle and runs from g3 to g1, so the
            ' pill's top edge is darker and its bottom edge lighter.
            pillPen = New Pen(pillBrush0)
            pillPen.Alignment = PenAlignment.Inset
            pevent.Graphics.DrawPath(pillPen, pillPath)
            pillPen.Dispose()
        End If
        pillBrush0.Dispose()

        Do Until clearBox OrElse contentRectEx.Width < 1 OrElse contentRectEx.Height < 1
            If Not path.IsVisible(contentRectEx.Left, contentRectEx.Top) OrElse Not path.IsVisible(contentRectEx.Right, contentRectEx.Top) OrElse Not path.IsVisible(contentRectEx.Left, contentRectEx.Bottom) OrElse Not path.IsVisible(contentRectEx.Right, contentRectEx.Bottom) Then
                clearBox = 0
            Else
                clearBox = 1
            End If

            contentRectEx.Inflate(-1, -1)
        Loop
        path.Dispose()
        pathPill.Dispose()
        pillPath.Dispose()

        contentRect = pillRect
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Builds a closed path around r and rounds only the corners whose flags are set. Each rounded
    ''' corner is an arc in a square radius pixels wide, so the visible curve has half that radius.
    ''' Corners that are not rounded add a zero-length line at the exact corner point, so the figure
    ''' still passes through it.
    ''' </summary>
    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Integer, ByVal corners As TPFormCorners) As GraphicsPath
        ' deduct 1 pixel from the dimensions of the rectangle
        ' to draw
        r.Width -= 1
        ' Shrinking by one pixel puts the path's right and bottom edges on the last column and row
        ' inside r.
        r.Height -= 1

        ' Clamping keeps each arc's square inside the rectangle: a 6-pixel-high rectangle (5 after
        ' the shrink) with radius 8 uses 5.
        If radius > r.Width Then radius = r.Width
        If radius > r.Height Then radius = r.Height

        Dim ap As GraphicsPath = New GraphicsPath
        ' if the radius is set to 0 then no need to apply transforms
        If radius <= 0 Then
            ap.AddRectangle(r)
            Return ap
        End If

        ' apply the Arcs to the rectangle path
        If (corners And TPFormCorners.TopLeft) = TPFormCorners.TopLeft Then
            ' Corners are added clockwise starting at 180 degrees, and GDI+ joins consecutive
            ' segments. CloseFigure then links the bottom-left corner back to the top-left one.
            ap.AddArc(r.Left, r.Top, radius, radius, 180, 90)
        Else
            ap.AddLine(r.Left, r.Top, r.Left, r.Top)
        End If
        If (corners And TPFormCorners.TopRight) = TPFormCorners.TopRight Then
            ap.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
        Else
            ap.AddLine(r.Right, r.Top, r.Right, r.Top)
        End If
        If (corners And TPFormCorners.BottomRight) = TPFormCorners.BottomRight Then
            ap.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
        Else
            ap.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
        End If
        If (corners And TPFormCorners.BottomLeft) = TPFormCorners.BottomLeft Then
            ap.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
        Else
            ap.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
        End If

        ap.CloseFigure()
        Return ap
    End Function

    ''' <summary>
    ''' Each channel loses percent of its own value, so it never drops below 0, and alpha is kept.
    ''' R=200 at 25 percent gives 200 - 50 = 150.
    ''' </summary>
    Private Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If (percent < 0) OrElse (percent > 100) Then
            Throw New ArgumentOutOfRangeException("percent")
        End If
        Dim alpha As Integer = colorIn.A
        Dim r As Integer = colorIn.R - CInt((colorIn.R / 100) * percent)
        Dim g As Integer = colorIn.G - CInt((colorIn.G / 100) * percent)
        Dim b As Integer = colorIn.B - CInt((colorIn.B / 100) * percent)

        Return Color.FromArgb(alpha, r, g, b)
    End Function

    ''' <summary>
    ''' Each channel moves percent of the way toward 255, so it never exceeds 255. R=100 at 25
    ''' percent gives 100 + CInt(38.75) = 139.
    ''' </summary>
    Private Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If (percent < 0) OrElse (percent > 100) Then
            Throw New ArgumentOutOfRangeException("percent")
        End If
        Dim alpha As Integer = colorIn.A
        Dim r As Integer = colorIn.R + CInt(((255 - colorIn.R) / 100) * percent)
        Dim g As Integer = colorIn.G + CInt(((255 - colorIn.G) / 100) * percent)
        Dim b As Integer = colorIn.B + CInt(((255 - colorIn.B) / 100) * percent)

        Return Color.FromArgb(alpha, r, g, b)
    End Function

#End Region

End Class
End Namespace
