Namespace TurningPoint
''' <summary>
''' Key presses of the host's window during the slide show: every key-down that reaches the
''' host's message loop is raised as KeyDown(KeyCode, Other), Other telling that Shift or Ctrl
''' was held. ControlModule handles it (digits as keyboard responses, F-keys for the show bar).
''' </summary>
Public Class Keystrokes
    Implements System.Windows.Forms.IMessageFilter

    Public Event KeyDown(ByVal KeyCode As Integer, ByVal Other As Boolean)

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_SYSKEYDOWN As Integer = &H104

    Public Sub New()
        Application.AddMessageFilter(Me)
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg = WM_KEYDOWN OrElse m.Msg = WM_SYSKEYDOWN Then
            Dim iKey As Integer = CInt(m.WParam.ToInt64 And &HFFFF)
            Dim bOther As Boolean = (Control.ModifierKeys And (Keys.Shift Or Keys.Control)) <> Keys.None
            RaiseEvent KeyDown(iKey, bOther)
        End If
        ' The key still goes on to the window that has the focus.
        Return False
    End Function
End Class
End Namespace
