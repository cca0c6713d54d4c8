' Gives the ToolStrip professional renderer a colour table whose menu colours derive from the
' shared style's form back colour. Each property reads the style when asked, so a changed back
' colour shows on the next menu paint.
Imports System.Windows.Forms
Imports System.Drawing

Namespace TurningPoint
Public Class TPMenuRenderer
    Inherits ToolStripProfessionalRenderer

    Public Sub New()
        MyBase.New(New TPColorTable)
    End Sub

End Class

Friend Class TPColorTable
    Inherits ProfessionalColorTable

    Public Overrides ReadOnly Property MenuItemSelected() As Color
        Get
            ' Alpha zero makes the highlight on a selected item fully transparent.
            Return Color.FromArgb(0, 0, 0, 0)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuBorder() As Color
        Get
            Return TPStyle.LightenColor(TPStyle.GetInstance.FormBackColor, 25)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemBorder() As Color
        Get
            Return TPStyle.DarkenColor(TPStyle.GetInstance.FormBackColor, 25)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientBegin() As Color
        Get
            ' The image margin gradient runs from 60% lighter than the base, through 20%, to 30%
            ' lighter.
            Return TPStyle.LightenColor(TPStyle.GetInstance.FormBackColor, 60)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle() As Color
        Get
            Return TPStyle.LightenColor(TPStyle.GetInstance.FormBackColor, 20)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd() As Color
        Get
            Return TPStyle.LightenColor(TPStyle.GetInstance.FormBackColor, 30)
        End Get
    End Property

End Class
End Namespace
