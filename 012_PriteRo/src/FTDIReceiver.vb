''' <summary>
''' A serial (FTDI) receiver found by GarmeNexs: the join between GarmeNexs and 011's RF receiver.
''' It opens FTDI device Index as an RF receiver, hands GarmeNexs's receive mode to it when a poll
''' starts and raises the RF receiver's entries as the iReceiver events, with itself as Sender.
''' </summary>
Public Class FTDIReceiver
    Implements iReceiver

    Public Event Response As iReceiver.ResponseEventHandler Implements iReceiver.Response
    Public Event Feedback As iReceiver.FeedbackEventHandler Implements iReceiver.Feedback
    Public Event UserData As iReceiver.UserDataEventHandler Implements iReceiver.UserData
    Public Event TestData As iReceiver.TestDataEventHandler Implements iReceiver.TestData
    Public Event PresentationData As iReceiver.PresentationDataEventHandler Implements iReceiver.PresentationData
    Public Event MultiDigitResponse As iReceiver.MultiDigitResponseEventHandler Implements iReceiver.MultiDigitResponse
    Public Event PacketError As iReceiver.PacketErrorEventHandler Implements iReceiver.PacketError

    Private WithEvents oRF As RF
    Private oParent As GarmeNexs
    Private bDisabled As Boolean = False
    Private bOpen As Boolean = False

    ''' <summary>Opens FTDI device Index; a device that cannot be opened leaves the receiver Disabled.</summary>
    Public Sub New(ByVal Index As Integer, ByVal Parent As GarmeNexs)
        oParent = Parent
        Try
            oRF = New RF(Index)
            bOpen = True
        Catch ex As Exception
            bDisabled = True
        End Try
    End Sub

    Public ReadOnly Property Disabled() As Boolean
        Get
            Return bDisabled
        End Get
    End Property
    Public ReadOnly Property SerialNumber() As String Implements iReceiver.SerialNumber
        Get
            Return oRF.SerialNumber
        End Get
    End Property
    Public ReadOnly Property USBSerialNumber() As String Implements iReceiver.USBSerialNumber
        Get
            Return oRF.USBSerialNumber
        End Get
    End Property
    Public ReadOnly Property Type() As String Implements iReceiver.Type
        Get
            Return oRF.Type
        End Get
    End Property
    ''' <summary>"n/a" while polling.</summary>
    Public ReadOnly Property Version() As String Implements iReceiver.Version
        Get
            Return oRF.Version
        End Get
    End Property
    Public ReadOnly Property Description() As String Implements iReceiver.Description
        Get
            Return oRF.Description
        End Get
    End Property
    Public ReadOnly Property UserArea() As String Implements iReceiver.UserArea
        Get
            Return oRF.UserArea
        End Get
    End Property
    Public ReadOnly Property IsLegacy() As Boolean Implements iReceiver.IsLegacy
        Get
            Return oRF.LegacyDevice
        End Get
    End Property
    Public ReadOnly Property IsOpen() As Boolean Implements iReceiver.IsOpen
        Get
            Return bOpen
        End Get
    End Property
    ''' <summary>"n/a" while polling; a change while polling is dropped.</summary>
    Public Property Channel() As String Implements iReceiver.Channel
        Get
            Return oRF.Channel
        End Get
        Set(ByVal value As String)
            oRF.Channel = value
        End Set
    End Property

    ''' <summary>Writes the user area; True when it reads back as written.</summary>
    Public Function SetUserArea(ByVal UserArea As String) As Boolean Implements iReceiver.SetUserArea
        oRF.UserArea = UserArea
        Return oRF.UserArea = UserArea
    End Function

    ''' <summary>Starts a poll once the receiver is idle (a poll just ended may still be closing).</summary>
    Private Sub Start(ByVal iMode As Integer, ByVal sAnswers As String)
        oRF.ReceiveMode = iMode
        Dim dtEnd As DateTime = DateTime.Now.AddSeconds(2)
        Do
            If sAnswers Is Nothing Then
                If oRF.StartPolling(0) Then Exit Do
            Else
                If oRF.StartCorrectPoll(sAnswers.ToCharArray()) Then Exit Do
            End If
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < dtEnd
    End Sub

    Public Sub StartPolling() Implements iReceiver.StartPolling
        Start(oParent._ReceiveMode, Nothing)
    End Sub
    Public Sub StartUserDataPolling() Implements iReceiver.StartUserDataPolling
        Start(GarmeNexs.ReceiverModes.UserData, Nothing)
    End Sub
    Public Sub StartCorrectPolling(ByVal Answers As String) Implements iReceiver.StartCorrectPolling
        Start(oParent._ReceiveMode, Answers)
    End Sub
    Public Sub EndPolling() Implements iReceiver.EndPolling
        oRF.EndPolling()
    End Sub
    Public Sub Close() Implements iReceiver.Close
        bOpen = False
        oRF.Dispose()
    End Sub

    ''' <summary>Sends a message (STX "T" ... ETX) to the keypads.</summary>
    Public Sub AddMessage(ByVal Msg() As Byte)
        oRF.SendMessage(Msg)
    End Sub

    Private Sub oRF_OnReceiverResponse(ByVal sender As Object, ByVal e As SelreTec.ResponseEventArgs) Handles oRF.OnReceiverResponse
        RaiseEvent Response(Me, e.DeviceId, e.Response)
    End Sub
    Private Sub oRF_OnAlphaData(ByVal sender As Object, ByVal e As SelreTec.AlphaDataEventArgs) Handles oRF.OnAlphaData
        RaiseEvent Response(Me, e.DeviceId, e.Response)
    End Sub
    Private Sub oRF_OnMultiDigitData(ByVal sender As Object, ByVal e As SelreTec.MultiDigitEventArgs) Handles oRF.OnMultiDigitData
        RaiseEvent MultiDigitResponse(Me, e.DeviceId, e.Response)
    End Sub
    Private Sub oRF_OnPresentation(ByVal sender As Object, ByVal e As SelreTec.PresentationEventArgs) Handles oRF.OnPresentation
        RaiseEvent PresentationData(Me, e.DeviceId, e.Response)
    End Sub
    Private Sub oRF_OnQuestion(ByVal sender As Object, ByVal e As SelreTec.QuestionsEventArgs) Handles oRF.OnQuestion
        RaiseEvent Feedback(Me, e.DeviceId, e.Response)
    End Sub
    ''' <summary>A whole transfer (checksum right) is first name, last name, info split by tabs; any other goes out as PacketError.</summary>
    Private Sub oRF_OnUserData(ByVal sender As Object, ByVal e As SelreTec.UserDataEventArgs) Handles oRF.OnUserData
        If e.Status <> 0 Then
            RaiseEvent PacketError(Me, e.DeviceId, e.Data)
            Exit Sub
        End If
        Dim s() As String = Split(e.Data, vbTab)
        ReDim Preserve s(2)
        RaiseEvent UserData(Me, e.DeviceId, "", Trim(s(0)), Trim(s(1)), Trim(s(2)))
    End Sub
    Private Sub oRF_OnSingleDigitTestData(ByVal sender As Object, ByVal e As SelreTec.SingleDigitTestDataEventArgs) Handles oRF.OnSingleDigitTestData
        RaiseEvent TestData(Me, e.DeviceId, e.ControlNumber, Split(e.Data, vbTab))
    End Sub
    Private Sub oRF_OnMultiDigitTestData(ByVal sender As Object, ByVal e As SelreTec.MultiDigitTestDataEventArgs) Handles oRF.OnMultiDigitTestData
        RaiseEvent TestData(Me, e.DeviceId, e.ControlNumber, Split(e.Data, vbTab))
    End Sub
End Class
