' Holds the color and shape settings that the panel and separator read when they paint, along with
' color and image helpers. GetInstance creates one instance on first use and returns it after
' that. Setting FormBackColor raises BackColorChanged, and setting FlatStyle switches three
' derived settings together and raises StyleChanged. DarkenColor and LightenColor scale each
' channel toward black or white, and the image helpers recolor every pixel of a bitmap copy while
' keeping alpha.
Imports System.Drawing.Imaging

Namespace TurningPoint
Public Class TPStyle

    Public Event BackColorChanged(ByVal newColor As System.Drawing.Color)
    Public Event StyleChanged()

    ''' <summary>
    ''' Created on the first GetInstance call and reused after that; New is public too, so separate
    ''' instances can still be made.
    ''' </summary>
    Private Shared m_Instance As TPStyle
    Private m_UseDefaults As Boolean = True
    ''' <summary>
    ''' Field initializers run before the constructor body, so the constructor's FormBackColor
    ''' assignment replaces this darkened caption color straight away.
    ''' </summary>
    Private m_BackColor As System.Drawing.Color = DarkenColor(SystemColors.ActiveCaption, SB_ROUND)
    Private m_ButtonBackColor As System.Drawing.Color = Color.FromArgb(0, 0, 0, 0)
    Private Const SB_ROUND As Integer = 50
    Private Const SB_SQUARE As Integer = 8

    Public Shared Function GetInstance() As TPStyle
        If (m_Instance Is Nothing) Then
            m_Instance = New TPStyle()
        End If
        Return m_Instance
    End Function

    Public Sub New()
        ' Goes through the FormBackColor setter, so this opaque color passes the alpha check and
        ' BackColorChanged is raised.
        FormBackColor = Color.FromArgb(255, 240, 121, 5)
        FlatStyle = False
    End Sub

    Public ReadOnly Property SystemBackgroundColor() As System.Drawing.Color
        Get
            Return DarkenColor(SystemColors.ActiveCaption, SB_ROUND)
        End Get
    End Property

    Public Property UseDefaults() As Boolean
        Get
            Return m_UseDefaults
        End Get
        Set(ByVal value As Boolean)
            m_UseDefaults = value
            ' Only turning defaults on changes the color; turning them off keeps whatever
            ' FormBackColor already holds.
            If (m_UseDefaults = True) Then
                FormBackColor = SystemBackgroundColor
            End If
        End Set
    End Property

    Public Property FormBackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            ' Only fully opaque colors are stored. Any other alpha is ignored silently and raises
            ' no event, while an equal opaque color still raises BackColorChanged.
            If (value.A >= 255) Then
                m_BackColor = value
                RaiseEvent BackColorChanged(value)
            End If
        End Set
    End Property

    Public Property ButtonBackColor() As Color
        Get
            Return m_ButtonBackColor
        End Get
        Set(ByVal value As Color)
            ' Same opacity rule as FormBackColor but raises no event; the initial fully
            ' transparent value could not be set through here.
            If (value.A >= 255) Then
                m_ButtonBackColor = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' ToArgb is signed, so an opaque color equals its packed RGB minus 16777216, and the test
    ''' becomes RGB below 8777216, which depends mostly on red. Opaque black (-16777216) gets White,
    ''' opaque white (-1) gets Black, and ARGB 0 also gets White.
    ''' </summary>
    Public Shared Function TextColor(ByVal NewColor As Color) As Color
        Select Case NewColor.ToArgb()
            Case Is < -8000000, 0
                Return Color.White
            Case Else
                Return Color.Black
        End Select
    End Function

    Public Shared Function LightenImage(ByVal oldImage As Image) As Image
        If oldImage Is Nothing Then Return oldImage
        ' The copy keeps the caller's image away from the in-place pixel writes. BitmapToHue2
        ' returns a further copy, so the Using block can dispose the working bitmap after the
        ' return value is built.
        Using newImage As New Bitmap(oldImage)
            Return BitmapToHue2(newImage, Color.White)
        End Using
    End Function

    Public Shared Function DarkenImage(ByVal oldImage As Image) As Image
        If oldImage Is Nothing Then Return oldImage
        Using newImage As New Bitmap(oldImage)
            Return BitmapToHue2(newImage, Color.Black)
        End Using
    End Function

    ''' <summary>
    ''' Same threshold as TextColor, so it is True exactly when TextColor returns White.
    ''' </summary>
    Public Shared Function IsDarkBackground(ByVal NewColor As Color) As Boolean
        Select Case NewColor.ToArgb()
            Case Is < -8000000, 0
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private m_FlatStyle As Boolean = False
    Private m_ShowbarCornerRadius As Integer = SB_ROUND
    Private m_ShowbarDrawGradient As Boolean = True
    Private m_LoginDarkGradient As Boolean = False
    Public Property FlatStyle() As Boolean
        Get
            Return m_FlatStyle
        End Get
        Set(ByVal value As Boolean)
            ' Each branch sets all three derived values, and StyleChanged is raised even when the
            ' value is unchanged.
            m_FlatStyle = value
            If (m_FlatStyle = True) Then
                m_ShowbarCornerRadius = SB_SQUARE
                m_LoginDarkGradient = True
                m_ShowbarDrawGradient = False
            Else
                m_ShowbarCornerRadius = SB_ROUND
                m_LoginDarkGradient = False
                m_ShowbarDrawGradient = True
            End If
            RaiseEvent StyleChanged()
        End Set
    End Property

    Public ReadOnly Property ShowbarCornerRadius() As Integer
        Get
            Return m_ShowbarCornerRadius
        End Get
    End Property

    Public ReadOnly Property ShowbarDrawGradient() As Integer
        Get
            Return m_ShowbarDrawGradient
        End Get
    End Property

    Public ReadOnly Property LoginInfoUseDarkGradient() As Boolean
        Get
            Return m_LoginDarkGradient
        End Get
    End Property

    ''' <summary>
    ''' Darkens a color by a certain percent.
    ''' </summary>
    ''' <param name="colorIn">Color to darken.</param>
    ''' <param name="percent">Percent to darken by (0-100).</param>
    Public Shared Function DarkenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If (percent < 0) OrElse (percent > 100) Then
            Throw New ArgumentOutOfRangeException("percent")
        End If
        Dim alpha As Integer = colorIn.A
        ' R=200 at 10 percent gives 200 - CInt(20) = 180; at most a channel's own value is
        ' subtracted, so it cannot go below 0.
        Dim r As Integer = colorIn.R - CInt((colorIn.R / 100) * percent)
        Dim g As Integer = colorIn.G - CInt((colorIn.G / 100) * percent)
        Dim b As Integer = colorIn.B - CInt((colorIn.B / 100) * percent)

        Return Color.FromArgb(alpha, r, g, b)
    End Function

    ''' <summary>
    ''' Lightens a color by a certain percent.
    ''' </summary>
    ''' <param name="colorIn">Color to lighten.</param>
    ''' <param name="percent">Percent to lighten by (0-100).</param>
    Public Shared Function LightenColor(ByVal colorIn As Color, ByVal percent As Integer) As Color
        If (percent < 0) OrElse (percent > 100) Then
            Throw New ArgumentOutOfRangeException("percent")
        End If
        Dim alpha As Integer = colorIn.A
        ' R=200 at 50 percent gives 200 + CInt(27.5) = 228, because CInt rounds halves to the even
        ' number.
        Dim r As Integer = colorIn.R + CInt(((255 - colorIn.R) / 100) * percent)
        Dim g As Integer = colorIn.G + CInt(((255 - colorIn.G) / 100) * percent)
        Dim b As Integer = colorIn.B + CInt(((255 - colorIn.B) / 100) * percent)

        Return Color.FromArgb(alpha, r, g, b)
    End Function

    ''' <summary>
    ''' Overwrites each pixel of oBitmap in place with oHue scaled by a per-pixel fraction between 0
    ''' and 1, keeping the pixel's alpha, then returns a new Bitmap copied from the result.
    ''' </summary>
    Private Shared Function BitmapToHue(ByVal oBitmap As Bitmap, ByVal oHue As Color) As Bitmap
        Dim x, y As Integer
        Dim oBrightness As Double
        Dim fPercent As Double
        Dim bhue, ghue, rhue As Byte

        For x = 0 To oBitmap.Width - 1

            For y = 0 To oBitmap.Height - 1

                Dim oColor As System.Drawing.Color = oBitmap.GetPixel(x, y)
                oBrightness = (CInt(oColor.R) + oColor.R + oColor.G) / 3
                fPercent = (oBrightness) / 255
                rhue = oHue.R * fPercent
                ghue = oHue.G * fPercent
                bhue = oHue.B * fPercent

                oBitmap.SetPixel(x, y, Color.FromArgb(oColor.A, rhue, ghue, bhue))

            Next

        Next

        Return New Bitmap(oBitmap)

    End Function

    ''' <summary>
    ''' Sets every pixel's RGB to oHue's RGB and keeps its alpha, so the image becomes a one-color
    ''' silhouette; the input bitmap changes in place and a copy is returned.
    ''' </summary>
    Private Shared Function BitmapToHue2(ByVal oBitmap As Bitmap, ByVal oHue As Color) As Bitmap
        Dim x, y As Integer
        Dim oBrightness As Double
        Dim fPercent As Double
        Dim bhue, ghue, rhue As Byte

        For x = 0 To oBitmap.Width - 1

            For y = 0 To oBitmap.Height - 1

                Dim oColor As System.Drawing.Color = oBitmap.GetPixel(x, y)
                oBrightness = (CInt(oColor.R) + oColor.R + oColor.G) / 3
                fPercent = (oBrightness) / 255
                rhue = oHue.R
                ghue = oHue.G
                bhue = oHue.B

                oBitmap.SetPixel(x, y, Color.FromArgb(oColor.A, rhue, ghue, bhue))
            Next
        Next

        Return New Bitmap(oBitmap)

    End Function

End Class
End Namespace
