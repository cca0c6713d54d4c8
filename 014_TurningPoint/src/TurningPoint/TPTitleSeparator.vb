' Draws a label's text followed by a horizontal line at half the control's height that fills the
' width left after the text. LineThickness and Gradient repaint at once when set.
' OnPaintBackground measures the text on each paint to place the line, and it swaps the line's
' ends and gradient direction when RightToLeft is Yes.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D


Namespace TurningPoint
Public Class TPTitleSeparator
    Inherits TPLabel

#Region " Fields "
    ''' <summary>
    ''' Kept as Double but converted to Single for the pen width.
    ''' </summary>
    Private _LineThickness As Double = 1
    Private _Gradient As Boolean = False
#End Region

#Region " Properties "

    <Description("Defines the thickness of the line that follows the title. Valid values between 0 and 20."), DefaultValue(1), Category("Appearance")> _
    Public Property LineThickness() As Double
        Get
            Return _LineThickness
        End Get
        Set(ByVal Value As Double)
            ' Values outside (0, 20] are dropped without an error and the previous thickness
            ' stays; Refresh repaints at once instead of waiting for the next paint cycle.
            If Value > 0.0 AndAlso Value <= 20.0 Then
                _LineThickness = Value
                Refresh()
            End If
        End Set
    End Property

    <Description("Defines whether the control is drawn with a solid line or a gradient."), DefaultValue(False), Category("Appearance")> _
    Public Property Gradient() As Boolean
        Get
            Return _Gradient
        End Get
        Set(ByVal Value As Boolean)
            _Gradient = Value
            Refresh()
        End Set
    End Property

#End Region

#Region " Constructors "

    '--- constructors ---------

    ''' <summary>
    ''' Configures the control.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region " Rendering "

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Background color and alignment are forced on every paint, so values set from outside are
        ' overwritten before drawing.
        Me.BackColor = Color.Transparent
        TextAlign = ContentAlignment.MiddleLeft
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim g4 As Color = TPStyle.DarkenColor(TurningPoint.TPStyle.GetInstance().FormBackColor, 10)
        Dim g3 As Color = TPStyle.DarkenColor(TurningPoint.TPStyle.GetInstance().FormBackColor, 25)
        Dim g2 As Color = TPStyle.LightenColor(TurningPoint.TPStyle.GetInstance().FormBackColor, 25)
        Dim g1 As Color = TPStyle.LightenColor(TurningPoint.TPStyle.GetInstance().FormBackColor, 60)

        Dim mPen As Pen
        MyBase.OnPaintBackground(e)
        Dim numSize As SizeF = e.Graphics.MeasureString(Text, Font)
        Dim numTextPadding As Object = 3
        Dim numEndPos, numStartPos As Object
        Dim numLineLength As Object = 0

        ' The line runs from 3 pixels past the text to the right edge: a Width of 200 with text 80
        ' wide gives start 83, length 117 and end 200.
        numLineLength = Width - numSize.Width - numTextPadding
        numStartPos = numSize.Width + numTextPadding
        numEndPos = numStartPos + numLineLength

        Dim fColor, TextShadow As Object
        fColor = ForeColor
        TextShadow = Color.Transparent
        ' With RightToLeft the line starts 3 pixels from the left and ends at the line length, 117
        ' in the example. The gradient colors also swap, so the line fades from transparent toward
        ' ForeColor.
        If RightToLeft = Windows.Forms.RightToLeft.Yes Then

            numEndPos = numLineLength
            numStartPos = numTextPadding

            fColor = Color.Transparent
            TextShadow = ForeColor
        End If

        Dim numStartP As New PointF(CSng(numStartPos), CSng(Height / 2))
        Dim numEndP As New PointF(CSng(numEndPos), numStartP.Y)


        ' The solid line always uses ForeColor; only the gradient branch reads the
        ' direction-dependent colors.
        If Not _Gradient Then
            mPen = New Pen(ForeColor)
            mPen.Width = CSng(_LineThickness)
            e.Graphics.DrawLine(mPen, numStartP, numEndP)
            mPen.Dispose()

        Else
            Dim gb As New LinearGradientBrush(numStartP, numEndP, CType(fColor, Color), CType(TextShadow, Color))
            mPen = New Pen(gb)
            mPen.Width = CSng(_LineThickness)
            e.Graphics.DrawLine(mPen, numStartP, numEndP)
            mPen.Dispose()
            gb.Dispose()
        End If
    End Sub

#End Region

End Class
End Namespace
