' Reads the attached response receivers and turns device events into poll responses. UpdateDevices
' enumerates the receivers through m_oGarmeNex and reads each one's licence text. It records
' serial, type, version, capacity and channel in the m_oRDSettings receiver arrays, and
' CalcCapacity sums these into one overall capacity. Data events from m_oGarmeNex are normalised
' and passed to ResponseHandler, which filters by poll state, capacity and participant list before
' raising NewResponse, NewQuestionComment or NewFlag. Presenter-card keys are only stored by their
' event handler and are acted on by ProcessPresenterCardCmd. UpdateDevices stops the update timer
' and device polling first, and restarts them only at its end.
Imports PriteRo.PriteRo
Imports System.Threading
Imports System.Math
Imports System.Windows.Forms
Imports TurningPoint.ResponseDevices.ResponseDeviceSettings
Namespace TurningPoint
Partial Public Class ResponseDevices
#Region "Member Variables"
    ''' <summary>
    ''' Cleared at the end of UpdateDevices once the receiver tables have been rebuilt.
    ''' </summary>
    Public m_bDevicesNeedUpdated As Boolean
    ''' <summary>
    ''' Device IDs that have already sent a "?" in ResponseHandler; while an ID is listed, its later
    ''' "?" presses raise no further question-comment event.
    ''' </summary>
    Public FeedbackListLimit As List(Of String)
    ''' <summary>
    ''' Set True by UpdateDevices just before the capacity is recalculated.
    ''' </summary>
    Public m_bUpdateDevices As Boolean
    ''' <summary>
    ''' Cleared on each UpdateDevices; when channels are not forced, it receives each RF receiver's
    ''' channel with leading zeros trimmed.
    ''' </summary>
    Private m_oChannels As ArrayList
    ''' <summary>
    ''' Extra capacities added after the receiver capacities in CalcCapacity; an entry of
    ''' Integer.MaxValue makes the total unlimited.
    ''' </summary>
    Private m_ovLinksCaps As List(Of Integer)
    Public Event NewResponse As NewResponseEventHandler
    Public Event NewQuestionComment As NewQuestionCommentEventHandler
    Public Event NewFlag As NewFlagEventHandler
    Public Event NewCommand As NewCommandEventHandler
    Public Event NewPresenterCommand As NewPresenterCommandEventHandler
    ''' <summary>
    ''' Licence text keyed by receiver serial; a serial's UserArea is read only the first time it is
    ''' seen, and the cached text is reused afterwards.
    ''' </summary>
    Private oLicenses As SortedList(Of String, String)
    ''' <summary>
    ''' Last presenter-card ID and key stored by the PresentationData handler;
    ''' ProcessPresenterCardCmd empties the key once it has handled it.
    ''' </summary>
    Private sPresenterCardID As String
    Private sPresenterCardCmd As String
    Public WithEvents m_oWebPadHost As WebPadHost
    ''' <summary>
    ''' Stopped while UpdateDevices rebuilds the receiver tables and started again when it finishes.
    ''' </summary>
    Friend WithEvents tmrUpdateDevices As System.Windows.Forms.Timer
#End Region

    ''' <summary>
    ''' Rebuilds the receiver tables from the currently attached devices, then recalculates capacity
    ''' and pushes the lab and links flags to settings.
    ''' </summary>
    Public Sub UpdateDevices()
        Dim lEnum As Integer
        Dim sLicense As String
        Dim sMessage As String = ""
        Dim i As Integer
        Dim m As Integer, n As Integer
        Dim bLabEnabled As Boolean
        Dim bLinksEnabled As Boolean
        Dim bExpiredLicense As Boolean
        Dim bSkip As Boolean
        Dim bHalt As Boolean = False
        Dim iTemp As Integer
        Dim iDevices As Integer = 0

        bExpiredLicense = False
        bLabEnabled = False
        bSkip = False
        bLinksEnabled = False

        ' The timer and polling are halted before enumeration; they resume only at the end,
        ' through tmrUpdateDevices.Start and ListenForUserData.
        tmrUpdateDevices.Stop()
        m_oGarmeNex.EndPolling()

        ' m_sIn records progress: "1" here, extended to "1 + 2" once enumeration reports devices.
        m_sIn = "1"

        m_oChannels.Clear()

        ' A failing Enumerate is swallowed, so lEnum stays 0 and the Else branch clears the
        ' receiver tables.
        Try
            lEnum = m_oGarmeNex.Enumerate
        Catch ex As Exception

        End Try

        If lEnum > 0 Then
            m_sIn += " + 2"
            Dim s As String, x As String
            Dim iRecvCheck As List(Of String) = New List(Of String)
            Dim start As Integer = 0
            Dim Channel, Type, Version, sn, s1 As String
            Dim intRecvCheck As Integer
            ' Devices described as "ResponseCard(R) RF" are skipped here and in both channel loops
            ' below.
            For i = start To m_oGarmeNex.Count - 1
                bSkip = False
                If m_oGarmeNex.Description(i) = "ResponseCard(R) RF" Then
                    bSkip = True
                End If
                If Not bSkip Then
                    m_oGarmeNex.ReceiveMode(i) = BidirectionalComponentLib.RcvModes.rcvResponse
                    sn = m_oGarmeNex.SerialNumber(i)
                    Type = m_oGarmeNex.Type(i)
                    Channel = m_oGarmeNex.Channel(i)
                    Version = m_oGarmeNex.Version(i)
                    iRecvCheck.Add(sn)
                    bExpiredLicense = False

                    ' Only a serial not yet cached is read from the device's user area.
                    If oLicenses.ContainsKey(sn) Then
                        sLicense = oLicenses(sn)
                    Else
                        sLicense = m_oGarmeNex.UserArea(i)
                        oLicenses.Add(sn, sLicense)
                    End If

                    ' Licence rules: text of 17 characters or fewer counts as unlicensed, and such
                    ' a receiver gets no table entry. Text over 32 characters gives iTemp 0 and
                    ' sets bHalt. If the character at index 17 is not "/", the licence counts as
                    ' expired. Otherwise GetValue decodes the five characters from index 6 into a
                    ' count. A count of 0 sets bHalt, which stops later counts being added to
                    ' iDevices.
                    If sLicense.Length > 17 Then
                        If sLicense.Length > 32 Then
                            iTemp = 0
                            bHalt = True
                        ElseIf sLicense.Substring(17, 1) <> "/" Then
                            bExpiredLicense = True
                            sMessage = sn
                        Else
                            iTemp = CInt(Val(GetValue(sLicense.Substring(6, 5))))
                            If iTemp = 0 Then
                                bHalt = True
                            ElseIf Not bHalt Then
                                iDevices = iDevices + iTemp
                            End If
                        End If
                        ' These flags only ever turn on during the loop, so a single receiver with
                        ' "V" at index 12 or "1" at index 13 enables the feature for all.
                        If sLicense.Substring(12, 1) = "V" Then
                            bLinksEnabled = True
                        End If
                        If sLicense.Substring(13, 1) = "1" Then
                            bLabEnabled = True
                        End If

                        ' A new serial takes the first Nothing slot in RecvSerial, or is appended.
                        ' Its capacity is Integer.MaxValue (unlimited) when iTemp is 0 and 0 when
                        ' the licence is expired; for example, a decoded count of 25 stores 25.
                        If Not (m_oRDSettings.RecvSerial.Contains(sn)) Then
                            If m_oRDSettings.RecvSerial.FindIndex(AddressOf ElementIsNothing) <> -1 Then
                                intRecvCheck = m_oRDSettings.RecvSerial.FindIndex(AddressOf ElementIsNothing)
                                m_oRDSettings.RecvSerial(intRecvCheck) = sn
                                m_oRDSettings.RecvType(intRecvCheck) = Type
                                If bExpiredLicense = False Then
                                    m_oRDSettings.RecvCapacity(intRecvCheck) = IIf(iTemp = 0, Integer.MaxValue, iTemp)
                                Else
                                    m_oRDSettings.RecvCapacity(intRecvCheck) = 0
                                End If
                                m_oRDSettings.RecvVersion(intRecvCheck) = Version
                            Else
                                m_oRDSettings.RecvSerial.Add(sn)
                                m_oRDSettings.RecvType(m_oRDSettings.RecvSerial.IndexOf(sn)) = Type
                                m_oRDSettings.RecvVersion(m_oRDSettings.RecvSerial.IndexOf(sn)) = Version

                                If bExpiredLicense = False Then
                                    m_oRDSettings.RecvCapacity(m_oRDSettings.RecvSerial.IndexOf(sn)) = IIf(iTemp = 0, Integer.MaxValue, iTemp)
                                Else
                                    m_oRDSettings.RecvCapacity(m_oRDSettings.RecvSerial.IndexOf(sn)) = 0
                                End If
                            End If
                        Else
                            ' For an already known serial, only the type is refreshed; the stored
                            ' capacity and version are kept.
                            intRecvCheck = m_oRDSettings.RecvSerial.IndexOf(sn)
                            m_oRDSettings.RecvType(intRecvCheck) = Type
                        End If
                    Else
                        bExpiredLicense = True
                        sMessage = sn
                    End If
                End If
            Next

            ' Drops serials that were not seen in this enumeration. For each removal, RecvType
            ' entries from m up to 9 move down one place. m advances only when nothing was
            ' removed, so the entry shifted into m is checked next.
            m = 0
            Do While m < m_oRDSettings.RecvSerial.Count
                If Not iRecvCheck.Contains(m_oRDSettings.RecvSerial(m)) Then
                    m_oRDSettings.RecvSerial.RemoveAt(m)
                    For n = m To 8
                        m_oRDSettings.RecvType(n) = m_oRDSettings.RecvType(n + 1)
                    Next
                Else
                    m += 1
                End If
            Loop

            ' Forced mode writes each RF receiver's stored channel to the device. The index is
            ' found by serial; if none matches, n ends at RecvSerial.Count. Padding makes three
            ' characters: "5" becomes "005" and "12" becomes "012".
            If m_oRDSettings.ForceChannelChange Then
                For m = 0 To m_oGarmeNex.Count - 1
                    If m_oGarmeNex.Description(m) = "ResponseCard(R) RF" Then
                        'Just ignore it
                    Else
                        m_sSerialNumber = m_oGarmeNex.SerialNumber(m)
                        Type = m_oGarmeNex.Type(m)

                        'recv check
                        n = 0
                        For n = 0 To m_oRDSettings.RecvSerial.Count - 1 Step 1
                            If m_oRDSettings.RecvSerial(n) = m_sSerialNumber Then
                                Exit For
                            End If
                        Next
                        intRecvCheck = n

                        If Type = "RF" OrElse Type.StartsWith("RRRF") Then
                            m_oGarmeNex.Channel(m) = IIf(m_oRDSettings.RecvChannel(intRecvCheck).Length = 2, "0", "00") & m_oRDSettings.RecvChannel(intRecvCheck)
                        End If
                    End If
                Next
            Else
                ' Otherwise the device's own channel is read and reconciled with the stored
                ' channels.
                For m = 0 To m_oGarmeNex.Count - 1
                    If m_oGarmeNex.Description(m) = "ResponseCard(R) RF" Then
                        'Just ignore it
                    Else
                        m_sSerialNumber = m_oGarmeNex.SerialNumber(m)
                        Type = m_oGarmeNex.Type(m)
                        Channel = m_oGarmeNex.Channel(m)
                        sn = m_oGarmeNex.SerialNumber(m)
                        'recv check
                        n = 0
                        For n = 0 To m_oRDSettings.RecvSerial.Count - 1 Step 1
                            If m_oRDSettings.RecvSerial(n) = m_sSerialNumber Then
                                Exit For
                            End If
                        Next
                        intRecvCheck = n

                        If Type = "RF" OrElse Type.StartsWith("RRRF") Then
                            If Channel <> "" Then
                                ' Assumes a three-character channel: "005" gives "5" and "012"
                                ' gives "12".
                                s = IIf(Channel.Substring(0, 2) = "00", Channel.Substring(2, 1), Channel.Substring(1, 2))
                                ' If the channel is unused, it is stored for this receiver. If
                                ' another receiver c holds it and this receiver's stored channel
                                ' differs, the lower index wins: a lower intRecvCheck swaps
                                ' channels with c, while a higher one pushes its own stored
                                ' channel back to the device.
                                Dim c As Integer = Array.IndexOf(m_oRDSettings.RecvChannel, s)
                                If c = -1 Then
                                    m_oRDSettings.RecvChannel(intRecvCheck) = s
                                Else
                                    If c <> intRecvCheck Then
                                        If m_oRDSettings.RecvChannel(intRecvCheck) <> LTrimZeros(Channel) Then
                                            If intRecvCheck < c Then
                                                x = m_oRDSettings.RecvChannel(intRecvCheck)
                                                m_oRDSettings.RecvChannel(intRecvCheck) = s
                                                m_oRDSettings.RecvChannel(c) = x
                                            Else
                                                m_oGarmeNex.Channel(m) = IIf(m_oRDSettings.RecvChannel(intRecvCheck).Length = 2, "0", "00") & m_oRDSettings.RecvChannel(intRecvCheck)
                                            End If
                                        End If
                                    End If
                                End If
                                m_oChannels.Add(LTrimZeros(Channel))
                            End If
                        End If
                    End If
                Next
            End If


            ' sMessage is overwritten per receiver, so only the last unlicensed or expired serial
            ' is named.
            If sMessage <> "" Then
                TPMessageBox(DISPLAYTEXT("Setup-Receiver") & " " & sMessage & " " & DISPLAYTEXT("Setup-NotLicensed") & " " & "TurningPoint" & " 2008.", "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Else
            ' With no devices, the serials are cleared and the type and capacity arrays are reset
            ' to ten empty slots.
            m_oRDSettings.RecvSerial.Clear()
            m_oRDSettings.RecvType = New String(9) {}
            m_oRDSettings.RecvCapacity = New Integer(9) {}
        End If

        m_bUpdateDevices = True
        CalcCapacity()

        m_oRDSettings.LabEnabled = bLabEnabled

        If m_oWebPadHost IsNot Nothing Then
            m_oWebPadHost.SessionFlags(WebPadHost.eSessionFlags.AllowUnactivatedDevices) = bLabEnabled
            m_oWebPadHost.ChangeSessionFlags()
        End If

        ' The links flag is written only when devices exist, so with none attached the previous
        ' setting is kept.
        If m_oGarmeNex.Count > 0 Then
            m_oSettings.PresentationSettings.LuidiaEnabled = bLinksEnabled
        End If

        tmrUpdateDevices.Start()
        ListenForUserData()

        m_bDevicesNeedUpdated = False

    End Sub

    ''' <summary>
    ''' Sums RecvCapacity over non-Nothing serial slots, then adds m_ovLinksCaps. Any
    ''' Integer.MaxValue entry returns unlimited at once. A total of 0 falls back to 5. Examples:
    ''' capacities 25 and 0 (expired) give 25; two expired receivers give 5.
    ''' </summary>
    Private Sub CalcCapacity()
        Dim i As Integer
        Dim iCapacity As Integer = 0
        Dim bHalt As Boolean = False

        'calc capacity from USB devices
        If m_oRDSettings.RecvSerial IsNot Nothing Then
            If m_oRDSettings.RecvSerial.Count > 0 Then
                For i = 0 To m_oRDSettings.RecvSerial.Count - 1
                    If m_oRDSettings.RecvSerial(i) IsNot Nothing Then
                        If m_oRDSettings.RecvCapacity(i) = Integer.MaxValue Then
                            m_oRDSettings.Capacity = Integer.MaxValue
                            Exit Sub
                        Else
                            If iCapacity + m_oRDSettings.RecvCapacity(i) <= Integer.MaxValue Then
                                iCapacity = iCapacity + m_oRDSettings.RecvCapacity(i)
                            End If
                        End If
                    End If
                Next
            End If
        End If

        'calc capacity from Luidia devices
        For i = 0 To m_ovLinksCaps.Count - 1
            If m_ovLinksCaps(i) = Integer.MaxValue Then
                m_oRDSettings.Capacity = Integer.MaxValue
                Exit Sub
            Else
                If iCapacity + m_ovLinksCaps(i) <= Integer.MaxValue Then
                    iCapacity = iCapacity + m_ovLinksCaps(i)
                End If
            End If
        Next

        If iCapacity > Integer.MaxValue Then
            iCapacity = Integer.MaxValue
        End If

        If iCapacity = 0 Then
            m_oRDSettings.Capacity = 5
        Else
            m_oRDSettings.Capacity = iCapacity
        End If

    End Sub

    ''' <summary>
    ''' From the first character found in "ABCDEFGHIJ" onward, every character is used. Odd
    ''' positions in that run are letters, each replaced by its index (A=0 … J=9), and even
    ''' positions are copied unchanged. Val then reads the leading number. Example: "C5B0A" gives
    ''' "2", "5", "1", "0", "0", so the result is "25100". An odd-position character outside A–J
    ''' appends "-1".
    ''' </summary>
    Public Function GetValue(ByVal Code As String) As String
        Dim i As Integer
        Dim iCount As Integer = 1
        Dim sID As String = "ABCDEFGHIJ"
        Dim sDevices As String
        Dim bBlankFound As Boolean = False

        For i = 1 To Code.Length
            If InStr(sID, Code.Substring(i - 1, 1)) <> 0 Or bBlankFound Then
                bBlankFound = True
                If iCount Mod 2 <> 0 Then
                    sDevices = sDevices & sID.IndexOf(Code.Substring(i - 1, 1))
                Else
                    sDevices = sDevices & Code.Substring(i - 1, 1)
                End If
                iCount = iCount + 1
            End If
        Next

        GetValue = Val(sDevices).ToString()
    End Function

    ''' <summary>
    ''' Predicate for List.FindIndex, used to locate empty slots in RecvSerial.
    ''' </summary>
    Function ElementIsNothing(ByVal s As String) As Boolean
        If s Is Nothing = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Predicate for List.FindIndex; the target comes from the shared m_sSerialNumber field rather
    ''' than an argument.
    ''' </summary>
    Function CheckSerialNumber(ByVal s As String) As Boolean
        If s = m_sSerialNumber Then
            Return True
        Else
            Return False
        End If
    End Function


#Region "New For Voting"

    ''' <summary>
    ''' A "?" is passed on unchanged. Otherwise "}" becomes "e" and "~" becomes "√" before the
    ''' response goes to ResponseHandler.
    ''' </summary>
    Private Sub m_oGarmeNex_AlphaData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs) Handles m_oGarmeNex.AlphaData
        Dim sResp As String = e.Response

        If Trim(sResp) = "?" Then
            ResponseHandler(Sender, e)
        Else
            If sResp.Contains("}") OrElse sResp.Contains("~") Then
                sResp = sResp.Replace("}", "e")
                sResp = sResp.Replace("~", "√")
                e.Response = sResp
            End If
            ResponseHandler(Sender, e)
        End If
    End Sub

    ''' <summary>
    ''' In text mode, "." is replaced with the culture's decimal separator so IsNumeric accepts it;
    ''' for example, "3.5" becomes "3,5" under a comma culture. Non-numeric text is dropped. Other
    ''' modes pass the untrimmed response with bIsMulti set.
    ''' </summary>
    Private Sub m_oGarmeNex_MultiDigitData(ByVal sender As Object, ByVal e As PriteRo.PriteRo.TTDeviceDataArgs) Handles m_oGarmeNex.MultiDigitData
        Dim sResp As String = Trim(e.Response)

        If _PollMode = PollingMode.pmText Then
            If Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator <> "." Then
                sResp = sResp.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            End If

            If IsNumeric(sResp) Then
                e.Response = sResp
                ResponseHandler(sender, e)
            End If
        Else
            ResponseHandler(sender, e, True)
        End If

    End Sub

    ''' <summary>
    ''' For Arabic, the ChrW(8206) character is prefixed to the device ID at most once. The key is
    ''' only stored here, and later handled by ProcessPresenterCardCmd.
    ''' </summary>
    Private Sub m_oGarmeNex_PresentationData(ByVal Sender As Object, ByVal e As TTDeviceDataArgs) Handles m_oGarmeNex.PresentationData
        If Language.IsArabic Then
            If e.DeviceID.Chars(0) <> ChrW(8206) Then
                e.DeviceID = ChrW(8206) + e.DeviceID
            End If
        End If
        sPresenterCardID = e.DeviceID
        sPresenterCardCmd = e.Response
    End Sub

    ''' <summary>
    ''' The stored key is cleared first, so each press is acted on at most once. While a sync form
    ''' is active, the press only registers the card's ID. Otherwise only the configured presenter
    ''' card is obeyed: "2" and "6" go next, "4" goes previous, "7"–"9" run the custom keys, ":"
    ''' blanks the screen, and other keys are ignored.
    ''' </summary>
    Private Sub ProcessPresenterCardCmd()
        Dim sCmd As String
        If sPresenterCardCmd = "" Then Exit Sub
        sCmd = sPresenterCardCmd
        sPresenterCardCmd = ""
        If frmPCardSync.ActiveSync Is Nothing = False Then
            frmPCardSync.ActiveSync.SetDevice(sPresenterCardID)
            Exit Sub
        End If
        If m_oRDSettings.PresenterCardID <> sPresenterCardID Then
            Exit Sub
        End If
        Try
            Select Case sCmd
                Case "2"
                    PresenterCommands("next")
                Case "4"
                    PresenterCommands("previous")
                Case "6"
                    PresenterCommands("next")
                Case "7"
                    PresenterCommands(m_oRDSettings.CustomKey1)
                Case "8"
                    PresenterCommands(m_oRDSettings.CustomKey2)
                Case "9"
                    PresenterCommands(m_oRDSettings.CustomKey3)
                Case ":"
                    PresenterCommands("blackscreen")
            End Select
        Catch ex As Exception
            ' Exceptions from PresenterCommands are swallowed after pumping the message queue.
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Handles text comments. A "?" goes to ResponseHandler. In test mode a poll item is logged,
    ''' with channel "NA" when the receiver is unknown or of type NA or IR.
    ''' </summary>
    Private Sub m_oGarmeNex_QuestionData(ByVal sender As Object, ByVal e As TTDeviceDataArgs) Handles m_oGarmeNex.QuestionData
        Dim asChannel As String
        Dim sFeedback As String
        Dim sQuestion As String

        If Language.IsArabic Then
            If e.DeviceID.Chars(0) <> ChrW(8206) Then
                e.DeviceID = ChrW(8206) + e.DeviceID
            End If
        End If
        If Trim(e.Response) = "?" Then
            ResponseHandler(sender, e)
        Else
            If _Test Then


                ' CheckSerialNumber compares with m_sSerialNumber, so it is set first.
                m_sSerialNumber = e.SerialNumber
                'added to support USB Receiver 2
                Dim iRecvIndex As Integer = m_oRDSettings.RecvSerial.FindIndex(AddressOf CheckSerialNumber)
                If iRecvIndex <> -1 Then
                    If (m_oRDSettings.RecvType(iRecvIndex) = "NA" Or m_oRDSettings.RecvType(iRecvIndex) = "IR") Then
                        asChannel = DISPLAYTEXT("NA")
                    Else
                        asChannel = m_oRDSettings.RecvChannel(iRecvIndex).ToString
                    End If
                Else
                    asChannel = DISPLAYTEXT("NA")
                End If

                _NewPollItems.Add(New NewPollItem(e.DeviceID, asChannel, e.Response, "0"))
            Else
                ' Comments are accepted only when feedback is allowed. When ParticipantsIndex is
                ' above 2 and the list is enforced, devices not on the list are ignored. Index 1
                ' reports the sender as anonymous. Unlike "?" presses, this path keeps no
                ' per-device limit.
                If m_oSettings.PresentationSettings.AllowUserFeedback Then
                    If m_oToolBarMenus.ParticipantsIndex > 2 AndAlso m_oRDSettings.EnforceParticipantList AndAlso m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(LTrimZeros(e.DeviceID)) = False Then
                        Exit Sub
                    End If
                    DeviceData.ResponseType = ResponseType.QuestionComment
                    Dim sID As String
                    sID = LTrimZeros(e.DeviceID).ToUpper
                    If m_oToolBarMenus.ParticipantsIndex = 1 Then
                        sFeedback = DISPLAYTEXT("Settings-Anonymous")
                    Else
                        sFeedback = sID
                    End If
                    sQuestion = e.Response
                    If DeviceData.DeviceIDs.Contains(sID) = False Then
                        DeviceData.SetDeviceInfo(sID, "", 0L, 0D, False, -1, False, False)
                    End If
                    RaiseEvent NewQuestionComment(sFeedback, sQuestion)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts the devices that have responded, minus the web-pad connections; for example, 12
    ''' devices with 3 web connections gives 9.
    ''' </summary>
    Public ReadOnly Property CapacityTaken As Integer
        Get
            If m_oWebPadHost Is Nothing Then
                Return DeviceData.DeviceIDs.Count
            End If
            Return DeviceData.DeviceIDs.Count - m_oWebPadHost.Connections
        End Get
    End Property


    Public Sub m_oGarmeNex_Response(ByVal sender As Object, ByVal e As TTDeviceDataArgs) Handles m_oGarmeNex.Response
        ResponseHandler(sender, e)
    End Sub

    ''' <summary>
    ''' Central filter for all device data: it applies test logging, registration forwarding,
    ''' capacity and participant checks, and answer-range validation before raising events.
    ''' </summary>
    Public Sub ResponseHandler(ByVal sender As Object, ByVal e As TTDeviceDataArgs, Optional ByVal bIsMulti As Boolean = False)
        If Language.IsArabic Then
            If e.DeviceID.Chars(0) <> ChrW(8206) Then
                e.DeviceID = ChrW(8206) + e.DeviceID
            End If
        End If
        Dim sID As String = e.DeviceID
        Dim sFeedback As String
        Dim sAns As String
        Dim sAnsTemp As String = ""
        Dim asChannel As String
        Dim sReversed As String
        Dim iCount As Integer
        Dim iTempNumber As Integer
        Dim iNumber As Integer
        Dim iRecvIndex As Integer

        ' Responses count only while a receiver poll or a keyboard/simulated-data poll is open.
        If _PollingOpen = False And Not ControlModule.m_oKeySim.PollingOpen Then Return

        ' Test mode logs a poll item with its receiver channel instead of recording an answer.
        If _Test Then


            ' CheckSerialNumber compares with m_sSerialNumber, so it is set first.
            m_sSerialNumber = e.SerialNumber
            'added to support USB Receiver 2

            iRecvIndex = m_oRDSettings.RecvSerial.FindIndex(AddressOf CheckSerialNumber)
            If iRecvIndex <> -1 Then
                If (m_oRDSettings.RecvType(iRecvIndex) = "NA" Or m_oRDSettings.RecvType(iRecvIndex) = "IR") Then
                    asChannel = DISPLAYTEXT("NA")
                Else
                    asChannel = m_oRDSettings.RecvChannel(iRecvIndex).ToString
                End If
            Else
                asChannel = DISPLAYTEXT("NA")
            End If
            _NewPollItems.Add(New NewPollItem(sID, asChannel, e.Response, "0"))
        Else
            ' Registration forwards the raw ID, before zero trimming and upper-casing.
            If _Registration Then
                'Pocket PC registration
                If m_oRegistrationForm Is Nothing = False Then
                    m_oRegistrationForm.Response(sID, e.Response)
                End If
            Else
                sAns = ""
                iNumber = -1
                sID = LTrimZeros(e.DeviceID).ToUpper
                ' Capacity and participant checks apply only to receiver polls. Once CapacityTaken
                ' reaches Capacity (for example 5 of 5), every further response is dropped,
                ' including those from devices already counted.
                If Not ControlModule.m_oKeySim.PollingOpen Then
                    If CapacityTaken >= m_oRDSettings.Capacity Then
                        Exit Sub
                    End If
                    If m_oToolBarMenus.ParticipantsIndex > 2 And m_oRDSettings.EnforceParticipantList = True Then
                        If m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(sID) = False Then Exit Sub
                    End If
                End If

                If _PollMode <> PollingMode.pmText Then
                    If IsNumeric(e.Response) Then
                        If Not bIsMulti Then
                            ' When not zero-based, key 0 is treated as 10 for the range check but
                            ' stored as "0". Zero-based polls shift the range down one; for
                            ' example, Low 1 and High 4 accept 0 to 3.
                            iNumber = CInt(Val(e.Response))
                            If iNumber = 0 And Not _ZeroBased Then
                                iTempNumber = 10
                            Else
                                iTempNumber = iNumber
                            End If
                        Else
                            iNumber = 0
                        End If

                        If iTempNumber <= _HighAnswerNumber OrElse bIsMulti Then

                            ' A single-answer poll records the digit only when it falls inside the
                            ' answer range.
                            If _ResponsesAllowedPerDevice < 2 Then

                                If (Not _ZeroBased And iTempNumber >= _LowAnswerNumber And iTempNumber <= _HighAnswerNumber) Or (_ZeroBased And iTempNumber >= _LowAnswerNumber - 1 And iTempNumber <= _HighAnswerNumber - 1) Then
                                    AddResponse(sID, iNumber.ToString)
                                    RaiseEvent NewResponse(sID, iNumber.ToString)
                                End If
                            Else
                                'With This device, store the response and continue polling
                                If bIsMulti Then
                                    ' For multi-answer polls, the new keys are reversed and the
                                    ' stored LastResponse is appended, so the newest digits come
                                    ' first. Without _AllowDuplicates, repeated digits keep only
                                    ' their newest occurrence. The result is cut to the allowed
                                    ' count: with 2 allowed, stored "13" plus a new "2" gives
                                    ' "213", which becomes "21".
                                    sReversed = StrReverse(e.Response)
                                Else
                                    sReversed = StrReverse(e.Response) & IIf(DeviceData.DeviceIDs.Contains(sID), DeviceData.GetDeviceInfo(sID).LastResponse, "")
                                End If
                                For iCount = 1 To Len(sReversed)
                                    If IsNumeric(Mid(sReversed, iCount, 1)) = True Then
                                        iTempNumber = CInt(Val(Mid(sReversed, iCount, 1)))
                                        If iTempNumber = 0 And Not _ZeroBased Then
                                            iTempNumber = 10
                                        End If
                                        If ((Not _ZeroBased) And iTempNumber >= _LowAnswerNumber And iTempNumber <= _HighAnswerNumber) Or ((_ZeroBased) And iTempNumber >= _LowAnswerNumber - 1 And iTempNumber <= _HighAnswerNumber - 1) Then
                                            If (InStr(sAnsTemp, Mid(sReversed, iCount, 1)) = 0 And Not _AllowDuplicates) Or _AllowDuplicates Then
                                                sAnsTemp = sAnsTemp & Mid(sReversed, iCount, 1)
                                            End If
                                        End If
                                    End If
                                Next
                                If sAnsTemp <> "" Then
                                    If sAnsTemp.Length > _ResponsesAllowedPerDevice Then
                                        sAnsTemp = Left(sAnsTemp, _ResponsesAllowedPerDevice)
                                    End If
                                    AddResponse(sID, sAnsTemp)
                                    RaiseEvent NewResponse(sID, sAnsTemp)
                                End If
                            End If
                        End If
                    Else
                        ' Non-numeric keys: "?" raises one question comment per device via
                        ' FeedbackListLimit, "*" raises a flag, and anything else is ignored.
                        Select Case e.Response
                            Case "?"
                                If m_oSettings.PresentationSettings.AllowUserFeedback Then
                                    DeviceData.ResponseType = ResponseType.QuestionComment
                                    If FeedbackListLimit.Contains(sID) = False Then
                                        FeedbackListLimit.Add(sID)
                                        If m_oToolBarMenus.ParticipantsIndex = 1 Then
                                            sFeedback = DISPLAYTEXT("Settings-Anonymous")
                                        Else
                                            sFeedback = sID
                                        End If
                                        sAns = DISPLAYTEXT("Setup-QuesComment1") & " [" & sFeedback.Replace(" ", "") & "] " & DISPLAYTEXT("Setup-QuesComment3")
                                        If DeviceData.DeviceIDs.Contains(sID) = False Then
                                            DeviceData.SetDeviceInfo(sID, "", 0L, 0D, False, -1, False, False)
                                        End If
                                        RaiseEvent NewQuestionComment(sFeedback, sAns)
                                    End If
                                End If
                            Case "*"
                                DeviceData.ResponseType = ResponseType.Other
                                RaiseEvent NewFlag(sID, "*")
                        End Select
                    End If
                Else
                    ' In text mode the response is stored as received, but the event carries "*"
                    ' replaced by "."; a "?" here does not register the device in DeviceData.
                    If e.Response = "?" Then
                        If m_oSettings.PresentationSettings.AllowUserFeedback Then
                            DeviceData.ResponseType = ResponseType.QuestionComment
                            If FeedbackListLimit.Contains(sID) = False Then
                                FeedbackListLimit.Add(sID)
                                If m_oToolBarMenus.ParticipantsIndex = 1 Then
                                    sFeedback = DISPLAYTEXT("Settings-Anonymous")
                                Else
                                    sFeedback = sID
                                End If
                                sAns = DISPLAYTEXT("Setup-QuesComment1") & " [" & sFeedback.Replace(" ", "") & "] " & DISPLAYTEXT("Setup-QuesComment3")
                                RaiseEvent NewQuestionComment(sFeedback, sAns)
                            End If
                        End If
                    Else
                        AddResponse(sID, e.Response)
                        RaiseEvent NewResponse(sID, e.Response.Replace("*", "."))
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
