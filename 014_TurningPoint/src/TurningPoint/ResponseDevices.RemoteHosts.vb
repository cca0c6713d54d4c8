' Connects the presentation to remote response hosts: a GarmeNex user-data handler, a web pad
' host, a vPad socket host and an RP monitor socket host. The socket event handlers only queue
' incoming text with its connection id into m_ovPadData or m_oRPMonitorData, and timers started
' with listening do the later work. Connection ids raise a per-host high-water count, and
' broadcasts loop from 1 to that count, sending only where the host indexed by the id is true.
' vPad commands start with "vp2", separate parameters with "_|" and end with "_]". The Initialize
' methods set the host and its port before StartListening or StartListeningRPMonitor, which use
' the host object without a Nothing check.
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports PriteRo.PriteRo
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Namespace TurningPoint
Partial Public Class ResponseDevices


    ''' <summary>
    ''' Remote poll status keyed by string; tmrManageRPInfo_Tick marks entries that have gone quiet
    ''' as disconnected.
    ''' </summary>
    Public m_oRPInfoCollection As SortedList(Of String, RemotePollInfo)
    ' Some flags to indicate what the state of info passed to the devices
    Private m_ovPadData As List(Of vPadData)
    Private m_oRPMonitorData As List(Of RPMonitorData)
    ''' <summary>
    ''' Connected devices per host; entries are removed by socket id on disconnect or error.
    ''' </summary>
    Private m_ovPads As vPadInfoList
    Private m_oRPMonitors As RPMonitorInfoList
    ''' <summary>
    ''' Per-connection text buffers sized in OnConnected to the allocated count plus one, so a
    ''' connection id can index them directly.
    ''' </summary>
    Private m_svPadBuffer() As String
    Private m_sRPMonitorBuffer() As String
    ''' <summary>
    ''' Highest connection id seen. Only OnConnected changes it here, and only upward, so broadcast
    ''' loops may visit ids that are no longer connected.
    ''' </summary>
    Public m_ivPadConnectionsAllocated As Integer
    Public m_iRPMonitorConnectionsAllocated As Integer
    ''' <summary>
    ''' Runs parallel to m_ovLinksCaps: the same position in both lists refers to one connection, so
    ''' entries must be removed from both together.
    ''' </summary>
    Private m_ovLinksIndex As List(Of Integer)
    ''' <summary>
    ''' A message frames as "vp2MSG_|Hello_]": command, parameters each preceded by "_|", then "_]".
    ''' </summary>
    Private Const kVPadParameterDelimiter As String = "_|"
    Private Const kVPadCommandDelimiter As String = "_]"
    Public Event NewPresComment As NewPresCommentEventHandler
    ''' <summary>
    ''' Age past which tmrManageRPInfo_Tick treats a remote poll as disconnected.
    ''' </summary>
    Private tsDisconnected As TimeSpan
    Public WithEvents m_oRPMonitorHost As RemotePollUtility
    Private WithEvents tmrProcessvPadData As System.Windows.Forms.Timer
    Private WithEvents tmrProcessRPMonitorData As System.Windows.Forms.Timer
    Private WithEvents tmrProcessWebPadData As System.Windows.Forms.Timer
    Private WithEvents tmrManageRPInfo As System.Windows.Forms.Timer


    ''' <summary>
    ''' Turns a device's uploaded text into user fields: slot 0 holds the device id, and slots 1 to
    ''' 3 hold tab-separated parts of the response.
    ''' </summary>
    Private Sub m_oGarmeNex_UserData(ByVal sender As Object, ByVal e As TTDeviceDataArgs) Handles m_oGarmeNex.UserData
        Dim DeviceID As String
        Dim Response As String
        Dim ResultArray() As String 'In response string from device, time and response are separated by tabs
        Dim FieldData(3) As String

        ' Adds the left-to-right mark only when it is not already the first character, so repeated
        ' data from one device does not stack marks. The participant-list check below compares
        ' this marked id.
        If Language.IsArabic AndAlso e.DeviceID(0) <> ChrW(&H200E) Then
            e.DeviceID = ChrW(&H200E) & e.DeviceID
        End If

        ' When ParticipantsIndex is above 2 and enforcement is on, data from devices missing from
        ' the current participant list is dropped.
        If (ControlModule.m_oToolBarMenus.ParticipantsIndex > 2) AndAlso m_oRDSettings.EnforceParticipantList _
        AndAlso Not ControlModule.m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(e.DeviceID) Then
            Exit Sub
        End If

        ' A-F and T/F responses arrive as } and ~; map them back to e and √.
        Response = e.Response
        If Response.Contains("}") OrElse Response.Contains("~") Then
            Response = Response.Replace("}", "e")
            Response = Response.Replace("~", "√")
        End If
        ' NULs are removed and the text is trimmed before it is split on tabs. "a\tb" gives
        ' FieldData(1)="a" and FieldData(2)="b". "a\tb\tc" also fills FieldData(3)="c". A single
        ' part "abc" goes to FieldData(3) only.
        ResultArray = Split(Trim(Response.Replace(Chr(0), "")), Chr(9))
        FieldData(0) = e.DeviceID
        If ResultArray.Length = 1 Then
            FieldData(3) = ResultArray(0)
        End If
        If ResultArray.Length > 1 Then
            FieldData(1) = ResultArray(0)
        End If
        If ResultArray.Length >= 2 Then
            FieldData(2) = ResultArray(1)
        End If
        If ResultArray.Length >= 3 Then
            FieldData(3) = ResultArray(2)
        End If
        ' The lookup key is the LTrimZeros form, while FieldData(0) keeps the id as received,
        ' including any added mark.
        DeviceID = ControlModule.LTrimZeros(e.DeviceID)

        ' User uploaded info
        If DeviceData.DeviceIDs.Contains(DeviceID) OrElse (CapacityTaken < m_oRDSettings.Capacity) Then
            DeviceData.SetUserFields(DeviceID, FieldData)
            ' In test mode the mapped response text is echoed to the settings form.
            If _Test AndAlso (ControlModule.m_ofrmSettings IsNot Nothing) Then
                ControlModule.m_ofrmSettings.AddUserInfo(DeviceID, Response)
            End If
        End If
    End Sub

#Region "   web pad and vpad"
    ''' <summary>
    ''' Sends the current participant list to the connected web pad host. The ParticipantsIndex mode
    ''' decides whether the session is anonymous and whether the list is enforced.
    ''' </summary>
    Public Sub UploadParticipantList()
        Dim PartArray() As TurningPoint.WebPadService.PartStruc
        Dim IDIndex As Integer
        Dim Device As String
        Dim PartInfo As Data.ParticipantInfo
        Dim FirstNameIndex As Integer
        Dim LastNameIndex As Integer
        If ((m_oWebPadHost IsNot Nothing) AndAlso (m_oWebPadHost.IsConnected)) Then
            ' Sized to the device count; an empty list gives an empty array.
            ReDim PartArray(ControlModule.m_oData.m_oCurrentParticipantList.DeviceIDs.Count - 1)
            ' Name columns are found by their localized header text; -1 means the column is
            ' absent.
            If ControlModule.m_oData.m_oCurrentParticipantList.HeaderNameHash.Contains(DISPLAYTEXT("FieldFName")) Then
                FirstNameIndex = CInt(ControlModule.m_oData.m_oCurrentParticipantList.HeaderNameHash.Item(DISPLAYTEXT("FieldFName")))
            Else
                FirstNameIndex = -1
            End If
            If ControlModule.m_oData.m_oCurrentParticipantList.HeaderNameHash.Contains(DISPLAYTEXT("FieldLName")) Then
                LastNameIndex = CInt(ControlModule.m_oData.m_oCurrentParticipantList.HeaderNameHash.Item(DISPLAYTEXT("FieldLName")))
            Else
                LastNameIndex = -1
            End If

            For Each Device In ControlModule.m_oData.m_oCurrentParticipantList.DeviceIDs
                PartArray(IDIndex) = New WebPadService.PartStruc
                PartArray(IDIndex).DeviceID = Device
                ' Names are filled only when both columns exist; otherwise only DeviceID is set.
                If ((FirstNameIndex > -1) And (LastNameIndex > -1)) Then
                    PartInfo = ControlModule.m_oData.m_oCurrentParticipantList.GetParticipantInfo(Device)
                    PartArray(IDIndex).FirstName = PartInfo.UserFields(FirstNameIndex)
                    PartArray(IDIndex).LastName = PartInfo.UserFields(LastNameIndex)
                End If
                IDIndex += 1
            Next
            ' enforce the participant list only if the setting is turned on and the non-student session was started by
            ' the instructor 
            If (ControlModule.m_oToolBarMenus.ParticipantsIndex > 2) Then
                Me.m_oWebPadHost.SessionFlags(WebPadHost.eSessionFlags.AnonymousSession) = False
                Me.m_oWebPadHost.ChangeSessionFlags()
                Me.m_oWebPadHost.UploadParticipantList(m_oRDSettings.EnforceParticipantList, PartArray)
            Else
                If (ControlModule.m_oToolBarMenus.ParticipantsIndex = 1) Then
                    Me.m_oWebPadHost.SessionFlags(WebPadHost.eSessionFlags.AnonymousSession) = True
                    Me.m_oWebPadHost.ChangeSessionFlags()
                    Me.m_oWebPadHost.UploadParticipantList(False, PartArray)
                Else
                    Me.m_oWebPadHost.SessionFlags(WebPadHost.eSessionFlags.AnonymousSession) = False
                    Me.m_oWebPadHost.ChangeSessionFlags()
                    Me.m_oWebPadHost.UploadParticipantList(False, PartArray)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The web pad processing timer is created once and then runs every 500 ms.
    ''' </summary>
    Public Sub InitializeWebPadHost()
        If tmrProcessWebPadData Is Nothing Then tmrProcessWebPadData = New System.Windows.Forms.Timer
        tmrProcessWebPadData.Enabled = True
        tmrProcessWebPadData.Interval = 500
    End Sub

    ''' <summary>
    ''' Reset shuts down the existing host and clears the pad list, so Reset requires m_ovPadHost to
    ''' exist already. A port change while listening stops the host, applies the new port and
    ''' restarts it. For example, with the host listening on 3000 and the setting at "4000",
    ''' listening stops, the port becomes 4000, and StartListening runs. ForceListen starts
    ''' listening even if the port is unchanged.
    ''' </summary>
    Public Sub InitializevPadHost(Optional ByVal ForceListen As Boolean = False, Optional ByVal Reset As Boolean = False)
        Dim Restart As Boolean
        Restart = False
        If Reset Then
            m_ovPadHost.Shutdown(False)
            m_ovPads.Clear()
        End If
        If m_ovPadHost Is Nothing Then
            m_ovPadHost = New vPadHostAPI
            ' Connection limits and socket options are applied only when the host is first
            ' created.
            m_ovPadHost.Config("MaxConnections=10000")
            m_ovPadHost.ConnectionBacklog = 100
            m_ovPadHost.KeepAlive = True
            m_ovPadHost.Linger = False
        End If
        ' Val takes the leading number of the setting string, so any text after the digits is
        ' ignored.
        If m_ovPadHost.LocalPort <> Val(m_oRDSettings.vPadPortNum) Then
            If m_ovPadHost.Listening Then
                m_ovPadHost.Listening = False
                Restart = True
            End If
            m_ovPadHost.LocalPort = CInt(Val(m_oRDSettings.vPadPortNum))
        End If
        If (Restart Or ForceListen) Then
            Me.StartListening()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as InitializevPadHost for the RP monitor host, without the connection-limit
    ''' configuration.
    ''' </summary>
    Public Sub InitializeRPMonitorHost(Optional ByVal ForceListen As Boolean = False, Optional ByVal Reset As Boolean = False)
        Dim Restart As Boolean
        Restart = False
        If Reset Then
            m_oRPMonitorHost.Shutdown(False)
            m_oRPMonitors.Clear()
        End If
        If m_oRPMonitorHost Is Nothing Then
            m_oRPMonitorHost = New RemotePollUtility
            m_oRPMonitorHost.ConnectionBacklog = 100
            m_oRPMonitorHost.KeepAlive = True
            m_oRPMonitorHost.Linger = False
        End If
        If m_oRPMonitorHost.LocalPort <> Val(m_oRDSettings.RPMonitorPortNum) Then
            If m_oRPMonitorHost.Listening Then
                m_oRPMonitorHost.Listening = False
                Restart = True
            End If
            m_oRPMonitorHost.LocalPort = CInt(Val(m_oRDSettings.RPMonitorPortNum))
        End If
        If (Restart Or ForceListen) Then
            Me.StartListeningRPMonitor()
        End If
    End Sub

    ''' <summary>
    ''' Starts the vPad data timer and the RP info timer before listening is switched on. Any
    ''' failure shows a connection error message, and nothing happens if the host is already
    ''' listening.
    ''' </summary>
    Public Sub StartListening()
        If m_ovPadHost.Listening = False Then
            Try
                tmrProcessvPadData.Start()
                tmrManageRPInfo.Start()
                m_ovPadHost.Listening = True
            Catch ex As Exception
                TPMessageBox(DISPLAYTEXT("Setup-ErrVPServerConnect"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Stops only the vPad data timer, so tmrManageRPInfo keeps running. Errors are ignored.
    ''' </summary>
    Public Sub StopListening()
        Try
            tmrProcessvPadData.Stop()
            If ((m_ovPadHost IsNot Nothing) AndAlso (m_ovPadHost.Listening = True)) Then
                m_ovPadHost.Listening = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike StartListening, this starts only the RP monitor data timer.
    ''' </summary>
    Public Sub StartListeningRPMonitor()
        If m_oRPMonitorHost.Listening = False Then
            Try
                tmrProcessRPMonitorData.Start()
                m_oRPMonitorHost.Listening = True
            Catch ex As Exception
                TPMessageBox(DISPLAYTEXT("Setup-ErrVPServerConnect"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub
    Public Sub StopListeningRPMonitor()
        Try
            tmrProcessRPMonitorData.Stop()
            If ((m_oRPMonitorHost IsNot Nothing) AndAlso (m_oRPMonitorHost.Listening = True)) Then
                m_oRPMonitorHost.Listening = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The web pad host gets the message whatever the DeviceID, including empty. An empty DeviceID
    ''' sends to every allocated vPad connection whose host entry is true. Otherwise the message
    ''' goes only to the socket stored for that device. NewPresComment is raised even if no device
    ''' received the message.
    ''' </summary>
    Public Sub SendTextMessage(ByVal Message As String, Optional ByVal DeviceID As String = "")
        Dim i As Integer
        If ((m_oWebPadHost IsNot Nothing) AndAlso (m_oWebPadHost.IsConnected)) Then
            m_oWebPadHost.SendDeviceMessage(DeviceID, Message)
        End If
        If (DeviceID = "") Then
            For i = 1 To m_ivPadConnectionsAllocated
                If (m_ovPadHost(i)) Then
                    m_ovPadHost.Send(i, System.Text.Encoding.UTF8.GetBytes("vp2MSG" & kVPadParameterDelimiter & Message & kVPadCommandDelimiter))
                End If
            Next
        Else
            If (m_ovPads.Contains(DeviceID)) Then
                Try
                    If (m_ovPadHost(m_ovPads.Item(DeviceID).Socket)) Then
                        m_ovPadHost.Send(m_ovPads.Item(DeviceID).Socket, System.Text.Encoding.UTF8.GetBytes("vp2MSG" & kVPadParameterDelimiter & Message & kVPadCommandDelimiter))
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
        RaiseEvent NewPresComment(Message)
    End Sub

    ''' <summary>
    ''' Works out the text poll type from the current slide's tags: NumericResponse "TRUE" wins,
    ''' then SlideType "F" gives FIB and "E" gives Essay. A missing tag or slide leaves None because
    ''' exceptions are swallowed.
    ''' </summary>
    Public Sub SendPollMode(Optional ByVal CID As Integer = -1)
        Dim NumericResponse As String
        Dim QuestionType As TextPollMode
        Dim i As Integer

        QuestionType = TextPollMode.None
        Try
            If (m_oCurrentShowSlide IsNot Nothing) Then
                NumericResponse = m_oCurrentShowSlide.Tags.Item("NumericResponse").ToUpper
                If NumericResponse = "TRUE" Then
                    QuestionType = TextPollMode.Numeric
                ElseIf m_oCurrentShowSlide.Tags.Item("SlideType").ToUpper = "F" Then
                    QuestionType = TextPollMode.FIB
                ElseIf m_oCurrentShowSlide.Tags.Item("SlideType").ToUpper = "E" Then
                    QuestionType = TextPollMode.Essay
                Else
                    QuestionType = TextPollMode.None
                End If
            End If
        Catch ex As Exception

        End Try
        ' CID -1 broadcasts to all live connections. Any other value targets that connection
        ' alone.
        If CID = -1 Then
            For i = 1 To m_ivPadConnectionsAllocated
                If (m_ovPadHost(i)) Then
                    ' The frame is vp2SETMODE_|mode_|allowed_|zero-based_|type_]. The
                    ' allowed-responses slot is 0 unless multi mode is active, when it carries
                    ' _ResponsesAllowedPerDevice.
                    If Me._PollMode <> PollingMode.pmMulti Then
                        Send(i, ("vp2SETMODE" & kVPadParameterDelimiter & CInt(_PollMode).ToString & kVPadParameterDelimiter & _
                        CStr(0) & kVPadParameterDelimiter & _ZeroBased.ToString & kVPadParameterDelimiter & CInt(QuestionType).ToString & kVPadCommandDelimiter), False)
                    Else
                        Send(i, ("vp2SETMODE" & kVPadParameterDelimiter & CInt(_PollMode).ToString & kVPadParameterDelimiter & _
                        Me._ResponsesAllowedPerDevice.ToString & kVPadParameterDelimiter & _ZeroBased.ToString & kVPadParameterDelimiter & CInt(QuestionType).ToString & kVPadCommandDelimiter), False)
                    End If
                End If
            Next
        Else
            If Me._PollMode <> PollingMode.pmMulti Then
                Send(CID, ("vp2SETMODE" & kVPadParameterDelimiter & CInt(_PollMode).ToString & kVPadParameterDelimiter & _
                      CStr(0) & kVPadParameterDelimiter & _ZeroBased.ToString & kVPadParameterDelimiter & CInt(QuestionType).ToString & kVPadCommandDelimiter), False)
            Else
                Send(CID, ("vp2SETMODE" & kVPadParameterDelimiter & CInt(_PollMode).ToString & kVPadParameterDelimiter & _
                Me._ResponsesAllowedPerDevice.ToString & kVPadParameterDelimiter & _ZeroBased.ToString & kVPadParameterDelimiter & CInt(QuestionType).ToString & kVPadCommandDelimiter), False)
            End If
        End If
    End Sub

    Public Sub SendSpecial(ByVal NewCommand As String)
        Dim i As Integer
        For i = 1 To m_ivPadConnectionsAllocated
            If Me.m_ovPadHost(i) Then
                ' The literal "_|" here is the same as kVPadParameterDelimiter.
                Send(i, "vp2SPECIAL_|" & NewCommand & kVPadCommandDelimiter, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The buffer is resized with its contents kept, so existing connections keep their buffered
    ''' text while the new id becomes a valid index.
    ''' </summary>
    Private Sub m_oRPMonitorHost_OnConnected(ByVal e As RemotePollUtility.ConnectedEventArgs) Handles m_oRPMonitorHost.OnConnected
        If (e.connectionId > m_iRPMonitorConnectionsAllocated) Then
            m_iRPMonitorConnectionsAllocated = e.connectionId
        End If
        ReDim Preserve m_sRPMonitorBuffer(m_iRPMonitorConnectionsAllocated)
    End Sub
    Private Sub m_oRPMonitorHost_OnConnectionRequest(ByVal e As RemotePollUtility.ConnectionRequestEventArgs) Handles m_oRPMonitorHost.OnConnectionRequest
    End Sub
    ''' <summary>
    ''' Disconnect removes the monitor and recalculates capacity. The error handler below only
    ''' removes it.
    ''' </summary>
    Private Sub m_oRPMonitorHost_OnDisconnected(ByVal e As RemotePollUtility.DisconnectedEventArgs) Handles m_oRPMonitorHost.OnDisconnected
        m_oRPMonitors.RemoveBySocket(e.connectionId)
        CalcCapacity()
    End Sub
    Private Sub m_oRPMonitorHost_OnError(ByVal e As RemotePollUtility.ErrorEventArgs) Handles m_oRPMonitorHost.OnError
        m_oRPMonitors.RemoveBySocket(e.connectionId)
    End Sub

    Private Sub m_oRPMonitorHost_OnDataIn(ByVal e As RemotePollUtility.DataInEventArgs) Handles m_oRPMonitorHost.OnDataIn
        m_oRPMonitorData.Add(New RPMonitorData(e.text, e.connectionId))
    End Sub

    ''' <summary>
    ''' A new vPad connection raises the high-water count, resizes its buffer, and is sent vp2ACCEPT
    ''' with "3", the lab setting and the secure setting.
    ''' </summary>
    Private Sub m_ovPadHost_OnConnected(ByVal e As vPadHostAPI.ConnectedEventArgs) Handles m_ovPadHost.OnConnected
        Dim SendString As String
        If (e.connectionId > m_ivPadConnectionsAllocated) Then
            m_ivPadConnectionsAllocated = e.connectionId
        End If
        ReDim Preserve m_svPadBuffer(m_ivPadConnectionsAllocated)
        SendString = "vp2ACCEPT_|" & "3" & kVPadParameterDelimiter & m_oRDSettings.LabEnabled & kVPadParameterDelimiter & m_oRDSettings.SecurevPad & kVPadCommandDelimiter
        Send(e.connectionId, SendString, True)
    End Sub
    Private Sub m_ovPadHost_OnConnectionRequest(ByVal e As vPadHostAPI.ConnectionRequestEventArgs) Handles m_ovPadHost.OnConnectionRequest
    End Sub
    ''' <summary>
    ''' Removes the link entry at the same position from both parallel lists before dropping the pad
    ''' and recalculating capacity.
    ''' </summary>
    Private Sub m_ovPadHost_OnDisconnected(ByVal e As vPadHostAPI.DisconnectedEventArgs) Handles m_ovPadHost.OnDisconnected
        Dim LinkIndex As Integer

        If m_ovLinksIndex.Contains(e.connectionId) Then
            LinkIndex = m_ovLinksIndex.IndexOf(e.connectionId)
            m_ovLinksIndex.RemoveAt(LinkIndex)
            m_ovLinksCaps.RemoveAt(LinkIndex)
        End If
        m_ovPads.RemoveBySocket(e.connectionId)
        CalcCapacity()
    End Sub
    ''' <summary>
    ''' On error only the pad entry is removed; link lists and capacity are left unchanged.
    ''' </summary>
    Private Sub m_ovPadHost_OnError(ByVal e As vPadHostAPI.ErrorEventArgs) Handles m_ovPadHost.OnError
        m_ovPads.RemoveBySocket(e.connectionId)
    End Sub

    Private Sub m_ovPadHost_OnDataIn(ByVal e As vPadHostAPI.DataInEventArgs) Handles m_ovPadHost.OnDataIn
        m_ovPadData.Add(New vPadData(e.text, e.connectionId))
    End Sub

    'Mark remote polls as disconnected after a period without contact
    Private Sub tmrManageRPInfo_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrManageRPInfo.Tick
        Dim i As Integer

        If m_oRPInfoCollection.Count = 0 Then Exit Sub

        tmrManageRPInfo.Stop()

        Try
            For i = 0 To m_oRPInfoCollection.Values.Count - 1
                ' For example, with tsDisconnected at 30 seconds, an entry last heard from 45
                ' seconds ago is marked disconnected, and its signal strength and response count
                ' are set to -1.
                If Now - m_oRPInfoCollection.Values(i).Time > tsDisconnected Then
                    m_oRPInfoCollection.Values(i).Connected = False
                    m_oRPInfoCollection.Values(i).SignalStrength = -1
                    m_oRPInfoCollection.Values(i).ResponseCount = -1
                End If
            Next
        Catch

        End Try
        tmrManageRPInfo.Start()

    End Sub  'tmrManageRPInfo_Tick

#End Region

End Class 'ResponseDevices
End Namespace
