Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace TurningPoint

''' <summary>
''' Corners of a TPButton that are drawn rounded; the bits combine.
''' </summary>
<Flags()> _
Public Enum Corners
    None = 0
    TopLeft = 1
    TopRight = 2
    BottomLeft = 4
    BottomRight = 8
    All = TopLeft Or TopRight Or BottomLeft Or BottomRight
End Enum

''' <summary>
''' The colour the button's picture is drawn in.
''' </summary>
Public Enum DefaultImageColor
    Black = 0
    White = 1
End Enum

''' <summary>
''' Flat picture button of the add-in's forms (countdown, participant-list display, registration).
''' It draws its Image and ButtonText on a rounded face, can stay pressed (Toggleable/Selected)
''' and can open a drop-down menu under itself.
''' </summary>
Public Class TPButton
    Inherits Control

    Private m_oImage As Image
    Private m_sButtonText As String = ""
    Private m_bAutoAdjustImageColor As Boolean = True
    Private m_eDefaultImageColor As DefaultImageColor = DefaultImageColor.Black
    Private m_oDropDown As ContextMenuStrip
    Private m_bSelected As Boolean
    Private m_bShowFocus As Boolean = True
    Private m_bToggleable As Boolean
    Private m_eRoundCorners As Corners = Corners.None
    Private m_eBorderStyle As BorderStyle = BorderStyle.None
    Private m_bHover As Boolean
    Private m_bPressed As Boolean

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or _
                 ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.Selectable, True)
        BackColor = Color.Transparent
    End Sub

    Public Property Image() As Image
        Get
            Return m_oImage
        End Get
        Set(ByVal value As Image)
            m_oImage = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonText() As String
        Get
            Return m_sButtonText
        End Get
        Set(ByVal value As String)
            m_sButtonText = If(value, "")
            Invalidate()
        End Set
    End Property

    ''' <summary>When True a picture of DefaultImageColor is inverted where the face is too dark or too light for it.</summary>
    Public Property AutoAdjustImageColor() As Boolean
        Get
            Return m_bAutoAdjustImageColor
        End Get
        Set(ByVal value As Boolean)
            m_bAutoAdjustImageColor = value
            Invalidate()
        End Set
    End Property

    Public Property DefaultImageColor() As DefaultImageColor
        Get
            Return m_eDefaultImageColor
        End Get
        Set(ByVal value As DefaultImageColor)
            m_eDefaultImageColor = value
            Invalidate()
        End Set
    End Property

    Public Property DropDownContextMenuStrip() As ContextMenuStrip
        Get
            Return m_oDropDown
        End Get
        Set(ByVal value As ContextMenuStrip)
            m_oDropDown = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return m_bSelected
        End Get
        Set(ByVal value As Boolean)
            m_bSelected = value
            Invalidate()
        End Set
    End Property

    Public Property ShowFocus() As Boolean
        Get
            Return m_bShowFocus
        End Get
        Set(ByVal value As Boolean)
            m_bShowFocus = value
            Invalidate()
        End Set
    End Property

    ''' <summary>When True each click flips Selected.</summary>
    Public Property Toggleable() As Boolean
        Get
            Return m_bToggleable
        End Get
        Set(ByVal value As Boolean)
            m_bToggleable = value
        End Set
    End Property

    <Editor(GetType(TPButtonRoundCornersEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue(GetType(Corners), "None")> _
    Public Property RoundCorners() As Corners
        Get
            Return m_eRoundCorners
        End Get
        Set(ByVal value As Corners)
            m_eRoundCorners = value
            Invalidate()
        End Set
    End Property

    Public Property BorderStyle() As BorderStyle
        Get
            Return m_eBorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            m_eBorderStyle = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If m_bToggleable Then Selected = Not m_bSelected
        If m_oDropDown IsNot Nothing Then m_oDropDown.Show(Me, New Point(0, Height))
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        m_bHover = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        m_bHover = False
        m_bPressed = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            m_bPressed = True
            Invalidate()
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        m_bPressed = False
        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnEnabledChanged(e)
    End Sub

    Private Function FacePath(ByVal r As Rectangle) As GraphicsPath
        Dim p As New GraphicsPath
        Dim d As Integer = Math.Max(2, Math.Min(r.Width, r.Height) \ 2)
        If (m_eRoundCorners And Corners.TopLeft) = Corners.TopLeft Then p.AddArc(r.X, r.Y, d, d, 180, 90) Else p.AddLine(r.X, r.Y, r.X, r.Y)
        If (m_eRoundCorners And Corners.TopRight) = Corners.TopRight Then p.AddArc(r.Right - d, r.Y, d, d, 270, 90) Else p.AddLine(r.Right, r.Y, r.Right, r.Y)
        If (m_eRoundCorners And Corners.BottomRight) = Corners.BottomRight Then p.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90) Else p.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
        If (m_eRoundCorners And Corners.BottomLeft) = Corners.BottomLeft Then p.AddArc(r.X, r.Bottom - d, d, d, 90, 90) Else p.AddLine(r.X, r.Bottom, r.X, r.Bottom)
        p.CloseFigure()
        Return p
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim r As Rectangle = ClientRectangle
        r.Width -= 1
        r.Height -= 1

        Using path As GraphicsPath = FacePath(r)
            ' Pressed, selected and hover states darken or lighten the face.
            Dim face As Color = BackColor
            If m_bPressed OrElse m_bSelected Then
                Using b As New SolidBrush(Color.FromArgb(80, Color.Black))
                    g.FillPath(b, path)
                End Using
            ElseIf m_bHover AndAlso Enabled Then
                Using b As New SolidBrush(Color.FromArgb(40, Color.White))
                    g.FillPath(b, path)
                End Using
            End If
            Select Case m_eBorderStyle
                Case BorderStyle.FixedSingle
                    g.DrawPath(Pens.Black, path)
                Case BorderStyle.Fixed3D
                    ControlPaint.DrawBorder3D(g, ClientRectangle, If(m_bPressed, Border3DStyle.Sunken, Border3DStyle.Raised))
            End Select
        End Using

        Dim textRect As Rectangle = ClientRectangle
        If m_oImage IsNot Nothing Then
            Dim imgRect As New Rectangle(0, 0, m_oImage.Width, m_oImage.Height)
            ' The picture is scaled down to fit, keeping its proportions, and centred.
            Dim scale As Double = Math.Min(1.0, Math.Min(ClientSize.Width / Math.Max(1, m_oImage.Width), ClientSize.Height / Math.Max(1, m_oImage.Height)))
            imgRect.Width = CInt(m_oImage.Width * scale)
            imgRect.Height = CInt(m_oImage.Height * scale)
            If m_sButtonText.Length > 0 Then
                imgRect.X = 2
                textRect = New Rectangle(imgRect.Width + 4, 0, Math.Max(0, ClientSize.Width - imgRect.Width - 4), ClientSize.Height)
            Else
                imgRect.X = (ClientSize.Width - imgRect.Width) \ 2
            End If
            imgRect.Y = (ClientSize.Height - imgRect.Height) \ 2
            If m_bPressed Then imgRect.Offset(1, 1)

            Using attr As New ImageAttributes
                If Not Enabled Then
                    ' Disabled: grey, half transparent.
                    attr.SetColorMatrix(New ColorMatrix(New Single()() { _
                        New Single() {0.3F, 0.3F, 0.3F, 0, 0}, New Single() {0.59F, 0.59F, 0.59F, 0, 0}, _
                        New Single() {0.11F, 0.11F, 0.11F, 0, 0}, New Single() {0, 0, 0, 0.5F, 0}, New Single() {0, 0, 0, 0, 1}}))
                ElseIf m_bAutoAdjustImageColor AndAlso NeedsInvert() Then
                    attr.SetColorMatrix(New ColorMatrix(New Single()() { _
                        New Single() {-1, 0, 0, 0, 0}, New Single() {0, -1, 0, 0, 0}, New Single() {0, 0, -1, 0, 0}, _
                        New Single() {0, 0, 0, 1, 0}, New Single() {1, 1, 1, 0, 1}}))
                End If
                g.DrawImage(m_oImage, imgRect, 0, 0, m_oImage.Width, m_oImage.Height, GraphicsUnit.Pixel, attr)
            End Using
        End If

        If m_sButtonText.Length > 0 Then
            TextRenderer.DrawText(g, m_sButtonText, Font, textRect, If(Enabled, ForeColor, SystemColors.GrayText), _
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordBreak)
        End If

        If m_bShowFocus AndAlso Focused Then
            Dim fr As Rectangle = ClientRectangle
            fr.Inflate(-2, -2)
            ControlPaint.DrawFocusRectangle(g, fr)
        End If
    End Sub

    ''' <summary>
    ''' A black picture on a dark face (or a white one on a light face) would not show, so it is
    ''' drawn inverted. A transparent face is judged by the parent's colour.
    ''' </summary>
    Private Function NeedsInvert() As Boolean
        Dim c As Color = BackColor
        If c.A = 0 AndAlso Parent IsNot Nothing Then c = Parent.BackColor
        If c.A = 0 Then Return False
        Dim dark As Boolean = c.GetBrightness() < 0.4F
        Return (m_eDefaultImageColor = DefaultImageColor.Black AndAlso dark) OrElse _
               (m_eDefaultImageColor = DefaultImageColor.White AndAlso Not dark)
    End Function
End Class
End Namespace
