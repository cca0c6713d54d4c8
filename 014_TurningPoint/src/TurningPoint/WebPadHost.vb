Option Strict Off
Option Explicit On

Imports System.Net

Namespace TurningPoint
''' <summary>
''' The presenter's side of a web-polling (ResponseWare) session: signs the presenter in, opens a
''' session on the web-polling service, reads what web participants send (new devices, responses,
''' questions) on each Update and raises it as events, and passes the poll's mode, results and
''' messages on to the participants.
''' </summary>
Public Class WebPadHost

    ''' <summary>Session options, kept as bits of the session's flag word.</summary>
    Public Enum eSessionFlags As Long
        AnonymousSession = 1
        AllowUnactivatedDevices = 2
        MustLogin = 4
        BasicMode = 8
    End Enum

    Public Enum WebHostErrors
        eEndFailed
        eStartFailed
        eUnstable
        eSessionEnded
    End Enum

    ''' <summary>Proxy server settings (saved with the response device settings).</summary>
    Public Class ProxyInfo
        Public gUseProxy As Boolean
        Public gAutodetect As String = "True"
        Public gAddress As String = ""
        Public gPort As String = ""
        ''' <summary>"user||password||domain", encrypted by DES.Encrypt.</summary>
        Public gAuth As String = ""
    End Class

    ''' <summary>The session's flags, read and set one at a time: SessionFlags(flag) = value.</summary>
    Public Class SessionFlagSet
        Friend Value As Long
        Default Public Property Item(ByVal Flag As eSessionFlags) As Boolean
            Get
                Return (Value And Flag) <> 0
            End Get
            Set(ByVal bSet As Boolean)
                If bSet Then
                    Value = Value Or Flag
                Else
                    Value = Value And Not Flag
                End If
            End Set
        End Property
    End Class

    Public Event UserData(ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserID As String)
    Public Event NewDevice(ByVal DeviceID As String, ByVal Licensed As Boolean, ByVal FirstName As String, ByVal LastName As String, ByVal UserData As String)
    Public Event NewQuestion(ByVal DeviceID As String, ByVal Question As String)
    Public Event NewResponse(ByVal DeviceID As String, ByVal Response As String, ByVal Time As Date)
    Public Event RemoveDevice(ByVal DeviceID As String)
    Public Event WebServiceError(ByVal Err As WebHostErrors)

    Private Const kServicePage As String = "webpadhost.asmx"
    Private Const kMaxFailedReads As Integer = 5

    Private m_oService As WebPadService.WebPadHost
    Private m_sServerURL As String
    Private m_oFlags As New SessionFlagSet
    Private m_sUserTicket As String = ""
    Private m_sFirstName As String = ""
    Private m_sLastName As String = ""
    Private m_sSessionID As String = ""
    Private m_sSessionTicket As String = ""
    Private m_bConnected As Boolean
    Private m_oDevices As New List(Of String)
    Private m_dPollStart As Date = Date.Now
    Private m_iReadCount As Integer
    Private m_iReadErrors As Integer
    Private m_iFailedInRow As Integer
    Private m_dTotalReadTime As Double

    Public Question As String = ""
    Public Answers() As String = New String() {}

    ''' <summary>
    ''' URL is the polling site as the presenter types it ("host[:port][/path]"); the service page
    ''' is added when it is not named. ProxyAddress ("host:port") overrides the saved proxy
    ''' settings when given.
    ''' </summary>
    Public Sub New(ByVal URL As String, ByVal ProxyAddress As String)
        m_sServerURL = URL.Trim
        m_oService = New WebPadService.WebPadHost
        m_oService.Url = ServiceURL(m_sServerURL)
        m_oService.Timeout = 15000
        m_oService.Proxy = GetProxy(ProxyAddress)
    End Sub

    Private Shared Function ServiceURL(ByVal URL As String) As String
        Dim sURL As String = URL
        If Not sURL.Contains("://") Then sURL = "http://" & sURL
        If Not sURL.ToLower.EndsWith(".asmx") Then sURL = sURL.TrimEnd("/"c) & "/" & kServicePage
        Return sURL
    End Function

    Private Shared Function GetProxy(ByVal ProxyAddress As String) As IWebProxy
        If ProxyAddress <> "" Then Return New WebProxy(ProxyAddress)
        Dim oInfo As ProxyInfo = Nothing
        If m_oResponseDevices IsNot Nothing Then oInfo = m_oResponseDevices.m_oRDSettings.m_ProxyInfo
        If oInfo Is Nothing OrElse Not oInfo.gUseProxy Then Return Nothing
        If oInfo.gAutodetect = "True" Then Return WebRequest.GetSystemWebProxy()
        Dim oProxy As New WebProxy(oInfo.gAddress & If(oInfo.gPort <> "", ":" & oInfo.gPort, ""))
        If oInfo.gAuth <> "" Then
            ' Saved by frmProxySettings with its key.
            Dim DES As New DESEncryption(New Byte() {1, 2, 3, 4, 5, 6, 7, 8}, New Byte() {8, 7, 6, 5, 4, 3, 2, 1})
            Dim sAuth() As String = Split(DES.Decrypt(oInfo.gAuth), "||")
            If sAuth.Length >= 3 Then oProxy.Credentials = New NetworkCredential(sAuth(0), sAuth(1), sAuth(2))
        End If
        Return oProxy
    End Function

    ''' <summary>A polling site is a host name or address, with an optional port and path.</summary>
    Public Shared Function IsValidURL(ByVal URL As String) As Boolean
        If URL Is Nothing OrElse URL.Trim = "" Then Return False
        Dim oUri As Uri = Nothing
        If Not Uri.TryCreate(ServiceURL(URL.Trim), UriKind.Absolute, oUri) Then Return False
        Return (oUri.Scheme = Uri.UriSchemeHttp OrElse oUri.Scheme = Uri.UriSchemeHttps) AndAlso oUri.Host <> ""
    End Function

#Region "Sign-in and session"
    ''' <summary>Returns "Success", or the service's error code (ERR_...), or ERROR_COMM.</summary>
    Public Function Login(ByVal UserName As String, ByVal Password As String, ByVal EventCode As String) As String
        Dim oInfo As WebPadService.LoginInfo
        Try
            oInfo = m_oService.Login(UserName, Password, EventCode)
        Catch ex As Exception
            Return "ERROR_COMM"
        End Try
        If oInfo Is Nothing Then Return "ERROR_COMM"
        If oInfo.Failure <> "" Then Return oInfo.Failure
        m_sUserTicket = oInfo.UserTicket
        m_sFirstName = oInfo.FirstName
        m_sLastName = oInfo.LastName
        m_oFlags(eSessionFlags.BasicMode) = oInfo.OnlyBasicMode
        m_oFlags(eSessionFlags.AllowUnactivatedDevices) = oInfo.LabEnabled
        Return "Success"
    End Function

    Public Sub Logout()
        If m_bConnected Then Disconnect()
        m_sUserTicket = ""
        m_sFirstName = ""
        m_sLastName = ""
    End Sub

    ''' <summary>Opens a new session for the signed-in presenter.</summary>
    Public Function GenerateSession() As Boolean
        Dim oSession As WebPadService.SessionStruct
        Try
            oSession = m_oService.GenerateSession(m_sUserTicket, m_oFlags.Value)
        Catch ex As Exception
            Return False
        End Try
        If oSession Is Nothing OrElse oSession.Failure <> "" OrElse oSession.SessionID = "" Then Return False
        m_sSessionID = oSession.SessionID
        m_sSessionTicket = oSession.SessionTicket
        m_oFlags.Value = oSession.SessionFlags
        If oSession.URL <> "" Then m_sServerURL = oSession.URL
        m_oDevices.Clear()
        m_iReadCount = 0
        m_iReadErrors = 0
        m_iFailedInRow = 0
        m_dTotalReadTime = 0
        m_bConnected = True
        Return True
    End Function

    Public Sub Disconnect()
        If m_bConnected Then
            Try
                m_oService.EndSession(m_sSessionID, m_sSessionTicket)
            Catch ex As Exception
            End Try
        End If
        m_bConnected = False
        m_sSessionID = ""
        m_sSessionTicket = ""
        m_oDevices.Clear()
    End Sub

    ''' <summary>Clears the session's responses and devices on the service (a new session run).</summary>
    Public Sub ResetSession()
        If Not m_bConnected Then Exit Sub
        Try
            m_oService.ResetSession(m_sSessionID, m_sSessionTicket)
            m_oDevices.Clear()
        Catch ex As Exception
        End Try
    End Sub

    Public Function IsConnected() As Boolean
        Return m_bConnected
    End Function

    Public ReadOnly Property SessionID() As String
        Get
            Return m_sSessionID
        End Get
    End Property

    ''' <summary>The address participants open.</summary>
    Public ReadOnly Property ServerURL() As String
        Get
            Return m_sServerURL
        End Get
    End Property

    Public Function FirstName() As String
        Return m_sFirstName
    End Function

    Public Function LastName() As String
        Return m_sLastName
    End Function

    Public ReadOnly Property SessionFlags() As SessionFlagSet
        Get
            Return m_oFlags
        End Get
    End Property

    Public Sub set_SessionFlags(ByVal Flag As eSessionFlags, ByVal Value As Boolean)
        m_oFlags(Flag) = Value
    End Sub

    ''' <summary>Sends the flags set since the session opened.</summary>
    Public Sub ChangeSessionFlags()
        If Not m_bConnected Then Exit Sub
        Try
            m_oService.ChangeSessionFlags(m_sSessionID, m_sSessionTicket, m_oFlags.Value)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub UploadParticipantList(ByVal EnforceList As Boolean, ByVal Participants() As WebPadService.PartStruc)
        If Not m_bConnected Then Exit Sub
        Try
            m_oService.UploadParticipantList(m_sSessionID, m_sSessionTicket, EnforceList, Participants)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Devices and polling"
    Public Sub AcceptDevice(ByVal DeviceID As String)
        Try
            m_oService.AcceptDevice(m_sSessionID, m_sSessionTicket, DeviceID)
            If Not m_oDevices.Contains(DeviceID.ToUpper) Then m_oDevices.Add(DeviceID.ToUpper)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub RejectDevice(ByVal DeviceID As String, ByVal Message As String)
        Try
            m_oService.RejectDevice(m_sSessionID, m_sSessionTicket, DeviceID, Message)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>An empty DeviceID sends the message to every participant.</summary>
    Public Sub SendDeviceMessage(ByVal DeviceID As String, ByVal Message As String)
        Try
            m_oService.ShowMessage(m_sSessionID, m_sSessionTicket, DeviceID, Message)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Opens the poll for web participants with the receivers' mode and answer range.</summary>
    Public Sub StartPolling(ByVal PollMode As ResponseDevices.PollingMode, ByVal NumResponses As Integer, ByVal ZeroBased As Boolean, ByVal LowAnswer As Integer, ByVal HighAnswer As Integer)
        Try
            m_oService.SetQuestionData(m_sSessionID, m_sSessionTicket, Question, Answers)
            Dim sResult As String = m_oService.StartPolling(m_sSessionID, m_sSessionTicket, CInt(PollMode), NumResponses, ZeroBased, LowAnswer, HighAnswer)
            m_dPollStart = Date.Now
            If sResult <> "Success" Then RaiseEvent WebServiceError(WebHostErrors.eStartFailed)
        Catch ex As Exception
            RaiseEvent WebServiceError(WebHostErrors.eStartFailed)
        End Try
    End Sub

    ''' <summary>Closes the poll: responses still on the service are read, then participants are told.</summary>
    Public Sub ShowPollingClosed()
        Try
            ProcessData(m_oService.EndPolling(m_sSessionID, m_sSessionTicket))
            m_oService.ShowClosed(m_sSessionID, m_sSessionTicket)
        Catch ex As Exception
            RaiseEvent WebServiceError(WebHostErrors.eEndFailed)
        End Try
    End Sub

    ''' <summary>Shows the poll's results (one value per answer) on the participants' screens.</summary>
    Public Sub ShowResults(ByVal Question As String, ByVal Values() As Double, ByVal TotalResponses As Integer)
        Try
            m_oService.ShowResults(m_sSessionID, m_sSessionTicket, Question, Answers, Values, TotalResponses)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Reads what participants sent since the last read (called by a timer).</summary>
    Public Sub Update()
        If Not m_bConnected Then Exit Sub
        Dim dStart As Date = Date.Now
        Dim oData As WebPadService.WebPadData
        m_iReadCount += 1
        Try
            oData = m_oService.GetData(m_sSessionID, m_sSessionTicket)
            m_dTotalReadTime += (Date.Now - dStart).TotalMilliseconds
            m_iFailedInRow = 0
        Catch ex As Exception
            m_iReadErrors += 1
            m_iFailedInRow += 1
            If m_iFailedInRow = kMaxFailedReads Then RaiseEvent WebServiceError(WebHostErrors.eUnstable)
            Exit Sub
        End Try
        ProcessData(oData)
    End Sub

    Private Sub ProcessData(ByVal oData As WebPadService.WebPadData)
        If oData Is Nothing Then Exit Sub
        If oData.Result = "SessionEnded" Then
            m_bConnected = False
            m_oDevices.Clear()
            RaiseEvent WebServiceError(WebHostErrors.eSessionEnded)
            Exit Sub
        End If
        If oData.NewDevices IsNot Nothing Then
            For Each oDevice As WebPadService.DeviceData In oData.NewDevices
                Dim sInfo() As String = DeviceInfo(oDevice, oData.Encrypted)
                RaiseEvent NewDevice(oDevice.DeviceID, CBool(IIf(sInfo(0) = "", "False", sInfo(0))), sInfo(1), sInfo(2), sInfo(3))
            Next
        End If
        If oData.UpdateDevices IsNot Nothing Then
            For Each oDevice As WebPadService.DeviceData In oData.UpdateDevices
                Dim sInfo() As String = DeviceInfo(oDevice, oData.Encrypted)
                RaiseEvent UserData(oDevice.DeviceID, sInfo(1), sInfo(2), sInfo(3))
            Next
        End If
        If oData.RemovedDevices IsNot Nothing Then
            For Each sDeviceID As String In oData.RemovedDevices
                m_oDevices.Remove(sDeviceID.ToUpper)
                RaiseEvent RemoveDevice(sDeviceID)
            Next
        End If
        If oData.Feedback IsNot Nothing Then
            For Each oFeedback As WebPadService.ResponseStruct In oData.Feedback
                RaiseEvent NewQuestion(oFeedback.DeviceID, oFeedback.Response)
            Next
        End If
        If oData.Responses IsNot Nothing Then
            For Each oResponse As WebPadService.ResponseStruct In oData.Responses
                RaiseEvent NewResponse(oResponse.DeviceID, oResponse.Response, m_dPollStart.AddMilliseconds(oResponse.Time))
            Next
        End If
    End Sub

    ''' <summary>
    ''' A device's data "licensed|first name|last name|user data". Encrypted device data is not
    ''' read: only the device ID is used then.
    ''' </summary>
    Private Function DeviceInfo(ByVal oDevice As WebPadService.DeviceData, ByVal Encrypted As Boolean) As String()
        Dim sInfo(3) As String
        For i As Integer = 0 To 3
            sInfo(i) = ""
        Next
        If Encrypted OrElse oDevice.EncryptedData Is Nothing Then Return sInfo
        Dim sParts() As String = oDevice.EncryptedData.Split("|"c)
        For i As Integer = 0 To Math.Min(3, sParts.Length - 1)
            sInfo(i) = sParts(i)
        Next
        Return sInfo
    End Function
#End Region

#Region "Connection statistics"
    ''' <summary>Web devices in the session.</summary>
    Public Function Connections() As Integer
        Return m_oDevices.Count
    End Function

    Public Function CurrentConnections() As Integer
        Return m_oDevices.Count
    End Function

    Public ReadOnly Property ReadCount() As Integer
        Get
            Return m_iReadCount
        End Get
    End Property

    Public ReadOnly Property ReadErrors() As Integer
        Get
            Return m_iReadErrors
        End Get
    End Property

    ''' <summary>Average time of a successful read, in milliseconds.</summary>
    Public Function AverageResponseTime() As Double
        If m_iReadCount - m_iReadErrors <= 0 Then Return 0
        Return m_dTotalReadTime / (m_iReadCount - m_iReadErrors)
    End Function

    ''' <summary>0 to 1: the share of reads that succeeded (1 before the first read).</summary>
    Public Function OverallCommunicationCondition() As Double
        If m_iReadCount = 0 Then Return 1
        Return (m_iReadCount - m_iReadErrors) / m_iReadCount
    End Function
#End Region

End Class
End Namespace
