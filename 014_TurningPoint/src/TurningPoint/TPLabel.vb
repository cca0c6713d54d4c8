Namespace TurningPoint
''' <summary>
''' Label whose fore colour comes from TPStyle.TextColor for the shared style's back colour.
''' </summary>
Public Class TPLabel

    Private WithEvents currentStyle As TPStyle = TPStyle.GetInstance

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim newForeColor As Color = TPStyle.TextColor(currentStyle.FormBackColor)
        If newForeColor <> Me.ForeColor Then
            Me.ForeColor = newForeColor
        End If

    End Sub

    ''' <summary>
    ''' Runs on every back colour change of the shared style.
    ''' </summary>
    Private Sub handleBackColorChanged(ByVal newColor As Color) Handles currentStyle.BackColorChanged
        Dim newForeColor As Color = TPStyle.TextColor(newColor)
        If newForeColor <> newColor Then
            Me.ForeColor = newForeColor
        End If
    End Sub

    ''' <summary>
    ''' Releases the shared style's event handlers so the label can be freed.
    ''' </summary>
    Private Sub handleDisposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        currentStyle = Nothing
    End Sub

End Class
End Namespace
