' Runs a TCP host that accepts response-device connections and a matching client that connects to
' such a host and sends UTF-8 text. StartListening rebuilds the listening socket and starts two
' threads: Listen issues one BeginAccept at a time and waits on allDone, and Reclaim removes dead
' handlers every 200 ms. AcceptCallback gives each new socket a connection id, reusing freed ids
' before taking a new one from iCounter. It then wraps the socket in a ClientHandler, whose own
' thread polls for data, answers ping and info markers, and reports data, errors and disconnects
' through the host's Fire methods. StopListening closes the socket, wakes Listen and joins both
' threads. The client connects asynchronously and sends only while bConn is set.
Option Strict Off
Namespace TurningPoint
Partial Public Class ResponseDevices
    
    Partial Public Class vPadHostAPI
        
        ''' <summary>
        ''' Returns False at once if already listening. It returns True only after the socket is
        ''' bound, listening and both threads are started. If an exception is caught, the function
        ''' ends without a Return and so yields the Boolean default, False.
        ''' </summary>
        Private Function StartListening(ByVal BackLog As Integer) As Boolean
            If Not m_bIsListening Then
                Try

                    '***************** Clean Connected connections ********************
                    Dim ix As Integer
                    Dim cc As ClientHandler
                    ' Any failure during cleanup abandons the rest of the loop, but the listener
                    ' is still rebuilt below.
                    Try
                        ' The walk runs backwards so RemoveAt never shifts an index not yet
                        ' visited. With three handlers, removing index 2 and then 1 leaves index 0
                        ' in place. Live handlers flagged as vLinksConnection survive a restart;
                        ' all other live ones are disconnected and dropped.
                        For ix = ClientSockets.Count - 1 To 0 Step -1
                            cc = ClientSockets(ix)
                            If cc.Alive = True And (Not cc.vLinksConnection) Then
                                Disconnect(cc.iConnID)
                                ClientSockets.RemoveAt(ix)
                            End If
                        Next
                    Catch ex As System.Exception
                    End Try
                    
                    '*********************************************************
                    Try

                        ' Disconnect throws on a listening socket that was never connected, so the
                        ' exception is swallowed and Close below still disposes the old socket.
                        m_sHost.Disconnect(True) 'disconnect any previous socket that may still be active
                    Catch ex As System.Exception
                    End Try
                    m_sHost.Close()

                    ' m_oIPAddress records the first local address, but the endpoint binds to
                    ' IPAddress.Any. The socket's address family therefore comes from Any, which
                    ' is IPv4.
                    m_oHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
                    m_oIPAddress = m_oHostEntry.AddressList(0)
                    m_oIPEndPoint = New System.Net.IPEndPoint(System.Net.IPAddress.Any, m_iPort)

                    m_sHost = New System.Net.Sockets.Socket(m_oIPEndPoint.AddressFamily, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)

                    ' Both options must be set before Bind. They let the port be bound again right
                    ' after a previous listener on it was closed.
                    m_sHost.SetSocketOption( _
                            System.Net.Sockets.SocketOptionLevel.Socket, _
                            System.Net.Sockets.SocketOptionName.ReuseAddress, True)
                    m_sHost.ExclusiveAddressUse = False
                    m_sHost.Bind(m_oIPEndPoint)
                    m_sHost.Listen(BackLog)

                    ' State flags change only after Listen succeeds, so a failed attempt leaves
                    ' m_bIsListening False and a later call can retry.
                    m_iBackL = BackLog
                    m_bIsListening = True

                    'Here, we know we have succeeded
                    Me.m_bWork = True

                    ' The flag must be True before the thread starts, or Reclaim's While loop
                    ' would exit on its first check.
                    Me.ContinueReclaim = True
                    Me.ThreadReclaim = New System.Threading.Thread( _
                       New System.Threading.ThreadStart(AddressOf Reclaim))
                    Me.ThreadReclaim.Start()

                    ' start listening with a fresh, new thread (the previous one was
                    ' stopped by the previous disconnect)
                    Me.ThreadListener = New System.Threading.Thread( _
                         New System.Threading.ThreadStart(AddressOf Listen))
                    Me.ThreadListener.Start()

                    Return True
                Catch exp As System.Net.Sockets.SocketException
                    ' Only access-denied and address-in-use errors show a message; any other
                    ' socket error returns False silently.
                    Select Case exp.SocketErrorCode

                        Case Net.Sockets.SocketError.AccessDenied, Net.Sockets.SocketError.AddressAlreadyInUse
                            TPMessageBox(CStr(DISPLAYTEXT("Setup-PortInUse")), "DraleZa", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    End Select
                Catch exp As System.Exception
                    TPMessageBox(exp.ToString, "DraleZa", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                End Try
            Else
                Return False
            End If
        End Function

        'ar is the asyncresult from the accept call
        Private Sub AcceptCallback(ByVal ar As IAsyncResult)
            Dim iConnectionID As Integer
            Try
                ' Signalling first lets the Listen loop issue the next BeginAccept while this
                ' connection is still being set up.
                Me.allDone.Set()

                'First order of business, make sure we launch another callback if necessary:
                If Me.m_bIsListening Then

                    ' The id is taken tentatively from iCounter and replaced below if a freed id
                    ' exists. With iCounter 5 and freed ids {2}, the connection gets 2 and
                    ' iCounter stays 5; with no freed ids, it gets 5 and iCounter becomes 6.
                    iConnectionID = iCounter

                    Dim bIdFromCounter As Boolean = False

                    'accepts the connection
                    Dim sTmpIn As System.Net.Sockets.Socket = CType(ar.AsyncState, System.Net.Sockets.Socket).EndAccept(ar)

                    ' Freed ids are reused oldest first, since entry 0 is taken and removed.
                    If oFreedConnIds.Count > 0 Then
                        bIdFromCounter = False
                        iConnectionID = CType(oFreedConnIds.Item(0), Integer)
                        oFreedConnIds.RemoveAt(0)
                    Else
                        bIdFromCounter = True
                    End If

                    'we are now semi-running on a different thread
                    'so we avoid running hostlink code here

                    'new connection, let's create a new channel
                    'and assume it's approved for now

                    Dim oHandler As New ClientHandler(sTmpIn, Me, iConnectionID)

                    'ok, here we are no longer in acceptcallback, to start receiving data

                    ' Start the handler before raising OnConnected, so its receive thread and
                    ' keep-alive clock are already running when listeners learn the id. Reclaim
                    ' takes the same lock, so it never sees the handler before it has started.
                    SyncLock ClientSockets.SyncRoot
                        ClientSockets.Add(oHandler)
                        oHandler.Start()
                    End SyncLock

                    Dim oArg As New ConnectedEventArgs
                    oArg.connectionId = iConnectionID
                    oArg.description = "OK"
                    oArg.statusCode = 0

                    ' bIdFromCounter is True only when the id came from iCounter, so iCounter moves
                    ' past it here. A reused id leaves iCounter unchanged.
                    If bIdFromCounter = True Then
                        iCounter = iCounter + 1
                    End If

                    ' The event runs on the thread that completed the accept, not on the thread
                    ' that called StartListening.
                    RaiseEvent OnConnected(oArg)
                End If

            Catch ex As System.ObjectDisposedException
                ' This exception occurs where the client prematurely 
                ' closes their socket. It's valid, so we make a check
                ' for it here and tidy up.
            Catch ex As Exception
                ' iConnectionID already holds iCounter's value from the top of the method, so the
                ' error carries that value even if the failure came before a freed id was chosen.
                Dim oArg As New ErrorEventArgs
                oArg.connectionId = iConnectionID
                oArg.description = "Error on connection"
                oArg.errorCode = 1
                RaiseEvent OnError(oArg)
            End Try
        End Sub

        '*************************************************************************************
        'CommEngine processes by reading/writing from assigned socket
        ' The StateObjects are a convenient way to attach additional items to the socket

        Private Class StateObject
            ' Client socket.
            Public workSocket As System.Net.Sockets.Socket = Nothing
            ' Size of receive buffer.
            Public Const BufferSize As Integer = 1024 
            ''' <summary>
            ''' VB array bounds are inclusive, so this buffer holds BufferSize + 1 = 1025 bytes.
            ''' </summary>
            Public buffer(BufferSize) As Byte
            ' Received data string.
            ' may need to be public as we will append asynchronously from the transfer process
            Public sb As New System.Text.StringBuilder 
        End Class

        'starts the process to read from a socket

        Private Shared Sub ReadCallback(ByVal ar As IAsyncResult)

            ' Completes one receive, decodes the bytes read as UTF-8 and appends them to the
            ' state's builder. It then echoes the builder's whole contents to the same socket. If
            ' sb already held "ab" and "c" arrives, "abc" is sent back, not just "c".
            Dim sChatData As String = String.Empty
            'Retrieve the state object and the handler socket
            'from the asynchronous state object.
            Dim state As StateObject = CType(ar.AsyncState, StateObject)
            Dim handler As System.Net.Sockets.Socket = state.workSocket
            Dim bytesRead As Integer = handler.EndReceive(ar)

            If bytesRead > 0 Then

                'the data can be converted to a string and thus appended to our writes
                'we do this to support a text exchange between the machines
                ' For now text is exchanged in UTF8 format
                state.sb.Append(System.Text.Encoding.UTF8.GetString(state.buffer, 0, bytesRead))
                sChatData = state.sb.ToString
                System.Console.WriteLine(sChatData)
                Send(handler, sChatData)
            End If

        End Sub

        'simply gathers up the data, typically associated with another socket
        'to send
        Private Shared Sub Send(ByVal handler As System.Net.Sockets.Socket, _
                               ByVal data As String)
            ' convert the string data to byte data using UTF8 encoding.
            Dim byteData() As Byte = System.Text.Encoding.UTF8.GetBytes(data)
            ' Records the encoded length, not the character count. A two-character string with one
            ' non-ASCII letter can encode to three bytes.
            LBytesSent = byteData.Length

            ' begin sending the data to the remote device.
            handler.BeginSend(byteData, 0, byteData.Length, _
                System.Net.Sockets.SocketFlags.None, New System.AsyncCallback(AddressOf SendCallback), handler)

        End Sub

        
        ''' <summary>
        ''' Completes a send started by Send. Any failure is only written to the console and does
        ''' not raise an event.
        ''' </summary>
        Private Shared Sub SendCallback(ByVal ar As IAsyncResult)
            ' retrieve the socket from the state object.
            Try

                'socket needs its reply object
                Dim handler As System.Net.Sockets.Socket = _
                    CType(ar.AsyncState, System.Net.Sockets.Socket)
                ' complete sending the data to the remote device.
                Dim bytesSent As Integer = handler.EndSend(ar)

            Catch e As Exception
                Console.WriteLine(e.ToString())
            End Try
        End Sub

        '*******************************************************************************************

        Private Function StopListening() As Boolean
            ' The order matters here. Closing the socket ends the pending accept, clearing m_bWork
            ' and setting allDone wakes Listen so it sees the flag and returns, and only then is
            ' the join safe. Reclaim is stopped after that, and m_bIsListening is cleared last, so
            ' StartListening cannot run mid-shutdown.
            If Me.m_bIsListening Then

                Try
                    If (m_sHost.Connected) Then
                        m_sHost.Shutdown(Net.Sockets.SocketShutdown.Both)
                    End If
                    m_sHost.Close()
                Catch ex As Exception
                End Try

                'the loop will be terminated
                Me.m_bWork = False

                'Set the event to signaled state.
                allDone.Set()

                'Wait for work Thread to exit
                ThreadListener.Join()

                Me.ContinueReclaim = False
                Me.ThreadReclaim.Join()
                Me.m_bIsListening = False
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' A handler counts as dead once its thread has ended. If Process already reported the end,
        ''' it set disCon, and Reclaim only removes the handler. Otherwise Reclaim raises
        ''' OnDisconnected and frees the id itself. This keeps each id from being reported or freed
        ''' twice by these two paths.
        ''' </summary>
        Private Sub Reclaim()

            Dim ix As Integer
            Dim list As ArrayList
            While ContinueReclaim
                ' Backwards walk over a copy taken under the lock; handlers added meanwhile are
                ' visited on the next pass.
                list = ClientList()
                For ix = list.Count - 1 To 0 Step -1
                    Dim cc As ClientHandler = list(ix)
                    If Not cc.Alive Then
                        If Not cc.disCon Then
                            Dim oReturn As New DisconnectedEventArgs
                            oReturn.connectionId = cc.iConnID
                            oReturn.description = "OK"
                            oReturn.statusCode = 0
                            RaiseEvent OnDisconnected(oReturn)
                            oFreedConnIds.Add(cc.iConnID)
                        End If
                        SyncLock ClientSockets.SyncRoot
                            ClientSockets.Remove(cc)
                        End SyncLock
                    End If
                Next
                ' This sets how often dead handlers are noticed, so OnDisconnected can lag a
                ' thread's end by up to about 200 ms.
                Threading.Thread.Sleep(200)
            End While

        End Sub

        ''' <summary>
        ''' Returns a snapshot taken under the lock. Reclaim can then raise events without holding
        ''' the lock, and AcceptCallback can add handlers in the meantime.
        ''' </summary>
        Private Function ClientList() As ArrayList
            SyncLock ClientSockets.SyncRoot
                Return New ArrayList(ClientSockets)
            End SyncLock
        End Function

#Region "A C T I V E   E V E N T S"

        ''' <summary>
        ''' These wrappers exist because RaiseEvent works only inside the declaring class, so the
        ''' nested ClientHandler raises host events through them.
        ''' </summary>
        Private Sub FireOnDataInEvent(ByVal e As DataInEventArgs)
            RaiseEvent OnDataIn(e)
        End Sub

        Private Sub FireOnConnectedEvent(ByVal e As ConnectedEventArgs)
            RaiseEvent OnConnected(e)
        End Sub

        Private Sub FireOnConnectionRequestEvent(ByVal e As ConnectionRequestEventArgs)
            RaiseEvent OnConnectionRequest(e)
        End Sub


        Private Sub FireOnDisconnectedEvent(ByVal e As DisconnectedEventArgs)
            RaiseEvent OnDisconnected(e)
        End Sub

        Private Sub FireOnErrorEvent(ByVal e As ErrorEventArgs)
            RaiseEvent OnError(e)
        End Sub

        Private Sub FireOnReadyToSendEvent(ByVal e As ReadyToSendEventArgs)
            RaiseEvent OnReadyToSend(e)
        End Sub

        ''' <summary>
        ''' Each pass arms one asynchronous accept and blocks until AcceptCallback or StopListening
        ''' sets allDone. Any exception, such as BeginAccept on a closed socket, ends the loop and
        ''' the thread quietly.
        ''' </summary>
        Private Sub Listen()
            ' set max packet size to 1024 bytes     
            Dim buffer(1024) As Byte

            Try
                While m_bWork
                    'Set the event to nonsignaled state.
                    allDone.Reset()
                    'Start an asynchronous socket to listen for connections.
                    m_sHost.BeginAccept(New AsyncCallback(AddressOf AcceptCallback), m_sHost)
                    'Wait until a connection is made before continuing.
                    allDone.WaitOne()
                End While
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "E V E N T   D E F I N I T I O N 'E V E N T   D E F I N I T I O N S"

        ' ==================================================================================== '
        Public Class ConnectedEventArgs
            Public connectionId As Integer
            Public statusCode As Integer = 0
            Public description As String = "OK"
        End Class

        ''' <summary>
        ''' A request is treated as accepted unless a handler sets Accept to False.
        ''' </summary>
        Public Class ConnectionRequestEventArgs
            Private bAccept As Boolean = True
            Public Property Accept() As Boolean
                Get
                    Return bAccept
                End Get
                Set(ByVal Value As Boolean)
                    bAccept = Value
                End Set
            End Property
        End Class

        Public Class DataInEventArgs
            Public connectionId As Integer
            Public text As String
            Public textB() As Byte
            ''' <summary>
            ''' EOL defaults to True, so a data event marks a complete line unless it is set
            ''' otherwise.
            ''' </summary>
            Public EOL As Boolean = True
        End Class

        Public Class DisconnectedEventArgs
            Public connectionId As Integer
            Public statusCode As Integer
            Public description As String
        End Class

        Public Class ErrorEventArgs
            Public errorCode As Integer
            Public description As String
            Public connectionId As Integer
        End Class

        Public Class ReadyToSendEventArgs
            Public connectionId As Integer
        End Class

        'handles disconnect too
        Private Class ClientHandler
            Public ClientSocket As System.Net.Sockets.Socket
            ' Thread signal.
            Public ContinueProcess As Boolean = False

            ' simply listening on this Client Socket
            Public ClientThread As System.Threading.Thread
            Public oHost As vPadHostAPI
            Public iConnID As Integer
            Public disCon As Boolean
            Private _vLinksConnection As Boolean = False
            ''' <summary>
            ''' Nine ASCII characters, so its UTF-8 byte count equals PingText.Length, which is the
            ''' size Send uses below.
            ''' </summary>
            Public PingText As String = "vp2PING_]"
            ''' <summary>
            ''' Updated on every read; the keep-alive checks measure silence from this time.
            ''' </summary>
            Private dtLastRead As DateTime = Now

            Private bDoPrivatePing As Boolean = False
            ''' <summary>
            ''' After 20 s of silence one ping is sent; after 30 s the link is dropped. With the
            ''' last read at t, a ping goes out just after t+20 and the link ends just after t+30
            ''' unless data arrives.
            ''' </summary>
            Private tsAliveTimer As TimeSpan = TimeSpan.FromSeconds(20)
            Private tsAliveTimeOut As TimeSpan = TimeSpan.FromSeconds(30)
            ''' <summary>
            ''' Keeps the ping to one per silent spell; it is cleared whenever data arrives.
            ''' </summary>
            Private bWaitingForPing As Boolean = False

            Public Property vLinksConnection() As Boolean
                Get
                    Return _vLinksConnection
                End Get
                Set(ByVal value As Boolean)
                    _vLinksConnection = value
                End Set
            End Property

            Public Sub New(ByRef Sock As System.Net.Sockets.Socket, ByRef you As vPadHostAPI, ByVal iCID As Integer)
                Me.oHost = you
                Me.ClientSocket = Sock

                ' With bLinger True, closing this socket may block for up to 10 s while unsent
                ' data is flushed.
                Me.ClientSocket.LingerState = New System.Net.Sockets.LingerOption(bLinger, 10)

                Me.iConnID = iCID
                disCon = False
            End Sub


            ''' <summary>
            ''' ContinueProcess is set before the thread starts so the loop's first check passes.
            ''' dtLastRead is reset here so the keep-alive clock counts from start, not from
            ''' construction.
            ''' </summary>
            Public Sub Start()
                Me.ContinueProcess = True
                ClientThread = New System.Threading.Thread( _
                     New System.Threading.ThreadStart(AddressOf Process))
                ClientThread.Start()

                dtLastRead = Now()

            End Sub

            Public Sub Process()
                'could be dangerous, remotely control sizes
                Dim data() As Byte
                Dim sText As String = ""
                Dim ns As New System.Net.Sockets.NetworkStream(ClientSocket, False)
                If Not ClientSocket Is Nothing Then
                    ' Reads wait at most 100 ms; a timed-out read raises IOException and takes the
                    ' abrupt-disconnection path.
                    ClientSocket.ReceiveTimeout = 100
                    ns = New System.Net.Sockets.NetworkStream(ClientSocket, False)
                    While ContinueProcess
                        ' Upper-bound sizing gives ReceiveBufferSize + 1 bytes. Only the first
                        ' iNumRead bytes come from a read, and only they go out as textB.
                        Dim bAvail As Boolean = False
                        Try
                            ' The buffer is reallocated every pass because it is handed to
                            ' listeners below after being trimmed.
                            data = New Byte(ClientSocket.ReceiveBufferSize) {}
                            ' DataAvailable throws once the socket is closed, which ends the loop
                            ' without setting disCon, so Reclaim reports the disconnect.
                            bAvail = ns.DataAvailable
                        Catch ex As Exception
                            ' The socket was closed (Disconnect, a restart) while the loop ran.
                            Exit While
                        End Try
                        If bAvail Then 'alive
                            dtLastRead = Now 'just to monitor disconnects
                            bWaitingForPing = False
                            Try
                                Dim iNumRead As Integer = ns.Read(data, 0, ClientSocket.ReceiveBufferSize)
                                If iNumRead > 0 Then
                                    sText = System.Text.Encoding.UTF8.GetString(data, 0, iNumRead)
                                    ' In VB, comparing a string to Nothing treats Nothing as "",
                                    ' so this test only skips empty text.
                                    If sText <> Nothing Then
                                        ' A disconnect marker ends the session. disCon is set so
                                        ' Reclaim will not report it again, and Exit While skips
                                        ' the data event for this read.
                                        If sText.Contains(kVPadDisconnectString) Then
                                            disCon = True
                                            Dim oArg2 As New DisconnectedEventArgs
                                            oArg2.connectionId = iConnID
                                            oArg2.description = "OK"
                                            oArg2.statusCode = 0
                                            oHost.FireOnDisconnectedEvent(oArg2)
                                            oHost.oFreedConnIds.Add(iConnID)
                                            Exit While
                                        Else
                                            ' The markers are nine characters, so shorter text
                                            ' cannot hold one. "vp2PING_]hello" becomes "hello"
                                            ' and a PONG is sent back. A lone "vp2PONG_]" becomes
                                            ' "", which then fails the length checks that follow.
                                            If sText.Length > 8 AndAlso sText.Contains("vp2PONG_]") Then
                                                sText = sText.Replace("vp2PONG_]", "")
                                            End If
                                            If sText.Length > 8 AndAlso sText.Contains("vp2PING_]") Then
                                                sText = sText.Replace("vp2PING_]", "")
                                                ' The byte count 9 matches the ASCII marker's UTF-8
                                                ' length.
                                                ClientSocket.Send(System.Text.Encoding.UTF8.GetBytes("vp2PONG_]"), 9, System.Net.Sockets.SocketFlags.None)
                                            End If
                                            ' Info markers are acknowledged but left in the text,
                                            ' so listeners still receive them.
                                            If sText.Length > 8 AndAlso sText.Contains("vp2INFO_|") Then
                                                ClientSocket.Send(System.Text.Encoding.UTF8.GetBytes("vp2ACK_]"), 8, System.Net.Sockets.SocketFlags.None)
                                            End If
                                        End If
                                    End If
                                    Console.WriteLine(sText)

                                    Dim oArg As New DataInEventArgs
                                    oArg.connectionId = iConnID
                                    oArg.text = sText
                                    ' Trims the buffer to the bytes actually read. textB keeps the
                                    ' raw bytes, including any ping or pong markers stripped from
                                    ' text.
                                    ReDim Preserve data(iNumRead - 1)
                                    oArg.textB = data
                                    oHost.FireOnDataInEvent(oArg)
                                End If

                            Catch ioe As System.IO.IOException
                                ' This path raises only OnError. Because disCon is set, Reclaim
                                ' will not raise OnDisconnected for it either.
                                disCon = True
                                Dim oParam As New ErrorEventArgs
                                oParam.connectionId = iConnID
                                oParam.description = "Abrupt disconnection"
                                oParam.errorCode = -1
                                oHost.FireOnErrorEvent(oParam)
                                oHost.oFreedConnIds.Add(iConnID)
                                Exit While
                            Catch sockErr As System.Net.Sockets.SocketException
                                ' Unlike the IOException path, a socket error raises both OnError
                                ' and OnDisconnected before freeing the id.
                                disCon = True
                                Dim oParam As New ErrorEventArgs
                                oParam.connectionId = iConnID
                                oParam.description = "Abrupt disconnection"
                                oParam.errorCode = -1
                                oHost.FireOnErrorEvent(oParam)
                                Dim oArg As New DisconnectedEventArgs
                                oArg.connectionId = iConnID
                                oArg.description = "OK"
                                oArg.statusCode = 0
                                oHost.FireOnDisconnectedEvent(oArg)
                                oHost.oFreedConnIds.Add(iConnID)
                                Exit While
                            End Try

                        Else 'not receiving
                            Try
                                Dim dt As Date = Now
                                ' Silence longer than 30 s is turned into an exception so it
                                ' shares the disconnect handling in the Catch. A ping whose Send
                                ' fails lands there too.
                                If dtLastRead + tsAliveTimeOut < dt Then
                                    Throw New Exception("TimeOut")
                                End If
                                If dtLastRead + tsAliveTimer < Now And Not bWaitingForPing Then
                                    bWaitingForPing = True
                                    ClientSocket.Send(System.Text.Encoding.UTF8.GetBytes(PingText), PingText.Length, System.Net.Sockets.SocketFlags.None)
                                End If
                            Catch ex As Exception

                                Try
                                    ' Tries to tell the peer the link is ending; a failure here is
                                    ' ignored, since the socket is closed right after.
                                    vPadHostAPI.Send(ClientSocket, kVPadDisconnectString)
                                Catch

                                End Try

                                disCon = True
                                Dim oParam As New ErrorEventArgs
                                oParam.connectionId = iConnID
                                oParam.description = "Abrupt disconnection"
                                oParam.errorCode = -1
                                oHost.FireOnErrorEvent(oParam)
                                Dim oArg As New DisconnectedEventArgs
                                oArg.connectionId = iConnID
                                oArg.description = "OK"
                                oArg.statusCode = 0
                                oHost.FireOnDisconnectedEvent(oArg)
                                oHost.oFreedConnIds.Add(iConnID)
                                Exit While
                            End Try
                        End If
                        ' The 50 ms pause sets the polling rate for both reads and keep-alive
                        ' checks.
                        Threading.Thread.Sleep(50)
                    End While
                    ' The stream was made without owning the socket, so the socket is closed
                    ' separately. Both closes run whichever way the loop ended.
                    ns.Close()
                    Me.ClientSocket.Close()
                End If
            End Sub

            ''' <summary>
            ''' Clears the loop flag, sends the disconnect marker, and then blocks until the polling
            ''' thread finishes its current pass.
            ''' </summary>
            Public Sub StopSock()
                ContinueProcess = False
                vPadHostAPI.Send(Me.ClientSocket, kVPadDisconnectString)

                If Not ClientThread Is Nothing AndAlso ClientThread.IsAlive Then ClientThread.Join()
            End Sub
            ''' <summary>
            ''' Reflects only whether the polling thread is running, not the socket's state.
            ''' </summary>
            Public ReadOnly Property Alive() As Boolean
                Get
                    If Not ClientThread Is Nothing AndAlso ClientThread.IsAlive Then
                        Return True
                    End If
                    Return False
                End Get

            End Property
        End Class

#End Region

        Public Delegate Sub OnConnectedEventHandler(ByVal e As ConnectedEventArgs)
        Public Delegate Sub OnConnectionRequestEventHandler(ByVal e As ConnectionRequestEventArgs)
        Public Delegate Sub OnDataInEventHandler(ByVal e As DataInEventArgs)
        Public Delegate Sub OnDisconnectedEventHandler(ByVal e As DisconnectedEventArgs)
        Public Delegate Sub OnErrorEventHandler(ByVal e As ErrorEventArgs)
        Public Delegate Sub OnReadyToSendEventHandler(ByVal e As ReadyToSendEventArgs)

    End Class
    
    Partial Public Class vPadClientAPI
        ''' <summary>
        ''' Guards Connect so a second call cannot start while a connection attempt is pending.
        ''' </summary>
        Private bConnecting As Boolean = False
        Private m_sHost As System.Net.Sockets.Socket
        Private m_oHostEntry As System.Net.IPHostEntry
        Private m_oIPAddress As System.Net.IPAddress
        Private m_oIPEndPoint As System.Net.IPEndPoint
        Private m_iPort As Integer
        Private m_iBackL As Integer 'the backlog number as set by callers
        Private m_bWork As Boolean = False
        Private bSingleLineMode As Boolean = False
        Private sEOL As String = vbCrLf
        Private bEnabled As Boolean = True
        Private bKeepAlive As Boolean = False
        Private iCounter As Integer
        Private bConn As Boolean
        Private endIP As String
        Private endPrt As Integer

        Private ThreadReader As Threading.Thread
        Private ContinueProcess As Boolean

        ''' <summary>
        ''' Defaults are port 1001 and a backlog of 5. The first address of the local host fixes the
        ''' address family used for every socket this client creates.
        ''' </summary>
        Sub New()
            bEnabled = True
            bConn = False
            m_iBackL = 5
            iCounter = 1
            m_iPort = 1001
            m_oHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
            m_oIPAddress = m_oHostEntry.AddressList(0)
            m_oIPEndPoint = New System.Net.IPEndPoint(m_oIPAddress, m_iPort)
            m_sHost = New System.Net.Sockets.Socket(m_oIPAddress.AddressFamily, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
        End Sub

        Public Property AcceptData() As Boolean
            Get
                Return bEnabled
            End Get
            Set(ByVal Value As Boolean)
                bEnabled = Value
            End Set
        End Property

        Public ReadOnly Property BytesSent() As Integer
            Get
                Return LBytesSent
            End Get
        End Property

        Public Property Connected() As Boolean
            Get
                Return bConn
            End Get
            Set(ByVal value As Boolean)
                ' Setting True connects to the stored RemoteHost and RemotePort; setting False
                ' disconnects.
                If value = True Then
                    Me.Connect(endIP, endPrt)
                Else
                    Disconnect()
                End If
            End Set
        End Property


        Public WriteOnly Property DataToSend() As String
            Set(ByVal Value As String)
                Send(Value)
            End Set
        End Property

        Public WriteOnly Property DataToSendB() As Byte()
            Set(ByVal Value() As Byte)
                ' The bytes are decoded as UTF-8 before sending, so sequences that are not valid
                ' UTF-8 do not reach the peer unchanged.
                Send(System.Text.Encoding.UTF8.GetString(Value))
            End Set
        End Property

        ''' <summary>
        ''' The index argument is ignored; every index reads and writes the same end-of-line string.
        ''' </summary>
        Default Public Property EOL(ByVal index As Integer) As String
            Get
                Return sEOL
            End Get
            Set(ByVal Value As String)
                sEOL = Value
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
            Set(ByVal Value As Boolean)
                bKeepAlive = Value
            End Set
        End Property

        Public Property Linger() As Boolean
            Get
                Return bLinger
            End Get
            Set(ByVal Value As Boolean)
                ' bLinger is Shared, so this setting is seen by every instance of the class.
                bLinger = Value
                m_sHost.LingerState = New System.Net.Sockets.LingerOption(Value, 5)
            End Set
        End Property

        Public ReadOnly Property LocalAddress(ByVal index As Integer) As String
            Get
                Return m_oIPAddress.ToString
            End Get
        End Property

        Public ReadOnly Property LocalHost(ByVal index As Integer) As String
            Get
                Return System.Net.Dns.GetHostName()
            End Get
        End Property

        Public Property LocalPort() As Integer
            Get
                Return m_iPort
            End Get
            Set(ByVal Value As Integer)
                ' When connected, the old socket is disconnected and a new one is made, then
                ' connected synchronously to the stored remote host and port. bConn is not changed
                ' here.
                Dim bWasConnected As Boolean = bConn
                If bConn = True Then
                    m_sHost.Disconnect(True)
                End If
                m_iPort = Value
                m_oIPEndPoint = New System.Net.IPEndPoint(m_oIPAddress, m_iPort)
                m_sHost = New System.Net.Sockets.Socket(m_oIPAddress.AddressFamily, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)

                If bWasConnected Then
                    Dim endPt As New System.Net.IPEndPoint(System.Net.Dns.GetHostEntry(endIP).AddressList(0), endPrt)
                    m_sHost.Connect(endPt)
                End If
            End Set
        End Property

        Public Property RemoteHost() As String
            Get
                Return endIP
            End Get
            Set(ByVal value As String)
                endIP = value
            End Set
        End Property


        Public Property RemotePort() As Integer
            Get
                Return endPrt
            End Get
            Set(ByVal value As Integer)
                endPrt = value
            End Set
        End Property

        Public Property SingleLineMode() As Boolean
            Get
                Return bSingleLineMode
            End Get
            Set(ByVal Value As Boolean)
                bSingleLineMode = Value
            End Set
        End Property

        'Add this to the internal info
        Public Function Config(ByVal ConfigurationString As String) As String
            ' Always returns an empty string; the configuration string is not read.
            Return ""
        End Function

        'async begin connect
        Public Sub Connect(ByVal Host As String, ByVal Port As Integer)
            ' Returns silently if a connection is already pending or made. The host name is
            ' resolved here, and its first address is used.
            If bConnecting Or bConn Then Exit Sub
            bConnecting = True
            endIP = Host
            endPrt = Port

            Dim oRemoteEndPoint As New System.Net.IPEndPoint(System.Net.Dns.GetHostEntry(endIP).AddressList(0), endPrt)
            m_sHost = New System.Net.Sockets.Socket(m_oIPAddress.AddressFamily, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)

            m_sHost.BeginConnect(oRemoteEndPoint, New AsyncCallback(AddressOf WhenConnected), m_sHost)
        End Sub

        'async begin disconnect to avoid deadlocks while on same thread
        Public Sub Disconnect()
            ' Stops the reader thread first and blocks until it ends, then sends the disconnect
            ' marker, which is dropped if bConn is already False. Only then does it start the
            ' asynchronous disconnect, passing False so the socket is not kept for reuse.
            ContinueProcess = False
            If Not ThreadReader Is Nothing Then
                If ThreadReader.IsAlive Then
                    ThreadReader.Join()
                End If
            End If
            Send(kVPadDisconnectString)
            m_sHost.BeginDisconnect(False, New AsyncCallback(AddressOf WhenDisconnected), m_sHost)
        End Sub

        ''' <summary>
        ''' Only pauses the calling thread for 200 ms; it pumps no messages.
        ''' </summary>
        Public Overloads Sub DoEvents()
            System.Threading.Thread.Sleep(200)
        End Sub

        Public Event OnConnected As OnConnectedEventHandler
        Public Event OnConnectionStatus As OnConnectionStatusEventHandler
        Public Event OnDataIn As OnDataInEventHandler

        'simply gathers up the data, typically associated with another socket
        'to send

        Private Shared data As String = Nothing
        ''' <summary>
        ''' These fields are Shared, so every instance of the class sees the same values.
        ''' </summary>
        Private Shared allDone As New System.Threading.ManualResetEvent(False)
        Private Shared LBytesSent As Integer = 0
        Private Shared bLinger As Boolean = True

        Public Sub Send(ByVal data As String)

            ' Sends are dropped without notice while not connected.
            If Not bConn Then
                Exit Sub
            End If

            ' convert the string data to byte data using UTF8 encoding.
            Dim byteData() As Byte = System.Text.Encoding.UTF8.GetBytes(data)
            ' Holds the byte length of the most recent send, which BytesSent reports. Because the
            ' field is Shared, the most recent send by any instance wins.
            LBytesSent = byteData.Length
            ' begin sending the data to the remote device.
            Try

                m_sHost.BeginSend(byteData, 0, byteData.Length, System.Net.Sockets.SocketFlags.None, New System.AsyncCallback(AddressOf SendCallback), m_sHost)
            Catch err As Exception
                ' A failure to start the send shows a message box and raises OnError; no
                ' connection id is set on the error.
                TPMessageBox(err.ToString, "DraleZa", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Dim oError As New ErrorEventArgs
                oError.description = err.ToString
                oError.errorCode = 1
                RaiseEvent OnError(oError)
            End Try

        End Sub

        ''' <summary>
        ''' Unlike the string overload, this one has no Try, so an exception from BeginSend reaches
        ''' the caller.
        ''' </summary>
        Public Sub Send(ByVal data() As Byte)

            If Not bConn Then
                Exit Sub
            End If

            Dim byteData() As Byte = data
            LBytesSent = byteData.Length
            ' begin sending the data to the remote device.
            m_sHost.BeginSend(byteData, 0, byteData.Length, System.Net.Sockets.SocketFlags.None, New System.AsyncCallback(AddressOf SendCallback), m_sHost)
        End Sub

        Public Sub SendLine(ByVal data As String)
            ' Always appends CRLF, whatever the EOL property holds.
            Send(data & vbCrLf)
        End Sub

    End Class
End Class
End Namespace
