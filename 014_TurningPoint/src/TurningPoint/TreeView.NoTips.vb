' A TreeView whose native window is created with the TVS_NOTOOLTIPS style, so the control shows
' none of its own tooltips for node text.
Namespace TurningPoint
Public Class TreeViewNoTips
    Inherits TreeView

    Private Const TVS_NOTOOLTIPS As Integer = &H80

    Public Sub New()
        MyBase.new()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim lResult As CreateParams = MyBase.CreateParams
            ' OR keeps every style the base class set. CreateParams is read only when the window
            ' handle is created.
            lResult.Style = lResult.Style Or TreeViewNoTips.TVS_NOTOOLTIPS
            Return lResult
        End Get
    End Property

End Class
End Namespace
