Namespace Global.TurningHID
    ''' <summary>
    ''' The HID receivers: finds them, keeps one receiver object (HIDReceiver2012) per serial
    ''' number, passes the settings and commands on to it and raises the keypad entries it reads.
    ''' Every member takes the receiver's serial number, as AvailableDevices gives it.
    ''' </summary>
    Public Class HIDDevice
        Public Enum StudentIDMode
            None = 0
            Prompt = 1
            Required = 2
        End Enum
        Public Enum ResultsMode
            None = 0
            Score = 1
            ScoreAndAnswers = 2
        End Enum
        Public Enum TestStartMode
            Manual = 0
            Automatic = 1
        End Enum

        Public Event AlphaData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
        Public Event HeartBeat(ByVal ErrorCode As String, ByVal SerialNumber As String)
        Public Event IDData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
        Public Event MultiDigitData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
        Public Event MultiDigitTestData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
        Public Event PresentationData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
        Public Event QuestionData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
        Public Event Response(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
        Public Event SingleDigitTestData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
        Public Event UserData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)

        ' The serial numbers found by the last Enumerate, their receivers, and those connected
        Private oFound As New List(Of String)
        Private oReceivers As New Dictionary(Of String, IHIDReceiver)
        Private oConnected As New List(Of String)
        Private sPasskey As String = ""
        Private caXRMap() As Char = New Char() {}
        Private caNXTMap() As Char = New Char() {}

        ''' <summary>Opens every receiver attached now and reads its serial number.</summary>
        Public Function Enumerate() As Integer
            Clear()
            For Each sPath As String In HIDReceiverEnumeration.DevicePaths()
                Dim oRec As IHIDReceiver = HIDReceiverEnumeration.Connect(sPath)
                If oRec Is Nothing Then Continue For
                Dim sSerial As String = oRec.GetSerialNumber()
                If String.IsNullOrEmpty(sSerial) OrElse oReceivers.ContainsKey(sSerial) Then
                    CType(oRec, IDisposable).Dispose()
                Else
                    oReceivers.Add(sSerial, oRec)
                    oFound.Add(sSerial)
                End If
            Next
            Return oFound.Count
        End Function

        Public ReadOnly Property AvailableDevices(ByVal Index As Integer) As String
            Get
                Return oFound(Index)
            End Get
        End Property

        ''' <summary>Connects a receiver found by Enumerate: its events, character maps and passkey.</summary>
        ''' <returns>0 when connected, -1 when there is no such receiver.</returns>
        Public Function ConnectToHID(ByVal SerialNumber As String) As Integer
            Dim oRec As IHIDReceiver = Nothing
            If Not oReceivers.TryGetValue(SerialNumber, oRec) Then Return -1
            If oConnected.Contains(SerialNumber) Then Return 0
            oRec.XRMap = caXRMap
            oRec.NXTMap = caNXTMap
            AddHandler oRec.OnAlphaData, AddressOf Receiver_AlphaData
            AddHandler oRec.OnIDData, AddressOf Receiver_IDData
            AddHandler oRec.OnMultiDigitData, AddressOf Receiver_MultiDigitData
            AddHandler oRec.OnMultiDigitTestData, AddressOf Receiver_MultiDigitTestData
            AddHandler oRec.OnPresentationData, AddressOf Receiver_PresentationData
            AddHandler oRec.OnQuestionData, AddressOf Receiver_QuestionData
            AddHandler oRec.OnResponse, AddressOf Receiver_Response
            AddHandler oRec.OnSingleDigitTestData, AddressOf Receiver_SingleDigitTestData
            AddHandler oRec.OnUserData, AddressOf Receiver_UserData
            If sPasskey <> "" Then
                oRec.Passkey = sPasskey
                oRec.Unlock()
            End If
            oConnected.Add(SerialNumber)
            Return 0
        End Function

        ''' <summary>Keeps the passkey sent to the receivers when they connect.</summary>
        Public Function Initialize(ByVal Key As String) As Boolean
            sPasskey = Key
            Return True
        End Function

        Public Sub SetCharacterMaps(ByVal XRMap() As Char, ByVal NXTMap() As Char)
            caXRMap = XRMap
            caNXTMap = NXTMap
            For Each oRec As IHIDReceiver In oReceivers.Values
                oRec.XRMap = XRMap
                oRec.NXTMap = NXTMap
            Next
        End Sub

        ''' <summary>Closes every receiver.</summary>
        Public Sub Clear()
            For Each oRec As IHIDReceiver In oReceivers.Values
                CType(oRec, IDisposable).Dispose()
            Next
            oReceivers.Clear()
            oFound.Clear()
            oConnected.Clear()
        End Sub

        Private Function Receiver(ByVal SerialNumber As String) As IHIDReceiver
            Return oReceivers(SerialNumber)
        End Function

        Public Function GetRFChannel(ByVal SerialNumber As String) As String
            Return Receiver(SerialNumber).GetChannel()
        End Function
        Public Function SetRFChannel(ByVal SerialNumber As String, ByVal Channel As String) As Boolean
            Return Receiver(SerialNumber).SetChannel(Channel)
        End Function
        Public Function GetReceiveMode(ByVal SerialNumber As String) As Integer
            Return Receiver(SerialNumber).ReceiveMode
        End Function
        Public Sub SetReceiveMode(ByVal SerialNumber As String, ByVal Mode As Integer)
            Receiver(SerialNumber).ReceiveMode = Mode
        End Sub
        Public Function GetAdvReceiveMode(ByVal SerialNumber As String) As Integer
            Return Receiver(SerialNumber).AdvReceiveMode
        End Function
        Public Sub SetAdvReceiveMode(ByVal SerialNumber As String, ByVal Mode As Integer)
            Receiver(SerialNumber).AdvReceiveMode = Mode
        End Sub
        Public Sub SetAllowDuplicates(ByVal SerialNumber As String, ByVal Value As Boolean)
            Receiver(SerialNumber).AllowDuplicates = Value
        End Sub
        Public Sub SetZeroBased(ByVal SerialNumber As String, ByVal Value As Boolean)
            Receiver(SerialNumber).ZeroBased = Value
        End Sub
        ''' <summary>The user area, without the blanks that fill its 32 characters.</summary>
        Public Function GetUserArea(ByVal SerialNumber As String) As String
            Return Trim(Receiver(SerialNumber).GetUserArea())
        End Function
        Public Function SetUserArea(ByVal SerialNumber As String, ByVal UserArea As String) As Boolean
            Return Receiver(SerialNumber).SetUserArea(UserArea)
        End Function
        ''' <summary>Every HID receiver is an RF receiver.</summary>
        Public Overloads Function [GetType](ByVal SerialNumber As String) As String
            Receiver(SerialNumber)
            Return "RF"
        End Function
        Public Function GetVersion(ByVal SerialNumber As String) As String
            Return Receiver(SerialNumber).GetVersion()
        End Function
        Public Function StartPolling(ByVal SerialNumber As String) As Boolean
            Return Receiver(SerialNumber).StartPolling()
        End Function
        Public Function StopPolling(ByVal SerialNumber As String) As Boolean
            Return Receiver(SerialNumber).EndPolling()
        End Function
        Public Function StartCorrectPolling(ByVal Answers() As Char, ByVal SerialNumber As String) As Boolean
            Return Receiver(SerialNumber).StartCorrectPolling(Answers)
        End Function
        Public Function EndCorrectPolling(ByVal SerialNumber As String) As Boolean
            Return Receiver(SerialNumber).EndCorrectPolling()
        End Function

        Private Sub Receiver_AlphaData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent AlphaData(sender, e)
        End Sub
        Private Sub Receiver_IDData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent IDData(sender, e)
        End Sub
        Private Sub Receiver_MultiDigitData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent MultiDigitData(sender, e)
        End Sub
        Private Sub Receiver_MultiDigitTestData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent MultiDigitTestData(sender, e)
        End Sub
        Private Sub Receiver_PresentationData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent PresentationData(sender, e)
        End Sub
        Private Sub Receiver_QuestionData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent QuestionData(sender, e)
        End Sub
        Private Sub Receiver_Response(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent Response(sender, e)
        End Sub
        Private Sub Receiver_SingleDigitTestData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent SingleDigitTestData(sender, e)
        End Sub
        Private Sub Receiver_UserData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
            RaiseEvent UserData(sender, e)
        End Sub
    End Class
End Namespace
