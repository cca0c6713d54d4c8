Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace TurningPoint
Public Class vPadHostAPI

    '*******************************************
    ' Modification of these classes
    ' is not recommended, unless you fully 
    ' understand the consequences of your 
    ' actions
    ' Please take your time reading these
    ' classes and the comments provided.
    '*******************************************

    ' ***************************************************************
    ' ***   Declare Variables
    ' ***************************************************************
    Private m_sHost As Socket ' Socket that will be listening
    Private m_oHostEntry As IPHostEntry ' IP Host Entry Object that will be used to find the ip address
    Private m_oIPAddress As IPAddress ' IPAddress Object that will hold the address that will b e used
    Private m_oIPEndPoint As IPEndPoint ' IPEndPoint Object that will hold the ip and port used together

    Private m_iPort As Integer ' The Port that is currently being listened on
    Private m_bIsListening As Boolean ' Bool Indicating if we are listening
    Private m_iBackL As Integer ' The backlog of the current listen
    Private ThreadListener As Thread ' The thread that will listen for connection events
    Private m_bWork As Boolean = False ' Bool indicating whether to continue or not
    Private ClientSockets As New ArrayList ' ArrayList containing the current clients
    Private ContinueReclaim As Boolean = True ' Bool Indicating if we should continue Reclaiming
    Private ThreadReclaim As Thread ' The Thread that will contain the function to reclaim
    Private bSingleLineMode As Boolean = False ' Indicates if we should be in single line mode
    Private sEOL As String = vbCrLf ' string indicating the End-Of-Line

    'this variable allows you to disable events that fire when  we get data
    Private bEnabled As Boolean = True

    ' Variables used for storing if we want to automatically 
    ' drop dead connections. This should be enabled because
    ' IIn some instances in windows NT/2000, the 
    ' Conn.Connected property is always set to true even
    ' if the client has gotten disconnected.
    Private bKeepAlive As Boolean = False

    Private iCounter As Integer ' Integer variable used to assign numbers to our connections as
    ' this will be much easier to use instead of keeping track of them as objects
    Private Class StateObject
        Public workSocket As Socket = Nothing
        Public Const BufferSize As Integer = 1024
        ''' <summary>
        ''' A VB array bound is the last index, so this holds 1025 bytes.
        ''' </summary>
        Public buffer(BufferSize) As Byte
        Public sb As New StringBuilder
    End Class
    Private Shared data As String = Nothing
    Private allDone As New ManualResetEvent(False)
    Private Shared LBytesSent As Integer = 0
    Private Class ClientHandler
        Public ClientSocket As Socket
        Public ContinueProcess As Boolean = False
        Public ClientThread As Thread
        Public sClass As vPadHostAPI ' cPadHostAPI
        Public iConnID As Integer
        Public disCon As Boolean

        Public Sub New(ByRef Sock As Socket, ByRef you As vPadHostAPI, ByVal iCID As Integer)
            sClass = you
            ClientSocket = Sock
            ' The linger setting comes from the Shared bLinger value at the moment of creation,
            ' with a 10 second timeout.
            ClientSocket.LingerState = New LingerOption(bLinger, 10)
            iConnID = iCID
            disCon = False
        End Sub
        Public Sub Start()
            ContinueProcess = True
            ClientThread = New Thread(New ThreadStart(AddressOf Process))
            ClientThread.Start()
        End Sub
        Public Sub Process()
            Dim sString As String = ""
            Dim bData() As Byte
            Dim ns As NetworkStream
            ns = New NetworkStream(ClientSocket, False)


            If ClientSocket Is Nothing = False Then
                ClientSocket.ReceiveTimeout = 100
                Do While ContinueProcess ' When we should no longer continue, this loop will be exited
                    ' end this thread gracefully.

                    Dim bAvail As Boolean = False
                    Try
                        ns = New NetworkStream(ClientSocket, False)
                        ' A VB array bound is the last index, so this allocates ReceiveBufferSize + 1
                        ' bytes, and Read fills at most ReceiveBufferSize of them.
                        ReDim bData(ClientSocket.ReceiveBufferSize)
                        bAvail = ns.DataAvailable
                    Catch ex As Exception
                        Exit Do
                    End Try

                    If bAvail Then ' Only attempt to read when data is available


                        Try ' Since we are in a secondary thread (we dont care if we block), we can be lazy here
                            Dim i As Integer
                            i = ns.Read(bData, 0, ClientSocket.ReceiveBufferSize)
                            If i > 0 Then
                                sString = System.Text.Encoding.ASCII.GetString(bData, 0, i)
                                ' A message ends the connection only when one whole read equals
                                ' the disconnect command text exactly; if it arrives together with
                                ' other bytes, it is delivered as ordinary data.
                                If sString = "#?$%Command:Disconnect%$?#" Then ' stop reading data here, shutting down
                                    disCon = True
                                    Dim DE As New DisconnectedEventArgs
                                    DE.connectionId = iConnID
                                    DE.description = "OK"
                                    DE.statusCode = 0
                                    ' Fire the event
                                    sClass.FireOnDisconnectedEvent(DE)
                                    Exit Do
                                End If
                                Console.WriteLine(sString)
                                ' Create a DataInEventArgs Object
                                Dim DIE As New DataInEventArgs
                                DIE.connectionId = iConnID
                                DIE.text = sString
                                ' This is the whole receive buffer, not just the bytes read: only
                                ' the first DIE.text.Length bytes are valid and the rest are
                                ' zeros. A new array is allocated on every pass, so a handler may
                                ' keep this reference.
                                DIE.textB = bData
                                ' Fire the event
                                sClass.FireOnDataInEvent(DIE)
                            End If
                        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is SocketException
                            disCon = True
                            Dim DE As New DisconnectedEventArgs
                            DE.connectionId = iConnID
                            DE.description = "OK"
                            DE.statusCode = 0
                            ' Fire the event
                            sClass.FireOnDisconnectedEvent(DE)
                            Exit Do
                        End Try
                    Else ' If no data is available, then we have to test to 
                        ' see if we are still alive, so we write
                        Try
                            ' When no data is waiting, a read poll and a write of zero bytes serve
                            ' as a liveness probe. Any exception from them is treated as a lost connection.
                            If ClientSocket.Poll(0, SelectMode.SelectRead) AndAlso ClientSocket.Available = 0 Then
                                Throw New IO.IOException("Connection closed")
                            End If
                            ns.Write(System.Text.Encoding.ASCII.GetBytes(""), _
                            0, _
                            System.Text.Encoding.ASCII.GetBytes("").Length)
                        Catch ex As Exception
                            ' If this blocks, an error will be thrown upon which this code will be executed
                            disCon = True
                            ' Disconnected
                            Dim DE As New DisconnectedEventArgs
                            DE.connectionId = iConnID
                            DE.description = "OK"
                            DE.statusCode = 0
                            ' Fire the event
                            sClass.FireOnDisconnectedEvent(DE)
                            disCon = True
                            Exit Do
                        End Try
                    End If
                    ' One poll cycle is this 50 ms sleep plus any read wait (ReceiveTimeout is 100
                    ' ms), so StopSock's Join can wait for most of a cycle.
                    Thread.Sleep(50)
                Loop
                ' The stream was created with ownsSocket False, so closing it leaves the socket
                ' open. That is why the socket is closed separately afterwards.
                ns.Close()
                ClientSocket.Close()
            End If


        End Sub
        Public Sub StopSock()
            ContinueProcess = False
            ' ContinueProcess is cleared before the command is queued, so Process leaves its loop
            ' on its next check. Join then waits for that thread to close the socket.
            vPadHostAPI.Send(ClientSocket, "#?$%Command:Disconnect%$?#") ' Say to stop.
            If (ClientThread Is Nothing = False) AndAlso ClientThread.IsAlive Then
                ClientThread.Join()
            End If
        End Sub

        Public ReadOnly Property Alive() As Boolean
            Get
                If (ClientThread Is Nothing = False) AndAlso ClientThread.IsAlive Then
                    Return True
                End If
                Return False
            End Get
        End Property

    End Class

    Public Class ConnectedEventArgs
        Public connectionId As Integer
        Public statusCode As Integer = 0
        Public description As String = "OK"
    End Class
    Public Class ConnectionRequestEventArgs
        Public Sub New()

        End Sub
        Private bAccept As Boolean = True
        Property Accept() As Boolean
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
        Public EOL As Boolean = True
    End Class
    Public Class DisconnectedEventArgs
        Public connectionId As Integer
        Public statusCode As Integer = 0
        Public description As String
    End Class
    Public Class ErrorEventArgs
        Public errorCode As Integer
        Public description As String
    End Class
    Public Class ReadyToSendEventArgs
        Public connectionId As Integer
    End Class

    ' ***************************************************************
    ' ***    Transmission   
    ' ***************************************************************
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
    Default Public Property Connected(ByVal connectionId As Integer) As Boolean
        Get
            Dim i As Integer
            For i = 0 To ClientSockets.Count - 1
                Dim c As ClientHandler = ClientSockets(i)
                If c.iConnID = connectionId Then
                    ' An id with no matching connection falls through and returns False.
                    Return c.ClientSocket.Connected()
                End If
            Next
        End Get
        Set(ByVal Value As Boolean)
            ' Setting True does nothing. Setting False leaves the socket open, and the handler
            ' thread closes it when its next read or probe fails.
            If Value = False Then
                Dim i As Integer
                For i = 0 To ClientSockets.Count - 1
                    Dim c As ClientHandler = ClientSockets(i)
                    If c.iConnID = connectionId Then
                        Send(c.ClientSocket, "#?$%Command:Disconnect%$?#") ' reverse the effect (allow reading of data)
                        c.ClientSocket.Disconnect(False)
                        Exit Property
                    End If
                Next
            End If
        End Set
    End Property

    Public Property ConnectionBacklog() As Integer
        Get
            ' Gets or sets the maximum length of the
            ' pending connections queue
            Return m_iBackL
        End Get
        Set(ByVal Value As Integer)
            ' This takes effect only on the next StartListening.
            m_iBackL = Value
        End Set
    End Property
    Public ReadOnly Property ConnectionCount() As Integer
        Get
            Return ClientSockets.Count
        End Get
    End Property
    WriteOnly Property DataToSend(ByVal connectionId As Integer) As String
        Set(ByVal Value As String)
            ' Send a string
            Send(connectionId, Value)
        End Set
    End Property
    WriteOnly Property DataToSendB(ByVal connectionId As Integer) As Byte()
        Set(ByVal Value As Byte())
            ' Send a byte array
            Send(connectionId, Value)
        End Set
    End Property
    ''' <summary>
    ''' The index is ignored. There is a single EOL value for all connections.
    ''' </summary>
    Property EOL(ByVal index As Integer) As String
        Get
            Return sEOL
        End Get
        Set(ByVal Value As String)
            sEOL = Value
        End Set
    End Property
    Property EOLB(ByVal index As Integer) As Byte()
        Get
            Return System.Text.ASCIIEncoding.ASCII.GetBytes(sEOL)
        End Get
        Set(ByVal Value As Byte())
            sEOL = System.Text.ASCIIEncoding.ASCII.GetString(Value)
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
    Shared bLinger As Boolean = True
    ''' <summary>
    ''' The value is Shared, so setting it on one instance changes the setting for new handlers of
    ''' every instance. The loop updates only this instance's current connections.
    ''' </summary>
    Public Property Linger() As Boolean
        Get
            Return bLinger
        End Get
        Set(ByVal Value As Boolean)
            bLinger = Value
            Dim i As Integer
            For i = 0 To ClientSockets.Count - 1
                Dim c As ClientHandler = ClientSockets(i)
                c.ClientSocket.LingerState = New LingerOption(Value, 10)
            Next
        End Set
    End Property
    Public Property Listening() As Boolean
        Get
            ' Indicates if the socket is listening for connections
            Return m_bIsListening
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                ' The stored backlog is used, so set ConnectionBacklog before turning listening
                ' on.
                StartListening(m_iBackL)
            Else
                StopListening()
            End If
        End Set
    End Property
    Public ReadOnly Property LocalAddress() As String
        Get
            Return m_oIPAddress.ToString
        End Get
    End Property
    Public ReadOnly Property LocalHost() As String
        Get
            Return Dns.GetHostName()
        End Get
    End Property
    Public Property LocalPort() As Integer
        Get
            Return m_iPort
        End Get
        Set(ByVal Value As Integer)
            Dim bListen As Boolean
            ' The old state is remembered so that listening is restarted on the new port only if
            ' it was active before.
            bListen = m_bIsListening
            If m_bIsListening Then
                StopListening()
            End If

            m_iPort = Value
            If bListen Then
                StartListening(m_iBackL)
            End If

        End Set
    End Property
    Public ReadOnly Property RemoteHost(ByVal connectionId As Integer) As String
        Get
            Dim i As Integer
            For i = 0 To ClientSockets.Count - 1
                Dim c As ClientHandler = ClientSockets(i)
                If c.iConnID = connectionId Then
                    Return CType(c.ClientSocket.RemoteEndPoint(), IPEndPoint).Address.ToString
                End If
            Next

            Return ""
        End Get
    End Property
    Public ReadOnly Property RemotePort(ByVal connectionId As Integer) As Integer
        Get
            Dim i As Integer
            For i = 0 To ClientSockets.Count - 1
                Dim c As ClientHandler = ClientSockets(i)
                If c.iConnID = connectionId Then
                    Dim s As String
                    s = c.ClientSocket.RemoteEndPoint().ToString
                    s = s.Substring(s.LastIndexOf(":") + 1)
                    Return Integer.Parse(s)
                End If
            Next

            Return 0
        End Get
    End Property
    Public Property SingleLineMode() As Boolean
        Get
            Return bSingleLineMode
        End Get
        Set(ByVal Value As Boolean)
            bSingleLineMode = Value
        End Set
    End Property

    ' *************************************************************** 
    ' ***    Functions
    ' ***************************************************************
    Public Function Config(ByVal ConfigurationString As String) As String
        ' This always returns an empty string.
        Return ""
    End Function

    Public Sub Disconnect(ByVal ConnectionId As Integer)
        Dim i As Integer
        For i = 0 To ClientSockets.Count - 1
            Dim c As ClientHandler = ClientSockets(i)
            If c.iConnID = ConnectionId Then

                Send(c.ClientSocket, "#?$%Command:Disconnect%$?#") ' reverse the effect (allow reading of data)
                c.ClientSocket.Disconnect(False)
                ' Unlike setting Connected to False, this also closes the socket here instead of
                ' leaving that to the handler thread.
                c.ClientSocket.Close()
                Exit Sub
            End If
        Next

    End Sub
    Public Sub DoEvents()
        ' This only sleeps the calling thread for 200 ms.
        Thread.Sleep(200)
        ' this one is tricky, because it is very application
        ' dependant, it is sufficient to leave this, and why not
        ' give it a little extra time to do whatever....
    End Sub
    Public Sub Send(ByVal connectionId As Integer, ByVal data() As Byte)
        Dim i As Integer
        Dim list As ArrayList = ClientList()
        For i = 0 To list.Count - 1
            Dim c As ClientHandler = list(i)
            If c.iConnID = connectionId Then
                SendBytes(c.ClientSocket, data)
                Exit Sub
            End If
        Next
    End Sub
    Public Sub Send(ByVal connectionId As Integer, ByVal data As String)
        ' This will send a string of data to a client
        Dim i As Integer
        Dim list As ArrayList = ClientList()
        For i = 0 To list.Count - 1
            Dim c As ClientHandler = list(i)
            If c.iConnID = connectionId Then
                Send(c.ClientSocket, data)
                Exit Sub
            End If
        Next
    End Sub
    Public Sub SendLine(ByVal connectionId As Integer, ByVal data As String)
        ' As with the above send sub, this will send a string, but it will
        ' append vbcrlf to the end of the string
        Send(connectionId, data + vbCrLf)
    End Sub

    ''' <summary>
    ''' Each live handler is stopped and joined, and OnDisconnected is raised with description
    ''' "Shutdown" only for connections not already reported. Listening is not stopped here, and
    ''' exceptions from the host socket shutdown are ignored.
    ''' </summary>
    Public Sub Shutdown()
        Dim i As Integer
        Dim list As ArrayList = ClientList()
        For i = 0 To list.Count - 1
            Dim c As ClientHandler = list(i)
            If c.Alive Then
                c.StopSock()
            End If
            If Not c.disCon Then
                c.disCon = True
                ' fire the ondisconnected event
                Dim DE As New DisconnectedEventArgs
                DE.connectionId = c.iConnID
                DE.description = "Shutdown"
                DE.statusCode = 0
                ' Fire the event
                RaiseEvent OnDisconnected(DE)
            End If
        Next
        ' finally, shutdown host


        Try
            ' add socket shutdown
            m_sHost.Shutdown(SocketShutdown.Both)
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ' ***************************************************************
    ' ***   Events
    ' **************************************************************

    Public Event OnConnected(ByVal e As ConnectedEventArgs)
    Public Event OnConnectionRequest(ByVal e As ConnectionRequestEventArgs)
    Public Event OnDataIn(ByVal e As DataInEventArgs)
    Public Event OnDisconnected(ByVal e As DisconnectedEventArgs)
    Public Event OnError(ByVal e As ErrorEventArgs)
    Public Event OnReadyToSend(ByVal e As ReadyToSendEventArgs)

    ' ***************************************************************
    ' ***   Private functions
    ' ***************************************************************
    Private Function StartListening(ByVal BackLog As Integer) As Boolean
        ' Private function that is called within the module
        If m_bIsListening = False Then

            ' Live clients are disconnected and the list is replaced, so handlers from a previous
            ' listen are not reclaimed and get no OnDisconnected from Reclaim.
            Try
                Try ' Stop all of the clients if any
                    Dim i As Integer
                    For i = 0 To ClientSockets.Count - 1
                        Dim cS As ClientHandler = ClientSockets(i)
                        If cS.Alive Then
                            Disconnect(cS.iConnID)
                        End If
                    Next
                    ' Re-initialize the arraylist
                    ClientSockets = New ArrayList
                Catch ex As Exception ' Just in case
                End Try

                Try ' just in case
                    m_sHost.Disconnect(False) ' 2000/XP fix
                Catch ex As Exception
                End Try
                ' A socket cannot be bound again once it has been closed, so a new one is created
                ' below for every listen.
                m_sHost.Close() ' Just incase
                ' Get the host info and grab the first address
                ' MSDN Says this might return multiple IP
                m_oHostEntry = Dns.GetHostEntry(Dns.GetHostName)
                ' The socket's address family follows whichever address DNS lists first, IPv4 or
                ' IPv6.
                m_oIPAddress = m_oHostEntry.AddressList(0)

                ' Create the Endpoint add assign tcp and port
                ' Socket.Bind requires Endpoint object.
                m_oIPEndPoint = New IPEndPoint(m_oIPAddress, m_iPort)

                ' assign socket and permit to bind to address/port already in use state
                m_sHost = New Socket(m_oIPAddress.AddressFamily, SocketType.Stream, ProtocolType.Tcp)

                ' allow ip/port to be resued from other sockets when connection in time-wait state...
                ' see IOCP unmanaged code example for different implementation of this feature
                m_sHost.ExclusiveAddressUse = False
                ' Bind to the first address of the local host at the desired port
                m_sHost.Bind(m_oIPEndPoint)

                ' Begin Listening
                m_sHost.Listen(BackLog)

                'Set some variables (these may be unnecessary, but there can do no harm
                m_iBackL = BackLog
                m_bIsListening = True
                m_bWork = True
                ContinueReclaim = True
                ThreadReclaim = New Thread(AddressOf Reclaim)
                ThreadReclaim.Start() ' Start the reclaim thread

                ' Start a new thread so the listener/accepter doesn't 
                ' block anything.
                ThreadListener = New Thread(AddressOf Listen)
                ThreadListener.Start()
                Return True
            Catch ex As Exception
                ' On any failure the function shows the exception and falls through to return
                ' False, and m_bIsListening stays False.
                MsgBox(ex.ToString()) ' fatal error
            End Try

        Else ' if we are already listening, cant listen again, return false
            ' Calling this while already listening does nothing and returns False.
            Return False
        End If

    End Function

    Private Shared Sub ReadCallback(ByVal ar As IAsyncResult)
        Dim content As String = String.Empty
        ' retrieve stateobject and handler send from asynstateobject
        Dim state As StateObject = CType(ar.AsyncState, StateObject)
        Dim handler As Socket = state.workSocket
        ' read data from the client socket
        Dim BytesRead As Integer = handler.EndReceive(ar)
        If BytesRead > 0 Then
            state.sb.Append(System.Text.Encoding.ASCII.GetString( _
                state.buffer, 0, BytesRead))
            content = state.sb.ToString
            Console.WriteLine(content)
            ' The whole accumulated text in sb is echoed back, not only the newly read bytes.
            Send(handler, content)

        End If
    End Sub
    Private Shared Sub Send(ByVal handler As Socket, ByVal data As String)
        'convert the string to bytedata using ASavailable encoding
        Dim byteData As Byte() = System.Text.Encoding.ASCII.GetBytes(data)
        ' This holds the length of the most recent message only, not a running total. It is
        ' Shared, so all instances share it.
        LBytesSent = byteData.Length
        ' begin sending the data to remote device
        handler.BeginSend(byteData, 0, byteData.Length, 0, _
            New AsyncCallback(AddressOf SendCallback), handler)

    End Sub
    Private Shared Sub SendBytes(ByVal handler As Socket, ByVal byteData() As Byte)
        LBytesSent = byteData.Length
        handler.BeginSend(byteData, 0, byteData.Length, 0, _
            New AsyncCallback(AddressOf SendCallback), handler)
    End Sub
    Private Shared Sub SendCallback(ByVal ar As IAsyncResult)
        Try
            ' retrieve the socket from the state object
            Dim handler As Socket = CType(ar.AsyncState, Socket)
            ' complete sending the data to the remote device
            Dim bytesSent As Integer = handler.EndSend(ar)
        Catch e As Exception
            Console.WriteLine(e.ToString())

        End Try
    End Sub 'SendCallback

    Private Function StopListening() As Boolean
        ' Private function that is called within the module

        ' Stops the Listening thread
        If m_bIsListening = True Then
            ' The order matters. m_bWork must be False before allDone is set, so the listener loop
            ' sees it and exits when WaitOne returns. Without the Set, the Join would block until
            ' the next client connects.
            m_bWork = False ' variable that says to stop the thread
            ' Close the server out and take down the listener
            allDone.Set()
            m_sHost.Close()
            ' Joined, Closed anywhere in your application, will set off an exception

            ThreadListener.Join() ' Force the thread to halt
            ' The reclaim thread is stopped after the listener, so no new handler is added while
            ' its loop is still ending.
            ContinueReclaim = False
            ThreadReclaim.Join() 'Force thread to halt
            m_bIsListening = False
            Return True
        Else
            Return False
        End If
    End Function

    ' Thread that will reclaim ClientHandlers whose dead
    Private Sub Reclaim()
        Dim i As Integer
        Dim list As ArrayList
        Do While ContinueReclaim
            ' The list is walked backwards over a copy taken under the lock, so handlers added
            ' meanwhile are not visited until the next pass.
            list = ClientList()
            For i = list.Count - 1 To 0 Step -1
                Dim c As ClientHandler = list(i)
                ' A handler counts as dead once its thread has ended. disCon prevents a second
                ' OnDisconnected when Process or Shutdown has already raised one.
                If Not c.Alive Then ' Client has died, so dipose
                    ' upon disposal, fire an event if it hasnt been
                    ' fired already
                    If Not c.disCon Then
                        Dim DE As New DisconnectedEventArgs
                        DE.connectionId = c.iConnID
                        DE.description = "OK"
                        DE.statusCode = 0
                        ' Fire the event
                        RaiseEvent OnDisconnected(DE)
                    End If

                    SyncLock ClientSockets.SyncRoot
                        ClientSockets.Remove(c)
                    End SyncLock

                End If
            Next
            Thread.Sleep(200)
        Loop
    End Sub

    Private Function ClientList() As ArrayList
        SyncLock ClientSockets.SyncRoot
            Return New ArrayList(ClientSockets)
        End SyncLock
    End Function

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


    '***************************************************************
    '***   Class Overrides
    '***************************************************************

    Sub New()
        bEnabled = True
        ClientSockets = New ArrayList ' Reinitialize the clientsockets
        ' Defaults: backlog 5, port 1001, connection ids start at 1. The DNS lookup below can
        ' throw during construction.
        m_iBackL = 5
        iCounter = 1
        m_iPort = 1001 ' inti port set to 1001
        ' Get the host info and grab the first address
        ' MSDN Says this might return multiple IP
        m_oHostEntry = Dns.GetHostEntry(Dns.GetHostName)
        m_oIPAddress = m_oHostEntry.AddressList(0)

        ' Create the Endpoint add assign tcp and port
        ' Socket.Bind requires Endpoint object.
        m_oIPEndPoint = New IPEndPoint(m_oIPAddress, m_iPort)

        ' assign socket and permit to bind to address/port already in use state
        m_sHost = New Socket(m_oIPAddress.AddressFamily, SocketType.Stream, ProtocolType.Tcp)

        ' allow ip/port to be resued from other sockets when connection in time-wait state...
        ' see IOCP unmanaged code example for different implementation of this feature
        m_sHost.ExclusiveAddressUse = False
    End Sub

    Private Sub Listen()
        Dim bBufferBytes(1024) As Byte

        Try
            Do While m_bWork ' Loop while we are still working.
                ' Reset our event to nonsignaled
                allDone.Reset()
                ' Accept the current connection so we can then go 
                ' on to the next
                m_sHost.BeginAccept(New AsyncCallback(AddressOf AcceptCallback), m_sHost)
                ' Reset comes before BeginAccept so that only this accept's callback releases the
                ' wait. Exactly one accept is pending at a time.
                allDone.WaitOne() ' wait for the accept event
            Loop
        Catch ex As Exception
            ' Exceptions will be thrown here
            Console.WriteLine(ex.ToString)

        End Try
    End Sub
    ' This will be called when a client accepts
    Private Sub AcceptCallback(ByVal ar As IAsyncResult)

        ' Signal the connection to go on
        allDone.Set()

        Try

            ' Get the socket
            Dim accSock As Socket
            Dim listenSock As Socket
            listenSock = CType(ar.AsyncState, Socket)
            accSock = listenSock.EndAccept(ar)

            ' The id is taken from iCounter before it is incremented. Ids start at 1 and are never
            ' reused, including across StartListening restarts, because iCounter is not reset
            ' there.
            SyncLock ClientSockets.SyncRoot
                ClientSockets.Add(New ClientHandler(accSock, Me, iCounter))
                ClientSockets(ClientSockets.Count - 1).Start() 'Start the thread off to serve the request
            End SyncLock

            Dim CE As New ConnectedEventArgs
            CE.connectionId = iCounter
            CE.description = "OK"
            CE.statusCode = 0

            iCounter = iCounter + 1

            ' Fire the event 
            RaiseEvent OnConnected(CE)
        Catch ex As Exception
            ' if it fails... so what, this should fail
        End Try

    End Sub
End Class
End Namespace
