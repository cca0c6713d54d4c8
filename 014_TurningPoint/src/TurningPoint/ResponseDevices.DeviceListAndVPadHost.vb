' Tracks per-device answers for a polling session and hosts the TCP connections that answers
' arrive on. DeviceList keeps two parallel lists, DeviceIDs and DeviceInfoList, where the same
' index refers to the same device. Initialize must run before any other member because it creates
' those lists. ResetDevices advances the question between rounds, SetDeviceInfo records answers,
' and CalculateSpeedScoringPoints and GetResponses read them back. vPadHostAPI keeps one
' ClientHandler per connection in ClientSockets, finds handlers by a linear search on iConnID,
' records released ids in oFreedConnIds and reports changes through its events.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Collections
Imports MyListView
Imports System.Windows.Forms
Imports System.Threading
Imports System.Xml.XPath
Imports System.Net.Sockets
Imports System.Text
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.IO
Imports System.Management
Imports TurningPoint.PriteRo

Namespace TurningPoint
Partial Public Class ResponseDevices

    Partial Public Structure DeviceList

        Public Property ResponseType() As ResponseType
            Get
                Return _ResponseType
            End Get
            Set(ByVal value As ResponseType)
                _ResponseType = value
            End Set
        End Property

        Public ReadOnly Property ResponseCount() As Integer
            Get
                Return _ResponseCount
            End Get
        End Property

        Public ReadOnly Property QuestionCount() As Integer
            Get
                ' _QuestionCount starts at -1, so this reads 0 after Initialize and 1 after the
                ' first ResetDevices. Entries store the raw counter, which is zero-based, so the
                ' first question's entries hold 0 while this property returns 1.
                Return _QuestionCount + 1
            End Get
        End Property

        Public ReadOnly Property HasResponses() As Boolean
            Get
                Return _HasResponses
            End Get
        End Property

        ''' <summary>
        ''' On the first call the lists are created. Later calls empty the same list objects in
        ''' place. Either way all devices, both counters and the HasResponses flag start over.
        ''' </summary>
        Public Sub Initialize()
            If DeviceIDs Is Nothing Then
                DeviceIDs = New LookupList
                DeviceInfoList = New List(Of DeviceInfo)
                UnlicensedDeviceIDs = New List(Of String)
            Else
                DeviceIDs.Clear()
                DeviceInfoList.Clear()
                UnlicensedDeviceIDs.Clear()
            End If

            _ResponseCount = 0
            _QuestionCount = -1

            _Initialized = True
            _HasResponses = False
        End Sub

        ''' <summary>
        ''' When the ID is unknown, the uninitialized local Info is returned, which is the default
        ''' value of DeviceInfo. Callers cannot tell that case from a device that has no data.
        ''' </summary>
        Public Function GetDeviceInfo(ByVal DeviceID As String) As DeviceInfo
            Dim Info As DeviceInfo
            If DeviceIDs.Contains(DeviceID) Then
                Return DeviceInfoList.Item(DeviceIDs.IndexOf(DeviceID))
            Else
                Return Info
            End If
        End Function

        ''' <summary>
        ''' ResponseCount counts devices that have answered the current question, not submissions. A
        ''' device that changes its answer is counted once. A QCountOverride of -1 means the entry
        ''' is tagged with the current _QuestionCount. HasResponses becomes True even when Response
        ''' is empty.
        ''' </summary>
        Public Sub SetDeviceInfo(ByVal DeviceID As String, ByVal Response As String, _
                                ByVal Time As Long, ByVal Points As Double, ByVal Correct As Boolean, _
                                Optional ByVal QCountOverride As Integer = -1, Optional ByVal IsWager As Boolean = False, _
                                Optional ByVal Incorrect As Boolean = False)

            Dim i As Integer
            Dim Info As DeviceInfo
            If Not DeviceIDs.Contains(DeviceID) Then
                'Adds new device info to lookup list
                DeviceIDs.Add(DeviceID)

                'increments response count for new device info
                If Response <> "" Then
                    ' A device first seen with an empty response is not counted here. If its
                    ' stored answer is still empty with time 0 when a real answer arrives, the
                    ' existing-device branch counts it then.
                    _ResponseCount += 1
                End If

                'adds device info structure to list
                If QCountOverride <> -1 Then
                    DeviceInfoList.Add(New DeviceInfo(DeviceID, Response, Time, Points, Correct, QCountOverride, IsWager, Incorrect))
                Else
                    DeviceInfoList.Add(New DeviceInfo(DeviceID, Response, Time, Points, Correct, _QuestionCount, IsWager, Incorrect))
                End If

            Else
                'If DeviceID included in list already
                i = DeviceIDs.IndexOf(DeviceID)

                ' The entry is copied into Info, changed, and written back to index i so the list
                ' holds the new values.
                Info = DeviceInfoList(i)

                If Info.LastResponse = "" And Info.Time = 0 Then 'With Time > 0, time 0 is never returned

                    _ResponseCount += 1

                End If

                'Sets the new values on the device info in the list
                If QCountOverride <> -1 Then
                    Info.SetValues(DeviceID, Response, Time, Points, Correct, QCountOverride, IsWager, Incorrect)
                Else
                    Info.SetValues(DeviceID, Response, Time, Points, Correct, _QuestionCount, IsWager, Incorrect)
                End If
                DeviceInfoList(i) = Info

            End If
            _HasResponses = True

        End Sub

        ''' <summary>
        ''' Applies ClearWager to each entry and writes it back. Responses, points and counters are
        ''' left as they are.
        ''' </summary>
        Public Sub ClearAllWagers()
            Dim i As Integer
            Dim Info As DeviceInfo

            For i = 0 To DeviceInfoList.Count - 1

                Info = DeviceInfoList(i)
                Info.ClearWager()
                DeviceInfoList(i) = Info

            Next

        End Sub

        ''' <summary>
        ''' Values is read at indexes 1, 2 and 3 as first name, last name and user ID, so it needs
        ''' at least four elements. It may be changed in place when stored names take priority. A
        ''' new device is first matched to a participant with the same user ID. If none fits, it is
        ''' matched to an unknown participant. If neither matches, only the device's own entry gets
        ''' the fields.
        ''' </summary>
        Public Sub SetUserFields(ByVal DeviceID As String, ByVal Values() As String)
            Dim i As Integer
            Dim Info As DeviceInfo

            If Not DeviceIDs.Contains(DeviceID) Then
                'Adds new device info to lookup list
                DeviceIDs.Add(DeviceID)

                'adds device info structure to list
                DeviceInfoList.Add(New DeviceInfo(DeviceID, "", 0, 0, False, -1, False, False))

                ' If no participant matches below, this is the index used at the end.
                i = DeviceIDs.IndexOf(DeviceID)

                Dim nLikeUserIndex As Integer '// holds device info structure index based on informed user ID
                nLikeUserIndex = FindLikeUserDatas(Values(3))
                If nLikeUserIndex <> -1 Then
                    ' Until it is reset below, i is an index into ParticipantInfoList, not into DeviceInfoList.
                    i = nLikeUserIndex
                    Dim iFirstNameCol As Integer = -1
                    Dim iLastNameCol As Integer = -1
                    Dim sOldFirstName As String = ""
                    Dim sOldLastName As String = ""
                    If m_oData.m_oCurrentParticipantList.HeaderNameHash.Contains("First Name") Then
                        iFirstNameCol = CType(m_oData.m_oCurrentParticipantList.HeaderNameHash("First Name"), Integer)
                        sOldFirstName = m_oData.m_oCurrentParticipantList.ParticipantInfoList(i).UserFields(iFirstNameCol)
                    End If
                    If m_oData.m_oCurrentParticipantList.HeaderNameHash.Contains("Last Name") Then
                        iLastNameCol = CType(m_oData.m_oCurrentParticipantList.HeaderNameHash("Last Name"), Integer)
                        sOldLastName = m_oData.m_oCurrentParticipantList.ParticipantInfoList(i).UserFields(iLastNameCol)
                    End If
                    ' A stored non-empty name wins over the incoming one. An empty stored name
                    ' leaves the incoming value in Values.
                    If iFirstNameCol >= 0 AndAlso sOldFirstName <> "" Then
                        Values(1) = sOldFirstName
                    End If
                    If iLastNameCol >= 0 AndAlso sOldLastName <> "" Then
                        Values(2) = sOldLastName
                    End If
                    ' Binds the existing participant record to this device. FindLikeUserDatas will
                    ' not return it again, because it only returns records with an empty ID.
                    m_oData.m_oCurrentParticipantList.ParticipantInfoList(i).SetID(DeviceID)
                    ' Switches i back to the device's index, because the index of the new
                    ' DeviceInfo entry is what the write-back after the If block needs.
                    i = Me.DeviceIDs.IndexOf(DeviceID)
                Else
                    Dim nUnknownIndex As Integer '// holds unknown participant info structure index based on informed user ID
                    nUnknownIndex = CheckUnknownParticipantUserData(Values(3))
                    If nUnknownIndex <> -1 Then
                        i = nUnknownIndex
                        Dim oUnknownUserInfo As Data.ParticipantInfo
                        oUnknownUserInfo = m_oData.m_oCurrentParticipantList.UnknownParticipantInfoList.Item(i)
                        Dim iFirstNameCol As Integer = -1
                        Dim iLastNameCol As Integer = -1
                        Dim sOldFirstName As String = ""
                        Dim sOldLastName As String = ""
                        Dim newfields() As String = oUnknownUserInfo(oUnknownUserInfo.UserFieldsLength)
                        If m_oData.m_oCurrentParticipantList.HeaderNameHash.Contains("First Name") Then
                            iFirstNameCol = CType(m_oData.m_oCurrentParticipantList.HeaderNameHash("First Name"), Integer)
                            sOldFirstName = oUnknownUserInfo.UserFields(iFirstNameCol)
                        End If
                        If m_oData.m_oCurrentParticipantList.HeaderNameHash.Contains("Last Name") Then
                            iLastNameCol = CType(m_oData.m_oCurrentParticipantList.HeaderNameHash("Last Name"), Integer)
                            sOldLastName = oUnknownUserInfo.UserFields(iLastNameCol)
                        End If
                        ' newfields gets the stored name when there is one, otherwise the incoming
                        ' name. Values is changed to match, so the participant list node updated
                        ' below shows the same names.
                        If iFirstNameCol >= 0 AndAlso sOldFirstName <> "" Then
                            newfields(iFirstNameCol) = sOldFirstName
                            Values(1) = sOldFirstName
                        ElseIf iFirstNameCol >= 0 Then
                            newfields(iFirstNameCol) = Values(1)
                        End If
                        If iLastNameCol >= 0 AndAlso sOldLastName <> "" Then
                            newfields(iLastNameCol) = sOldLastName
                            Values(2) = sOldLastName
                        ElseIf iLastNameCol >= 0 Then
                            newfields(iLastNameCol) = Values(2)
                        End If
                        oUnknownUserInfo.SetID(DeviceID)
                        ' Taking the record out of the unknown list before adding it under
                        ' DeviceID means the same user ID cannot be claimed from both lists.
                        m_oData.m_oCurrentParticipantList.UnknownParticipantInfoList.RemoveAt(i)
                        m_oData.m_oCurrentParticipantList.SetParticipantInfo(DeviceID, newfields)
                        m_oData.UpdateParticipantListNode(Values)
                        ' Switches i back from an unknown-list index to this device's index, for
                        ' the same reason as in the branch above.
                        i = Me.DeviceIDs.IndexOf(DeviceID)
                    End If
                End If

            Else
                ' A known device keeps its entry and only has its user fields replaced. No
                ' participant matching is done.
                i = DeviceIDs.IndexOf(DeviceID)
            End If

            Info = DeviceInfoList(i)
            Info.SetUserFields(Values)
            DeviceInfoList(i) = Info
        End Sub

        ' For V3 Swapping devices
        Private Function FindLikeUserDatas(ByVal sUserID As String) As Integer
            If sUserID Is Nothing Then
                '// verify if developers enter a null user ID
                Return -1
            End If

            Dim nCounter As Integer = 0
            Dim x As Integer
            Dim matchedID As Integer
            Dim nColUserId As Integer
            If m_oData.m_oCurrentParticipantList.HeaderNameHash.Contains("User ID") Then
                nColUserId = CType(m_oData.m_oCurrentParticipantList.HeaderNameHash.Item("User ID"), Integer)
            Else
                Return -1 'should never happen, but just in case
            End If

            '// try to find same user id in participant list. If found, return participant list index 
            For x = 0 To m_oData.m_oCurrentParticipantList.ParticipantInfoList.Count - 1
                Try
                    If m_oData.m_oCurrentParticipantList.ParticipantInfoList.Item(x).UserFields(nColUserId).ToUpper = sUserID.ToUpper Then
                        nCounter = nCounter + 1
                        matchedID = x
                    End If
                Catch ex As Exception

                End Try
            Next
            If nCounter = 1 Then
                '// we dont allow multiple users with same ID
                If m_oData.m_oCurrentParticipantList.ParticipantInfoList.Item(matchedID).ID = "" Then
                    Return matchedID
                End If
            End If
            Return -1
        End Function

        ' For V3 Swapping devices
        Private Function CheckUnknownParticipantUserData(ByVal sUserID As String) As Integer
            If sUserID Is Nothing Then
                '// verify if developers enter a null user ID
                Return -1
            End If

            Dim nCounter As Integer = 0
            Dim x As Integer
            Dim matchedID As Integer
            Dim nColUserId As Integer

            If m_oData.m_oCurrentParticipantList.HeaderNameHash.Contains("User ID") Then
                nColUserId = CType(m_oData.m_oCurrentParticipantList.HeaderNameHash.Item("User ID"), Integer)
            Else
                Return -1 'should never happen, but just in case
            End If

            For x = 0 To m_oData.m_oCurrentParticipantList.UnknownParticipantCount - 1
                Try
                    If m_oData.m_oCurrentParticipantList.UnknownParticipantInfoList.Item(x).UserFields(nColUserId).ToUpper = sUserID.ToUpper Then
                        nCounter = nCounter + 1
                        matchedID = x
                    End If
                Catch ex As Exception

                End Try
            Next
            If nCounter = 1 Then
                '// we dont allow multiple users with same ID
                Return matchedID
            End If

            Return -1
        End Function

        ''' <summary>
        ''' Scales each answered entry's points by the share of the answer window still left when
        ''' the device answered. For example, start 1000, end 11000, answer at 3000 and 50 points
        ''' give 8000/10000 = 0.8, so 40 points. An answer at EndTime scores 0.
        ''' </summary>
        Public Sub CalculateSpeedScoringPoints(ByVal StartTime As Long, ByVal EndTime As Long)
            Dim i As Integer
            Dim Info As DeviceInfo

            Dim TotalTime As Double
            Dim TotalTimeElapsed As Double

            Dim Points As Double
            Dim Percentage As Double

            TotalTime = EndTime - StartTime

            For i = 0 To DeviceInfoList.Count - 1

                Points = 0
                Info = DeviceInfoList(i)
                ' The scale is applied to the points already stored, so a second call on the same
                ' data scales them again.
                Points = Info.Points

                ' Only calculate the percentage if the user actually answered (and hence has
                ' a time value). 
                If (StartTime <= Info.Time) Then
                    TotalTimeElapsed = EndTime - Info.Time

                    ' A zero or negative window sets the points to 0 rather than dividing by it.
                    If TotalTime > 0 And TotalTimeElapsed <= TotalTime Then
                        Percentage = TotalTimeElapsed / TotalTime
                        Points = System.Math.Round(Percentage * Points, 2, MidpointRounding.AwayFromZero)
                    Else
                        Points = 0
                    End If
                    ' The entry is rewritten with the current question count and with the wager
                    ' and incorrect flags passed as False.
                    Info.SetValues(Info.ID, Info.LastResponse, Info.Time, Points, Info.Correct, _QuestionCount, False, False)
                    DeviceInfoList(i) = Info
                End If
            Next

        End Sub

        ''' <summary>
        ''' Builds one semicolon-terminated field per device, in list order, so each position
        ''' matches the device's index. An empty answer or a lone ";" becomes "-". For example, "A",
        ''' "" and "B;C" give "A;-;B;C;".
        ''' </summary>
        Public Function GetResponses() As String
            Dim o As New StringBuilder
            Dim i As Integer
            Dim Info As DeviceInfo
            Dim Str As String

            For i = 0 To DeviceInfoList.Count - 1
                Info = DeviceInfoList.Item(i)
                Str = Info.LastResponse
                If Str = "" Then
                    o.Append("-;")
                ElseIf Str = ";" Then
                    o.Append("-;")
                Else
                    'Some responses could hold multiple responses, so ; inside a response is kept as is.
                    o.Append(DeviceInfoList.Item(i).LastResponse + ";")
                End If
            Next

            Return o.ToString

        End Function

        ''' <summary>
        ''' Clears each entry but keeps every device in both lists, so indexes stay stable across
        ''' questions. HasResponses is not reset here, only in Initialize.
        ''' </summary>
        Public Sub ResetDevices()
            Dim i As Integer
            Dim Info As DeviceInfo

            For i = 0 To DeviceInfoList.Count - 1
                Info = DeviceInfoList.Item(i)
                Info.Clear()
                DeviceInfoList(i) = Info
            Next

            _ResponseCount = 0

            'Reset device info response counts and time
            _QuestionCount += 1


        End Sub

    End Structure

    ''' <summary>
    ''' This class contains the methods for communicating with the host using the vPad protocol.  It wraps up the communication,
    ''' passing along the data from the handlers.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class vPadHostAPI

        ''' <summary>
        ''' The listening socket, created once in the constructor and used by the listening code.
        ''' </summary>
        Private m_sHost As Socket
        Private m_oHostEntry As IPHostEntry
        Private m_oIPAddress As IPAddress
        Private m_oIPEndPoint As IPEndPoint
        Private m_iPort As Integer
        Private m_bIsListening As Boolean
        Private m_iBackL As Integer
        ''' <summary>
        ''' Listening and reclaim threads and their loop flags, used by the listening code.
        ''' </summary>
        Private ThreadListener As Thread
        Private m_bWork As Boolean = False
        ''' <summary>
        ''' One ClientHandler per accepted connection. Lookups by id scan this list in order and use
        ''' the first match.
        ''' </summary>
        Private ClientSockets As New ArrayList
        Private ContinueReclaim As Boolean = True
        Private ThreadReclaim As Thread
        Private bSingleLineMode As Boolean = False
        Private sEOL As String = vbCrLf
        Private bEnabled As Boolean = True
        Private bKeepAlive As Boolean = False
        Private iCounter As Integer
        Private Shared data As String = Nothing
        Private allDone As New ManualResetEvent(False)
        ''' <summary>
        ''' Connection ids that have been released. Shutdown(True) discards them and restarts
        ''' numbering through iCounter.
        ''' </summary>
        Protected oFreedConnIds As ArrayList
        ''' <summary>
        ''' Shared across instances. It holds the length of the last byte array passed to Send, not
        ''' a running total.
        ''' </summary>
        Private Shared LBytesSent As Integer = 0
        ''' <summary>
        ''' Uses backlog 5, port 1025 and the first address that DNS returns for the local host
        ''' name, in whatever address family that address has. ReuseAddress lets the port be bound
        ''' again after a restart. If setting it throws, execution breaks into an attached debugger.
        ''' </summary>
        Public Sub New()
            bEnabled = True
            oFreedConnIds = New ArrayList
            ClientSockets = New ArrayList
            m_iBackL = 5
            iCounter = 1
            m_iPort = 1025
            m_oHostEntry = Dns.GetHostEntry(Dns.GetHostName)
            m_oIPAddress = m_oHostEntry.AddressList(0)
            m_oIPEndPoint = New IPEndPoint(m_oIPAddress, m_iPort)
            m_sHost = New Socket(m_oIPAddress.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
            m_sHost.ExclusiveAddressUse = False
            Try
                m_sHost.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Catch ex As Exception
                Diagnostics.Debugger.Break()
            End Try
        End Sub

        Public Property AcceptData() As Boolean
            Get
                Return bEnabled
            End Get
            Set(ByVal value As Boolean)
                bEnabled = value
            End Set
        End Property

        Public ReadOnly Property BytesSent() As Integer
            Get
                Return LBytesSent
            End Get
        End Property

        ''' <summary>
        ''' The getter returns the socket's Connected state for the first handler with the id. If
        ''' none matches, it falls through and returns False. The setter only acts on False: it
        ''' sends the disconnect string and disconnects. Unlike Disconnect, it does not close the
        ''' socket or record the id as freed.
        ''' </summary>
        Default Public Property Connected(ByVal connectionId As Integer) As Boolean
            Get
                Dim i As Integer
                For i = 0 To ClientSockets.Count - 1
                    Dim oClientObject As ClientHandler = CType(ClientSockets.Item(i), ClientHandler)
                    If oClientObject.iConnID = connectionId Then
                        Return oClientObject.ClientSocket.Connected
                    End If
                Next
            End Get
            Set(ByVal value As Boolean)
                If value = False Then
                    Dim i As Integer
                    For i = 0 To ClientSockets.Count - 1
                        Dim oClientObject As ClientHandler = CType(ClientSockets.Item(i), ClientHandler)
                        If oClientObject.iConnID = connectionId Then

                            Send(oClientObject.ClientSocket, kVPadDisconnectString)
                            oClientObject.ClientSocket.Disconnect(False)
                            Return
                        End If
                    Next
                End If
            End Set
        End Property
        ''' <summary>
        ''' Marked handlers survive Shutdown unless AllConnections is True.
        ''' </summary>
        Public Sub SetAsvLinksConnection(ByVal ConnnectionID As Integer)
            Dim i As Integer
            For i = 0 To ClientSockets.Count - 1
                Dim oClientObject As ClientHandler = CType(ClientSockets.Item(i), ClientHandler)
                If oClientObject.iConnID = ConnnectionID Then
                    oClientObject.vLinksConnection = True
                    Exit For
                End If
            Next
        End Sub

        Public Property ConnectionBacklog() As Integer
            Get
                Return m_iBackL
            End Get
            Set(ByVal value As Integer)
                m_iBackL = value
            End Set
        End Property

        Public ReadOnly Property ConnectionCount() As Integer
            Get
                Return ClientSockets.Count
            End Get
        End Property

        ''' <summary>
        ''' Write-only shortcuts for the two Send overloads. An unknown id sends nothing.
        ''' </summary>
        Public WriteOnly Property DataToSend(ByVal connectionId As Integer) As String
            Set(ByVal value As String)
                Send(connectionId, value)
            End Set
        End Property

        Public WriteOnly Property DataToSendB(ByVal connectionId As Integer) As Byte()
            Set(ByVal value() As Byte)
                Send(connectionId, value)
            End Set
        End Property

        ''' <summary>
        ''' The index is ignored. One terminator string is shared by every connection, and EOLB
        ''' converts it to and from UTF-8 bytes.
        ''' </summary>
        Public Property EOL(ByVal index As Integer) As String
            Get
                Return sEOL
            End Get
            Set(ByVal value As String)
                sEOL = value
            End Set
        End Property

        Public Property EOLB(ByVal index As Integer) As Byte()
            Get
                Return System.Text.Encoding.UTF8.GetBytes(sEOL)
            End Get
            Set(ByVal value() As Byte)
                sEOL = System.Text.Encoding.UTF8.GetString(value)
            End Set
        End Property

        Public Property KeepAlive() As Boolean
            Get
                Return bKeepAlive
            End Get
            Set(ByVal value As Boolean)
                bKeepAlive = value
            End Set
        End Property

        ''' <summary>
        ''' Shared across instances. The setter applies a 10 second linger to every socket in
        ''' ClientSockets at the time of the call.
        ''' </summary>
        Private Shared bLinger As Boolean = True
        Public Property Linger() As Boolean
            Get
                Return bLinger
            End Get
            Set(ByVal value As Boolean)
                bLinger = value
                Dim i As Integer
                For i = 0 To ClientSockets.Count - 1
                    Dim oClientObject As ClientHandler = CType(ClientSockets.Item(i), ClientHandler)
                    oClientObject.ClientSocket.LingerState = New LingerOption(value, 10)
                Next
            End Set
        End Property

        ''' <summary>
        ''' The setter only starts or stops listening with the current backlog. The getter reads the
        ''' stored flag.
        ''' </summary>
        Public Property Listening() As Boolean
            Get
                Return m_bIsListening
            End Get
            Set(ByVal value As Boolean)
                If value = True Then
                    StartListening(m_iBackL)
                Else
                    StopListening()
                End If
            End Set
        End Property

        Public ReadOnly Property LocalAddress() As String
            Get
                Dim oNetworkInterface As NetworkInterface
                For Each oNetworkInterface In NetworkInterface.GetAllNetworkInterfaces()

                    If Not oNetworkInterface.GetIPProperties.GetIPv4Properties Is Nothing And _
                        oNetworkInterface.GetIPProperties.GatewayAddresses.Count > 0 AndAlso _
                        oNetworkInterface.GetIPProperties.GatewayAddresses.Item(0).Address.ToString() <> "0.0.0.0" Then
                        Dim oUnicastAddress As NetworkInformation.UnicastIPAddressInformation
                        For Each oUnicastAddress In oNetworkInterface.GetIPProperties.UnicastAddresses
                            If oUnicastAddress.Address.AddressFamily = AddressFamily.InterNetwork Then
                                Return oUnicastAddress.Address.ToString
                            End If
                        Next
                    End If
                Next oNetworkInterface

                Return m_oIPAddress.ToString

            End Get
        End Property

        Public ReadOnly Property LocalHost() As String
            Get
                Return Dns.GetHostName
            End Get
        End Property

        ''' <summary>
        ''' A new port only takes effect on the next bind, so listening is stopped and restarted
        ''' around the change. When not listening, the value is only stored.
        ''' </summary>
        Public Property LocalPort() As Integer
            Get
                Return m_iPort
            End Get
            Set(ByVal value As Integer)
                Dim bWasListening As Boolean = m_bIsListening
                If m_bIsListening Then
                    StopListening()
                End If
                m_iPort = value
                If bWasListening Then
                    StartListening(m_iBackL)
                End If
            End Set
        End Property

        Public ReadOnly Property RemoteHost(ByVal connectionId As Integer) As String
            Get
                Dim i As Integer
                For i = 0 To ClientSockets.Count - 1
                    Dim oClientObject As ClientHandler = CType(ClientSockets.Item(i), ClientHandler)
                    If oClientObject.iConnID = connectionId Then
                        ' This returns the address of the remote endpoint, or ""
                        ' if the ID is unknown.
                        Return CType(oClientObject.ClientSocket.RemoteEndPoint, IPEndPoint).Address.ToString
                    End If
                Next
                Return ""
            End Get
        End Property

        Public ReadOnly Property RemotePort(ByVal connectionId As Integer) As Integer
            Get
                Dim i As Integer
                For i = 0 To ClientSockets.Count - 1
                    Dim oClientObject As ClientHandler = CType(ClientSockets.Item(i), ClientHandler)
                    If oClientObject.iConnID = connectionId Then
                        Return CType(oClientObject.ClientSocket.RemoteEndPoint, IPEndPoint).Port
                    End If
                Next
                Return CInt("")
            End Get
        End Property

        Public Property SingleLineMode() As Boolean
            Get
                Return bSingleLineMode
            End Get
            Set(ByVal value As Boolean)
                bSingleLineMode = value
            End Set
        End Property

        ''' <summary>
        ''' Always returns an empty string, whatever the input.
        ''' </summary>
        Public Function Config(ByVal ConfigurationString As String) As String
            Return ""
        End Function

        ' This will take care of the disconnection
        Public Sub Disconnect(ByVal ConnectionId As Integer)
            Dim i As Integer
            For i = 0 To ClientSockets.Count - 1
                Dim oClientObject As ClientHandler = CType(ClientSockets.Item(i), ClientHandler)
                If oClientObject.iConnID = ConnectionId Then
                    Send(oClientObject.ClientSocket, kVPadDisconnectString)
                    oClientObject.ClientSocket.Disconnect(False)
                    oClientObject.ClientSocket.Close()
                    oFreedConnIds.Add(ConnectionId)
                    Return
                End If
            Next
            'got here, connection never found.  Should never happen, but who knows
        End Sub

        ''' <summary>
        ''' Only blocks the calling thread for 200 ms.
        ''' </summary>
        Public Sub DoEvents()
            'This does not apply to this component
            Thread.Sleep(200)
        End Sub

        Public Sub Send(ByVal connectionId As Integer, ByVal data() As Byte)
            Dim i As Integer
            Dim list As ArrayList = ClientList()
            For i = 0 To list.Count - 1
                Dim oClientObject As ClientHandler = CType(list.Item(i), ClientHandler)
                If oClientObject.iConnID = connectionId Then
                    ' Byte data is sent as it is.
                    LBytesSent = data.Length
                    ' BeginSend returns before the data is sent, and SendCallback handles
                    ' completion. BytesSent is updated before the send finishes.
                    oClientObject.ClientSocket.BeginSend(data, 0, data.Length, SocketFlags.None, New AsyncCallback(AddressOf SendCallback), oClientObject.ClientSocket)
                    Return
                End If
            Next
        End Sub
        Public Sub Send(ByVal connectionId As Integer, ByVal data As String)
            Dim i As Integer
            Dim list As ArrayList = ClientList()
            For i = 0 To list.Count - 1
                Dim oClientObject As ClientHandler = CType(list.Item(i), ClientHandler)
                If oClientObject.iConnID = connectionId Then
                    ' String data goes through the socket-level Send overload, the same one
                    ' Disconnect uses.
                    Send(oClientObject.ClientSocket, data)
                    Return
                End If
            Next
        End Sub

        Public Sub SendLine(ByVal connectionId As Integer, ByVal data As String)
            ' Always appends vbCrLf, whatever the EOL property holds.
            Send(connectionId, data + vbCrLf)
        End Sub

        ''' <summary>
        ''' With AllConnections False, only connections not marked by SetAsvLinksConnection are
        ''' closed and removed. Each one raises OnDisconnected with status 0 and "OK", and its id is
        ''' recorded as freed.
        ''' </summary>
        Public Sub Shutdown(Optional ByVal AllConnections As Boolean = False)
            StopListening()
            Dim i As Integer
            ' Walks backwards so that RemoveAt does not shift entries that have not been visited
            ' yet.
            For i = ClientSockets.Count - 1 To 0 Step -1
                Dim oClientObject As ClientHandler = CType(ClientSockets.Item(i), ClientHandler)
                If AllConnections OrElse oClientObject.vLinksConnection = False Then
                    If oClientObject.Alive Then oClientObject.StopSock()
                    oClientObject.disCon = True
                    Dim args As New DisconnectedEventArgs
                    args.connectionId = oClientObject.iConnID
                    args.description = "OK"
                    args.statusCode = 0
                    RaiseEvent OnDisconnected(args)
                    oFreedConnIds.Add(oClientObject.iConnID)
                    ClientSockets.RemoveAt(i)
                End If
            Next
            ' A full shutdown also discards the freed ids, restarts numbering at 1 and shuts down
            ' the listening socket. Any error from that shutdown is ignored.
            If AllConnections Then
                oFreedConnIds = New ArrayList
                iCounter = 1
                Try
                    m_sHost.Shutdown(SocketShutdown.Both)
                Catch ex As Exception
                End Try
            End If
        End Sub

        Public Event OnConnected As OnConnectedEventHandler
        ' Throw this when a new connection comes in
        Public Event OnConnectionRequest As OnConnectionRequestEventHandler
        ' Anytime there is data received
        Public Event OnDataIn As OnDataInEventHandler
        ' Anytime a connection drops
        Public Event OnDisconnected As OnDisconnectedEventHandler
        ' If there is an error
        Public Event OnError As OnErrorEventHandler
        ' Event that has not been implemented - wasn't sure how to trigger it
        Public Event OnReadyToSend As OnReadyToSendEventHandler

    End Class

End Class
End Namespace
