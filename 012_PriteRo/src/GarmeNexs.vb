' Finds attached ResponseCard devices through the FTDI calls, wraps each in an FTDIReceiver and
' re-raises its events with the receiver's serial number as ReceiverID. The constructor only
' counts devices. Initialize, reached here through Refresh, builds the receiver list and attaches
' the private relay methods to each receiver. Polling start and stop calls go out to every
' receiver and update _PollOpen, and Close, Refresh and Shutdown end polling before closing
' receivers. Shutdown sets the list to Nothing, so Refresh has to run before any member that reads
' it.
Option Explicit On
Imports System.Text

Public Class GarmeNexs

    ''' <summary>
    ''' Each delegate is created once, so the same handler instance is attached to every receiver
    ''' that Initialize adds.
    ''' </summary>
    Private NewResponseHandler As New iReceiver.ResponseEventHandler(AddressOf Responses)
    Private NewFeedbackHandler As New iReceiver.FeedbackEventHandler(AddressOf Feedbacks)
    Private NewUserDataHandler As New iReceiver.UserDataEventHandler(AddressOf UserDatas)
    Private NewTestDataHandler As New iReceiver.TestDataEventHandler(AddressOf TestDatas)
    Private NewPresentationDataHandler As New iReceiver.PresentationDataEventHandler(AddressOf PresentationDatas)
    Private NewMultiDigitDataHandler As New iReceiver.MultiDigitResponseEventHandler(AddressOf MultiDigitDatas)
    Private NewErrorHandler As New iReceiver.PacketErrorEventHandler(AddressOf Errors)

    Public Event Response(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String)
    Public Event Feedback(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Feedback As String)
    Public Event UserData(ByVal ReceiverID As String, ByVal Deviceid As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String)

    Public Event TestData(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Control As String, ByVal Data() As String)

    Public Event PacketError(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Data As String)

    Public Event PresentationData(ByVal ReceiverID As String, ByVal Deviceid As String, ByVal Command As String)
    Public Event MultiDigitResponse(ByVal ReceiverID As String, ByVal Deviceid As String, ByVal Response As String)

    ''' <summary>
    ''' TestBlock, TestMessage, TestResponse and TestSend can only be raised through these Friend
    ''' methods, which other code in the assembly calls.
    ''' </summary>
    Public Event TestBlock(ByVal e As NXTTestResponseEventArgs)
    Friend Sub RaiseTestBlock(oMsg As NXTTestResponseEventArgs)
        RaiseEvent TestBlock(oMsg)
    End Sub
    Public Event TestMessage(ByVal e As NXTTestResponseEventArgs)
    Friend Sub RaiseTestMessage(oMsg As NXTTestResponseEventArgs)
        RaiseEvent TestMessage(oMsg)
    End Sub
    Public Event TestResponse(ByVal e As NXTTestResponseEventArgs)
    Friend Sub RaiseTestResponse(oMsg As NXTTestResponseEventArgs)
        RaiseEvent TestResponse(oMsg)
    End Sub

    Public Event TestSend(ByVal e As NXTTestResponseEventArgs)
    Friend Sub RaiseTestSend(oMsg As NXTTestResponseEventArgs)
        RaiseEvent TestSend(oMsg)
    End Sub

    ''' <summary>
    ''' _Receivers holds only the devices Initialize accepted, while _ReceiversDetected is the raw
    ''' device count and can be larger.
    ''' </summary>
    Private _Receivers As New List(Of FTDIReceiver)
    Private _ReceiversDetected As Integer = 0
    Private _Initialized As Boolean = False

    ' polling and user data polling flag  
    Private _PollOpen As Boolean = False
    ''' <summary>
    ''' Bitmask of ReceiverModes values, so several modes can be on at once.
    ''' </summary>
    Friend _ReceiveMode As ReceiverModes
    ''' <summary>
    ''' The values are distinct powers of two so they can be combined with Or.
    ''' </summary>
    Public Enum ReceiverModes
        Disabled = 0
        KeyData = 1 'disables polling and enables key data and key and user data
        UserData = 2
        AlphaData = 4
        MultiDigitData = 8 'Enable MultiDigit Response
        QuestionData = 16 'Enable PresentationData 
        PresenterData = 32
        CorrectPollData = 64
        MultiDigitTestData = 128
        SingleDigitTestData = 256
        SpecialUserData = 512
        StreamData = 65536
    End Enum

    ''' <summary>
    ''' Get is True only when every bit of iMode is set. With mode 3 (KeyData and UserData), asking
    ''' for UserData gives True, but asking for UserData Or AlphaData (6) gives 3 And 6 = 2, so
    ''' False. Disabled (0) always reads True. Setting True adds the bits and setting False clears
    ''' only those bits.
    ''' </summary>
    Public Default Property ReceiverMode(ByVal iMode As ReceiverModes) As Boolean
        Get
            Return (_ReceiveMode And iMode) = iMode
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _ReceiveMode = _ReceiveMode Or iMode
            Else
                _ReceiveMode = _ReceiveMode And Not CInt(iMode)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gives raw access to the whole mask, so a set replaces every flag at once.
    ''' </summary>
    Public Property ReceiveMode As Integer
        Get
            Return _ReceiveMode
        End Get
        Set(value As Integer)
            _ReceiveMode = value
        End Set
    End Property
    Friend _AdvReceiveMode As AdvancedReceiverModes = 0
    ''' <summary>
    ''' Some members are character codes and others are plain numbers, and the property stores any
    ''' value without checking it.
    ''' </summary>
    Public Enum AdvancedReceiverModes
        None = 0
        Alpha = Asc("a"c)
        MultRespNumeric = Asc("m"c)
        Numeric = Asc("x"c)
        Fraction = Asc("y"c)
        Equation = 133
        Essay = 134
        MultRespAlpha = 137
        TrueFalse = 140
        SingleNumeric = 142
        SingleAlpha = 143
        StudentID = 144
    End Enum
    Public Property AdvReceiveMode() As AdvancedReceiverModes
        Get
            Return _AdvReceiveMode
        End Get
        Set(ByVal value As AdvancedReceiverModes)
            _AdvReceiveMode = value
        End Set
    End Property

    Friend bZeroBased As Boolean = False
    Friend bAllowDuplicates As Boolean = False

    ''' <summary>
    ''' Sums the character codes of NewValue, puts that sum in decimal before the text, hashes the
    ''' UTF-8 bytes with MD5 and writes 32 uppercase hex digits. The last digit is then moved to the
    ''' front. For "AB" the hashed text is "131AB", because 65 + 66 = 131.
    ''' </summary>
    Private Function GenKey(ByVal NewValue As String) As String
        Dim bTmp() As Byte
        Dim idx As Integer

        Dim Base As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim sTmp As Integer = 0
        For idx = 0 To NewValue.Length - 1
            sTmp += Asc(NewValue.Substring(idx, 1))
        Next idx
        bTmp = Base.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sTmp.ToString & NewValue))
        Dim strBuilder As New System.Text.StringBuilder(32)
        For idx = 0 To bTmp.Length - 1
            strBuilder.AppendFormat("{0,2:X2}", bTmp(idx))
        Next idx
        Return strBuilder.ToString.Substring(strBuilder.ToString.Length - 1, 1) & _
            strBuilder.ToString.Substring(0, strBuilder.ToString.Length - 1)
    End Function

    ''' <summary>
    ''' Rebuilds _Receivers from scratch on each call, so receivers from an earlier call drop out of
    ''' the list.
    ''' </summary>
    Friend Function Initialize() As Boolean
        ' used to initialize the device information

        Dim sDescription As String = ""
        If _Receivers Is Nothing Then
            _Receivers = New List(Of FTDIReceiver)
        End If
        _Receivers.Clear()
        CheckDevices()
        If _ReceiversDetected > 0 Then
            Try
                ' The lock is held for the whole scan. Finally releases it on a normal finish, on
                ' the early Exit Function and on a rethrown exception.
                Me.oLock.WaitOne()

                Dim idx As Integer
                For idx = 0 To _ReceiversDetected - 1
                    ' Starts from a 64-space buffer. If reading the description throws, the error
                    ' is ignored, and the blank buffer fails both prefix tests, so the device is
                    ' skipped.
                    sDescription = Space(64)
                    Try
                        FT_Status = FT_GetDeviceString(idx, sDescription, &H40000002)
                    Catch ex As Exception
                    End Try
                    ' An RF ResponseCard counts only when its description also contains Receiver.
                    ' Any other description that starts with ResponseCard is accepted.
                    If sDescription.StartsWith("ResponseCard(R) RF") And (Not sDescription.Contains("Receiver")) Then
                        Continue For
                    End If
                    If sDescription.StartsWith("ResponseCard") Then
                        Dim oRec As FTDIReceiver = New FTDIReceiver(idx, Me)
                        ' A disabled receiver ends the scan at once, so later devices are not
                        ' added and _Initialized is left unchanged.
                        If oRec.Disabled Then
                            Exit Function
                        End If
                        _Receivers.Add(oRec)
                        AddHandler oRec.Response, NewResponseHandler
                        AddHandler oRec.Feedback, NewFeedbackHandler
                        AddHandler oRec.UserData, NewUserDataHandler
                        AddHandler oRec.TestData, NewTestDataHandler
                        AddHandler oRec.PacketError, NewErrorHandler
                        AddHandler oRec.PresentationData, NewPresentationDataHandler
                        AddHandler oRec.MultiDigitResponse, NewMultiDigitDataHandler
                    End If
                Next idx
            Catch ex As Exception
                Throw
            Finally
                Me.oLock.Release()
            End Try
        End If
        _Initialized = True
    End Function

    ''' <summary>
    ''' Stores the device count in _ReceiversDetected and treats any nonzero status as no devices
    ''' found.
    ''' </summary>
    Private Sub CheckDevices()
        ' updates the state of the current devices attached to the machine
        FT_Status = FT_GetNumberOfDevices(Me._ReceiversDetected, vbNullChar, &H80000000)
        If FT_Status <> 0 Then
            _ReceiversDetected = 0
        End If
    End Sub

    ''' <summary>
    ''' Each relay passes the sender's SerialNumber as ReceiverID. Only the Response and
    ''' PresentationData relays trim the text, and UserDatas drops Control.
    ''' </summary>
    Private Sub PresentationDatas(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Command As String)
        RaiseEvent PresentationData(Sender.SerialNumber, DeviceId, Trim(Command))
    End Sub
    Private Sub MultiDigitDatas(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Response As String)
        RaiseEvent MultiDigitResponse(Sender.SerialNumber, DeviceId, Response)
    End Sub
    Private Sub Responses(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Response As String)
        RaiseEvent Response(Sender.SerialNumber, DeviceId, Trim(Response))
    End Sub
    Private Sub Feedbacks(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Feedback As String)
        RaiseEvent Feedback(Sender.SerialNumber, DeviceId, Feedback)
    End Sub
    Private Sub UserDatas(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Control As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String)
        RaiseEvent UserData(Sender.SerialNumber, DeviceId, FName, LName, UserInfo)
    End Sub
    Private Sub TestDatas(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Control As String, ByVal Data() As String)
        RaiseEvent TestData(Sender.SerialNumber, DeviceId, Control, Data)
    End Sub
    Private Sub Errors(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal ErrorData As String)
        RaiseEvent PacketError(Sender.SerialNumber, DeviceId, ErrorData)
    End Sub

    ''' <summary>
    ''' Only counts devices; the receiver list stays empty until Refresh runs Initialize.
    ''' </summary>
    Public Sub New()
        Call CheckDevices()
    End Sub

    ''' <summary>
    ''' Ends polling if it is active, closes open receivers, then rebuilds the list. It also
    ''' recreates the list after Shutdown has set it to Nothing.
    ''' </summary>
    Public Sub Refresh()
        If _Receivers IsNot Nothing AndAlso _Receivers.Count > 0 Then
            If _PollOpen Then
                EndPolling()
            End If
            Dim idx As Integer
            Dim thisRec As iReceiver
            For idx = 0 To _Receivers.Count - 1
                thisRec = _Receivers(idx)
                If thisRec.IsOpen Then
                    thisRec.Close()
                End If
                thisRec = Nothing
            Next idx
        End If
        Call Initialize()
    End Sub

    ''' <summary>
    ''' Closes receivers but keeps them in the list, so ReceiverCount and Receivers still report
    ''' them.
    ''' </summary>
    Public Sub Close()
        If _Receivers.Count > 0 Then
            If _PollOpen Then
                EndPolling()
            End If

            Dim idx As Integer
            Dim thisRec As iReceiver
            For idx = 0 To _Receivers.Count - 1
                thisRec = _Receivers(idx)
                If thisRec.IsOpen Then
                    thisRec.Close()
                End If
                thisRec = Nothing
            Next idx
        End If
    End Sub
    ''' <summary>
    ''' Runs without oLock, unlike the other polling methods, and sets _PollOpen only when at least
    ''' one receiver exists.
    ''' </summary>
    Public Sub StartPolling()
        If _Receivers.Count > 0 Then
            For Each Receiver As FTDIReceiver In _Receivers
                Receiver.StartPolling()
            Next
            _PollOpen = True
        End If
    End Sub
    ''' <summary>
    ''' An exception from any receiver silently ends the loop, so later receivers are not started,
    ''' and _PollOpen is still set to True.
    ''' </summary>
    Public Sub StartUserDataPolling()
        If _Receivers.Count > 0 Then
            Try
                oLock.WaitOne()
                For Each thisReceiver As iReceiver In _Receivers
                    thisReceiver.StartUserDataPolling()
                Next
            Catch ex As Exception
            Finally
                Me.oLock.Release()
            End Try
            _PollOpen = True
        End If
    End Sub

    ''' <summary>
    ''' Passes sAnswers unchanged to every receiver, and handles failures the same way as
    ''' StartUserDataPolling.
    ''' </summary>
    Public Sub StartCorrectPolling(ByVal sAnswers As String)
        If _Receivers.Count > 0 Then
            Try
                oLock.WaitOne()
                For Each thisReceiver As iReceiver In _Receivers
                    thisReceiver.StartCorrectPolling(sAnswers)
                Next
            Catch ex As Exception
            Finally
                Me.oLock.Release()
            End Try
            _PollOpen = True
        End If
    End Sub

    ''' <summary>
    ''' With no receivers, _PollOpen is left as it is.
    ''' </summary>
    Public Sub EndPolling()
        If _Receivers.Count > 0 Then
            Try
                oLock.WaitOne()
                For Each thisReceiver As iReceiver In _Receivers
                    thisReceiver.EndPolling()
                Next
            Catch ex As Exception
            Finally
                Me.oLock.Release()
            End Try
            _PollOpen = False
        End If
    End Sub

    Public ReadOnly Property IsPolling() As Boolean
        Get
            Return _PollOpen
        End Get
    End Property
    ''' <summary>
    ''' Closes and removes receivers one at a time from the front, then sets the list to Nothing.
    ''' Refresh recreates the list, while Close, the polling methods and ReceiverCount all need it
    ''' to exist.
    ''' </summary>
    Public Sub Shutdown()
        If _Receivers.Count > 0 Then
            If _PollOpen Then
                Call EndPolling()
            End If

            Do While _Receivers.Count > 0
                If _Receivers.Item(0).IsOpen Then
                    _Receivers.Item(0).Close()
                End If
                _Receivers.RemoveAt(0)
            Loop

        End If
        _Receivers.Clear()
        _Receivers = Nothing
    End Sub

    ''' <summary>
    ''' Returns the live list typed as iReceiver, so callers see later changes made by Initialize or
    ''' Shutdown.
    ''' </summary>
    Public ReadOnly Property Receivers() As IEnumerable(Of iReceiver)
        Get
            Return _Receivers
        End Get
    End Property

    ''' <summary>
    ''' An out-of-range index returns Nothing instead of throwing.
    ''' </summary>
    Public ReadOnly Property Receiver(ByVal Index As Integer) As iReceiver
        Get
            If Index >= 0 AndAlso Index < _Receivers.Count Then
                Return _Receivers.Item(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ReceiverCount() As Integer
        Get
            Return _Receivers.Count
        End Get
    End Property
End Class
