Namespace TurningPoint
#Region "Remote Polling Devices"
    Partial Public Class ResponseDevices

        ''' <summary>Process the socket data for a ResponseDevice.</summary>
        Private Sub tmrProcessvPadData_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrProcessvPadData.Tick

            If m_ovPadData.Count = 0 Then Exit Sub
            Dim bFromTimer As Boolean = False

            Dim strSerialNumber As String

            Dim i, p As Integer
            Dim svPadCommands() As String
            Dim svPadParameters() As String
            Dim svPadData As String
            Dim iDevice As Integer
            Try
                While m_ovPadData.Count > 0
                    Dim oData As vPadData = m_ovPadData(0)
                    m_ovPadData.RemoveAt(0)
                    If m_ovPadHost(oData.Index) Then
                        svPadData = ""
                        iDevice = oData.Index
                        If m_svPadBuffer(iDevice) <> "" Then
                            svPadData = m_svPadBuffer(iDevice)
                            m_svPadBuffer(iDevice) = ""
                        End If

                        ' Concatenate the data
                        Try
                            svPadData &= oData.Data
                        Catch ex As System.Exception
                        End Try

                        If Len(svPadData) > 1 Then
                            svPadCommands = Split(svPadData, kVPadCommandDelimiter)

                            If svPadData.Substring(svPadData.Length - 2) <> kVPadCommandDelimiter Then
                                ' Possibly a partial last command. Store it back in the buffer.
                                m_svPadBuffer(iDevice) = svPadCommands(UBound(svPadCommands))
                                svPadCommands(UBound(svPadCommands)) = ""
                            End If

                            ' Execute the commands.
                            For i = LBound(svPadCommands) To (UBound(svPadCommands) - 1)
                                ' Break the command up into it's parts
                                svPadParameters = Split(svPadCommands(i), kVPadParameterDelimiter)

                                If svPadParameters(0) = kVPadSecure Then
                                    svPadParameters = Split(DES.Decrypt(svPadParameters(1)), kVPadCommandDelimiter)
                                    svPadParameters = Split(svPadParameters(1), kVPadParameterDelimiter)
                                End If

                                ' Get the vpad's serial number.
                                Dim DeviceID As String
                                Try
                                    'the big chnage with regards to the RH tool is they want to send full non padded keys  see ltrim zeros
                                    DeviceID = ControlModule.LTrimZeros(svPadParameters(1).ToUpper)
                                Catch ex As Exception
                                    DeviceID = ControlModule.DISPLAYTEXT("Setup-Unknown")
                                End Try

                                Dim svCmd As String
                                Select Case UBound(svPadParameters)

                                    Case 2

                                        svCmd = Trim(svPadParameters(0))

                                        Select Case svCmd

                                            Case kVPadData
                                                'For a response, stick it in the current settings list
                                                If _PollingOpen Then
                                                    If _Test Then
                                                        _NewPollItems.Add(New NewPollItem(DeviceID, "vPad", StrReverse(svPadParameters(2)), "1"))

                                                        'added 7-19-2010
                                                        Send(iDevice, "vp2OK_]", False)


                                                    Else
                                                        If (_PollMode = PollingMode.pmSingle) Or (_PollMode = PollingMode.pmMulti) Then

                                                            Dim bInvalidResponse As Boolean = False
                                                            Dim bDuplicateResponse As Boolean = False
                                                            Dim iResp As Integer
                                                            Dim l As Integer
                                                            For l = 1 To Len(svPadParameters(2))
                                                                If IsNumeric(Mid$(svPadParameters(2), l, 1)) Then
                                                                    iResp = Val(Mid$(svPadParameters(2), l, 1))
                                                                    'see if we have the iresp already in the collection
                                                                    If Not _AllowDuplicates Then
                                                                        If Left$(svPadParameters(2), (l - 1)).Contains(iResp) Then
                                                                            bDuplicateResponse = True
                                                                            Exit For

                                                                        End If
                                                                    End If
                                                                    'zero-based fix
                                                                    If iResp = 0 And (_ZeroBased = True) = False Then iResp = 10
                                                                    'here is where we can compare the string response with the answerarray size
                                                                    'and for misc reasons as well
                                                                    If ((iResp > _HighAnswerNumber) And (_ZeroBased = False)) _
                                                                        Or ((iResp > _HighAnswerNumber - 1) And (_ZeroBased = True)) Then
                                                                        bInvalidResponse = True
                                                                        Exit For
                                                                    End If

                                                                End If
                                                            Next


                                                            If bDuplicateResponse Then

                                                                Send(iDevice, "vp2MSG_|" & ControlModule.DISPLAYTEXT("Setup-NoDuplicates") & kVPadCommandDelimiter, False)
                                                            ElseIf bInvalidResponse Then

                                                                If _ZeroBased = True Then
                                                                    Send(iDevice, "vp2MSG_|" & ControlModule.DISPLAYTEXT("Setup-InvResp") & _
                                                                      vbCrLf & "(0 - " & (_HighAnswerNumber - 1) & " " & ControlModule.DISPLAYTEXT("Setup-Only") & ")" & kVPadCommandDelimiter, False)
                                                                Else
                                                                    Send(iDevice, "vp2MSG_|" & ControlModule.DISPLAYTEXT("Setup-InvResp") & _
                                                                         vbCrLf & "(1 - " & _HighAnswerNumber & " " & ControlModule.DISPLAYTEXT("Setup-Only") & ")" & kVPadCommandDelimiter, False)
                                                                End If


                                                            Else


                                                                AddResponse(DeviceID, StrReverse(svPadParameters(2)))
                                                                RaiseEvent NewResponse(DeviceID, StrReverse(svPadParameters(2)))
                                                                Send(iDevice, "vp2OK_]", False)

                                                            End If

                                                        Else
                                                            Send(iDevice, "vp2OK_]", False)
                                                            AddResponse(DeviceID, svPadParameters(2).Trim())
                                                            RaiseEvent NewResponse(DeviceID, svPadParameters(2).Trim())

                                                        End If
                                                    End If

                                                Else
                                                    ' Poll is closed. Send back an invalid command
                                                    Send(iDevice, "vp2MSG_|" & ControlModule.DISPLAYTEXT("Setup-PollingClosed") & kVPadCommandDelimiter, False)
                                                End If

                                            Case kvLinksData
                                                Select Case _PollMode
                                                    Case PollingMode.pmMulti
                                                        m_oGarmeNex_MultiDigitData(Nothing, New PriteRo.PriteRo.TTDeviceDataArgs("vLinks", DeviceID, Trim$(svPadParameters(2))))
                                                    Case PollingMode.pmText
                                                        m_oGarmeNex_AlphaData(Nothing, New PriteRo.PriteRo.TTDeviceDataArgs("vLinks", DeviceID, Trim$(svPadParameters(2))))
                                                    Case PollingMode.pmSingle, PollingMode.pmMtoM
                                                        m_oGarmeNex_Response(Nothing, New PriteRo.PriteRo.TTDeviceDataArgs("vLinks", DeviceID, Trim$(svPadParameters(2))))
                                                End Select

                                            Case kvLinksFeedback

                                                m_oGarmeNex_QuestionData(Nothing, New PriteRo.PriteRo.TTDeviceDataArgs("vLinks", DeviceID, Trim$(svPadParameters(2))))

                                            Case kvLinksUserInfo
                                                m_oGarmeNex_UserData(Nothing, New PriteRo.PriteRo.TTDeviceDataArgs("vLinks", DeviceID, "", svPadParameters(2), 0))

                                            Case kVPadQuestion
                                                Send(iDevice, "vp2OK_]", True)

                                                ' TT addition to store question comments to display

                                                'TP v3.4.0 question comments and flags now show up regardless of allowuserfeedback

                                                If _Test Then
                                                    _NewPollItems.Add(New NewPollItem(DeviceID, "vPad", svPadParameters(2), "1"))
                                                Else


                                                    If ControlModule.m_oSettings.PresentationSettings.AllowUserFeedback Then


                                                        DeviceData.ResponseType = ResponseType.QuestionComment
                                                        If svPadParameters(2).Length = 0 Then svPadParameters(2) = ControlModule.DISPLAYTEXT("Setup-QuesComment1") & " [" & DeviceID & "] " & _
                                                                ControlModule.DISPLAYTEXT("Setup-QuesComment3")

                                                        'so if the users are anonymous the name is unknown
                                                        If ControlModule.m_oToolBarMenus.ParticipantsIndex = 1 Then
                                                            DeviceID = ControlModule.DISPLAYTEXT("Settings-Anonymous")
                                                        End If

                                                        RaiseEvent NewQuestionComment(DeviceID, svPadParameters(2))

                                                    End If
                                                End If
                                            Case kVPadFlag

                                                ' TT addition to store flagged questions

                                                If _Test Then
                                                    _NewPollItems.Add(New NewPollItem(DeviceID, "vPad", "*", "1"))
                                                    Send(iDevice, "vp2OK_]", False)
                                                Else
                                                    'Keys.NumPad1 thru Keys.NumPad0
                                                    If _ZeroBased Then

                                                        Send(iDevice, "vp2MSG_|" & ControlModule.DISPLAYTEXT("Setup-InvResp") & _
                                                                                   vbCrLf & "(0 - " & (_HighAnswerNumber - 1) & " " & ControlModule.DISPLAYTEXT("Setup-Only") & ")" & kVPadCommandDelimiter, False)

                                                    Else

                                                        Send(iDevice, "vp2MSG_|" & ControlModule.DISPLAYTEXT("Setup-InvResp") & _
                                                                            vbCrLf & "(1 - " & _HighAnswerNumber & " " & ControlModule.DISPLAYTEXT("Setup-Only") & ")" & kVPadCommandDelimiter, False)
                                                    End If
                                                    'change the response type to other
                                                    DeviceData.ResponseType = ResponseType.Other

                                                    RaiseEvent NewFlag(DeviceID, svPadParameters(2))

                                                End If
                                            Case kVPadCommand

                                                Send(iDevice, "vp2OK_]", False)
                                                RaiseEvent NewCommand(svPadParameters(2))

                                        End Select
                                    Case 1

                                        svCmd = Trim(svPadParameters(0))

                                        ' Find out what kind of message it is

                                        Select Case svCmd
                                            Case kVPadHello
                                                If m_ovPads.Contains(DeviceID) OrElse m_oWebvPadList.Contains(DeviceID) Then
                                                    Send(iDevice, "vp2GOODBYE_|" & ControlModule.DISPLAYTEXT("Setup-DuplicateID") & kVPadCommandDelimiter, False)
                                                Else
                                                    If DeviceData.DeviceIDs.Contains(DeviceID) Then
                                                        m_ovPads.Add(DeviceID, iDevice)
                                                        Send(iDevice, "vp2WELCOME_]", False)
                                                    Else
                                                        ' Max connection check - 6600 MUST have enough connections for the audience
                                                        ' TP4 6600 allows more connections
                                                        If CapacityTaken >= m_oRDSettings.Capacity Then
                                                            Send(iDevice, "vp2GOODBYE_|" & ControlModule.DISPLAYTEXT("Setup-MaxConn") & kVPadCommandDelimiter, False)
                                                        Else
                                                            ' Ensure vpad ID is in list only if poll settings has EnforceParticipantList = true
                                                            ' EnforceParticipantList = true when poll is created from attendees
                                                            ' If poll settings is set to No Participant List (1 Anonymous), it is false
                                                            If m_oRDSettings.EnforceParticipantList AndAlso ControlModule.m_oToolBarMenus.ParticipantsIndex > 2 Then

                                                                If ControlModule.m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(DeviceID) Then
                                                                    m_ovPads.Add(DeviceID, iDevice)
                                                                    Send(iDevice, "vp2WELCOME_]", False)
                                                                Else
                                                                    'Send error message
                                                                    Send(iDevice, "vp2GOODBYE_|" & ControlModule.DISPLAYTEXT("Setup-IDNotFound") & kVPadCommandDelimiter, False)
                                                                End If

                                                            Else 'allow all
                                                                m_ovPads.Add(DeviceID, iDevice)
                                                                Send(iDevice, "vp2WELCOME_]", False)
                                                            End If

                                                        End If

                                                    End If
                                                End If
                                            Case kVPadRequestIDActivated, kVPadRequestIDNotActivated, kVPadCheckIDActivated, kVPadCheckIDNotActivated
                                                Send(iDevice, "vp2MSG_|" & ControlModule.DISPLAYTEXT("Setup-IncompatibleVer") & kVPadCommandDelimiter, True)
                                                Send(iDevice, "#?$%Command:Disconnect%$?#", True)

                                            Case kvLinksCapacityChange
                                                If m_ovLinksIndex.Contains(iDevice) Then
                                                    p = m_ovLinksIndex.IndexOf(iDevice)
                                                    m_ovLinksCaps(p) = Val(svPadParameters(1))
                                                Else
                                                    m_ovLinksIndex.Add(iDevice)
                                                    m_ovLinksCaps.Add(Val(svPadParameters(1)))
                                                End If
                                                CalcCapacity()

                                            Case kVPadGoodbye
                                                strSerialNumber = svPadParameters(1)
                                                If ControlModule.m_oResponseDevices.m_oRPInfoCollection.ContainsKey(strSerialNumber) Then
                                                    Dim oRPInfo As RemotePollInfo = m_oRPInfoCollection(strSerialNumber)
                                                    oRPInfo.Connected = False
                                                    oRPInfo.SignalStrength = -1
                                                    oRPInfo.ResponseCount = -1
                                                End If


                                            Case kVPadInfo
                                                Dim xmlDoc As New System.Xml.XmlDocument
                                                xmlDoc.XmlResolver = Nothing
                                                Try
                                                    xmlDoc.LoadXml(svPadParameters(1))
                                                    strSerialNumber = xmlDoc.DocumentElement.SelectSingleNode("guid").InnerText
                                                    If strSerialNumber = "" Then
                                                    Else

                                                        If m_oRPInfoCollection.Count > 0 AndAlso m_oRPInfoCollection.ContainsKey(strSerialNumber) Then
                                                            Dim oRPInfo As RemotePollInfo = m_oRPInfoCollection(strSerialNumber)
                                                            oRPInfo.ConnectType = RemotePollInfo.ConnectionType.IP
                                                            oRPInfo.Time = Now()
                                                            oRPInfo.LocationName = xmlDoc.DocumentElement.SelectSingleNode("name").InnerText

                                                            If oRPInfo.LocationName = "" Then
                                                                oRPInfo.LocationName = oRPInfo.IP
                                                            End If

                                                            oRPInfo.ResponseCount = Val(xmlDoc.DocumentElement.SelectSingleNode("responsecount").InnerText)
                                                            oRPInfo.SignalStrength = Val(xmlDoc.DocumentElement.SelectSingleNode("strength").InnerText)
                                                            oRPInfo.Connected = True

                                                        Else
                                                            Dim oRPInfo As New RemotePollInfo()
                                                            oRPInfo.ConnectType = RemotePollInfo.ConnectionType.IP
                                                            oRPInfo.ID = strSerialNumber
                                                            oRPInfo.IP = xmlDoc.DocumentElement.SelectSingleNode("ip").InnerText
                                                            oRPInfo.LocationName = xmlDoc.DocumentElement.SelectSingleNode("name").InnerText

                                                            If oRPInfo.LocationName = "" Then
                                                                oRPInfo.LocationName = oRPInfo.IP
                                                            End If

                                                            oRPInfo.ResponseCount = Val(xmlDoc.DocumentElement.SelectSingleNode("responsecount").InnerText)
                                                            oRPInfo.SignalStrength = Val(xmlDoc.DocumentElement.SelectSingleNode("strength").InnerText)
                                                            oRPInfo.Time = Now()
                                                            oRPInfo.Connected = True
                                                            m_oRPInfoCollection.Add(oRPInfo.ID, oRPInfo)
                                                        End If
                                                    End If
                                                Catch ex As Exception

                                                Finally
                                                    xmlDoc = Nothing
                                                End Try


                                        End Select

                                    Case 3

                                        svCmd = Trim(svPadParameters(0))
                                        Select Case svCmd
                                            Case kVPadUserInfo
                                                Dim sUserData() As String
                                                ReDim sUserData(2)
                                                sUserData(0) = DeviceID
                                                sUserData(1) = svPadParameters(2)
                                                sUserData(2) = svPadParameters(3)
                                                DeviceData.SetUserFields(DeviceID, sUserData)

                                                SendPollMode(iDevice)
                                        End Select

                                    Case 0 ' vLinks without trailing pipe
                                        svCmd = Trim(svPadParameters(0))
                                        Select Case svCmd
                                            Case kvLinksHello
                                                m_ovPadHost.SetAsvLinksConnection(iDevice)

                                                Send(iDevice, "vp2WELCOME_]", False)
                                                'if this is a test then dont send the questions
                                                If _Test = False Then
                                                    SendvLinksQnA(iDevice)
                                                    SendPollMode(iDevice)
                                                End If

                                            Case kVPadGetQuestion
                                            Case kVPadPing
                                        End Select


                                End Select
                            Next

                        End If

                    Else
                        svPadData = ""

                        ' Add on the data that went unprocessed last time

                        iDevice = oData.Index
                        If m_svPadBuffer(iDevice) <> "" Then
                            svPadData = m_svPadBuffer(iDevice)
                            m_svPadBuffer(iDevice) = ""
                        End If

                        ' Concatenate the data
                        Try
                            svPadData &= oData.Data
                        Catch ex As System.Exception
                        End Try

                        If Len(svPadData) > 1 Then
                            svPadCommands = Split(svPadData, kVPadCommandDelimiter)

                            If svPadData.Substring(svPadData.Length - 2) <> kVPadCommandDelimiter Then
                                ' Possibly a partial last command. Store it back in the buffer.
                                m_svPadBuffer(iDevice) = svPadCommands(UBound(svPadCommands))
                                svPadCommands(UBound(svPadCommands)) = ""
                            End If

                            ' Execute the commands.
                            For i = LBound(svPadCommands) To (UBound(svPadCommands) - 1)
                                ' Break the command up into it's parts

                                svPadParameters = Split(svPadCommands(i), kVPadParameterDelimiter)

                                If svPadParameters(0) = kVPadGoodbye Then

                                    strSerialNumber = svPadParameters(1)

                                    If ControlModule.m_oResponseDevices.m_oRPInfoCollection.ContainsKey(strSerialNumber) Then

                                        Dim oRPInfo As RemotePollInfo = m_oRPInfoCollection(strSerialNumber)

                                        oRPInfo.Connected = False
                                        oRPInfo.SignalStrength = -1
                                        oRPInfo.ResponseCount = -1

                                    End If

                                End If
                            Next

                        End If
                    End If

                End While

            Catch ex As Exception
                ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            End Try

        End Sub

        ''' <summary>Add a response to the device data dictionary.</summary>
        ''' <param name="DeviceID">Device ID.</param>
        ''' <param name="Response">Response Number.</param>
        Private Sub AddResponse(ByVal DeviceID As String, ByVal Response As String)

            Dim lTicks As Long = Date.Now.Ticks
            Dim iAnswerIndex As Integer
            Dim dResponsePoints As Double = 0
            Dim bIsCorrect, bIsIncorrect, bIsWager As Boolean
            bIsWager = False

            If Not m_oCurShowSlideInfo.Anonymous Then
                If m_oCurShowSlideInfo.SlideType = "Q" Then
                    If IsNumeric(Response) Then
                        bIsCorrect = True
                        For i As Integer = 0 To Response.Length - 1
                            ' Keep track of total points
                            iAnswerIndex = Val(Response.Substring(i, 1))
                            dResponsePoints += m_oCurShowSlideInfo.AnswerPoints(iAnswerIndex)

                            ' If there is an answer that is not correct, it is not correct
                            If Not m_oCurShowSlideInfo.CorrectAnswers(iAnswerIndex) Then
                                bIsCorrect = False
                            End If

                            If m_oCurShowSlideInfo.IncorrectAnswers(iAnswerIndex) Then
                                bIsIncorrect = True
                            End If
                        Next

                    End If

                ElseIf m_oCurShowSlideInfo.SlideType = "W" Then

                    bIsWager = True

                ElseIf IsNumeric(m_oCurShowSlideInfo.AnswerPoints(0)) And Not m_oCurShowSlideInfo.SlideType = "E" Then

                    If m_oCurShowSlideInfo.NumericResponse Then

                        If ControlModule.CheckNumericResponse(Response, m_oCurShowSlideInfo.RangeMax, m_oCurShowSlideInfo.RangeMin, m_oCurShowSlideInfo.Keywords) Then
                            dResponsePoints += m_oCurShowSlideInfo.AnswerPoints(0)
                            bIsCorrect = m_oCurShowSlideInfo.CorrectAnswers(0)
                        Else
                            dResponsePoints += m_oCurShowSlideInfo.AnswerPoints(1)
                            bIsIncorrect = True
                        End If

                    Else
                        If m_oCurShowSlideInfo.Keywords = "" OrElse CheckKeywords(Split(m_oCurShowSlideInfo.Keywords, ";"), Response) Then
                            dResponsePoints += m_oCurShowSlideInfo.AnswerPoints(0)
                            bIsCorrect = m_oCurShowSlideInfo.CorrectAnswers(0)
                        Else
                            bIsIncorrect = True
                            dResponsePoints += m_oCurShowSlideInfo.AnswerPoints(1)
                        End If
                    End If
                End If
            End If

            DeviceData.SetDeviceInfo(ControlModule.LTrimZeros(DeviceID.ToUpper), Response, lTicks, dResponsePoints, bIsCorrect, -1, bIsWager, bIsIncorrect)

        End Sub

    End Class
#End Region
End Namespace
