' Supplies networking for vPad response devices. It holds the event-argument classes, delegates
' and callbacks of a TCP client, a standalone UDP wrapper, and shared enums and delegates. On the
' TCP side, the asynchronous connect completes in WhenConnected, which sets the connection flags
' and starts a Read thread. Read loops while ContinueProcess is True, raising OnDataIn for each
' chunk received and OnDisconnected when the peer sends kVPadDisconnectString or the link fails.
' For vPadUDP, setting Active to True starts a thread that binds a UdpClient to LocalPort and
' raises OnDataIn per datagram, and Send works only while Active is True.
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading

Namespace TurningPoint
Partial Public Class ResponseDevices

    Partial Public Class vPadClientAPI

#Region "Connect Event Section"
        ''' <summary>
        ''' Its defaults match what WhenConnected assigns, so a freshly created instance already
        ''' reports a successful connect.
        ''' </summary>
        Public Class ConnectedEventArgs
            Public statusCode As Integer = 0
            Public description As String = "OK"
        End Class
        Public Delegate Sub OnConnectedEventHandler(ByVal e As ConnectedEventArgs)

        ' Connection Status update Event

#End Region

        ''' <summary>
        ''' It has no defaults, so any field a raiser leaves unset arrives as Nothing or 0.
        ''' </summary>
        Public Class ConnectionStatusEventArgs
            Public ConnectionEvent As String
            Public StatusCode As Integer
            Public Description As String
        End Class
        Public Delegate Sub OnConnectionStatusEventHandler(ByVal e As ConnectionStatusEventArgs)
#Region "DataIn Event Section"
        ''' <summary>
        ''' Read fills text with the UTF-8 decoding of one read and textB with that read's raw
        ''' bytes; nothing shown changes EOL from True.
        ''' </summary>
        Public Class DataInEventArgs
            Public text As String
            Public textB As Byte()
            Public EOL As Boolean = True
        End Class
        Public Delegate Sub OnDataInEventHandler(ByVal e As DataInEventArgs)

        ' Disconnect Event implementation

#End Region

        ''' <summary>
        ''' Every disconnect path in Read uses status 0 and "OK", so handlers cannot tell a
        ''' peer-requested close from a dropped link by these fields.
        ''' </summary>
        Public Class DisconnectedEventArgs
            Public statusCode As Integer = 0
            Public description As String = "OK"
        End Class
        Public Delegate Sub OnDisconnectedEventHandler(ByVal e As DisconnectedEventArgs)
        Public Event OnDisconnected As OnDisconnectedEventHandler

        ' Error Event implementation

        Public Class ErrorEventArgs
            Public errorCode As Integer
            Public description As String
        End Class
        Public Delegate Sub OnErrorEventHandler(ByVal e As ErrorEventArgs)
        Public Event OnError As OnErrorEventHandler

        ' Ready To Send Event.

        Public Class ReadyToSendEventArgs
        End Class
        Public Delegate Sub OnReadyToSendEventHandler(ByVal e As ReadyToSendEventArgs)
        Public Event OnReadyToSend As OnReadyToSendEventHandler

        ' Implementation of the class


        Private Sub WhenConnected(ByVal ar As IAsyncResult)
            ' The reader thread is started before EndConnect confirms the connection, and
            ' ContinueProcess is set first so Read's loop runs at all; if EndConnect throws, the
            ' catch aborts that thread and clears bConn.
            Dim cv As New ConnectedEventArgs
            bConn = True
            cv.description = "OK"
            cv.statusCode = 0
            ContinueProcess = True

            Dim th As New System.Threading.ThreadStart(AddressOf Read)
            ThreadReader = New System.Threading.Thread(th)
            ThreadReader.Start()
            Try
                ' EndConnect rethrows any connect failure, which leads to a message box and
                ' OnError with code 1 instead of OnConnected.
                m_sHost.EndConnect(ar)
                RaiseEvent OnConnected(cv)
            Catch ex As Exception
                ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                ThreadReader.Abort()
                ThreadReader = Nothing
                bConn = False
                Dim ev As New ErrorEventArgs
                ev.description = ex.ToString
                ev.errorCode = 1
                RaiseEvent OnError(ev)
            End Try
            ' bConnecting is cleared on both the success and failure paths.
            bConnecting = False

        End Sub
        ''' <summary>
        ''' Runs on ThreadReader: it wraps the socket in a stream, then alternates between reading
        ''' available data and probing the link until ContinueProcess turns False or a disconnect
        ''' ends the thread.
        ''' </summary>
        Private Sub Read()
            Dim trcv As String = ""
            Dim tbrcv() As Byte

            Dim NS As NetworkStream = Nothing
            If m_sHost IsNot Nothing Then
                Try
                    ' ownsSocket is False, so closing NS leaves the socket open, which is why each
                    ' disconnect path also calls m_sHost.Close.
                    NS = New NetworkStream(m_sHost, False)
                Catch ex As Exception
                    ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    ' Clearing ContinueProcess skips the loop, and NS stays Nothing, which the
                    ' check after the loop allows for.
                    ContinueProcess = False
                    Dim ev As New ErrorEventArgs
                    ev.description = ex.ToString
                    ev.errorCode = 1
                    RaiseEvent OnError(ev)
                End Try

                m_sHost.ReceiveTimeout = 100

                While ContinueProcess

                    ' ReDim takes an upper bound, so the buffer has ReceiveBufferSize + 1 bytes;
                    ' for 8192 that is 8193, while Read asks for at most 8192.
                    ReDim tbrcv(m_sHost.ReceiveBufferSize)

                    ' Reading only when data is waiting keeps NS.Read from blocking, so the loop
                    ' can still notice ContinueProcess changes.
                    If NS.DataAvailable Then
                        Dim bytesRead As Integer
                        Try
                            bytesRead = NS.Read(tbrcv, 0, m_sHost.ReceiveBufferSize)

                            If bytesRead > 0 Then
                                trcv = System.Text.Encoding.UTF8.GetString(tbrcv, 0, bytesRead)
                                ' The whole decoded chunk must equal the disconnect string; if it
                                ' arrives in one read together with other bytes, the chunk is
                                ' passed on as ordinary data.
                                If trcv = kVPadDisconnectString Then
                                    ' Disconnecting
                                    Dim ev As New DisconnectedEventArgs
                                    ev.description = "OK"
                                    ev.statusCode = 0
                                    RaiseEvent OnDisconnected(ev)
                                    bConn = False
                                    NS.Close()
                                    m_sHost.Close()
                                    Exit Sub

                                Else
                                    System.Console.WriteLine(trcv)
                                    If trcv <> "" Then
                                        Dim dv As New DataInEventArgs

                                        dv.text = trcv
                                        ' textB holds only the bytesRead bytes of this read.
                                        ReDim Preserve tbrcv(bytesRead - 1)
                                        ' With bytesRead = 5, the buffer is cut to 5 elements; a
                                        ' new buffer is allocated on the next pass, so handlers
                                        ' may keep this array.
                                        dv.textB = tbrcv
                                        RaiseEvent OnDataIn(dv)
                                    End If
                                    ' Raise Event to whom it may concern.
                                End If
                            End If
                        Catch ex As IOException
                        Catch ex As SocketException
                            ' Dead Connection
                            Dim ev As New DisconnectedEventArgs
                            ' A SocketException ends the thread after closing stream and socket,
                            ' while the IOException catch above swallows the error and the loop
                            ' continues.
                            ev.description = "OK"
                            ev.statusCode = 0
                            RaiseEvent OnDisconnected(ev)
                            bConn = False
                            NS.Close()
                            m_sHost.Close()
                            Exit Sub
                        End Try
                    Else

                        Try
                            ' With no data waiting, a poll and a zero-byte write probe the link. A
                            ' socket that reads as ready with nothing to read was closed by the peer.
                            ' If the probe throws, the link counts as dropped and OnDisconnected fires.
                            If m_sHost.Poll(0, SelectMode.SelectRead) AndAlso m_sHost.Available = 0 Then
                                Throw New IOException("Connection closed")
                            End If
                            NS.Write(System.Text.Encoding.UTF8.GetBytes(""), 0, System.Text.Encoding.UTF8.GetBytes("").Length)
                        Catch ex As Exception
                            Dim ev As New DisconnectedEventArgs
                            ev.description = "OK"
                            ev.statusCode = 0
                            RaiseEvent OnDisconnected(ev)
                            bConn = False
                            NS.Close()
                            m_sHost.Close()
                            Exit Sub
                        End Try
                    End If
                    ' The 50 ms pause between passes limits how often the socket is polled and
                    ' probed.
                    Thread.Sleep(50)
                End While

                ' Reached only when ContinueProcess was cleared; the socket itself is left open
                ' here.
                If NS IsNot Nothing Then
                    NS.Close()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Completes an asynchronous disconnect: bConn is cleared before EndDisconnect, so if that
        ''' call throws, the flag is already False but OnDisconnected is not raised.
        ''' </summary>
        Private Sub WhenDisconnected(ByVal ar As IAsyncResult)
            Dim cv As New DisconnectedEventArgs
            bConn = False
            cv.description = "ok"
            cv.statusCode = 0
            m_sHost.EndDisconnect(ar)
            RaiseEvent OnDisconnected(cv)

        End Sub
#Region "Sending callbacks"
        ''' <summary>
        ''' AsyncState must be the sending Socket; EndSend finishes the send, and failures are only
        ''' written to the console.
        ''' </summary>
        Private Shared Sub SendCallback(ByVal ar As IAsyncResult)

            Try

                Dim client As Socket = CType(ar.AsyncState, Socket)

                ' Complete sending the data to the remote device.
                Dim bytesSent As Integer = client.EndSend(ar)

            Catch e As Exception
                Console.WriteLine(e.ToString())

            End Try
        End Sub 'SendCallback
#End Region

    End Class

    ''' <summary>
    ''' Wraps a UdpClient with a background receive thread and event-based error reporting; it is
    ''' not linked to vPadClientAPI's events.
    ''' </summary>
    Public Class vPadUDP
        Dim oUdpClient As System.Net.Sockets.UdpClient
        Dim sRemoteHost As String = ""
        ''' <summary>
        ''' -1 marks the remote port as unset; both Send overloads check for it before sending.
        ''' </summary>
        Dim iRemotePort As Integer = -1
        Dim sLocalHost As String
        Dim iLocalPort As Integer
        Dim bAccept As Boolean = False
        Dim bActive As Boolean = False
        ''' <summary>
        ''' Set only through Config.
        ''' </summary>
        Dim bUseConn As Boolean
        Dim ReaderThread As Thread
        Public Property LocalHost() As String
            Get
                Return sLocalHost
            End Get
            Set(ByVal Value As String)
                sLocalHost = Value
            End Set
        End Property
        Public Property LocalPort() As Integer
            Get
                Return iLocalPort
            End Get
            Set(ByVal Value As Integer)
                iLocalPort = Value
            End Set
        End Property
        Public Property RemoteHost() As String
            Get
                Return sRemoteHost
            End Get
            Set(ByVal Value As String)
                sRemoteHost = Value
            End Set
        End Property
        Public Property RemotePort() As Integer
            Get
                Return iRemotePort
            End Get
            Set(ByVal Value As Integer)
                iRemotePort = Value
            End Set
        End Property
        ''' <summary>
        ''' Receive blocks until a datagram arrives, so clearing bActive alone would not stop the
        ''' reader promptly; the setter aborts the thread and closes the client instead.
        ''' </summary>
        Public Property Active() As Boolean
            Get
                Return bActive
            End Get
            Set(ByVal Value As Boolean)
                bActive = Value
                If bActive Then
                    ReaderThread = New Thread(AddressOf read)

                    ReaderThread.Start()
                Else
                    If ReaderThread IsNot Nothing Then
                        If ReaderThread.IsAlive Then
                            ReaderThread.Abort()
                            If oUdpClient IsNot Nothing Then
                                oUdpClient.Close()
                            End If
                        End If
                    End If
                End If
            End Set
        End Property
        Public Property AcceptData() As Boolean
            Get
                Return bAccept
            End Get
            Set(ByVal Value As Boolean)
                bAccept = Value
            End Set
        End Property
        ''' <summary>
        ''' Splits "Name=Value" on '='; only "UseConnection" is recognized, and other names leave
        ''' bUseConn unchanged. "UseConnection=True" sets it True, while "UseConnection" (no index
        ''' 1) or "UseConnection=yes" (CBool fails) sets it False. It returns an empty string in
        ''' every case.
        ''' </summary>
        Public Function Config(ByVal ConfigurationString As String) As String
            Dim ConfigurationStrings() As String
            Try
                ConfigurationStrings = ConfigurationString.Split(CChar("="))
                If ConfigurationStrings(0) = "UseConnection" Then
                    bUseConn = CBool(ConfigurationStrings(1))
                End If
            Catch ex As Exception
                bUseConn = False
            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Text is encoded as ASCII, so characters outside that range become '?'. When inactive,
        ''' the call does nothing; a missing host or port raises error code 2, and a send exception
        ''' raises code 1.
        ''' </summary>
        Public Sub Send(ByVal Text As String)
            If bActive Then
                Try
                    Dim ba() As Byte = System.Text.Encoding.ASCII.GetBytes(Text)
                    If sRemoteHost <> "" And iRemotePort > -1 Then
                        oUdpClient.Send(ba, ba.Length, sRemoteHost, iRemotePort)
                    Else
                        Dim ev As New ErrorEventArgs
                        ev.errorCode = 2
                        ev.description = "Remote Port and/or Host not set"
                        RaiseEvent OnError(ev)
                    End If
                Catch ex As Exception
                    Dim ev As New ErrorEventArgs
                    ev.errorCode = 1
                    ev.description = ex.ToString
                    RaiseEvent OnError(ev)
                End Try

            End If

        End Sub
        ''' <summary>
        ''' Same rules as the string overload, but the caller's array is sent unchanged.
        ''' </summary>
        Public Sub Send(ByVal Text() As Byte)
            If bActive Then
                Try
                    Dim ba() As Byte = Text

                    If sRemoteHost <> "" And iRemotePort > -1 Then
                        oUdpClient.Send(ba, ba.Length, sRemoteHost, iRemotePort)
                    Else
                        Dim ev As New ErrorEventArgs
                        ev.errorCode = 2
                        ev.description = "Remote Port and/or Host not set"
                        RaiseEvent OnError(ev)
                    End If
                Catch ex As Exception
                    Dim ev As New ErrorEventArgs
                    ev.errorCode = 1
                    ev.description = ex.ToString
                    RaiseEvent OnError(ev)
                End Try


            End If
        End Sub
        ''' <summary>
        ''' A separate class from vPadClientAPI.ErrorEventArgs, although the two have the same
        ''' fields.
        ''' </summary>
        Public Class ErrorEventArgs
            Public errorCode As Integer
            Public description As String
        End Class
        Public Event OnError(ByVal e As ErrorEventArgs)
        ''' <summary>
        ''' Datagram is the ASCII decoding of DatagramB; the source fields come from the endpoint
        ''' that Receive reports.
        ''' </summary>
        Public Class DataInEventArgs
            Public Datagram As String
            Public DatagramB() As Byte
            Public SourceAddress As String
            Public SourcePort As Integer
        End Class
        Public Event OnDataIn(ByVal e As DataInEventArgs)
        ''' <summary>
        ''' Binds an IPv4 UdpClient to iLocalPort. If binding fails, it clears bActive, raises
        ''' OnError and returns; otherwise it receives until bActive is False.
        ''' </summary>
        Private Sub read()
            Try
                oUdpClient = New System.Net.Sockets.UdpClient(iLocalPort, AddressFamily.InterNetwork)
            Catch ex As Exception
                bActive = False
                Dim ev As New ErrorEventArgs
                ev.errorCode = 1
                ev.description = ex.ToString
                RaiseEvent OnError(ev)
                Exit Sub
            End Try
            Do Until bActive = False
                Try
                    Dim rcv As Byte()
                    ' Math.Max turns the unset port -1 into MinPort (0); a port of 5000 stays
                    ' 5000.
                    Dim SourceIP As New IPEndPoint(System.Net.IPAddress.Any, Math.Max(iRemotePort, IPEndPoint.MinPort))
                    ' An empty host or the broadcast address keeps the any-address endpoint.
                    If sRemoteHost <> "" And sRemoteHost <> "255.255.255.255" Then
                        Dim rIP As System.Net.IPAddress
                        Try
                            ' A string that is not an IP address is resolved through DNS, and its
                            ' first address is used.
                            rIP = System.Net.IPAddress.Parse(sRemoteHost)
                        Catch ex As Exception
                            rIP = Dns.GetHostEntry(sRemoteHost).AddressList(0)
                        End Try

                        SourceIP = New IPEndPoint(rIP, Math.Max(iRemotePort, IPEndPoint.MinPort))
                    End If
                    rcv = oUdpClient.Receive(SourceIP)

                    Dim dv As New DataInEventArgs
                    ' SourcePort and SourceAddress report the endpoint Receive filled in.
                    dv.SourcePort = SourceIP.Port
                    dv.SourceAddress = SourceIP.Address.ToString
                    dv.DatagramB = rcv
                    ' ASCII decoding turns bytes above 127 into '?', while DatagramB keeps the
                    ' exact bytes.
                    dv.Datagram = System.Text.Encoding.ASCII.GetString(rcv)
                    RaiseEvent OnDataIn(dv)
                Catch ex As Exception
                    ' Each failed receive raises OnError with code 1 and the loop goes on to the
                    ' next attempt.
                    Dim ev As New ErrorEventArgs
                    ev.errorCode = 1
                    ev.description = ex.ToString
                    RaiseEvent OnError(ev)
                End Try
            Loop
        End Sub
    End Class

    ''' <summary>
    ''' NoSelection (0) is listed separately from an explicit allow or deny.
    ''' </summary>
    Public Enum GuestAccountType As Integer
        NoSelection = 0
        AllowGuests = 1
        DoNotAllowGuests = 2
    End Enum

    ''' <summary>
    ''' Handler signatures for incoming commands, flags, comments and responses; device-related ones
    ''' pass the device ID as a string.
    ''' </summary>
    Public Delegate Sub NewCommandEventHandler(ByVal NewCmd As String)
    Public Delegate Sub NewFlagEventHandler(ByVal DeviceID As String, ByVal Flag As String)
    Public Delegate Sub NewPresCommentEventHandler(ByVal Message As String)
    Public Delegate Sub NewPresenterCommandEventHandler(ByVal NewCmd As Integer)
    Public Delegate Sub NewQuestionCommentEventHandler(ByVal DeviceID As String, ByVal Message As String)
    Public Delegate Sub NewResponseEventHandler(ByVal DeviceID As String, ByVal Response As String)

    ''' <summary>
    ''' Its members are numbered 0 to 4.
    ''' </summary>
    Public Enum PollingMode As Integer
        pmSilent = 0
        pmSingle = 1
        pmMulti = 2
        pmMtoM = 3
        pmText = 4
    End Enum

    ''' <summary>
    ''' Its members are numbered 0 to 3.
    ''' </summary>
    Public Enum ResponseType As Integer
        SingleDigit = 0
        TextInput = 1
        QuestionComment = 2
        Other = 3
    End Enum

    ''' <summary>
    ''' Its members are numbered 0 to 4.
    ''' </summary>
    Public Enum SlideTypes As Integer
        Standard = 0
        Textual = 1
        Moment2Moment = 2
        StandardZero = 3
        ResponsesOnly = 4
    End Enum

    ''' <summary>
    ''' Declared Private, so it can be used only inside ResponseDevices.
    ''' </summary>
    Private Enum TextPollMode As Integer
        None = 0
        Essay = 1
        FIB = 2
        Numeric = 3
    End Enum

End Class

''' <summary>
''' Declares no members.
''' </summary>
Public Class ResponseGrid
End Class
End Namespace
