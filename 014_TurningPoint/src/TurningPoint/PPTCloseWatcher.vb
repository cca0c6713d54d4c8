Option Strict On
Option Explicit On

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.resources
Imports System.Security.Cryptography

Namespace TurningPoint
Public Class PPTCloseWatcher
    ''' <summary>
    ''' Timers.Timer raises Elapsed on a thread-pool thread, so WindowClosed handlers run off the UI
    ''' thread.
    ''' </summary>
    Private WithEvents m_oPPTTimer As New Timers.Timer
    Private oPPProcess As New System.Diagnostics.Process

    Public Event WindowClosed()
    Private Sub m_oPPTTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_oPPTTimer.Elapsed
        ' first refresh the process object
        oPPProcess.Refresh()
        ' now check to see if the powerpoint window is still open
        If oPPProcess.MainWindowHandle.ToInt32 = 0 Then
            ' The timer is disabled before raising the event, so WindowClosed fires only once.
            m_oPPTTimer.Enabled = False
            RaiseEvent WindowClosed()
        End If
    End Sub

    Public Sub StartWatching()
        ' Only the first running POWERPNT process is watched. With none running, indexing the
        ' empty array throws.
        Dim oProcArr() As Process = Process.GetProcessesByName("POWERPNT")
        oPPProcess = oProcArr(0)
        ' start the timer
        m_oPPTTimer.Start()
    End Sub


    Public Sub New()
        ' Initialize the timer interval
        m_oPPTTimer.Interval = 1000
    End Sub
End Class

End Namespace
