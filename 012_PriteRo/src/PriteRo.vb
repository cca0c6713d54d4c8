' Presents two receiver back ends, a GarmeNexs object and a TurningHID.HIDDevice, as one list of
' receivers addressed by a single index. Enumerate fills iRICount and oHIDList. Indices below
' iRICount go to GarmeNexs receivers, and the rest go to the HID strings in oHIDList, offset by
' iRICount, so Enumerate has to run before any indexed member is used. Mode and filter settings
' are cached in shared fields and pushed to both back ends when polling starts. Events from either
' back end are turned into TTDeviceDataArgs and re-raised one at a time under the oLock semaphore.
Imports System.Threading

Public Class PriteRo
#Region "Private members"
    Private WithEvents oRI As GarmeNexs
    Private WithEvents oHID As TurningHID.HIDDevice

    ''' <summary>
    ''' Number of GarmeNexs receivers found by the last Enumerate. It is the split point of the
    ''' index space, and Count does not refresh it.
    ''' </summary>
    Private iRICount As Integer = 0
    ''' <summary>
    ''' Receive and advanced modes are single values shared by every device, not kept per index, so
    ''' setting them through one index changes what StartPolling later sends to all devices.
    ''' </summary>
    Private iReceiveMode As Integer = 0
    Private iAdvancedReceiveMode As Integer = 0
    Private bAllowDuplicates As Boolean = False
    Private bZeroBased As Boolean = False

    ''' <summary>
    ''' Strings from HIDDevice.AvailableDevices that connected successfully, in enumeration order.
    ''' Position p in this list is public index iRICount + p.
    ''' </summary>
    Private oHIDList As New List(Of String)
    Private sRIKey As String

    ' For synching responses to new responses
    Public oLock As New Threading.Semaphore(1, 1)

    Private bAcceptKeypadUserData As Boolean = True
#End Region
#Region "Events"
    Public Event AlphaData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs)
    Public Event MultiDigitData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs)
    Public Event MultiDigitTestData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs)
    Public Event PresentationData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs)
    Public Event QuestionData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs)
    Public Event Response(ByVal Sender As Object, ByVal e As TTDeviceDataArgs)
    Public Event SingleDigitTestData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs)
    Public Event UserData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs)

#End Region
#Region "Public Members"
#Region "Properties"
    ''' <summary>
    ''' Routes by index. With iRICount = 2 and three HID entries, Index 1 reads receiver 1 of
    ''' GarmeNexs, while Index 3 reads the RF channel of oHIDList(1). An index at or beyond Count
    ''' throws from the list.
    ''' </summary>
    Default Public Property Channel(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                Channel = oRI.Receiver(Index).Channel
            Else
                Channel = oHID.GetRFChannel(oHIDList(Index - iRICount))
            End If
        End Get
        Set(ByVal Value As String)
            If Index < iRICount Then
                oRI.Receiver(Index).Channel = Value
            Else
                oHID.SetRFChannel(oHIDList(Index - iRICount), Value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The getter asks the device, but the setter also stores the value in iReceiveMode for all
    ''' devices. On the HID path the device gets value Or &amp;H20, so 1 is sent as &amp;H21 while
    ''' the stored copy stays 1.
    ''' </summary>
    Public Property ReceiveMode(ByVal Index As Integer) As Integer
        Get
            If Index < iRICount Then
                ReceiveMode = oRI.ReceiveMode
            Else
                ReceiveMode = oHID.GetReceiveMode(oHIDList(Index - iRICount))
            End If
        End Get
        Set(ByVal value As Integer)
            If Index < iRICount Then
                iReceiveMode = value
                oRI.ReceiveMode = value
            Else
                iReceiveMode = value
                oHID.SetReceiveMode(oHIDList(Index - iRICount), value Or &H20I)
            End If
        End Set
    End Property
    ''' <summary>
    ''' For GarmeNexs indices the getter returns the cached field, because nothing is sent to that
    ''' back end until StartPolling copies it into AdvReceiveMode. HID devices are written
    ''' immediately. The same field also decides routing in oHID_AlphaData.
    ''' </summary>
    Public Property AdvancedReceiveMode(ByVal Index As Integer) As Integer
        Get
            If Index < iRICount Then
                AdvancedReceiveMode = iAdvancedReceiveMode
            Else
                AdvancedReceiveMode = oHID.GetAdvReceiveMode(oHIDList(Index - iRICount))
            End If
        End Get
        Set(ByVal value As Integer)
            iAdvancedReceiveMode = value
            If Index >= iRICount Then
                oHID.SetAdvReceiveMode(oHIDList(Index - iRICount), value)
            End If
        End Set
    End Property

    Public Property AllowDuplicates() As Boolean
        Get
            AllowDuplicates = bAllowDuplicates
        End Get
        Set(ByVal Value As Boolean)
            bAllowDuplicates = Value
        End Set
    End Property

    Public Property ZeroBased() As Boolean
        Get
            ZeroBased = bZeroBased
        End Get
        Set(ByVal Value As Boolean)
            bZeroBased = Value
        End Set
    End Property
    Public ReadOnly Property SerialNumber(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                SerialNumber = oRI.Receiver(Index).SerialNumber
            Else
                SerialNumber = oHIDList(Index - iRICount)
            End If
        End Get
    End Property
    ''' <summary>
    ''' For HID devices this and SerialNumber return the same oHIDList string.
    ''' </summary>
    Public ReadOnly Property USBSerialNumber(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                USBSerialNumber = oRI.Receiver(Index).USBSerialNumber
            Else
                USBSerialNumber = oHIDList(Index - iRICount)
            End If
        End Get
    End Property


    Public Function SetUserArea(ByVal Index As Integer, ByVal UserArea As String, ByVal Key As String) As Boolean
        If Index < iRICount Then
            SetUserArea = oRI.Receiver(Index).SetUserArea(UserArea)
        Else
            SetUserArea = oHID.SetUserArea(oHIDList(Index - iRICount), UserArea)
        End If
    End Function

    Public ReadOnly Property UserArea(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                UserArea = oRI.Receiver(Index).UserArea
            Else
                UserArea = oHID.GetUserArea(oHIDList(Index - iRICount))
            End If
        End Get
    End Property
    Public ReadOnly Property Type(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                Type = oRI.Receiver(Index).Type
            Else
                Type = oHID.GetType(oHIDList(Index - iRICount))
            End If
        End Get
    End Property
    ''' <summary>
    ''' Only devices whose type is RF report a version. Every other type string yields n/a, and both
    ''' back ends are checked the same way.
    ''' </summary>
    Public ReadOnly Property Version(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                If oRI.Receiver(Index).Type <> "RF" Then
                    Version = "n/a"
                Else
                    Version = oRI.Receiver(Index).Version
                End If
            Else
                If oHID.GetType(oHIDList(Index - iRICount)) <> "RF" Then
                    Version = "n/a"
                Else
                    Version = oHID.GetVersion(oHIDList(Index - iRICount))
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' Reads the same user area as UserArea, for both back ends.
    ''' </summary>
    Public ReadOnly Property KeypadEEUserArea(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                KeypadEEUserArea = oRI.Receiver(Index).UserArea
            Else
                KeypadEEUserArea = oHID.GetUserArea(oHIDList(Index - iRICount))
            End If
        End Get
    End Property
    ''' <summary>
    ''' The property is typed String, so HID devices give the text False after the Boolean is
    ''' converted.
    ''' </summary>
    Public ReadOnly Property LegacyDevice(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                LegacyDevice = oRI.Receiver(Index).IsLegacy
            Else
                LegacyDevice = False
            End If
        End Get
    End Property
    Public ReadOnly Property Description(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                Description = oRI.Receiver(Index).Description
            Else
                Description = oHID.GetType(oHIDList(Index - iRICount))
            End If
        End Get
    End Property
    ''' <summary>
    ''' Both branches return the same fixed text. ManufacturerID and ProductID likewise return an
    ''' empty string for any index.
    ''' </summary>
    Public ReadOnly Property Manufacturer(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                Manufacturer = "Example Devices Inc."
            Else
                Manufacturer = "Example Devices Inc."
            End If
        End Get
    End Property
    Public ReadOnly Property ManufacturerID(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                ManufacturerID = ""
            Else
                ManufacturerID = ""
            End If
        End Get
    End Property
    Public ReadOnly Property ProductID(ByVal Index As Integer) As String
        Get
            If Index < iRICount Then
                ProductID = ""
            Else
                ProductID = ""
            End If
        End Get
    End Property
    Public Property AcceptKeypadUserData() As Boolean
        Get
            AcceptKeypadUserData = bAcceptKeypadUserData
        End Get
        Set(ByVal value As Boolean)
            bAcceptKeypadUserData = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the indexed members, this reads ReceiverCount live instead of the iRICount cached by
    ''' Enumerate. It counts only HID devices when no GarmeNexs object exists.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            If oRI Is Nothing Then
                Count = oHIDList.Count
            Else
                Count = oRI.ReceiverCount + oHIDList.Count
            End If
        End Get
    End Property
#End Region
#Region "Public Routines"
    ''' <summary>
    ''' Cached settings are copied onto each back end before its polling starts, so changes made
    ''' after this call reach devices only on the next start. The function returns True whenever it
    ''' completes and reports no per-device failure.
    ''' </summary>
    Public Function StartPolling(ByVal oMode As GarmeNexs.ReceiverModes) As Boolean
        If Not oRI Is Nothing Then
            oRI.AdvReceiveMode = iAdvancedReceiveMode
            oRI.bAllowDuplicates = bAllowDuplicates
            oRI.bZeroBased = bZeroBased
            oRI._ReceiveMode = iReceiveMode
            oRI.StartPolling()
        End If
        For Each s As String In oHIDList
            oHID.SetReceiveMode(s, iReceiveMode)
            oHID.SetAdvReceiveMode(s, iAdvancedReceiveMode)
            oHID.SetAllowDuplicates(s, bAllowDuplicates)
            oHID.SetZeroBased(s, bZeroBased)
            oHID.StartPolling(s)
        Next s
        StartPolling = True
    End Function
    ''' <summary>
    ''' Follows the same order as StartPolling. The valid characters go to GarmeNexs as a string and
    ''' to each HID device as the array. The HID loop here sends no receive mode, so each device
    ''' keeps the one it had.
    ''' </summary>
    Public Function StartCorrectPoll(ByVal oValid() As Char) As Boolean
        If Not oRI Is Nothing Then
            oRI.AdvReceiveMode = iAdvancedReceiveMode
            oRI.bAllowDuplicates = bAllowDuplicates
            oRI.bZeroBased = bZeroBased
            oRI._ReceiveMode = iReceiveMode
            oRI.StartCorrectPolling(New String(oValid))
        End If
        For Each s As String In oHIDList
            oHID.SetAdvReceiveMode(s, iAdvancedReceiveMode)
            oHID.SetAllowDuplicates(s, bAllowDuplicates)
            oHID.SetZeroBased(s, bZeroBased)
            oHID.StartCorrectPolling(oValid, s)
        Next s
        StartCorrectPoll = True
    End Function
    Public Sub EndPolling()
        If Not oRI Is Nothing Then
            oRI.EndPolling()
        End If
        For Each s As String In oHIDList
            oHID.StopPolling(s)
        Next s
    End Sub
    ''' <summary>
    ''' GarmeNexs has one stop call for both polling kinds, while HID devices get the stop call
    ''' specific to correct polling.
    ''' </summary>
    Public Sub EndCorrectPoll()
        If Not oRI Is Nothing Then
            oRI.EndPolling()
        End If
        For Each s As String In oHIDList
            oHID.EndCorrectPolling(s)
        Next s
    End Sub
    ''' <summary>
    ''' Returns the total device count and rebuilds the index map. Example: one GarmeNexs receiver
    ''' and three HID ports, of which two connect, gives 3, with the HID devices at indices 1 and 2.
    ''' </summary>
    Public Function Enumerate() As Integer
        Dim iSize As Integer
        Dim sPort As String
        Dim X As Integer
        Try
            If oRI Is Nothing Then
                ' A failing GarmeNexs constructor leaves oRI Nothing and iRICount 0. If only
                ' Initialize throws, oRI stays set and its receiver count is still used.
                Try
                    oRI = New GarmeNexs
                    oRI.Initialize()
                Catch ex As Exception
                End Try
            Else
                oRI.Refresh()
            End If
            If Not oRI Is Nothing Then
                iRICount = oRI.ReceiverCount
            Else
                iRICount = 0
            End If
        Catch ex As Exception
            ' If Refresh or ReceiverCount throws, the GarmeNexs object is dropped entirely. Later
            ' calls then treat it as absent, and the next Enumerate creates a new one.
            oRI = Nothing
            iRICount = 0
        End Try

        ' The list is rebuilt from scratch, so HID indices can shift between calls. Only ports
        ' whose ConnectToHID returns 0 are kept.
        oHIDList.Clear()
        iSize = oHID.Enumerate
        For X = 0 To iSize - 1
            sPort = oHID.AvailableDevices(X)
            If oHID.ConnectToHID(sPort) = 0 Then
                oHIDList.Add(sPort)
            End If
        Next X
        Enumerate = oHIDList.Count + iRICount
    End Function

    ''' <summary>
    ''' sKey is only stored. The HID back end is initialized in both branches, and the character
    ''' maps for the chosen language are set afterwards. When a GarmeNexs object exists, the two
    ''' initialization results are combined with And before conversion to Boolean.
    ''' </summary>
    Public Function Initialize(ByVal sKey As String, ByVal Language As String) As Boolean
        sRIKey = sKey
        If oRI Is Nothing Then
            Initialize = CBool(oHID.Initialize("85EE46D056C2"))
        Else
            Initialize = CBool(CInt(oRI.Initialize) And oHID.Initialize("85EE46D056C2"))
        End If
        oHID.SetCharacterMaps(Common.GetXRMap(Language), Common.caNXTMap)
    End Function

    ''' <summary>
    ''' Each back end is created in its own Try, so a failure leaves only that field Nothing. The
    ''' Nothing checks on oRI in Count, the polling routines and Close rely on this.
    ''' </summary>
    Public Sub New()
        ' Setup the character mapping arrays
        Common.BuildCharacterMappings()
        Try
            oRI = New GarmeNexs
        Catch ex As Exception

        End Try
        Try
            oHID = New TurningHID.HIDDevice
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Releases both back ends and skips either one whose creation failed in New.
    ''' </summary>
    Public Sub Close()
        If Not oRI Is Nothing Then
            oRI.Close()
        End If
        If Not oHID Is Nothing Then
            oHID.Clear()
        End If
    End Sub
    Public Sub Dispose()
        If Not oRI Is Nothing Then
            oRI.Close()
        End If
        If Not oHID Is Nothing Then
            oHID.Clear()
        End If
    End Sub
#End Region
#End Region
#Region "HID Form"
    ''' <summary>
    ''' Every forwarded event waits on oLock, a semaphore with one slot, so at most one subscriber
    ''' call from either back end runs at a time. A semaphore is not reentrant, so a subscriber must
    ''' not wait on oLock on the same thread. Holding oLock from outside pauses delivery. GarmeNexs
    ''' feedback is raised as QuestionData.
    ''' </summary>
    Private Sub oRI_Feedback(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Feedback As String) Handles oRI.Feedback
        oLock.WaitOne()
        RaiseEvent QuestionData(Nothing, New TTDeviceDataArgs(ReceiverID, DeviceID, Feedback))
        oLock.Release()
    End Sub

    Private Sub oRI_MultiDigitResponse(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String) Handles oRI.MultiDigitResponse
        oLock.WaitOne()
        RaiseEvent MultiDigitData(Nothing, New TTDeviceDataArgs(ReceiverID, DeviceId, Response))
        oLock.Release()
    End Sub

    Private Sub oRI_PresentationData(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Command As String) Handles oRI.PresentationData
        oLock.WaitOne()
        RaiseEvent PresentationData(Nothing, New TTDeviceDataArgs(ReceiverID, DeviceId, Command))
        oLock.Release()
    End Sub


    ''' <summary>
    ''' The mode is queried through the GarmeNexs default property. Alpha is checked first, then
    ''' multi-digit, and plain Response is raised only if neither holds.
    ''' </summary>
    Private Sub oRI_Response(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String) Handles oRI.Response
        oLock.WaitOne()
        If oRI(GarmeNexs.ReceiverModes.AlphaData) Then
            RaiseEvent AlphaData(Nothing, New TTDeviceDataArgs(ReceiverID, DeviceId, Response))
        Else
            If oRI(GarmeNexs.ReceiverModes.MultiDigitData) Then
                RaiseEvent MultiDigitData(Nothing, New TTDeviceDataArgs(ReceiverID, DeviceId, Response))
            Else
                RaiseEvent Response(Nothing, New TTDeviceDataArgs(ReceiverID, DeviceId, Response))
            End If
        End If
        oLock.Release()
    End Sub

    ''' <summary>
    ''' First name, last name and info are joined with tabs into one Response of three fields, the
    ''' same layout the HID UserData and IDData handlers build. The five-argument constructor keeps
    ''' the text untrimmed.
    ''' </summary>
    Private Sub oRI_UserData(ByVal ReceiverID As String, ByVal Deviceid As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String) Handles oRI.UserData
        oLock.WaitOne()
        RaiseEvent UserData(Nothing, New TTDeviceDataArgs(ReceiverID, Deviceid, "", FName & vbTab & LName & vbTab & UserInfo, 0))
        oLock.Release()
    End Sub
#End Region
#Region "Wired Form"
    Private Sub oHID_AlphaData(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.AlphaData
        ' Determine if this is a multi-digit alpha 
        ' or if this is a straight alpha response
        oLock.WaitOne()
        ' Routing depends on the shared iAdvancedReceiveMode. Example: 109 gives MultiDigitData.
        ' 143 (SingleAlpha) And 137 equals 137, so the SingleAlpha test is what keeps it as
        ' AlphaData. 97 (Alpha) And 109 is 97 and 97 And 137 is 1, so Alpha falls through to
        ' AlphaData.
        If (iAdvancedReceiveMode And AdvancedReceiverModes.MultRespNumeric) = AdvancedReceiverModes.MultRespNumeric Then
            RaiseEvent MultiDigitData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, e.Response))
        ElseIf (iAdvancedReceiveMode And AdvancedReceiverModes.MultRespAlpha) = AdvancedReceiverModes.MultRespAlpha AndAlso iAdvancedReceiveMode <> AdvancedReceiverModes.SingleAlpha Then
            RaiseEvent MultiDigitData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, e.Response))
        Else
            RaiseEvent AlphaData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, e.Response))
        End If
        oLock.Release()
    End Sub

    Private Sub oHID_HeartBeat(ByVal ErrorCode As String, ByVal SerialNumber As String) Handles oHID.HeartBeat
        ' Make it do nothing until XR2000 is released
    End Sub
    Private Sub oHID_IDData(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.IDData
        oLock.WaitOne()
        ' The ID goes into the third field behind two empty ones, matching the first name, last
        ' name and info layout of UserData.
        RaiseEvent UserData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, "", vbTab & vbTab & e.Response, 0))
        oLock.Release()
    End Sub
    Private Sub oHID_MultiDigitData(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.MultiDigitData
        oLock.WaitOne()
        RaiseEvent MultiDigitData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, e.Response))
        oLock.Release()
    End Sub
    Private Sub oHID_MultiDigitTestData(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.MultiDigitTestData
        oLock.WaitOne()
        ' Test events carry the control number as ControlCode, leave Response empty, and pass the
        ' device status through.
        RaiseEvent MultiDigitTestData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, e.ControlNumber, "", e.Status))
        oLock.Release()
    End Sub


    Private Sub oHID_PresentationData(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.PresentationData
        oLock.WaitOne()
        RaiseEvent PresentationData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, e.Response))
        oLock.Release()
    End Sub

    Private Sub oHID_QuestionData(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.QuestionData
        oLock.WaitOne()
        RaiseEvent QuestionData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, Trim(e.Response)))
        oLock.Release()
    End Sub

    Private Sub oHID_Response(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.Response
        oLock.WaitOne()
        RaiseEvent Response(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, e.Response))
        oLock.Release()
    End Sub

    Private Sub oHID_SingleDigitTestData(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.SingleDigitTestData
        oLock.WaitOne()
        RaiseEvent SingleDigitTestData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, e.ControlNumber, "", e.Status))
        oLock.Release()
    End Sub

    Private Sub oHID_UserData(ByVal sender As System.Object, ByVal e As TurningHID.HIDResponseEventArgs) Handles oHID.UserData
        oLock.WaitOne()
        ' Missing parts are padded as empty, so Response may hold fewer than two tabs. Parts
        ' after the third are dropped.
        Dim s() As String = Split(e.Response, vbTab)
        ' Example: A tab B splits into two parts, and the new upper bound Max(2, 1) = 2 adds a
        ' third part that is Nothing and concatenates as empty. With four parts the upper bound
        ' stays 3 and the fourth part is never read.
        ReDim Preserve s(Math.Max(2, s.Length - 1))
        RaiseEvent UserData(sender, New TTDeviceDataArgs(e.SerialNumber, e.DeviceId, "", s(0) & vbTab & s(1) & vbTab & s(2), 0))
        oLock.Release()
    End Sub
#End Region
#Region "Support Classes"
    ''' <summary>
    ''' Payload shared by every event. The three-argument constructor trims Data and leaves
    ''' ControlCode Nothing and Status 0. The five-argument constructor stores all values as given.
    ''' </summary>
    Public Class TTDeviceDataArgs
        Public SerialNumber As String
        Public DeviceID As String
        Public ControlCode As String
        Public Response As String
        Public Status As Integer

        Public Sub New(ByVal SN As String, ByVal ID As String, ByVal Data As String)
            SerialNumber = SN
            DeviceID = ID
            Response = Trim(Data)
        End Sub
        Public Sub New(ByVal SN As String, ByVal ID As String, ByVal CC As String, ByVal Data As String, ByVal iStatus As Integer)
            SerialNumber = SN
            DeviceID = ID
            Response = Data
            Status = iStatus
            ControlCode = CC
        End Sub
    End Class
    ''' <summary>
    ''' oHID_AlphaData tests these values as bitmasks, so a value that contains all the bits of
    ''' 109 or 137 is routed like those modes, except SingleAlpha.
    ''' </summary>
    Public Enum AdvancedReceiverModes As Integer
        None = 0
        Alpha = 97
        MultRespNumeric = 109
        Numeric = 120
        Fraction = 121
        Equation = 133
        Essay = 134
        MultRespAlpha = 137
        TrueFalse = 140
        SingleNumeric = 142
        SingleAlpha = 143
        StudentID = 144
    End Enum
#End Region
End Class
