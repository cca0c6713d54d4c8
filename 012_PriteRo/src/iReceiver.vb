''' <summary>
''' A serial (FTDI) receiver as GarmeNexs uses it: its properties, the polling commands and the
''' events, each raised with the receiver as Sender.
''' </summary>
Public Interface iReceiver
    Delegate Sub ResponseEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Response As String)
    Delegate Sub FeedbackEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Feedback As String)
    Delegate Sub UserDataEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Control As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String)
    Delegate Sub TestDataEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Control As String, ByVal Data() As String)
    Delegate Sub PresentationDataEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Command As String)
    Delegate Sub MultiDigitResponseEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Response As String)
    Delegate Sub PacketErrorEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal ErrorData As String)

    Event Response As ResponseEventHandler
    Event Feedback As FeedbackEventHandler
    Event UserData As UserDataEventHandler
    Event TestData As TestDataEventHandler
    Event PresentationData As PresentationDataEventHandler
    Event MultiDigitResponse As MultiDigitResponseEventHandler
    Event PacketError As PacketErrorEventHandler

    ReadOnly Property SerialNumber As String
    ReadOnly Property USBSerialNumber As String
    ReadOnly Property Type As String
    ReadOnly Property Version As String
    ReadOnly Property Description As String
    ReadOnly Property UserArea As String
    ReadOnly Property IsLegacy As Boolean
    ReadOnly Property IsOpen As Boolean
    Property Channel As String

    Function SetUserArea(ByVal UserArea As String) As Boolean
    Sub StartPolling()
    Sub StartUserDataPolling()
    Sub StartCorrectPolling(ByVal Answers As String)
    Sub EndPolling()
    Sub Close()
End Interface
