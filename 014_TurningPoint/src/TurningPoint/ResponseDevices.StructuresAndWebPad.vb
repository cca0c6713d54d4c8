Option Explicit On

Namespace TurningPoint
Partial Public Class ResponseDevices
    Public m_oWebvPadList As List(Of String)

    Public Structure RDSettings
        Public HostCompNameIP As String
        Public PortNumber As String
        Public ForceChannelChange As Boolean
        Public RecvChannel() As String
        Public RecvCapacity() As Integer
        Public RecvVersion() As String
        Public RecvSerial As List(Of String)
        Public vPadPortNum As String
        Public vPadEnabled As Boolean
        Public RPMonitorPortNum As String
        Public RPMonitorEnabled As Boolean
        Public ExpectedDevices As Integer
        Public EnforceParticipantList As Boolean
        Public EnableiPhonePresenter As Boolean
        Public iPhonePresenterPort As Integer
        Public BonjourName As String
        Public EnableRPMonitor As Boolean
        Public iRPMonitorPort As Integer
        Public Capacity As Integer

        Public LabEnabled As Boolean
        Public SecurevPad As Boolean
        Public RecvType() As String
        Public WebPadEnabled As Boolean
        Public WebPadURL As String
        Public AlwaysShowLoginInfo As Boolean
        Public WebPadUsername, WebPadPassword As String
        Public WebPadSessionName As String
        Public WebPadAccessCode As String
        Public DontAllowGuests As Boolean
        Public GuestAccounts As GuestAccountType
        Public LowBandwidthMode As Boolean
        Public EventUser As Boolean
        Public SMTPClient As String
        Public AgreedUsers As String
        Public InvalidResponseNotification As Boolean
        Public CustomKey1 As String
        Public CustomKey2 As String
        Public CustomKey3 As String
        Public PresenterCardID As String

        Public m_ProxyInfo As WebPadHost.ProxyInfo

        Public Sub Initialize()
            Dim intIndex As Integer
            ReDim RecvChannel(9)
            ReDim RecvType(9)
            ReDim RecvCapacity(9)
            ReDim RecvVersion(9)
            For intIndex = 0 To 9
                RecvChannel(intIndex) = CStr(21 + (intIndex * 5))
            Next intIndex
            RecvSerial = New List(Of String)
            Capacity = 5                                'defaults to 5 devices per channel

            LabEnabled = False
            SecurevPad = True
            WebPadEnabled = False
            WebPadURL = "www.webresponses.example"
            AlwaysShowLoginInfo = False
            EnableiPhonePresenter = False               'disabled
            iPhonePresenterPort = 6090                  'port 6090
            BonjourName = Environment.UserName    'register server on Bonjour network using the current session's user name
            EnableRPMonitor = False                     'disabled
            iRPMonitorPort = 2010                       'port 2010
            WebPadPassword = ""
            WebPadSessionName = ""

            ExpectedDevices = 30
            SMTPClient = ""
            AgreedUsers = ""
            InvalidResponseNotification = False

            vPadPortNum = "1025"
            RPMonitorPortNum = "2010"
            GuestAccounts = GuestAccountType.NoSelection

            m_ProxyInfo = New WebPadHost.ProxyInfo
            PresenterCardID = DISPLAYTEXT("PCCard-None")
            CustomKey1 = "repoll"
            CustomKey2 = "showtimer"
            CustomKey3 = "showresponsegrid"
        End Sub

    End Structure

#Region "RPMonitor"
    Public Structure RPMonitorData
        Public Data As String
        Public Index As String
        Public Sub New(ByVal Text As String, ByVal ConnectionID As Integer)
            Data = Text
            Index = ConnectionID
        End Sub
    End Structure

    Public Structure RPMonitorInfo
        Public DeviceID As String
        Public Socket As String
        Public Sub New(ByVal DevID As String, ByVal Sckt As String)
            DeviceID = DevID
            Socket = Sckt
        End Sub
    End Structure

    Public Structure RPMonitorInfoList
        Private DeviceIDs As List(Of String)
        Private Sockets As List(Of Integer)

        Public Sub Add(ByVal DeviceID As String, ByVal Socket As Integer)
            Dim Index As Integer
            If DeviceIDs.Contains(UCase(DeviceID)) Then
                Index = DeviceIDs.IndexOf(UCase(DeviceID))
                DeviceIDs.RemoveAt(Index)
                Sockets.RemoveAt(Index)
            End If
            If Sockets.Contains(Socket) Then
                Index = Sockets.IndexOf(Socket)
                DeviceIDs.RemoveAt(Index)
                Sockets.RemoveAt(Index)
            End If
            DeviceIDs.Add(UCase(DeviceID))
            Sockets.Add(Socket)
        End Sub

        Public Sub RemoveBySocket(ByVal Socket As Integer)
            If Sockets.Contains(Socket) Then
                Dim Index As Integer = Sockets.IndexOf(Socket)
                DeviceIDs.RemoveAt(Index)
                Sockets.RemoveAt(Index)
            End If
        End Sub

        Default Public ReadOnly Property Value(ByVal Index As Integer) As RPMonitorInfo
            Get
                If Sockets.Contains(Index) = True Then
                    Dim tmpIndex As Integer = Sockets.IndexOf(Index)
                    Return New RPMonitorInfo(DeviceIDs(tmpIndex), Sockets(tmpIndex))
                Else
                    Return New RPMonitorInfo()
                End If
            End Get
        End Property

        Default Public ReadOnly Property Value(ByVal DeviceID As String) As RPMonitorInfo
            Get
                If DeviceIDs.Contains(UCase(DeviceID)) Then
                    Dim tmpIndex As Integer = DeviceIDs.IndexOf(UCase(DeviceID))
                    Return New RPMonitorInfo(DeviceIDs(tmpIndex), Sockets(tmpIndex))
                Else
                    Return New RPMonitorInfo()
                End If
            End Get
        End Property

        Public Function Contains(ByVal DeviceID As String) As Boolean
            Return DeviceIDs.Contains(UCase(DeviceID))
        End Function

        Public Function Contains(ByVal Index As Integer) As Boolean
            Return Sockets.Contains(Index)
        End Function

        Public Sub Initialize()
            DeviceIDs = New List(Of String)
            Sockets = New List(Of Integer)
        End Sub

        Public Sub Clear()
            DeviceIDs.Clear()
            Sockets.Clear()
        End Sub
    End Structure
#End Region

#Region "vPads"
    Public Structure vPadData
        Public Data As String
        Public Index As Integer
        Public Sub New(ByVal Text As String, ByVal ConnectionID As Integer)
            Data = Text
            Index = ConnectionID
        End Sub
    End Structure

    Public Structure vPadInfo
        Public DeviceID As String
        Public Socket As String
        Public Sub New(ByVal DevID As String, ByVal Sckt As String)
            DeviceID = DevID
            Socket = Sckt
        End Sub
    End Structure

    Public Structure vPadInfoList
        Private DeviceIDs As List(Of String)
        Private Sockets As List(Of Integer)

        Public Sub Add(ByVal DeviceID As String, ByVal Socket As Integer)
            Dim Index As Integer
            If DeviceIDs.Contains(UCase(DeviceID)) Then
                Index = DeviceIDs.IndexOf(UCase(DeviceID))
                DeviceIDs.RemoveAt(Index)
                Sockets.RemoveAt(Index)
            End If
            If Sockets.Contains(Socket) Then
                Index = Sockets.IndexOf(Socket)
                DeviceIDs.RemoveAt(Index)
                Sockets.RemoveAt(Index)
            End If
            DeviceIDs.Add(UCase(DeviceID))
            Sockets.Add(Socket)
        End Sub

        Public Sub RemoveBySocket(ByVal Socket As Integer)
            If Sockets.Contains(Socket) Then
                Dim Index As Integer = Sockets.IndexOf(Socket)
                DeviceIDs.RemoveAt(Index)
                Sockets.RemoveAt(Index)
            End If
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As vPadInfo
            Get
                If Sockets.Contains(Index) = True Then
                    Dim tmpIndex As Integer = Sockets.IndexOf(Index)
                    Return New vPadInfo(DeviceIDs(tmpIndex), Sockets(tmpIndex))
                Else
                    Return New vPadInfo()
                End If
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal DeviceID As String) As vPadInfo
            Get
                If DeviceIDs.Contains(UCase(DeviceID)) Then
                    Dim tmpIndex As Integer = DeviceIDs.IndexOf(UCase(DeviceID))
                    Return New vPadInfo(DeviceIDs(tmpIndex), Sockets(tmpIndex))
                Else
                    Return New vPadInfo()
                End If
            End Get
        End Property

        Public Function Contains(ByVal DeviceID As String) As Boolean
            Return DeviceIDs.Contains(UCase(DeviceID))
        End Function

        Public Function Contains(ByVal Index As Integer) As Boolean
            Return Sockets.Contains(Index)
        End Function

        Public Sub Initialize()
            DeviceIDs = New List(Of String)
            Sockets = New List(Of Integer)
        End Sub

        Public Sub Clear()
            DeviceIDs.Clear()
            Sockets.Clear()
        End Sub
    End Structure
#End Region

    Public Structure NewPollItem
        Public DeviceID As String
        Public Channel As String
        Public Response As String
        Public Icon As String

        ''' <summary>
        ''' Creates a new instance of the NewPollItem structure
        ''' </summary>
        ''' <param name="DeviceIDVal">The ID of the polling device</param>
        ''' <param name="ChannelVal">The channel the device is  using</param>
        ''' <param name="ResponseVal">The device's response text</param>
        ''' <param name="IconVal">The device's response icon</param>
        Public Sub New(ByVal DeviceIDVal As String, ByVal ChannelVal As String, _
                       ByVal ResponseVal As String, ByVal IconVal As String)
            DeviceID = DeviceIDVal
            Channel = ChannelVal
            Response = ResponseVal
            Icon = IconVal
        End Sub
    End Structure

    Public Structure DeviceInfo
#Region "Variables"
        Private _ID As String
        Private _LastResponse As String
        Private _AllResponses() As String
        Private _UserFields() As String
        Private _WagerQuesIndex As Integer
        Private _Time As Long
        Private _AllTimes() As Long
        Private _Points As Double
        Private _AllPoints() As Double
        'Wagers are per device
        Private _Wager As Double
        Private _TotalPoints As Double
        Private _TotalTime As Long
        Private _Correct As Boolean
        Private _HasPendingWager As Boolean
        Private _AllCorrect() As Boolean
        Private _IsDirty As Boolean
#End Region

#Region "Constructors"
        Public Sub New(ByVal ID As String, ByVal Response As String, _
                      ByVal Time As Long, ByVal Points As Double, _
                      ByVal Correct As Boolean, ByVal QuestionCount As Integer, _
                      Optional ByVal IsWager As Boolean = False, _
                       Optional ByVal Incorrect As Boolean = False)
            _WagerQuesIndex = -1
            SetValues(ID, Response, Time, Points, Correct, QuestionCount, IsWager, Incorrect)
            _IsDirty = True
        End Sub
#End Region

#Region "Class Methods"
        Public Sub SetValues(ByVal ID As String, ByVal Response As String, _
                        ByVal Time As Long, ByVal Points As Double, _
                        ByVal Correct As Boolean, ByVal QuestionCount As Integer, _
                        Optional ByVal IsWager As Boolean = False, _
                         Optional ByVal Incorrect As Boolean = False)
            _ID = ID
            If QuestionCount > -1 Then
                If _AllPoints Is Nothing Then
                    ReDim Preserve _AllPoints(QuestionCount + 10)
                    ReDim Preserve _AllResponses(QuestionCount + 10)
                    ReDim Preserve _AllTimes(QuestionCount + 10)
                    ReDim Preserve _AllCorrect(QuestionCount + 10)
                Else
                    'expand arrays if need be:
                    If QuestionCount >= _AllPoints.Length Then
                        ReDim Preserve _AllPoints(QuestionCount + 10)
                        ReDim Preserve _AllResponses(QuestionCount + 10)
                        ReDim Preserve _AllTimes(QuestionCount + 10)
                        ReDim Preserve _AllCorrect(QuestionCount + 10)
                    End If
                End If

                'if this is a wager, clear the index
                If IsWager Then
                    _WagerQuesIndex = -1
                End If
                'remove correct q points
                If _AllPoints IsNot Nothing Then
                    _TotalPoints -= _AllPoints(QuestionCount)
                End If

                'check if wager active
                If _HasPendingWager AndAlso Not IsWager Then
                    'make sure index is set
                    If _WagerQuesIndex < 0 Then
                        _WagerQuesIndex = QuestionCount
                    Else
                        If _WagerQuesIndex = QuestionCount Then
                            'fine, keep index
                        Else
                            _WagerQuesIndex = -1
                            _HasPendingWager = False
                        End If
                    End If
                    'wager is 1 point, or wagered amount, plus correct answer points
                    If HasPendingWager Then
                        If Correct Then
                            If _TotalPoints > 0 Then
                                _Points = (_TotalPoints * Val(_Wager)) + Points
                            Else
                                _Points = Points
                            End If
                        ElseIf Incorrect Then
                            If _TotalPoints > 0 Then
                                _Points = (-(_TotalPoints * Val(_Wager))) + Points
                            Else
                                _Points = Points
                            End If
                        Else
                            _Points = Points
                        End If
                    Else
                        _Points = Points
                    End If
                Else
                    'proceed normally
                    _Points = Points
                End If
                'now add total points back
                _TotalPoints += _Points

                If IsWager AndAlso IsNumeric(Response) Then
                    _HasPendingWager = True
                    If m_oResponseDevices.ZeroBased Then
                        If Response = "0" Then 'can't wager on 0 answer.
                            _Wager = 0
                        Else
                            _Wager = CDbl(Response) * 0.25
                        End If
                    Else
                        _Wager = (CDbl(Response) - 1) * 0.25
                    End If
                Else
                    If Not HasPendingWager Then
                        _Wager = 0
                    End If
                End If
                _Time = Time
                _Correct = Correct
                _LastResponse = Response

                _AllPoints(QuestionCount) = _Points
                _AllResponses(QuestionCount) = _LastResponse
                _AllTimes(QuestionCount) = _Time
                _AllCorrect(QuestionCount) = _Correct

                _TotalTime = 0
                For i As Integer = 0 To _AllTimes.Length - 1
                    _TotalTime += (_AllTimes(i) / 10000000000)
                Next
            End If
        End Sub

        Public Sub ClearWager()
            _Wager = 0
            _HasPendingWager = False
        End Sub

        Public Sub SetUserFields(ByVal Values() As String)
            _IsDirty = True
            _UserFields = Values
        End Sub

        Public Sub SetDeviceID(ByVal DevID As String)
            _ID = DevID
        End Sub

        Public Sub SetUserField(ByVal Index As Integer, ByVal Value As String)
            If _UserFields Is Nothing Then
                ReDim _UserFields(Index)
            ElseIf Index >= _UserFields.Length Then
                ReDim Preserve _UserFields(Index)
            End If
            If Index < _UserFields.Length Then
                _UserFields(Index) = Value
                _IsDirty = True
            End If
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property AllCorrect() As Boolean()
            Get
                Return _AllCorrect
            End Get
        End Property

        Public ReadOnly Property Wager() As Double
            Get
                Return _Wager
            End Get
        End Property

        Public ReadOnly Property HasPendingWager() As Boolean
            Get
                Return _HasPendingWager
            End Get
        End Property

        Public ReadOnly Property ID() As String
            Get
                Return _ID
            End Get
        End Property

        Public ReadOnly Property LastResponse() As String
            Get
                Return _LastResponse
            End Get
        End Property

        Public ReadOnly Property AllResponses() As String()
            Get
                Return _AllResponses
            End Get
        End Property

        Public ReadOnly Property Points() As Double
            Get
                Return _Points
            End Get
        End Property

        Public ReadOnly Property AllPoints() As Double()
            Get
                Return _AllPoints
            End Get
        End Property

        Public ReadOnly Property AllTimes() As Long()
            Get
                Return _AllTimes
            End Get
        End Property

        Public ReadOnly Property TotalPoints() As Double
            Get
                Return _TotalPoints
            End Get
        End Property

        Public ReadOnly Property TotalTime() As Long
            Get
                Return _TotalTime
            End Get
        End Property

        Public ReadOnly Property Time() As Long
            Get
                Return _Time
            End Get
        End Property

        Public ReadOnly Property UserFields() As String()
            Get
                Return _UserFields
            End Get
        End Property

        Public ReadOnly Property TotalCorrect() As Integer
            Get
                Dim i, tmpCorrect As Integer
                If _AllCorrect IsNot Nothing Then
                    For i = 0 To _AllCorrect.Length - 1
                        If _AllCorrect(i) = True Then
                            tmpCorrect += 1
                        End If
                    Next
                End If
                Return tmpCorrect
            End Get
        End Property

        Public ReadOnly Property Correct() As Boolean
            Get
                Return _Correct
            End Get
        End Property

        Public ReadOnly Property IsDirty() As Boolean
            Get
                Return _IsDirty
            End Get
        End Property

        Public Sub IsClean()
            _IsDirty = False
        End Sub

        Public Sub Clear()
            _LastResponse = ""
            _Time = 0
            _Points = 0
        End Sub
#End Region
    End Structure

    Partial Public Structure DeviceList
        Public DeviceIDs As LookupList
        Public UnlicensedDeviceIDs As List(Of String)
        Private _ResponseType As ResponseType
        Private _ResponseCount As Integer

        Public DeviceInfoList As List(Of DeviceInfo)
        Public ReadOnly Property Initialized() As Boolean
            Get
                Return _Initialized
            End Get
        End Property
        Private _Initialized As Boolean
        Private _QuestionCount As Integer
        Private _HasResponses As Boolean        'indicates whether the list has responses
    End Structure

#Region "Events"
#End Region

#Region "Functions"
    Private Function CheckKeywords(ByRef Keywords() As String, ByVal Value As String) As Boolean
        Dim i As Integer
        For i = 0 To UBound(Keywords)
            If Trim(Value.ToUpper) = Trim(Keywords(i).ToUpper) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub Send(ByVal CID As Integer, ByVal Data As String, Optional ByVal ForceOpen As Boolean = False)
        Dim intIndex As Integer
        'check if securing
        If ForceOpen = False AndAlso m_oRDSettings.SecurevPad Then
            Data = "vp2SECURE_|" & DES.Encrypt(Now.Ticks.ToString & kVPadCommandDelimiter & Data) & kVPadCommandDelimiter
        End If
        If CID = -1 Then
            For intIndex = 1 To m_ovPadHost.ConnectionCount
                If m_ovPadHost.Connected(intIndex) Then
                    m_ovPadHost.Send(intIndex, System.Text.Encoding.UTF8.GetBytes(Data))
                End If
            Next
        Else
            m_ovPadHost.Send(CID, System.Text.Encoding.UTF8.GetBytes(Data))
        End If
    End Sub

    Private Sub m_oWebPadHost_UserData(ByVal DeviceID As String, ByVal FirstName As String, _
                                       ByVal LastName As String, ByVal UserID As String) Handles m_oWebPadHost.UserData
        Dim strDeviceID As String = LTrimZeros(DeviceID).ToUpper()
        If Me.m_oWebvPadList.Contains(strDeviceID) = False Then Exit Sub
        Dim param(3) As String
        param(0) = DeviceID
        param(1) = FirstName
        param(2) = LastName
        param(3) = UserID
        DeviceData.SetUserFields(strDeviceID, param)
    End Sub

    Private Sub m_oWebPadHost_NewDevice(ByVal DeviceID As String, ByVal Licensed As Boolean, ByVal FirstName As String, ByVal LastName As String, ByVal UserData As String) Handles m_oWebPadHost.NewDevice

        Dim strDeviceID As String = LTrimZeros(DeviceID).ToUpper()
        If m_ovPads.Contains(strDeviceID) = True Then
            m_oWebPadHost.RejectDevice(DeviceID, DISPLAYTEXT("Setup-DuplicateID"))
            Exit Sub
        ElseIf DeviceData.DeviceIDs.Contains(strDeviceID) = True Then
            m_oWebPadHost.AcceptDevice(DeviceID)
            If m_oWebvPadList.Contains(strDeviceID) = False Then
                m_oWebvPadList.Add(strDeviceID)
            End If
        Else
            If m_oRDSettings.EnforceParticipantList = True AndAlso _
               m_oToolBarMenus.ParticipantsIndex > 2 Then
                If m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(strDeviceID) = True Then
                    If m_oWebvPadList.Contains(strDeviceID) = False Then
                        m_oWebvPadList.Add(strDeviceID)
                    End If
                    m_oWebPadHost.AcceptDevice(DeviceID)
                Else
                    m_oWebPadHost.RejectDevice(DeviceID, DISPLAYTEXT("Setup-IDNotFound"))
                    Exit Sub
                End If
            Else
                If m_oWebvPadList.Contains(strDeviceID) = False Then
                    m_oWebvPadList.Add(strDeviceID)
                End If
                m_oWebPadHost.AcceptDevice(DeviceID)
            End If
        End If
        Dim param(3) As String
        param(0) = DeviceID
        param(1) = FirstName
        param(2) = LastName
        DeviceData.SetUserFields(strDeviceID, param)
    End Sub

    Private Sub m_oWebPadHost_NewQuestion(ByVal DeviceID As String, ByVal Question As String) Handles m_oWebPadHost.NewQuestion
        If _Test Then
            'pass the data off to the parent control (to duplicate program flow)
            _NewPollItems.Add(New NewPollItem(DeviceID, "ResponseWare", Question, "0"))
            Exit Sub
        ElseIf m_oSettings.PresentationSettings.AllowUserFeedback Then
            'pass the question comment on under the sender's ID, or the anonymous label
            Dim sSender, sQuestion As String
            DeviceData.ResponseType = ResponseType.QuestionComment
            Dim strDeviceID As String = LTrimZeros(DeviceID).ToUpper
            If m_oToolBarMenus.ParticipantsIndex = 1 Then
                sSender = DISPLAYTEXT("Settings-Anonymous")
            Else
                sSender = strDeviceID
            End If
            sQuestion = Question
            If DeviceData.DeviceIDs.Contains(strDeviceID) = False Then
                DeviceData.SetDeviceInfo(strDeviceID, "", 0, 0, False, -1)

            End If
            RaiseEvent NewQuestionComment(sSender, sQuestion)
        End If
    End Sub

    Private Sub m_oWebPadHost_NewResponse(ByVal DeviceID As String, ByVal Response As String, ByVal Time As Date) Handles m_oWebPadHost.NewResponse
        Dim sReversed As String
        Dim iAnswer As Integer
        Dim intIndex As Integer
        Dim strResponse As String

        If _Test Then
            'pass the data off to the parent control (to duplicate program flow)
            _NewPollItems.Add(New NewPollItem(DeviceID, "ResponseWare", Response, "0"))
            Exit Sub
        End If
        If _Registration = True Then
            If m_oRegistrationForm Is Nothing = False Then
                m_oRegistrationForm.Response(DeviceID, Response)
            End If
            Exit Sub
        ElseIf m_oCurrentShowSlide Is Nothing Then
            'if not open for polling just exit.
            Exit Sub
        End If
        'only allow responses from those on list if list allowed
        If m_oToolBarMenus.ParticipantsIndex > 2 And m_oRDSettings.EnforceParticipantList Then
            If Not m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(LTrimZeros(DeviceID)) Then
                'only allow responses from those in list
                Exit Sub
            End If
        End If

        If _PollMode = PollingMode.pmMulti Then
            If Response.Length > 0 Then
                If DeviceID.Length < 7 Then 'Multi-polling not available for RP3
                    iAnswer = 0
                    sReversed = StrReverse(Response.Trim) & IIf(DeviceData.DeviceIDs.Contains(DeviceID), DeviceData.GetDeviceInfo(DeviceID).LastResponse, "")
                    For intIndex = 1 To Len(sReversed)
                        If IsNumeric(Mid(sReversed, intIndex, 1)) Then
                            iAnswer = Val(Mid(sReversed, intIndex, 1))
                            'for Sankey, keypad 0 = answer 10
                            If iAnswer = 0 And _ZeroBased = False Then
                                iAnswer = 10
                            End If
                            If (_ZeroBased = False And iAnswer >= _LowAnswerNumber And iAnswer <= _HighAnswerNumber) Or _
                                (_ZeroBased = True And iAnswer >= _LowAnswerNumber - 1 And iAnswer <= _HighAnswerNumber - 1) Then
                                If (InStr(strResponse, Mid(sReversed, intIndex, 1)) = 0 And _AllowDuplicates = False) Or (_AllowDuplicates = True) Then
                                    strResponse = strResponse & Mid(sReversed, intIndex, 1)
                                End If
                            End If
                        End If
                    Next intIndex
                    If strResponse <> "" Then
                        If strResponse.Length > _ResponsesAllowedPerDevice Then strResponse = Left(strResponse, _ResponsesAllowedPerDevice)
                        AddResponse(DeviceID, strResponse)
                        'pass the data off to the parent control
                        RaiseEvent NewResponse(DeviceID, strResponse)
                    End If
                Else
                    sReversed = StrReverse(Response.Trim)
                    AddResponse(DeviceID, sReversed)
                    'pass the data off to the parent control
                    RaiseEvent NewResponse(DeviceID, sReversed)
                End If
            Else
                AddResponse(DeviceID, "")
                'pass the data off to the parent control
                RaiseEvent NewResponse(DeviceID, "")
            End If
        Else
            'single response polling only:
            AddResponse(DeviceID, Response.Trim)
            'pass the data off to the parent control
            RaiseEvent NewResponse(DeviceID, Response.Trim)
        End If
    End Sub

    Private Sub m_oWebPadHost_RemoveDevice(ByVal DeviceID As String) Handles m_oWebPadHost.RemoveDevice
        Dim strDeviceID As String = LTrimZeros(DeviceID).ToUpper()
        If Me.m_oWebvPadList.Contains(strDeviceID) Then
            Me.m_oWebvPadList.Remove(strDeviceID)
        End If
    End Sub

    Private Sub tmrProcessWebPadData_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrProcessWebPadData.Tick
        Static lngLastUpdate As Long = 0

        If m_oWebPadHost IsNot Nothing AndAlso m_oWebPadHost.IsConnected() Then
            m_oWebPadHost.Update()
        End If
    End Sub

    Private Sub m_oWebPadHost_WebServiceError(ByVal Err As WebPadHost.WebHostErrors) Handles m_oWebPadHost.WebServiceError
        Select Case Err
            Case WebPadHost.WebHostErrors.eEndFailed
                TPMessageBox(DISPLAYTEXT("WebPadHost-EndFailed"), DISPLAYTEXT("WebPadHost-Error"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Case WebPadHost.WebHostErrors.eStartFailed
                TPMessageBox(DISPLAYTEXT("WebPadHost-StartFailed"), DISPLAYTEXT("WebPadHost-Error"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Case WebPadHost.WebHostErrors.eUnstable
                TPMessageBox(DISPLAYTEXT("WebPadHost-Unstable"), DISPLAYTEXT("WebPadHost-Error"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Case WebPadHost.WebHostErrors.eSessionEnded
                TPMessageBox(DISPLAYTEXT("WebPadHost-Disconnect"), DISPLAYTEXT("WebPadHost-Error"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Case Else
                TPMessageBox(DISPLAYTEXT("Setup-Unknown"), DISPLAYTEXT("WebPadHost-Error"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Select
    End Sub


#End Region
    Private Sub tmrProcessRPMonitorData_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrProcessRPMonitorData.Tick
        Dim ClientRequest As RPMonitorData
        Dim sRequest As String
        tmrProcessRPMonitorData.Enabled = False
        Do While m_oRPMonitorData.Count > 0
            ClientRequest = m_oRPMonitorData(0)
            sRequest = ClientRequest.Data
            m_oRPMonitorData.RemoveAt(0)
            Select Case sRequest
                Case "connectionrequest"

                Case "disconnect"
                    Continue Do

                Case "invalid request"

            End Select
        Loop
        tmrProcessRPMonitorData.Enabled = True
    End Sub


End Class
End Namespace
