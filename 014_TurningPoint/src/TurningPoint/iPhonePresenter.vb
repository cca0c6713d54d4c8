Imports Microsoft.Office.Interop

Namespace TurningPoint
Public Class iPhonePresenter


    Private Delegate Sub ToggleMainConnect(ByVal bShow As Boolean)

    ''' <summary>
    ''' Windows Forms timer that drains the receive queue on the thread that created it.
    ''' ManageReaderThread builds a new one every time accepting is switched on or a setting
    ''' changes, and it ticks every 100 ms.
    ''' </summary>
    Private WithEvents tmrProcessiPadData As Timer
    ''' <summary>
    ''' Keep-alive timer on the thread pool. RunServer creates one per accepted connection with a
    ''' 5000 ms due time and period. Every Send pushes it back to 5000 ms, so ConnectionTest only
    ''' runs after five seconds in which nothing was sent.
    ''' </summary>
    Private WithEvents tmrConnectionTest As Threading.Timer


    ''' <summary>
    ''' Built once and reused as the callback for each per-connection keep-alive timer. Shutdown
    ''' sets it to Nothing.
    ''' </summary>
    Private ConnectionTestDelegate As New Threading.TimerCallback(AddressOf ConnectionTest)
    ''' <summary>
    ''' Retries service registration. It first ticks 100 ms after construction, then every 30000 ms,
    ''' because the tick handler restarts it with the longer interval.
    ''' </summary>
    Private WithEvents tmrBonjourInstalled As System.Windows.Forms.Timer

    ''' <summary>
    ''' Event sink passed to every Register call. It is created in the constructor, and if that
    ''' creation throws, BonjourInstalled starts out False.
    ''' </summary>
    Public WithEvents MyEventManager As Bonjour.DNSSDEventManager
    ''' <summary>
    ''' Service object whose Register call advertises the listener. ManageReaderThread stops and
    ''' replaces it whenever accepting is restarted.
    ''' </summary>
    Private oBonjService As Bonjour.DNSSDService  'Will hold the value of the new DNSSDService.
    ''' <summary>
    ''' Holds the object returned by the most recent Register call, whether that call came from
    ''' ManageReaderThread or from the retry tick.
    ''' </summary>
    Private oBonjRegistrar As Bonjour.DNSSDService  'Will hold the value of the new DNSSDService.
    ''' <summary>
    ''' The retry tick constructs a service object here, and a throw from that construction is what
    ''' marks Bonjour as unavailable. The tick sets this field back to Nothing before it ends.
    ''' </summary>
    Private oBonjDetection As Bonjour.DNSSDService  'Will hold the value of the new DNSSDService.


    ''' <summary>
    ''' Per-connection record, replaced with a fresh value (Authenticated False) each time RunServer
    ''' accepts a client. Because it is a structure, it is a value type. Handlers read and write its
    ''' fields through Me.oClient directly; changes made to a copied local would not stick.
    ''' </summary>
    Public oClient As Client


    ''' <summary>
    ''' FIFO of raw received chunks shared by two threads. The reader thread appends, and the
    ''' UI-thread tick removes from the front. Both sides lock on the list object itself, and
    ''' Shutdown sets it to Nothing.
    ''' </summary>
    Private m_oiPadData As New List(Of iPhoneData)

    ''' <summary>
    ''' Listener, client and stream for the single current connection. RunServer recreates all three
    ''' for every connection, and several methods close them from other threads to end that
    ''' connection.
    ''' </summary>
    Private tcpListener As Net.Sockets.TcpListener
    Private tcpClient As Net.Sockets.TcpClient
    Private tcpNetworkStream As Net.Sockets.NetworkStream
    ''' <summary>
    ''' Runs RunServer. It is a foreground thread (the default for a new Thread), so it keeps the
    ''' process alive until RunServer returns or is aborted.
    ''' </summary>
    Private ReaderThread As Threading.Thread
    ''' <summary>
    ''' Master switch for the RunServer outer loop. AcceptData sets it and then restarts or tears
    ''' down. Shutdown clears it directly without calling ManageReaderThread.
    ''' </summary>
    Private bAccept As Boolean = False
    ''' <summary>
    ''' True while RunServer is in a listen-and-serve pass, and set even before a client has
    ''' connected. Both Send overloads and ConnectionTest do nothing while it is False.
    ''' </summary>
    Private bActive As Boolean = False
    ''' <summary>
    ''' TCP port used both for the listener and as the advertised port; the default is 6090.
    ''' </summary>
    Private iLocalPort As Integer = 6090
    ''' <summary>
    ''' Advertised service name, defaulting to the Windows user name. An empty or Nothing value
    ''' skips registration entirely, while the listener still starts.
    ''' </summary>
    Private sBonjourName As String = Environment.UserName
    ''' <summary>
    ''' Last challenge code received from the client, stored as Object. The AuthenticationCode
    ''' property converts it to and from String.
    ''' </summary>
    Private sAuthenticationCode As Object
    ''' <summary>
    ''' Result of the latest attempt to create or register a Bonjour object. The retry tick only
    ''' tries to register while this is False and accepting is on.
    ''' </summary>
    Private bBonjourInstalled As Boolean = False

    ''' <summary>
    ''' One chunk as decoded from a single socket Read. Each chunk is later parsed as a whole XML
    ''' document. A read that carries two commands, or only part of one, fails to load and is
    ''' handled as an invalid request.
    ''' </summary>
    Structure iPhoneData
        Public Data As String

        Public Sub New(ByVal Text As String)
            Data = Text
        End Sub
    End Structure

    ''' <summary>
    ''' Snapshot of the accepted socket's address family, protocol and socket type, plus the
    ''' Authenticated flag. Every handler that touches the slide show or polling checks that flag
    ''' first.
    ''' </summary>
    Public Structure Client
        Dim Authenticated As Boolean
        Dim AddFamily As Net.Sockets.AddressFamily
        Dim Protocol As Net.Sockets.ProtocolType
        Dim Socket As Net.Sockets.SocketType
    End Structure

    Public Sub New()
        'The event manager will handle the promotion of Bonjour events
        'such as ServiceRegsistered, ServiceResolved etc. Each of those events
        'is defined by a delegate to which you must attach a handler, typically a
        'member of the current class.

        Try
            ' A fresh instance always has MyEventManager set to Nothing, so creation is always
            ' attempted here. If the COM component is missing or unregistered, the constructor
            ' throws, the catch records BonjourInstalled as False, and the retry timer below gets
            ' another chance later.
            If MyEventManager Is Nothing Then
                MyEventManager = New Bonjour.DNSSDEventManagerClass

                Me.bBonjourInstalled = True
            End If

        Catch ex As Exception
            Me.bBonjourInstalled = False

        End Try

        ' A Windows Forms timer raises Tick through the message loop of the thread that creates
        ' it. The instance therefore has to be constructed on a thread that pumps messages. Its
        ' first tick comes 100 ms after construction, and the tick handler then switches it to a
        ' 30000 ms interval.
        Me.tmrBonjourInstalled = New Timer
        Me.tmrBonjourInstalled.Interval = 100
        Me.tmrBonjourInstalled.Start()
    End Sub

    ''' <summary>
    ''' Reflects only the most recent attempt. It can change from False to True later, when the 30 s
    ''' retry tick registers successfully.
    ''' </summary>
    ReadOnly Property BonjourInstalled() As Boolean
        Get
            Return bBonjourInstalled
        End Get
    End Property

    ''' <summary>
    ''' Also written by RunServer on the reader thread. Setting it from outside opens or closes no
    ''' socket.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            Return bActive
        End Get
        Set(ByVal value As Boolean)
            bActive = value
        End Set
    End Property

    ''' <summary>
    ''' Only a real change calls ManageReaderThread. True rebuilds the listener, advertisement,
    ''' receive timer and reader thread; False closes the current connection and stops advertising.
    ''' Assigning the current value again does nothing.
    ''' </summary>
    Public Property AcceptData() As Boolean
        Get
            Return bAccept
        End Get
        Set(ByVal value As Boolean)
            If bAccept <> value Then
                bAccept = value
                ManageReaderThread()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A new port only takes effect through ManageReaderThread, which rebuilds everything when
    ''' accepting is on. When accepting is off, the teardown branch runs again and just repeats
    ''' guarded closes.
    ''' </summary>
    Public Property LocalPort() As Integer
        Get
            Return iLocalPort
        End Get
        Set(ByVal value As Integer)
            If iLocalPort <> value Then
                iLocalPort = value
                ManageReaderThread()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as LocalPort: a changed name restarts accepting, which re-registers the service
    ''' under the new name.
    ''' </summary>
    Public Property BonjourName() As String
        Get
            Return sBonjourName
        End Get
        Set(ByVal value As String)
            If sBonjourName <> value Then
                sBonjourName = value
                ManageReaderThread()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No side effects. The value written here is replaced by the next non-empty challenge code the
    ''' client sends.
    ''' </summary>
    Public Property AuthenticationCode() As String
        Get
            Return sAuthenticationCode
        End Get
        Set(ByVal value As String)
            sAuthenticationCode = value
        End Set
    End Property

    ''' <summary>
    ''' ASCII-encodes the text, so any character outside 0–127 goes out as '?'. Nothing is written
    ''' while no connection is active or the stream is missing or unwritable. Write errors are
    ''' swallowed, so callers never learn whether the data left.
    ''' </summary>
    Private Sub Send(ByVal Text As String)
        Dim tcpSendBuffer() As Byte

        If bActive = True Then
            Try
                tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(Text)
                If Not tcpNetworkStream Is Nothing Then
                    If tcpNetworkStream.CanWrite Then
                        tcpNetworkStream.Write(tcpSendBuffer, 0, tcpSendBuffer.Length)
                    End If
                End If

                ' Any send, even one that wrote nothing, pushes the next keep-alive 5000 ms into
                ' the future. A conversation with a reply at least every five seconds therefore
                ' never triggers ConnectionTest.
                If Not tmrConnectionTest Is Nothing Then tmrConnectionTest.Change(5000, 5000)

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Byte overload used by every reply builder below. It has the same active check, silent
    ''' failure and keep-alive reset as the string overload.
    ''' </summary>
    Private Sub Send(ByVal Text() As Byte)
        If bActive = True Then
            Try
                If Not tcpNetworkStream Is Nothing Then
                    If tcpNetworkStream.CanWrite Then
                        tcpNetworkStream.Write(Text, 0, Text.Length)
                    End If
                End If

                If Not tmrConnectionTest Is Nothing Then tmrConnectionTest.Change(5000, 5000)

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fixed reply for commands that produce no data of their own, such as continue, selectslide,
    ''' insertslide and the movement and grid commands.
    ''' </summary>
    Private Function SendACK() As Boolean
        Dim tcpSendBuffer() As Byte

        Try
            tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes("<acknowledge />")
            Send(tcpSendBuffer)
            tcpSendBuffer = Nothing

        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Tells the client the session is ending. Shutdown calls it first, while the stream is still
    ''' open, because Send writes nothing once the stream is gone.
    ''' </summary>
    Private Function SendDisconnect() As Boolean
        Dim tcpSendBuffer() As Byte

        Try
            tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes("<disconnect />")
            Send(tcpSendBuffer)

        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Closes only the current client and its stream; the listener, advertisement and accept flag
    ''' stay as they are. RunServer's inner loop then stops, either because Connected turns False or
    ''' because the stream throws. It runs its Closed cleanup and goes back to listening for the
    ''' next client.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If Not tcpClient Is Nothing Then
                If tcpClient.Connected Then
                    tcpClient.Close()
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If Not tcpNetworkStream Is Nothing Then
                ' Close(0) closes the stream without waiting for unsent data to be transmitted.
                tcpNetworkStream.Close(0)

            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Final teardown: notify the client, clear the RunServer loop condition, stop the retry timer
    ''' and the Bonjour services, stop both timers, drop the queue, close the sockets, and abort the
    ''' reader thread. Stopping the listener makes a pending AcceptTcpClient throw, and RunServer's
    ''' catch handles that.
    ''' </summary>
    Public Sub Shutdown()
        SendDisconnect()

        ' Setting the field rather than AcceptData skips ManageReaderThread, whose teardown would
        ' otherwise run on top of the closes below.
        Me.bAccept = False

        If Not Me.tmrBonjourInstalled Is Nothing Then
            Me.tmrBonjourInstalled.Stop()
            Me.tmrBonjourInstalled.Dispose()
            Me.tmrBonjourInstalled = Nothing
        End If

        If Not Me.oBonjService Is Nothing Then
            Me.oBonjService.Stop()
            Me.oBonjService = Nothing
        End If


        If Not Me.oBonjDetection Is Nothing Then
            Me.oBonjDetection.Stop()
            Me.oBonjDetection = Nothing
        End If

        If Not Me.tmrProcessiPadData Is Nothing Then
            Me.tmrProcessiPadData.Stop()
            Me.tmrProcessiPadData.Dispose()
            Me.tmrProcessiPadData = Nothing
        End If

        If Not Me.tmrConnectionTest Is Nothing Then
            Me.tmrConnectionTest.Change(System.Threading.Timeout.Infinite, Threading.Timeout.Infinite)

            Me.tmrConnectionTest.Dispose()
            Me.tmrConnectionTest = Nothing
        End If


        ' The queue becomes Nothing here, so the receive timer has to be stopped first, as it is
        ' above. A tick after this point would fail on the queue's Count.
        If Not Me.m_oiPadData Is Nothing Then
            Me.m_oiPadData.Clear()
            Me.m_oiPadData = Nothing
        End If

        If Not Me.tcpClient Is Nothing Then
            Me.tcpClient.Close()
        End If
        If Not Me.tcpListener Is Nothing Then
            Me.tcpListener.Stop()
            Me.tcpListener = Nothing
        End If

        If Not Me.tcpNetworkStream Is Nothing Then
            Me.tcpNetworkStream.Close()
            Me.tcpNetworkStream.Dispose()
        End If


        If Not Me.ReaderThread Is Nothing Then
            ' Abort raises ThreadAbortException in the reader thread. RunServer's catch blocks
            ' cannot suppress it, because the runtime raises it again at the end of each catch, so
            ' the thread ends.
            Me.ReaderThread.Abort()
            Me.ReaderThread = Nothing
        End If

        ConnectionTestDelegate = Nothing


    End Sub
    ''' <summary>
    ''' Applies the current bAccept, port and name. When accepting, it stops whatever was running
    ''' (thread, sockets, advertisement), starts a new receive timer, advertises on the current
    ''' port, and starts a fresh RunServer thread. When not accepting, it closes the connection,
    ''' listener, receive timer and advertisement, but only if a reader thread was ever created.
    ''' </summary>
    Private Sub ManageReaderThread()
        Dim regFlags As Bonjour.TXTRecord  'Null text record


        If bAccept = True Then
            If Not ReaderThread Is Nothing Then
                If ReaderThread.IsAlive Then
                    ' The old thread is aborted before its sockets are closed. Closing them while
                    ' bAccept is True would otherwise make the old RunServer loop back and listen
                    ' again on the old port.
                    ReaderThread.Abort()

                End If
            End If

            ' Closing the old stream, client and listener frees the port, so the new RunServer
            ' thread can bind it again when only the name changed.
            If Not tcpNetworkStream Is Nothing Then
                tcpNetworkStream.Close(0)
            End If

            If Not tcpClient Is Nothing Then
                tcpClient.Close()
            End If

            If Not tcpListener Is Nothing Then
                tcpListener.Stop()
            End If

            ' Assigning the WithEvents field moves the Tick handler to the new timer and detaches
            ' it from any earlier one. The new timer runs on the calling thread and ticks every
            ' 100 ms.
            tmrProcessiPadData = New Timer
            tmrProcessiPadData.Interval = 100
            tmrProcessiPadData.Start()


            'Kill the current service
            If Not oBonjService Is Nothing Then
                oBonjService.Stop()
            End If

            'Advertise respondercard service
            Try
                ' With an empty or Nothing name, advertising is skipped and BonjourInstalled keeps
                ' its previous value.
                If Not sBonjourName Is Nothing AndAlso sBonjourName <> "" Then
                    oBonjService = New Bonjour.DNSSDServiceClass()
                    ' Register arguments, in order: no flags, interface index 0 (all interfaces),
                    ' the name, the service type, the local domain, no host (the machine's own),
                    ' the listening port, no TXT record, and the event manager that receives the
                    ' results.
                    oBonjRegistrar = oBonjService.Register(0, _
                                                          0, _
                                                          sBonjourName, _
                                                          "_turning-remote._tcp", _
                                                          "local.", _
                                                          Nothing, _
                                                          iLocalPort, _
                                                          regFlags, _
                                                          Me.MyEventManager)
                    Me.bBonjourInstalled = True
                End If
            Catch ex1 As System.DllNotFoundException
                Me.bBonjourInstalled = False

            Catch ex As Exception
                Me.bBonjourInstalled = False
            End Try
            ReaderThread = New System.Threading.Thread(AddressOf RunServer)
            ReaderThread.Start()
        Else
            ' If no reader thread was ever started, there is nothing to close. Stopping the
            ' listener makes a pending AcceptTcpClient throw; RunServer's outer catch clears
            ' bActive and, seeing bAccept False, returns.
            If Not ReaderThread Is Nothing Then

                If Not tcpNetworkStream Is Nothing Then
                    tcpNetworkStream.Close(0)
                    tcpNetworkStream.Dispose()
                End If

                If Not tcpClient Is Nothing Then
                    tcpClient.Close()
                End If

                If Not tcpListener Is Nothing Then
                    tcpListener.Stop()

                End If

                ' Stopped but not disposed. The next restart assigns a new instance anyway.
                If Not tmrProcessiPadData Is Nothing Then
                    tmrProcessiPadData.Stop()

                End If

                If Not oBonjService Is Nothing Then
                    oBonjService.Stop()
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Reader-thread body; each outer pass serves one client. It opens a listener on all addresses,
    ''' blocks until a client connects, resets oClient, starts the keep-alive, then polls the stream
    ''' every 10 ms and queues each chunk read. When the client goes away, the Closed block resets
    ''' UI state and closes everything, and the loop listens again while bAccept stays True. Only
    ''' one client is served at a time.
    ''' </summary>
    Private Sub RunServer()
        Dim iBytes As New Int32
        Dim tcpReceiveBuffer() As Byte

        While bAccept = True
            Try
                ' Set before AcceptTcpClient, so sends are allowed while still waiting. Send then
                ' depends on tcpNetworkStream being present and writable.
                bActive = True
                tcpListener = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, iLocalPort)

                tcpListener.Start()

                ' Blocks until a client connects. Stopping the listener from another thread ends
                ' the wait with an exception that the outer catch handles.
                tcpClient = tcpListener.AcceptTcpClient()
                tcpNetworkStream = tcpClient.GetStream()


                oClient = New Client
                With oClient
                    .AddFamily = tcpClient.Client.AddressFamily
                    .Authenticated = False
                    .Protocol = tcpClient.Client.ProtocolType
                    .Socket = tcpClient.Client.SocketType
                End With

                ' A new keep-alive timer for this connection. It first fires 5000 ms after the
                ' accept and then every 5000 ms, unless a Send pushes it back.
                Me.tmrConnectionTest = New System.Threading.Timer(ConnectionTestDelegate, Nothing, 5000, 5000)

                If Not Me.tmrConnectionTest Is Nothing Then
                    tmrConnectionTest.Change(5000, 5000)

                End If


                ' Applies to Read calls. A read that times out throws IOException, which the inner
                ' catch swallows so polling continues.
                tcpNetworkStream.ReadTimeout = 10000
                ' VB ReDim takes an upper bound, so the buffer has ReceiveBufferSize + 1 elements
                ' while Read asks for at most ReceiveBufferSize bytes; for example, 8192 gives
                ' 8193 slots and reads of up to 8192 bytes.
                ReDim tcpReceiveBuffer(tcpClient.ReceiveBufferSize)


                Try
                    ' Connected reflects the socket's state as of its last operation. A peer that
                    ' has gone away is therefore usually noticed through Read returning 0, or
                    ' through a failed write in ConnectionTest.
                    While tcpClient.Connected
                        Try
                            If tcpNetworkStream.CanRead Then
                                ' Reads only when bytes are waiting, so the loop does not sit in
                                ' Read and can notice Connected turning False between polls.
                                If tcpNetworkStream.DataAvailable Then
                                    iBytes = tcpNetworkStream.Read(tcpReceiveBuffer, 0, tcpClient.ReceiveBufferSize)
                                    ' Zero bytes from a read when data was reported available
                                    ' means the peer closed the connection, so control jumps
                                    ' straight to the cleanup.
                                    If iBytes = 0 Then GoTo Closed
                                    ' Same lock object as the tick handler's removal, so an add
                                    ' and a take-and-remove never interleave on the list.
                                    SyncLock Me.m_oiPadData
                                        Me.m_oiPadData.Add(New iPhoneData(System.Text.ASCIIEncoding.ASCII.GetString(tcpReceiveBuffer, 0, iBytes)))
                                    End SyncLock

                                End If

                            End If

                        Catch ex As System.Net.Sockets.SocketException
                        Catch ex As System.IO.IOException

                        End Try
                        ' A 10 ms pause between polls stops the loop from spinning, and also sets
                        ' the granularity at which a closed client is noticed.
                        System.Threading.Thread.Sleep(10)
                    End While


                Catch ex As Exception

                End Try
' Per-connection cleanup. It is reached by a zero-byte read, by Connected turning False, or by any
' exception escaping the inner loop.
Closed:

                bActive = False
                ' Turns the presenter menu off again, the reverse of what Challenge did. The
                ' version check picks between TPRibbon.InvalidateControl and the toolbar menu call
                ' to refresh it.
                m_bShowPresenterMenu = False

                ' Val takes the leading number of the version string. For example, "12.0" gives 12
                ' and takes the ribbon branch, while "11.0" gives 11 and takes the toolbar branch.
                If Val(PPApp.Version) > 11 Then
                    TPRibbon.InvalidateControl("AcceptDevice")
                Else

                    If Not m_oToolBarMenus Is Nothing Then m_oToolBarMenus.ShowHidePresenterMenu(False)
                End If

                ' Disarms the keep-alive so it stops probing the finished client. The next
                ' connection creates its own timer.
                If Not Me.tmrConnectionTest Is Nothing Then
                    tmrConnectionTest.Change(System.Threading.Timeout.Infinite, System.Threading.Timeout.Infinite)
                End If
                tcpNetworkStream.Close(0)
                tcpClient.Close()
                tcpListener.Stop()
            Catch ex As Exception
                bActive = False
            End Try

        End While
    End Sub

    ''' <summary>
    ''' Runs on the UI thread every 100 ms and drains the whole queue, oldest chunk first, passing
    ''' each parsed command to ExecuteFunctions. Every command handler, and every PowerPoint call
    ''' they make, therefore runs on this thread rather than the reader thread.
    ''' </summary>
    Private Sub tmrProcessiPadData_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrProcessiPadData.Tick

        ' Disabled while draining. A handler that pumps messages, such as the numeric-entry dialog
        ' opened by InsertSlide, would otherwise let a nested Tick start draining the same queue.
        Me.tmrProcessiPadData.Enabled = False

        Dim oRawiPadData As iPhoneData
        Dim oCommand As System.Xml.XmlNode
        Dim oiPadCommands As System.Xml.XmlDocument

        If m_oiPadData.Count > 0 Then
            While m_oiPadData.Count > 0

                SyncLock m_oiPadData
                    ' Reading the front item and removing it happen under one lock, so the item
                    ' handled is exactly the item removed.
                    oRawiPadData = m_oiPadData.Item(0)
                    m_oiPadData.RemoveAt(0)
                End SyncLock

                Dim sRawiPadData As String = oRawiPadData.Data


                Try
                    oiPadCommands = New System.Xml.XmlDocument()
                    ' With no resolver, LoadXml does not fetch external DTDs or entities
                    ' referenced in the received text.
                    oiPadCommands.XmlResolver = Nothing
                    oiPadCommands.LoadXml(sRawiPadData)

                Catch ex As Exception
                    ' Unparseable input becomes an invalidrequest command, which ExecuteFunctions
                    ' answers by closing the connection. For example, a chunk holding two
                    ' back-to-back elements fails because a document cannot have two roots.
                    oiPadCommands = New System.Xml.XmlDocument()

                    oiPadCommands.LoadXml("<invalidrequest />")
                End Try

                ' First child of the document. For plain element text this is the command element.
                ' If the client sends an XML declaration first, the declaration node comes first
                ' with the name "xml", and the dispatcher treats it as unknown and disconnects.
                oCommand = oiPadCommands.ChildNodes(0)


                If Not oCommand Is Nothing Then
                    ExecuteFunctions(oCommand)
                End If

                sRawiPadData = ""
                oCommand = Nothing

                oiPadCommands = Nothing

            End While
        End If
        ' Re-enabled once the queue is seen empty. Chunks queued during the drain are handled in
        ' the same pass, because the While rechecks Count.
        Me.tmrProcessiPadData.Enabled = True

        oRawiPadData = Nothing
        oiPadCommands = Nothing
        oCommand = Nothing

    End Sub
    ''' <summary>
    ''' Keep-alive callback on a thread-pool thread. It sends a probe while a connection is active,
    ''' then closes the client if the socket no longer reports Connected, which ends RunServer's
    ''' inner loop. The local bActive shadows the field; Me.bActive is the connection flag.
    ''' </summary>
    Private Sub ConnectionTest(ByVal state As Object)
        Dim tcpSendBuffer() As Byte
        Dim bActive As Boolean = True

        If Me.bActive Then
            Try
                ' A write to a vanished peer can fail inside Send, which swallows the error. The
                ' failed write can still leave tcpClient.Connected False for the check below.
                tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes("<connectiontest />")
                Send(tcpSendBuffer)

            Catch ex As Exception
                bActive = False

            End Try

            Try
                ' Stops probing first, then closes the stream and client. Closing the client from
                ' this thread is what makes the reader loop finish the connection.
                If Not Me.tcpClient.Connected OrElse bActive = False Then
                    If Not Me.tmrConnectionTest Is Nothing Then
                        Me.tmrConnectionTest.Change(System.Threading.Timeout.Infinite, Threading.Timeout.Infinite)
                    End If

                    tcpNetworkStream.Close(0)
                    tcpClient.Close()
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub


    ''' <summary>
    ''' Retry loop for Bonjour. It constructs a throwaway service object to test that the COM class
    ''' can be created. If nothing is registered yet and accepting is on, it registers the
    ''' advertisement with the same arguments as ManageReaderThread. Whatever happens, it restarts
    ''' itself with a 30000 ms interval until Shutdown stops it.
    ''' </summary>
    Private Sub tmrBonjourInstalled_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrBonjourInstalled.Tick
        Dim oTXTRecord As Bonjour.TXTRecord

        Me.tmrBonjourInstalled.Stop()

        Try

            ' If the class cannot be created, this throws before the registration attempt and the
            ' outer catch marks Bonjour as not installed.
            Me.oBonjDetection = New Bonjour.DNSSDServiceClass

            'still Not installed, now check if bonjour is installed
            If Not Me.bBonjourInstalled And Me.bAccept Then

                Try
                    If Not sBonjourName Is Nothing AndAlso sBonjourName <> "" Then
                        oBonjService = New Bonjour.DNSSDServiceClass()
                        oBonjRegistrar = oBonjService.Register(0, _
                                                              0, _
                                                              sBonjourName, _
                                                              "_turning-remote._tcp", _
                                                              "local.", _
                                                              Nothing, _
                                                              iLocalPort, _
                                                              oTXTRecord, _
                                                              Me.MyEventManager)
                        Me.bBonjourInstalled = True
                    End If
                Catch ex1 As System.DllNotFoundException
                    Me.bBonjourInstalled = False

                Catch ex As Exception
                    Me.bBonjourInstalled = False
                End Try

            End If

        Catch ex As Exception
            Me.bBonjourInstalled = False

        End Try

        Me.oBonjDetection = Nothing

        ' The first tick came 100 ms after construction; from here on, checks are 30 s apart.
        Me.tmrBonjourInstalled.Interval = 30000
        Me.tmrBonjourInstalled.Start()
    End Sub

    ''' <summary>
    ''' Dispatches one command by its lower-cased element name, so "MoveForward" and "moveforward"
    ''' are the same command. Most branches reply. The connectiontest command gets no reply. The
    ''' disconnect and invalidrequest commands, and any unknown name, stop the keep-alive and close
    ''' the connection.
    ''' </summary>
    Private Sub ExecuteFunctions(ByRef oCommand As System.Xml.XmlNode)

        Select Case oCommand.Name.ToLower

            Case "connect"
                Connect(oCommand)

            Case "disconnect"
                If Not Me.tmrConnectionTest Is Nothing Then
                    Me.tmrConnectionTest.Change(System.Threading.Timeout.Infinite, Threading.Timeout.Infinite)
                End If
                Disconnect()

            Case "continue"
                SendACK()

            Case "challenge"
                Challenge(oCommand)

            Case "challengestatus"
                ChallengeStatus(oCommand)

            ' A keep-alive from the client; nothing is sent back.
            Case "connectiontest"


            Case "staterequest"
                StateRequest(oCommand)

            Case "connectionrequest"
                ConnectionRequest(oCommand)

            Case "sliderequest"
                SlideRequest(oCommand)

            Case "resultsrequest"
                ResultsRequest(oCommand)

            Case "slidelistrequest"
                SlideListRequest(oCommand)

            Case "selectslide"
                SelectSlide(oCommand)

            Case "availableslidesrequest"
                AvailableSlidesRequest(oCommand)

            Case "insertslide"
                InsertSlide(oCommand)

            ' Shows the responders grid only when the client is authenticated, polling is open on
            ' either input source, the showbar exists and polling is not a test. The
            ' acknowledgement is sent in every case, including after a failure.
            Case "responsegrid"
                Try
                    If Me.oClient.Authenticated Then
                        If m_oResponseDevices.PollingOpen = True OrElse m_oKeySim.PollingOpen = True Then
                            If Not m_oShowbar Is Nothing Then
                                If m_oResponseDevices.PollingTest = False Then
                                    m_oShowbar.ShowRespondersGrid()
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

                SendACK()

            Case "nonresponsegrid"
                Try
                    If Me.oClient.Authenticated Then
                        If m_oResponseDevices.PollingOpen = True OrElse m_oKeySim.PollingOpen = True Then
                            If Not m_oShowbar Is Nothing Then
                                If m_oResponseDevices.PollingTest = False Then
                                    m_oShowbar.ShowNonRespondersGrid()
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

                SendACK()

            ' Same guards as responsegrid. After the slide is made anonymous, the first slide show
            ' window is activated again so focus returns to the running show.
            Case "beginanonymous"
                Try
                    If Me.oClient.Authenticated Then
                        If m_oResponseDevices.PollingOpen = True OrElse m_oKeySim.PollingOpen = True Then
                            If Not m_oShowbar Is Nothing Then
                                If m_oResponseDevices.PollingTest = False Then
                                    m_oShowbar.MakeSlideAnonymous()
                                    If PPApp.SlideShowWindows.Count > 0 Then
                                        PPApp.SlideShowWindows.Item(1).Activate()
                                    End If
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception

                End Try
                SendACK()

            Case "moveforward"
                MoveForward(oCommand)

            Case "moveback"
                MoveBack(oCommand)

            ' Repoll needs only authentication, a showbar and non-test polling; polling does not
            ' have to be open.
            Case "repoll"
                Try
                    If Me.oClient.Authenticated Then
                        If Not m_oShowbar Is Nothing Then
                            If m_oResponseDevices.PollingTest = False Then
                                m_oShowbar.RepollSlide()
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                SendACK()

            Case "invalidrequest"
                If Not Me.tmrConnectionTest Is Nothing Then
                    Me.tmrConnectionTest.Change(System.Threading.Timeout.Infinite, Threading.Timeout.Infinite)
                End If
                Disconnect()

            ' Unknown names are handled exactly like invalidrequest: the keep-alive is stopped and
            ' the connection closed.
            Case Else
                If Not Me.tmrConnectionTest Is Nothing Then
                    Me.tmrConnectionTest.Change(System.Threading.Timeout.Infinite, Threading.Timeout.Infinite)
                End If
                Disconnect()
        End Select
    End Sub

    ''' <summary>
    ''' Escapes the five XML special characters in a string. The ampersand goes first so the
    ''' entities made by later steps are not escaped again. For example, "a&lt;b" becomes
    ''' "a&amp;lt;b", whereas replacing &amp; last would give "a&amp;amp;lt;b".
    ''' </summary>
    Private Function ValidateXML(ByVal sXML As String) As String
        sXML = Replace(sXML, "&", "&amp;")
        sXML = Replace(sXML, "<", "&lt;")
        sXML = Replace(sXML, ">", "&gt;")
        sXML = Replace(sXML, """", "&quot;")
        sXML = Replace(sXML, "'", "&apos;")

        Return sXML
    End Function

#Region "Command Functions"
    ''' <summary>
    ''' Answers the client's handshake. A version attribute whose numeric value is exactly 1 ("1" or
    ''' "1.0") gets an accept element carrying an id. Anything else, including a missing attribute
    ''' or "2", gets denied. oClient.Authenticated is left as it is.
    ''' </summary>
    Private Sub Connect(ByRef oCommandNode As System.Xml.XmlNode)
        Dim oConnectRequest As New System.Xml.XmlDocument
        Dim oElement As System.Xml.XmlElement
        Dim tcpSendBuffer() As Byte

        If Not oCommandNode.Attributes("version") Is Nothing AndAlso Val(oCommandNode.Attributes("version").Value) = 1 Then
            Dim moBaseBoards As Management.ManagementObjectCollection
            Dim mobjSearcher As Management.ManagementObjectSearcher
            Dim mobjQuery As String
            Dim moBaseBoard As Management.ManagementObject
            Dim sConnKey As String = ""

            ' The id is the Windows user name followed by the first baseboard serial number
            ' reported by WMI, with dots removed. For example, user "user1" and serial "AB.12"
            ' give "user1AB12". With no baseboard row, the id is just the user name.
            mobjQuery = "Select * From Win32_BaseBoard"
            mobjSearcher = New Management.ManagementObjectSearcher(mobjQuery)
            moBaseBoards = mobjSearcher.Get

            For Each moBaseBoard In moBaseBoards
                sConnKey = moBaseBoard.Item("SerialNumber")
                sConnKey = Replace(sConnKey, ".", "")
                Exit For
            Next

            sConnKey = Environment.UserName & sConnKey

            oElement = oConnectRequest.CreateElement("accept")
            oElement.SetAttribute("type", "1")
            oElement.SetAttribute("version", "1.0")
            oElement.SetAttribute("id", sConnKey)

            oConnectRequest.AppendChild(oElement)

        Else
            oElement = oConnectRequest.CreateElement("denied")

            oConnectRequest.AppendChild(oElement)
        End If

        ' The InnerXml of a document holding one element serializes just that element; the XML
        ' writer escapes attribute values.
        tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(oConnectRequest.InnerXml)

        Send(tcpSendBuffer)

        oElement = Nothing
        oConnectRequest = Nothing
    End Sub

    ''' <summary>
    ''' Tells the client whether oClient.Authenticated is set yet; nothing is checked or changed
    ''' otherwise.
    ''' </summary>
    Private Sub ChallengeStatus(ByRef oCommandNode As System.Xml.XmlNode)
        Dim tcpSendBuffer() As Byte

        If Me.oClient.Authenticated Then
            tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes("<challengemet />")
        Else
            tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes("<challengewaiting />")
        End If

        Send(tcpSendBuffer)
        tcpSendBuffer = Nothing
    End Sub


    ''' <summary>
    ''' A non-empty code attribute is accepted: the client gets challengeaccepted with the prompt
    ''' from DISPLAYTEXT, the code is stored, and the presenter menu is switched on. A missing or
    ''' empty code clears Authenticated, replies challengedenied and closes the connection at once.
    ''' Authenticated is not set to True here.
    ''' </summary>
    Private Sub Challenge(ByRef oCommandNode As System.Xml.XmlNode)
        Dim oChallengeAcknowledge As New System.Xml.XmlDocument
        Dim oElement As System.Xml.XmlElement
        Dim tcpSendBuffer() As Byte

        If Not oCommandNode.Attributes("code") Is Nothing AndAlso oCommandNode.Attributes("code").Value <> "" Then

            oElement = oChallengeAcknowledge.CreateElement("challengeaccepted")
            oElement.SetAttribute("prompt", DISPLAYTEXT("PresenterPrompt"))


            oChallengeAcknowledge.AppendChild(oElement)

            tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(oChallengeAcknowledge.InnerXml)
            Send(tcpSendBuffer)

            sAuthenticationCode = oCommandNode.Attributes("code").Value

            m_bShowPresenterMenu = True

            If Val(PPApp.Version) > 11 Then
                TPRibbon.InvalidateControl("AcceptDevice")
            Else

                If Not m_oToolBarMenus Is Nothing Then m_oToolBarMenus.ShowHidePresenterMenu(True)
            End If

        Else
            oClient.Authenticated = False
            tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes("<challengedenied />")
            Send(tcpSendBuffer)

            ' Closing here ends RunServer's inner loop, whose Closed block turns the presenter
            ' menu off again and goes back to listening.
            tcpNetworkStream.Close(0)
            tcpClient.Close()
        End If

        tcpSendBuffer = Nothing
        oChallengeAcknowledge = Nothing
        oElement = Nothing
    End Sub

    ''' <summary>
    ''' Reports polling state. An unauthenticated client, or any exception while reading state, gets
    ''' whatever attributes were set so far; at minimum this is an empty state element. Open polling
    ''' on either source reports the counts and the current slide; test polling reports closed with
    ''' zero counts. Closed polling reports the counts only if question data exists.
    ''' </summary>
    Private Sub StateRequest(ByRef oCommandNode As System.Xml.XmlNode)
        Dim oState As New System.Xml.XmlDocument
        Dim oElement As System.Xml.XmlElement
        Dim tcpSendBuffer As Byte()

        oElement = oState.CreateElement("state")

        Try
            If Me.oClient.Authenticated Then
                If m_oResponseDevices.PollingOpen = True OrElse m_oKeySim.PollingOpen = True Then


                    If m_oResponseDevices.PollingTest = False Then

                        oElement.SetAttribute("polling", "open")
                        oElement.SetAttribute("response", m_oResponseDevices.ResponseCount)
                        oElement.SetAttribute("feedback", m_oResponseDevices.FeedbackList.Count)

                        If PPApp.SlideShowWindows.Count > 0 Then
                            ' PowerPoint slide indexes start at 1 and the client's start at 0.
                            ' Showing slide 3 of 10 sends index="2" count="10".
                            oElement.SetAttribute("index", PPApp.SlideShowWindows.Item(1).View.Slide.SlideIndex - 1)
                            oElement.SetAttribute("count", PPApp.ActivePresentation.Slides.Count)
                        End If
                    Else
                        oElement.SetAttribute("polling", "closed")

                        oElement.SetAttribute("response", "0")
                        oElement.SetAttribute("feedback", "0")
                    End If
                Else
                    oElement.SetAttribute("polling", "closed")
                    If Not m_oData.m_oSessionData.m_oQuestionData Is Nothing AndAlso m_oData.m_oSessionData.m_oQuestionData.Count > 0 Then
                        oElement.SetAttribute("response", m_oResponseDevices.ResponseCount)
                        oElement.SetAttribute("feedback", m_oResponseDevices.FeedbackList.Count)
                    Else
                        oElement.SetAttribute("response", "0")
                        oElement.SetAttribute("feedback", "0")
                    End If

                    If PPApp.SlideShowWindows.Count > 0 Then
                        oElement.SetAttribute("index", PPApp.SlideShowWindows.Item(1).View.Slide.SlideIndex - 1)
                        oElement.SetAttribute("count", PPApp.ActivePresentation.Slides.Count)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        oState.AppendChild(oElement)

        tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(oState.InnerXml)

        Send(tcpSendBuffer)

        oState = Nothing
        oElement = Nothing
        tcpSendBuffer = Nothing
    End Sub


    ''' <summary>
    ''' Lists receiver channels and, if present, the web session id. For each entry in m_oGarmeNex,
    ''' the RecvChannel value at the same position becomes a channel element. An unauthenticated
    ''' client gets an empty connection element.
    ''' </summary>
    Private Sub ConnectionRequest(ByRef oCommandNode As System.Xml.XmlNode)
        Dim oConnection As New System.Xml.XmlDocument
        Dim oParentElement As System.Xml.XmlElement
        Dim oChildElement As System.Xml.XmlElement
        Dim oRootElement As System.Xml.XmlElement
        Dim tcpSendBuffer() As Byte
        Dim iCount As Integer

        oRootElement = oConnection.CreateElement("connection")

        oConnection.AppendChild(oRootElement)

        Try
            If Me.oClient.Authenticated Then
                oParentElement = oConnection.CreateElement("channels")
                If m_oResponseDevices.m_oGarmeNex.Count > 0 Then
                    For iCount = 0 To m_oResponseDevices.m_oGarmeNex.Count - 1
                        oChildElement = oConnection.CreateElement("channel")
                        oChildElement.InnerText = m_oResponseDevices.m_oRDSettings.RecvChannel(iCount)
                        oParentElement.AppendChild(oChildElement)

                    Next
                End If

                oRootElement.AppendChild(oParentElement)


                If Not m_oResponseDevices.m_oWebPadHost Is Nothing AndAlso m_oResponseDevices.m_oWebPadHost.SessionID <> "" Then
                    oParentElement = oConnection.CreateElement("responsewaresession")
                    oParentElement.InnerText = m_oResponseDevices.m_oWebPadHost.SessionID
                End If
                ' When there is no session id, oParentElement still points at the channels
                ' element. Appending a node that is already a child moves it to the end instead of
                ' duplicating it, so the output keeps a single channels element.
                oRootElement.AppendChild(oParentElement)

            End If
        Catch ex As Exception

        End Try
        tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(oConnection.InnerXml)

        Send(tcpSendBuffer)

        oRootElement = Nothing
        oConnection = Nothing
        oParentElement = Nothing
        oChildElement = Nothing
        tcpSendBuffer = Nothing
    End Sub


    ''' <summary>
    ''' Returns the speaker notes of one slide, converting the client's zero-based index to
    ''' PowerPoint's one-based index. An out-of-range or missing index, or an unauthenticated
    ''' client, gets an empty slide element.
    ''' </summary>
    Private Sub SlideRequest(ByRef oCommandNode As System.Xml.XmlNode)
        Dim oSlideRequest As New System.Xml.XmlDocument
        Dim tcpSendBuffer() As Byte
        Dim iSlideIndex As Integer
        Dim oShape As PowerPoint.Shape
        Dim sNotes As String = ""
        Dim oParentElement As System.Xml.XmlElement
        Dim oChildElement As System.Xml.XmlElement

        oParentElement = oSlideRequest.CreateElement("slide")

        Try

            If Me.oClient.Authenticated Then
                'checks to see if the slide index was provided
                If Not oCommandNode.Attributes("index") Is Nothing AndAlso oCommandNode.Attributes("index").Value <> "" Then

                    iSlideIndex = Val(oCommandNode.Attributes("index").Value)
                    ' For example, index="0" asks for slide 1. Val of non-numeric text is 0, so
                    ' such text also maps to slide 1.
                    iSlideIndex = iSlideIndex + 1

                    If Not PPApp.ActivePresentation Is Nothing AndAlso iSlideIndex > 0 AndAlso iSlideIndex <= PPApp.ActivePresentation.Slides.Count Then            'Make sure the index is > 0 and at most the slide count

                        oChildElement = oSlideRequest.CreateElement("notes")

                        ' Only body placeholders on the notes page count. Their texts are joined
                        ' with no separator, so two bodies "A" and "B" give "AB".
                        For Each oShape In PPApp.ActivePresentation.Slides(iSlideIndex).NotesPage.Shapes
                            If oShape.Type = Microsoft.Office.Core.MsoShapeType.msoPlaceholder Then
                                If oShape.HasTextFrame Then
                                    If oShape.TextFrame.HasText Then
                                        If oShape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderBody Then
                                            sNotes = sNotes & oShape.TextFrame.TextRange.Text
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        oChildElement.InnerText = sNotes
                        oParentElement.AppendChild(oChildElement)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        oSlideRequest.AppendChild(oParentElement)

        tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(oSlideRequest.InnerXml)
        Send(tcpSendBuffer)

        oParentElement = Nothing
        oSlideRequest = Nothing
        tcpSendBuffer = Nothing
        oShape = Nothing
        oChildElement = Nothing

    End Sub

    ''' <summary>
    ''' Builds vote totals for the current slide show slide. Only a slide tagged SlideType "Q" gets
    ''' results: one counter per paragraph in the TPAnswers shape, filled from the
    ''' semicolon-separated responses. Counts are weighted by each participant's voting weight and,
    ''' for priority ranking, by position weights. The divisor attribute carries the total weight.
    ''' </summary>
    Private Sub ResultsRequest(ByRef oCommandNode As System.Xml.XmlNode)
        Dim oResults As New System.Xml.XmlDocument
        Dim oChildElement As System.Xml.XmlElement
        Dim oRootElement As System.Xml.XmlElement
        Dim tcpSendBuffer() As Byte
        Dim sResultsArray() As String
        Dim sResults As String
        Dim iResults() As Integer
        Dim iCount As Integer
        Dim bPriorityRanking As Boolean = False

        Dim iNumResp As Integer
        Dim iResp As Integer
        Dim iVotingWeightIndex As Integer
        Dim iDeviceIndex As Integer
        Dim iVotingWeight As Integer
        Dim iExtraWeight As Integer
        Dim iTotalResp As Integer

        Dim sResponseWeights() As String
        Dim k As Integer
        Dim p As Integer

        oRootElement = oResults.CreateElement("results")

        oRootElement.SetAttribute("iszerobased", m_oCurShowSlideInfo.ZeroBased)


        ' For an unauthenticated client, or with no slide show running, the root is never
        ' appended. InnerXml is then empty and Send writes zero bytes.
        If Me.oClient.Authenticated Then
            If PPApp.SlideShowWindows.Count > 0 Then
                If Not PPApp.SlideShowWindows(1).View.Slide Is Nothing Then
                    Dim sSlideType As String = PPApp.SlideShowWindows(1).View.Slide.Tags("SlideType")
                    Dim eMultiRespDivisor As TPPresentationSettings.TPMultiRespDivisor
                    Try
                        If sSlideType = "Q" Then
                            ' k is the number of answer paragraphs. iResults gets slots 0 to k, so
                            ' digit responses 0 through k can be counted directly by index.
                            k = PPApp.SlideShowWindows(1).View.Slide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(,).Count
                            ReDim iResults(k)
                            iNumResp = m_oSettings.PresentationSettings.NumResponses
                            ' Entry p is treated as the response of device position p. The loop
                            ' below stops at UBound - 1, so the text after the final semicolon is
                            ' never counted.
                            sResults = m_oResponseDevices.GetResponses
                            sResultsArray = Split(sResults, ";")

                            If PPApp.SlideShowWindows(1).View.Slide.Tags("PriorityRanking") = "True" Then
                                bPriorityRanking = True
                            End If
                            If PPApp.SlideShowWindows(1).View.Slide.Tags("ResponseWeight") <> "" Then
                                sResponseWeights = Split(PPApp.SlideShowWindows(1).View.Slide.Tags("ResponseWeight"), ",")
                            Else
                                ' Without a ResponseWeight tag, the ten presentation-level
                                ' priority weights are used, one per rank position.
                                ReDim sResponseWeights(9)
                                sResponseWeights(0) = m_oSettings.PresentationSettings.PRResponse1
                                sResponseWeights(1) = m_oSettings.PresentationSettings.PRResponse2
                                sResponseWeights(2) = m_oSettings.PresentationSettings.PRResponse3
                                sResponseWeights(3) = m_oSettings.PresentationSettings.PRResponse4
                                sResponseWeights(4) = m_oSettings.PresentationSettings.PRResponse5
                                sResponseWeights(5) = m_oSettings.PresentationSettings.PRResponse6
                                sResponseWeights(6) = m_oSettings.PresentationSettings.PRResponse7
                                sResponseWeights(7) = m_oSettings.PresentationSettings.PRResponse8
                                sResponseWeights(8) = m_oSettings.PresentationSettings.PRResponse9
                                sResponseWeights(9) = m_oSettings.PresentationSettings.PRResponse10
                            End If

                            iExtraWeight = 0
                            If m_oData.m_oCurrentParticipantList.HasParticipants Then
                                ' IndexOf returns -1 when there is no Voting Weight column, which
                                ' falls back to weight 1 below.
                                iVotingWeightIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("Voting Weight")
                            End If
                            For p = 0 To UBound(sResultsArray) - 1
                                ' Entries that are not numeric, such as empty ones, are skipped.
                                If IsNumeric(sResultsArray(p)) Then
                                    If m_oData.m_oCurrentParticipantList.HasParticipants Then
                                        If p >= m_oResponseDevices.DeviceData.DeviceIDs.Count Then
                                            iDeviceIndex = -1
                                        Else
                                            iDeviceIndex = m_oData.m_oCurrentParticipantList.DeviceIDs.IndexOf(m_oResponseDevices.DeviceData.DeviceIDs(p))
                                        End If
                                        If iDeviceIndex <> -1 And iVotingWeightIndex <> -1 Then
                                            iVotingWeight = Val(m_oData.m_oCurrentParticipantList.GetParticipantInfo(iDeviceIndex).UserFields(iVotingWeightIndex))
                                            ' A weight below 1, or a device with no participant
                                            ' match, counts as 1, so each digit adds at least the
                                            ' plain vote.
                                            If iVotingWeight < 1 Then iVotingWeight = 1
                                        Else
                                            iVotingWeight = 1
                                        End If
                                    Else
                                        iVotingWeight = 1
                                    End If
                                    ' Each digit of a response is a separate choice, and the digit
                                    ' itself is the answer index, so "13" adds the voting weight
                                    ' to answers 1 and 3. A digit above k indexes past iResults
                                    ' and throws, and the catch then sends an empty results
                                    ' element.
                                    For j = 1 To Len(sResultsArray(p))
                                        iResp = Val(Mid$(sResultsArray(p), j, 1))
                                        iResults(iResp) = iResults(iResp) + iVotingWeight
                                        iTotalResp = iTotalResp + iVotingWeight
                                        iExtraWeight = iExtraWeight + (iVotingWeight - 1)
                                        If bPriorityRanking Then
                                            ' The rank weight index is Length - j, so the last
                                            ' digit uses the first weight. With weights "3,2,1",
                                            ' response "312" and voting weight 1: answer 3 gets 1,
                                            ' answer 1 gets 2 and answer 2 gets 3. The total grows
                                            ' by 6 and the extra weight by 3.
                                            iResults(iResp) = iResults(iResp) + ((Val(sResponseWeights(sResultsArray(p).Length - j)) - 1) * iVotingWeight)
                                            iTotalResp = iTotalResp + ((Val(sResponseWeights(sResultsArray(p).Length - j)) - 1) * iVotingWeight)
                                            iExtraWeight = iExtraWeight + (Val(sResponseWeights(sResultsArray(p).Length - j)) - 1)
                                        End If
                                    Next
                                End If
                            Next p
                            ' A NumResponses tag on the slide overrides the presentation setting.
                            If PPApp.SlideShowWindows(1).View.Slide.Tags("NumResponses") <> "" Then
                                iNumResp = Val(PPApp.SlideShowWindows(1).View.Slide.Tags("NumResponses"))
                            End If
                            ' On multi-response slides in Devices mode, the divisor becomes
                            ' ResponseCount of the active input source plus the extra weight. For
                            ' example, ResponseCount 4 and no extra weight give a divisor of 4,
                            ' even when 8 digits were counted.
                            If iNumResp > 1 Then
                                eMultiRespDivisor = m_oSettings.PresentationSettings.MultiRespDivisor
                                If PPApp.SlideShowWindows(1).View.Slide.Tags("MultiRespDivisor") <> "" Then
                                    eMultiRespDivisor = Val(PPApp.SlideShowWindows.Item(1).View.Slide.Tags("MultiRespDivisor"))
                                End If
                                If eMultiRespDivisor = TPPresentationSettings.TPMultiRespDivisor.Devices Then
                                    ' InputSourceIndex 1 selects m_oResponseDevices' count; any
                                    ' other value uses m_oKeySim's count.
                                    If m_oToolBarMenus.InputSourceIndex = 1 Then
                                        iTotalResp = m_oResponseDevices.ResponseCount + iExtraWeight
                                    Else
                                        iTotalResp = m_oKeySim.ResponseCount + iExtraWeight
                                    End If
                                End If
                            End If

                            oRootElement.SetAttribute("divisor", iTotalResp)

                            oResults.AppendChild(oRootElement)
                            ' Zero-based slides emit counters 0 through k-1.
                            If m_oCurShowSlideInfo.ZeroBased Then
                                For iCount = 0 To k - 1
                                    oChildElement = oResults.CreateElement("result")
                                    oChildElement.InnerText = iResults(iCount)
                                    oRootElement.AppendChild(oChildElement)
                                Next iCount
                            Else
                                ' One-based slides emit counters 1 through k. Digit 0 is first
                                ' copied into slot 10, so on a ten-answer slide a 0 response shows
                                ' as the tenth result. The copy overwrites slot 10, which single
                                ' digits never fill.
                                If UBound(iResults) > 9 Then iResults(10) = iResults(0)
                                For iCount = 1 To k
                                    oChildElement = oResults.CreateElement("result")
                                    oChildElement.InnerText = iResults(iCount)
                                    oRootElement.AppendChild(oChildElement)
                                Next iCount
                            End If
                        Else
                            oResults.AppendChild(oRootElement)
                        End If
                    Catch ex As Exception
                        ' A failure sends a bare results element with neither iszerobased nor
                        ' divisor.
                        oRootElement = oResults.CreateElement("results")
                        oResults.AppendChild(oRootElement)
                    End Try
                Else
                    oResults.AppendChild(oRootElement)
                End If
            End If
        End If

        tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(oResults.InnerXml)
        Send(tcpSendBuffer)

        oResults = Nothing
        oRootElement = Nothing
        sResultsArray = Nothing
        tcpSendBuffer = Nothing
        sResponseWeights = Nothing
        iResults = Nothing

    End Sub

    ''' <summary>
    ''' Sends one title per slide of the running show. Slides with a non-empty SlideGUID tag use the
    ''' text of the shape named TPQuestion, or "Slide n" if that shape is empty. Other slides use
    ''' the first title or centre-title placeholder, or "Slide n". Line breaks and tabs are stripped
    ''' so each title is a single line.
    ''' </summary>
    Private Sub SlideListRequest(ByRef oCommandNode As System.Xml.XmlNode)
        Dim oSlideList As New System.Xml.XmlDocument
        Dim oSlideElement As System.Xml.XmlElement
        Dim oTitleElement As System.Xml.XmlElement
        Dim oRootElement As System.Xml.XmlElement
        Dim tcpSendBuffer() As Byte
        Dim sTitle As String = ""
        Dim bWriteTitle As Boolean = False
        Dim iCount As Integer
        Dim iShapeCount As Integer

        oRootElement = oSlideList.CreateElement("slidelist")
        oSlideList.AppendChild(oRootElement)

        'Checks to see if the connection has been authenticated
        If Me.oClient.Authenticated AndAlso PPApp.SlideShowWindows.Count > 0 AndAlso Not PPApp.SlideShowWindows(1).Presentation Is Nothing AndAlso PPApp.SlideShowWindows(1).Presentation.Slides.Count > 0 Then
            For iCount = 1 To PPApp.SlideShowWindows(1).Presentation.Slides.Count
                bWriteTitle = False
                sTitle = ""
                'Creates the slide
                oSlideElement = oSlideList.CreateElement("slide")
                oRootElement.AppendChild(oSlideElement)

                'Create the title child element and append it to the slide element
                oTitleElement = oSlideList.CreateElement("title")


                If PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Tags("SlideGUID") <> "" Then
                    For iShapeCount = 1 To PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Count


                        If PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Item(iShapeCount).Name = "TPQuestion" Then
                            bWriteTitle = True

                            If PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Item(iShapeCount).HasTextFrame Then
                                If PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Item(iShapeCount).TextFrame.HasText Then
                                    sTitle = PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Item(iShapeCount).TextFrame.TextRange.Text
                                    ' Exit For leaves the shape loop, so the "Slide n" fallback
                                    ' just below only applies when TPQuestion has no text.
                                    Exit For
                                End If
                            End If
                            sTitle = "Slide " & iCount
                            Exit For
                        End If
                    Next iShapeCount
                End If


                'This is for slides that do not have a tagged question
                If Not bWriteTitle Then
                    ' Reading PlaceholderFormat on a shape that is not a placeholder throws. The
                    ' catch skips that shape and the search moves on.
                    For iShapeCount = 1 To PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Count
                        Try
                            If PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Item(iShapeCount).PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderTitle OrElse PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Item(iShapeCount).PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderCenterTitle Then
                                bWriteTitle = True
                                If Len(PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Item(iShapeCount).TextFrame.TextRange.Text) > 0 Then
                                    sTitle = PPApp.SlideShowWindows(1).Presentation.Slides(iCount).Shapes.Item(iShapeCount).TextFrame.TextRange.Text
                                    Exit For
                                Else
                                    sTitle = "Slide " & iCount
                                    Exit For
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' Reached when no title placeholder was found; for example, a blank-layout
                    ' slide at position 4 becomes "Slide 4".
                    If sTitle = "" Then
                        sTitle = "Slide " & iCount
                    End If
                End If

                ' Line breaks are deleted, not replaced with spaces, so a two-line title "Q1" and
                ' "Part" becomes "Q1Part".
                sTitle = Replace(sTitle, vbCrLf, "")
                sTitle = Replace(sTitle, vbCr, "")
                sTitle = Replace(sTitle, vbLf, "")
                sTitle = Replace(sTitle, vbVerticalTab, "")
                sTitle = Replace(sTitle, vbTab, "")
                oTitleElement.InnerText = sTitle

                oSlideElement.AppendChild(oTitleElement)
            Next
        End If

        tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(oSlideList.InnerXml)
        Send(tcpSendBuffer)


        oSlideElement = Nothing
        oTitleElement = Nothing
        oRootElement = Nothing
        oSlideList = Nothing
        tcpSendBuffer = Nothing
    End Sub

    ''' <summary>
    ''' Moves the show to a slide given by zero-based index. A show in its end state is always
    ''' moved; otherwise the jump is skipped when the target is already the current slide. The
    ''' acknowledgement is sent whether or not anything moved, including to unauthenticated clients.
    ''' </summary>
    Private Sub SelectSlide(ByRef oCommandNode As System.Xml.XmlNode)
        Dim iCount As Integer

        If Me.oClient.Authenticated Then
            If Not oCommandNode.Attributes("index") Is Nothing AndAlso Val(oCommandNode.Attributes("index").Value) >= 0 Then

                iCount = oCommandNode.Attributes("index").Value

                ' For example, index="2" becomes PowerPoint slide 3.
                iCount = iCount + 1

                If Not PPApp.ActivePresentation Is Nothing AndAlso PPApp.SlideShowWindows.Count > 0 Then
                    If PPApp.SlideShowWindows.Item(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowDone Then
                        ' msoTrue asks GotoSlide to reset the slide, restarting its animations.
                        PPApp.SlideShowWindows.Item(1).View.GotoSlide(iCount, Microsoft.Office.Core.MsoTriState.msoTrue)
                    Else
                        If iCount <> PPApp.SlideShowWindows.Item(1).View.Slide.SlideIndex Then
                            Try
                                PPApp.SlideShowWindows.Item(1).View.GotoSlide(iCount, Microsoft.Office.Core.MsoTriState.msoTrue)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            End If
        End If

        SendACK()
    End Sub

    ''' <summary>
    ''' Fixed catalogue of insertable slide kinds, in which each id matches a case in InsertSlide.
    ''' Ids 11 and 12 are handled by InsertSlide but not listed here.
    ''' </summary>
    Private Sub AvailableSlidesRequest(ByRef oCommandNode As System.Xml.XmlNode)
        Dim oSlideList As New System.Xml.XmlDocument
        Dim oSlideElement As System.Xml.XmlElement
        Dim oTitleElement As System.Xml.XmlElement
        Dim oRootElement As System.Xml.XmlElement
        Dim tcpSendBuffer() As Byte

        oRootElement = oSlideList.CreateElement("availableslides")
        oSlideList.AppendChild(oRootElement)

        If Me.oClient.Authenticated Then
            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "1")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "2 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "2")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "3 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "3")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "4 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "4")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "5 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "5")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "6 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "6")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "7 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "7")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "8 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "8")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "9 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "9")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "10 Answers"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "10")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Fill in the Blank"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "13")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Yes/No"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "14")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "True/False"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "15")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Yes/No/Abstain"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "16")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Likert 4 Scale"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "17")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Likert 5 Scale"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "18")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Likert 7 Scale"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "19")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "ResponseCard RF Channel Slide"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "20")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Essay"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "21")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Team Leader Board"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "22")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Team Leader Board (Accumulate Points)"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "23")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Participant Leader Board"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)


            oSlideElement = oSlideList.CreateElement("slide")
            oSlideElement.SetAttribute("id", "24")
            oTitleElement = oSlideList.CreateElement("title")
            oTitleElement.InnerText = "Participant Leader  Board (Accumulate Points)"
            oRootElement.AppendChild(oSlideElement)
            oSlideElement.AppendChild(oTitleElement)

        End If

        tcpSendBuffer = System.Text.ASCIIEncoding.ASCII.GetBytes(oSlideList.InnerXml)
        Send(tcpSendBuffer)

        oSlideElement = Nothing
        oTitleElement = Nothing
        tcpSendBuffer = Nothing
        oSlideList = Nothing
        oRootElement = Nothing
    End Sub

    ''' <summary>
    ''' Inserts a slide either by catalogue id (the id attribute) or from a described slide element.
    ''' Catalogue ids map to a slide type and answer count; id 11 opens a modal dialog and id 12
    ''' goes to the showbar. A slide element of type 1 builds a custom multiple-choice slide.
    ''' Authentication and a running slide show are required for any insert.
    ''' </summary>
    Private Sub InsertSlide(ByRef oCommandNode As System.Xml.XmlNode)
        Dim iSlideID As Integer
        Dim frmResponse As frmNumericResponse
        Dim oSlideNode As System.Xml.XmlNode
        Dim oOptionsNode As System.Xml.XmlNode
        Dim oOptionNode As System.Xml.XmlNode
        Dim iSlideType As Integer
        Dim sAnswers() As String
        Dim sBlankString As String
        Dim sTitle As String
        Dim iCount As Integer

        If Me.oClient.Authenticated AndAlso PPApp.SlideShowWindows.Count > 0 Then


            If Not oCommandNode.Attributes("id") Is Nothing AndAlso oCommandNode.Attributes("id").Value <> "" Then

                iSlideID = Val(oCommandNode.Attributes("id").Value)

                Select Case iSlideID
                    Case 1 '2 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 2 '3 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 3 '4 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 4 '5 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 5 '6 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 6 '7 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 7 '8 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 8 '9 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 9 '10 answers
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                    Case 10 'Fill in the Blank
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 11 'Numeric Entry

                        ' ShowDialog blocks this UI-thread call until the dialog is closed. The
                        ' receive timer is disabled meanwhile, so further client commands wait in
                        ' the queue.
                        frmResponse = New frmNumericResponse
                        frmResponse.ShowDialog()

                        If frmResponse.Cancel = False Then
                            m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, True, frmResponse.ReturnValuesArray)
                        End If

                        frmResponse = Nothing

                    Case 12 'Anonymous

                        If Not m_oShowbar Is Nothing Then
                            m_oShowbar.InsertAnonymous()
                        End If

                    Case 13 'Yes/No
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.YesNo, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 14 'True/False
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.TrueFalse, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 15 'Yes/No/Abstain
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.YesAbstainNo, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 16 'Likert 4 Point
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 4, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 17 'Likert 5 Point
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 5, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 18 'Likert 7 Point
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 7, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 19 'ResponseCard RF Channel Slide
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.RespCardChannel, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 20 'Essay
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 21 'Team Leader Board
                        ' Each leader-board kind differs from its accumulate variant only in the
                        ' ninth argument, which is False here and True in the accumulate cases.
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamBoard, 2, True, "", "", 0, Nothing, False, False, Nothing, 0, False, False, Nothing)

                    Case 22 'Team Leader Board (Accumlate Points)
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamBoard, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                    Case 23 'Participant Leader Board
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.PartBoard, 2, True, "", "", 0, Nothing, False, False, Nothing, 0, False, False, Nothing)

                    Case 24 'Participant Leader Board (Accumlate Points)
                        m_oSlides.InsertNewSlide(Slides.TPSlideType.PartBoard, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                End Select

            Else
                ' Without an id, the command has to contain a slide child element. Anything else
                ' inserts nothing but is still acknowledged.
                oSlideNode = oCommandNode.SelectSingleNode("slide")

                If Not oSlideNode Is Nothing Then
                    sBlankString = ""

                    'Gets the attribute for the node
                    If Not oSlideNode.Attributes("type") Is Nothing AndAlso oSlideNode.Attributes("type").Value <> "" Then
                        iSlideType = Val(oSlideNode.Attributes("type").Value)

                        Select Case iSlideType
                            Case 1 'classic multiple choice
                                For Each oOptionsNode In oSlideNode.ChildNodes
                                    Select Case oOptionsNode.Name
                                        Case "title"
                                            sTitle = oOptionsNode.InnerText

                                        Case "answers"
                                            For Each oOptionNode In oOptionsNode.ChildNodes

                                                ' Each answer element grows the array by one with
                                                ' ReDim Preserve, keeping document order.
                                                If oOptionNode.Name = "answer" Then
                                                    'add cell to the questions array


                                                    If sAnswers Is Nothing Then
                                                        ReDim sAnswers(0)
                                                        sAnswers(0) = oOptionNode.InnerText
                                                    Else
                                                        ReDim Preserve sAnswers(sAnswers.Length)
                                                        sAnswers(sAnswers.Length - 1) = oOptionNode.InnerText
                                                    End If
                                                End If
                                            Next
                                    End Select
                                Next

                                ' Each answer is followed by a CR LF, so answers "Red" and "Blue"
                                ' give "Red", CR LF, "Blue", CR LF.
                                For iCount = 0 To sAnswers.Length - 1
                                    sBlankString = sBlankString & sAnswers(iCount) & vbCrLf
                                Next iCount
                                m_oSlides.InsertNewSlide(Slides.TPSlideType.Custom, -1, True, sTitle, sBlankString, 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

                        End Select
                    End If
                    oOptionsNode = Nothing
                    oSlideNode = Nothing
                    oOptionNode = Nothing
                End If
            End If
        End If

        SendACK()
    End Sub

    ''' <summary>
    ''' Advances the show one step when the client is authenticated, a showbar exists, polling is
    ''' not a test and a slide show is running. Failures are swallowed, and the acknowledgement is
    ''' sent in every case.
    ''' </summary>
    Private Sub MoveForward(ByRef oCommandNode As System.Xml.XmlNode)

        'Checks to see if the connection has been authenticated
        Try
            If Me.oClient.Authenticated AndAlso Not m_oShowbar Is Nothing Then
                If m_oResponseDevices.PollingTest = False Then
                    If PPApp.SlideShowWindows.Count > 0 Then

                        PPApp.SlideShowWindows(1).View.Next()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try


        SendACK()
    End Sub

    ''' <summary>
    ''' Same guards as MoveForward except the check on the slide show count. With no show window,
    ''' SlideShowWindows(1) throws and the request ends as a plain acknowledgement.
    ''' </summary>
    Private Sub MoveBack(ByRef oCommandNode As System.Xml.XmlNode)

        'Checks to see if the connection has been authenticated
        Try
            If Me.oClient.Authenticated AndAlso Not m_oShowbar Is Nothing Then
                If m_oResponseDevices.PollingTest = False Then
                    PPApp.SlideShowWindows(1).View.Previous()

                End If
            End If
        Catch ex As Exception

        End Try

        SendACK()
    End Sub
#End Region


    ''' <summary>
    ''' These handler methods have empty bodies. Whether registration worked is judged only by
    ''' whether Register throws.
    ''' </summary>
    Private Sub MyEventManager_OperationFailed(ByVal service As Bonjour.DNSSDService, ByVal errorCode As Bonjour.DNSSDError)
    End Sub

    Private Sub MyEventManager_ServiceFound(ByVal browser As Bonjour.DNSSDService, ByVal flags As Bonjour.DNSSDFlags, ByVal ifIndex As UInteger, ByVal serviceName As String, ByVal regtype As String, ByVal domain As String)
    End Sub

    Private Sub MyEventManager_ServiceLost(ByVal browser As Bonjour.DNSSDService, ByVal flags As Bonjour.DNSSDFlags, ByVal ifIndex As UInteger, ByVal serviceName As String, ByVal regtype As String, ByVal domain As String)
    End Sub

    Private Sub MyEventManager_ServiceRegistered(ByVal service As Bonjour.DNSSDService, ByVal flags As Bonjour.DNSSDFlags, ByVal name As String, ByVal regtype As String, ByVal domain As String)
    End Sub

    Private Sub MyEventManager_ServiceResolved(ByVal service As Bonjour.DNSSDService, ByVal flags As Bonjour.DNSSDFlags, ByVal ifIndex As UInteger, ByVal fullname As String, ByVal hostname As String, ByVal port As UShort, ByVal record As Bonjour.TXTRecord)
    End Sub
End Class
End Namespace
