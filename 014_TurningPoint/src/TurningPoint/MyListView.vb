Namespace MyListView
''' <summary>
''' The settings list of frmSettings: a ListView drawn double-buffered, so the grouped list of
''' several hundred settings does not flicker while it is refilled or scrolled.
''' </summary>
Public Class MyListView
    Inherits System.Windows.Forms.ListView

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
    End Sub
End Class
End Namespace
