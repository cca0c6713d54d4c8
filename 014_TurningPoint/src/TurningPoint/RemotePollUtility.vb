Namespace TurningPoint
''' <summary>
''' The listening socket for remote-poll monitors (RPMonitorPortNum). Monitors connect and talk
''' like vPads, one text message a connection, so it is the vPad host on its own port; its events
''' and event-argument classes are vPadHostAPI's.
''' </summary>
Public Class RemotePollUtility
    Inherits ResponseDevices.vPadHostAPI
End Class
End Namespace
