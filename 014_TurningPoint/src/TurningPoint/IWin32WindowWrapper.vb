Namespace TurningPoint
''' <summary>
''' Hands a native window handle (PowerPoint's HWND) to ShowDialog as the owner window.
''' </summary>
Public Class IWin32WindowWrapper
    Implements System.Windows.Forms.IWin32Window

    Private ReadOnly m_hWnd As IntPtr

    Public Sub New(ByVal Handle As Integer)
        m_hWnd = New IntPtr(Handle)
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return m_hWnd
        End Get
    End Property
End Class
End Namespace
