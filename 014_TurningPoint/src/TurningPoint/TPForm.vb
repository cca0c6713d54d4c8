' Paints the form background in layers, with every colour derived from one base colour. The base
' comes from the shared TPStyle while UseTPStyle is on, and from the form's own BackColor
' otherwise. OnPaintBackground shades the base with DarkenColor and LightenColor and builds its
' shapes with RoundRectangle. It fills a vertical gradient, overlays the top half, strokes an
' inner pill outline on both sides of its edge, and draws a thin outer border. Each brush, pen and
' path is disposed after use.
Namespace TurningPoint
Public Class TPForm

    ' We will not support changing the corner radius at this time
    Private m_CornerRadius As Integer = 2
    ''' <summary>
    ''' Recomputed from the client height on every paint, so this starting value is overwritten
    ''' before it is used.
    ''' </summary>
    Private m_PillHeight As Integer = 8
    Private m_BorderSize As Integer = 2
    ''' <summary>
    ''' Added to half the height to shift where the top-half overlay ends. Zero puts the end exactly
    ''' at the middle.
    ''' </summary>
    Private m_GradientOffset As Integer = 0
    Private m_RoundCorners As TPFormCorners

    <Flags()> _
    Public Enum TPFormCorners
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = TopLeft Or TopRight Or BottomLeft Or BottomRight
    End Enum

    ''' <summary>
    ''' The shared style instance. Its FormBackColor becomes the base colour when UseTPStyle is on.
    ''' </summary>
    Private m_tpStyle As TPStyle = TPStyle.GetInstance
    Private _UseTPStyle As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ' designer property, form paint background in TPStyle

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("When set to True, the form will be painted using the BackColor from TPStyle. When set to False, the form will be painted using the form's BackColor.")> _
    Public Property UseTPStyle() As Boolean
        Get
            Return _UseTPStyle
        End Get
        Set(ByVal value As Boolean)
            ' An unchanged value causes no repaint.
            If value = _UseTPStyle Then Exit Property

            _UseTPStyle = value
            ' Queues a repaint so the new colour source takes effect.
            Me.Invalidate()
        End Set
    End Property


    Protected Overloads Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' A zero-sized client has nothing to draw, and the gradient brushes below cannot be built
        ' on an empty rectangle.
        If Me.ClientRectangle.Width = 0 Or Me.ClientRectangle.Height = 0 Then Exit Sub

        ' The chosen base is written back into BackColor, and every shade below derives from it. A
        ' transparent form colour is replaced with white first.
        If _UseTPStyle Then
            Me.BackColor = m_tpStyle.FormBackColor
        Else
            If Me.BackColor = Color.Transparent Then
                Me.BackColor = Color.White
            End If
        End If

        pevent.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Shades of the base colour. For example, a channel of 200 darkened 25% gives 150, and
        ' lightened 50% gives 228.
        Dim borderColor As Color = DarkenColor(Me.BackColor, 10)
        Dim borderTopColor As Color = DarkenColor(Me.BackColor, 25)
        Dim topBackColor As Color = LightenColor(Me.BackColor, 25)
        Dim extraTopColor As Color = LightenColor(Me.BackColor, 50)

        Dim borderBottomColor As Color = topBackColor
        Dim borderTopActualColor As Color = borderTopColor

        ' Grown by one pixel on every side, so the fills still reach the client edge pixels after
        ' RoundRectangle trims one from the width and height.
        Dim formRectangle As Rectangle = Me.ClientRectangle
        formRectangle.X -= 1
        formRectangle.Y -= 1
        formRectangle.Width += 2
        formRectangle.Height += 2


        Dim topHalfRectangle As Rectangle = formRectangle
        ' With a client height of 101, the form height is 103. 103 / 2 = 51.5, and the Integer
        ' assignment rounds it to 52 before the offset is added.
        topHalfRectangle.Height = (formRectangle.Height / 2) + m_GradientOffset

        Dim formPath As Drawing2D.GraphicsPath = RoundRectangle(formRectangle, 0, TPFormCorners.All)
        Dim topHalfPath As Drawing2D.GraphicsPath = RoundRectangle(topHalfRectangle, 0, TPFormCorners.All)

        ' The pill spans the client height minus a border at the top and bottom, so a client of
        ' 100 with border 2 gives 96. The pill starts at (1,1) because the form rectangle begins
        ' at -1.
        m_PillHeight = Me.ClientRectangle.Height - (2 * m_BorderSize)
        Dim MiddleButtonBounds As New Rectangle(formRectangle.X + m_BorderSize, formRectangle.Y + m_BorderSize, formRectangle.Width - (m_BorderSize * 2), m_PillHeight)
        Dim middleButtonPath As Drawing2D.GraphicsPath = RoundRectangle(MiddleButtonBounds, m_CornerRadius, TPFormCorners.All)

        Dim middleButtonBrush As New Drawing2D.LinearGradientBrush(formRectangle, extraTopColor, Me.BackColor, Drawing2D.LinearGradientMode.Vertical)
        Dim borderBrush As New Drawing2D.LinearGradientBrush(formRectangle, extraTopColor, topBackColor, Drawing2D.LinearGradientMode.Vertical)
        Dim buttonBorderBrush As New Drawing2D.LinearGradientBrush(MiddleButtonBounds, borderTopColor, extraTopColor, Drawing2D.LinearGradientMode.Vertical)

        ' Applied to a brush, this keeps the top 30% at the start colour and the bottom 30% at the
        ' end colour, with a linear change across the middle 40%.
        Dim topHalfBlend As New Drawing2D.Blend()
        topHalfBlend.Positions = New Single() {0.0F, 0.3F, 0.7F, 1.0F}
        topHalfBlend.Factors = New Single() {0.0F, 0.0F, 1.0F, 1.0F}

        middleButtonBrush.Blend = topHalfBlend
        ' Order matters: the whole form is filled first, the top half is painted over it, and the
        ' outlines are stroked last.
        pevent.Graphics.FillPath(middleButtonBrush, formPath)
        middleButtonBrush.Dispose()

        pevent.Graphics.FillPath(borderBrush, topHalfPath)
        borderBrush.Dispose()

        Dim p
        p = New Pen(buttonBorderBrush)
        ' Inset keeps this stroke inside the pill path. The later Outset stroke with the same
        ' brush lies just outside it, giving the pill a doubled highlight edge.
        p.Alignment = Drawing2D.PenAlignment.Inset
        pevent.Graphics.DrawPath(p, middleButtonPath)
        p.Dispose()

        borderBottomColor = Color.FromArgb(255, extraTopColor.R, extraTopColor.G, extraTopColor.B)
        ' Draws a one-pixel border along the client rectangle. It fades from white at the top to
        ' the darker top shade, using the same blend.
        Dim borderBrush2 As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.White, borderTopActualColor, Drawing2D.LinearGradientMode.Vertical)
        borderBrush2.Blend = topHalfBlend
        Dim bordPen As New Pen(borderBrush2)
        bordPen.Width = 1
        Dim clientPath As Drawing2D.GraphicsPath = RoundRectangle(Me.ClientRectangle, 0, TPFormCorners.All)
        pevent.Graphics.DrawPath(bordPen, clientPath)
        clientPath.Dispose()
        bordPen.Dispose()
        borderBrush2.Dispose()


        bordPen = New Pen(buttonBorderBrush)
        bordPen.Alignment = Drawing2D.PenAlignment.Outset
        pevent.Graphics.DrawPath(bordPen, middleButtonPath)

        bordPen.Dispose()
        buttonBorderBrush.Dispose()

        Dim broke As Boolean = False
        While broke = False AndAlso (formRectangle.Width >= 1 AndAlso formRectangle.Height >= 1)
            If formPath.IsVisible(formRectangle.Left, formRectangle.Top) = False OrElse _
               formPath.IsVisible(formRectangle.Right, formRectangle.Top) = False OrElse _
               formPath.IsVisible(formRectangle.Left, formRectangle.Bottom) = False OrElse _
               formPath.IsVisible(formRectangle.Right, formRectangle.Bottom) = False _
               Then
                broke = 0
            Else
                broke = 1
            End If
            formRectangle.Inflate(-1, -1)
        End While
        formPath.Dispose()
        topHalfPath.Dispose()
        middleButtonPath.Dispose()
    End Sub

    ''' <summary>
    ''' Width and height shrink by one so the right and bottom edges land on the last pixel inside
    ''' r. The radius is clamped to that size and becomes each arc's bounding square. Corners are
    ''' visited clockwise from top-left. A corner left unrounded adds a zero-length line, so the
    ''' figure still passes through that sharp point. A radius of zero or less yields a plain
    ''' rectangle.
    ''' </summary>
    Private Function RoundRectangle(ByVal r As Rectangle, ByVal radius As Int32, ByVal corners As TPFormCorners) As Drawing2D.GraphicsPath
        r.Width -= 1
        r.Height -= 1
        If radius > r.Width Then
            radius = r.Width
        End If
        If radius > r.Height Then
            radius = r.Height
        End If

        Dim path As New Drawing2D.GraphicsPath
        If radius <= 0 Then
            path.AddRectangle(r)
        Else
            If (corners And TPFormCorners.TopLeft) = TPFormCorners.TopLeft Then
                path.AddArc(r.Left, r.Top, radius, radius, 180, 90)
            Else
                path.AddLine(r.Left, r.Top, r.Left, r.Top)
            End If
            If (corners And TPFormCorners.TopRight) = TPFormCorners.TopRight Then
                path.AddArc(r.Right - radius, r.Top, radius, radius, 270, 90)
            Else
                path.AddLine(r.Right, r.Top, r.Right, r.Top)
            End If
            If (corners And TPFormCorners.BottomRight) = TPFormCorners.BottomRight Then
                path.AddArc(r.Right - radius, r.Bottom - radius, radius, radius, 0, 90)
            Else
                path.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
            End If
            If (corners And TPFormCorners.BottomLeft) = TPFormCorners.BottomLeft Then
                path.AddArc(r.Left, r.Bottom - radius, radius, radius, 90, 90)
            Else
                path.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
            End If
            path.CloseFigure()
        End If
        Return path
    End Function

    ''' <summary>
    ''' Moves each channel toward zero by the given percent of its own value and keeps alpha
    ''' unchanged. The 0 to 100 check keeps results within 0 to 255; for example, 200 at 10% gives
    ''' 180.
    ''' </summary>
    Private Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If
        Dim alpha As Integer = colorIn.A
        Dim red As Integer = colorIn.R - CInt(colorIn.R / 100 * percent)
        Dim green As Integer = colorIn.G - CInt(colorIn.G / 100 * percent)
        Dim blue As Integer = colorIn.B - CInt(colorIn.B / 100 * percent)
        Return Color.FromArgb(alpha, red, green, blue)
    End Function

    ''' <summary>
    ''' Moves each channel toward 255 by the given percent of the remaining distance. For example,
    ''' 200 at 25% adds CInt(13.75) = 14, giving 214.
    ''' </summary>
    Private Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If percent < 0 OrElse percent > 100 Then
            Throw New ArgumentOutOfRangeException("percent")
        End If
        Dim alpha As Integer = colorIn.A
        Dim red As Integer = colorIn.R + CInt((255 - colorIn.R) / 100 * percent)
        Dim green As Integer = colorIn.G + CInt((255 - colorIn.G) / 100 * percent)
        Dim blue As Integer = colorIn.B + CInt((255 - colorIn.B) / 100 * percent)
        Return Color.FromArgb(alpha, red, green, blue)
    End Function
End Class
End Namespace
