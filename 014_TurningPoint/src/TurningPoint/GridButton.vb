' Paints a left or right arrow over an ordinary button face. ButtonImage stores the choice and
' repaints at once; OnPaint draws the base button, then DrawArrow mirrors the direction when
' m_bRightToLeft is set and fills a shaft rectangle and a triangular head in ForeColor, sized as
' fractions of Width and Height so the arrow scales with the control.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace TurningPoint
''' <summary>
''' Button for the grid panel
''' </summary>
Public Class GridButton
    Inherits Button


    Public Enum ImageType
        None
        RightArrow
        LeftArrow
    End Enum
    Private eImageType As ImageType

    Public Sub New()
        ' Turning off Selectable keeps the button from taking focus when it is clicked, so focus
        ' stays where it was.
        SetStyle(ControlStyles.Selectable, False)
    End Sub

    <Category("Appearance"), _
    Description("Sets the image to appear on the button.")> _
    Public Property ButtonImage As ImageType
        Get
            Return eImageType
        End Get
        Set(ByVal value As ImageType)
            eImageType = value
            Refresh()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        Select Case eImageType
            Case ImageType.LeftArrow
                MyBase.OnPaint(e)
                DrawArrow(e.Graphics)
            Case ImageType.RightArrow
                MyBase.OnPaint(e)
                DrawArrow(e.Graphics)
            Case Else
                MyBase.OnPaint(e)
        End Select


    End Sub

    Private Sub DrawArrow(ByRef oGraphics As Graphics)
        Dim oPath As New GraphicsPath
        Dim eType As ImageType = eImageType

        ' Under right-to-left layout the direction is swapped only for drawing, so eImageType
        ' itself never changes.
        If m_bRightToLeft Then
            If eType = ImageType.LeftArrow Then
                eType = ImageType.RightArrow
            ElseIf eType = ImageType.RightArrow Then
                eType = ImageType.LeftArrow
            End If
        End If

        If eType = ImageType.LeftArrow Then
            ' For a 40 by 20 button the shaft is at x 18, y 8 (7.5 rounded), 12 wide and 5 high,
            ' and the head's tip is at (5, 10) with its base on x 20, so the shaft overlaps the
            ' head by 2 pixels and the two fills join.
            Dim oRect As New Rectangle(Width * 0.5 - 2, Height * 0.375, Width * 0.25 + 2, Height * 0.25)
            oPath.AddRectangle(oRect)
            Using oBrush As New SolidBrush(Me.ForeColor)
                oGraphics.FillPath(oBrush, oPath)
            End Using
            oPath.Dispose()

            oPath = New GraphicsPath
            Dim P1 As New PointF(Width * 0.125, Height * 0.5)
            Dim P2 As New PointF(Width * 0.5, Height * 0.25)
            Dim P3 As New PointF(Width * 0.5, Height * 0.75)
            Dim oPoints() As PointF = {P1, P2, P3}
            oPath.AddPolygon(oPoints)
            Using oBrush As New SolidBrush(Me.ForeColor)
                oGraphics.FillPath(oBrush, oPath)
            End Using

        ElseIf eType = ImageType.RightArrow Then
            ' This mirrors the left arrow: at width 40 the shaft spans x 8 to 20, the head's base
            ' sits at x 18 and its tip at x 34.
            Dim oRect As New Rectangle(Width * 0.2, Height * 0.375, Width * 0.25 + 2, Height * 0.25)
            oPath.AddRectangle(oRect)
            Using oBrush As New SolidBrush(Me.ForeColor)
                oGraphics.FillPath(oBrush, oPath)
            End Using
            oPath.Dispose()

            oPath = New GraphicsPath
            Dim P1 As New PointF(Width * 0.85, Height * 0.5)
            Dim P2 As New PointF(Width * 0.45, Height * 0.25)
            Dim P3 As New PointF(Width * 0.45, Height * 0.75)
            Dim oPoints() As PointF = {P1, P2, P3}
            oPath.AddPolygon(oPoints)
            Using oBrush As New SolidBrush(Me.ForeColor)
                oGraphics.FillPath(oBrush, oPath)
            End Using

        End If
        oPath.Dispose()

    End Sub

End Class
End Namespace
