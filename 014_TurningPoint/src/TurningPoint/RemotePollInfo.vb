' Holds plain data about one remote polling source: its connection kind, identity, location,
' address, signal strength, response count, connection state and a time.
Namespace TurningPoint
Public Class RemotePollInfo
    Enum ConnectionType
        ResponseWare = 1
        IP = 2
    End Enum
    ''' <summary>
    ''' Until assigned, this holds 0, which matches neither enum member because they start at 1.
    ''' </summary>
    Public Property ConnectType As ConnectionType
    Public Property ID As String
    Public Property LocationName As String
    Public Property IP As String
    Public Property SignalStrength As Integer
    Public Property ResponseCount As Integer
    ''' <summary>
    ''' New instances count as connected until this is set to False.
    ''' </summary>
    Public Property Connected As Boolean = True
    Public Property Time As Date
End Class

End Namespace
