' Runs a license activation wizard that writes an activation record into a connected receiver
' device. The constructor fills the fields from a saved user.xml file and lists the receivers
' known to m_oRIAPI. Next and Back move from pnlStep1 to pnlStep3, then to pnlStep4 for online
' activation or pnlStep5 for phone activation. Before each forward move, CheckAbortWizard rescans
' the devices and returns to step 1 if the chosen receiver has gone. On Finish, ActivateLicense
' checks either a web reply or a phone code, writes the user area to one receiver, saves the form
' data and closes; m_bOnHold blocks the buttons and closing while the web request runs.
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Net
Imports System.Text
Imports System.Threading
Imports PriteRo

Friend Class frmActivate

    ''' <summary>
    ''' True only while GetPage is running; the button handlers and the Closing handler test it.
    ''' </summary>
    Private m_bOnHold As Boolean
    ''' <summary>
    ''' Combo item text captured when leaving step 1; CheckAbortWizard looks for this exact text in
    ''' the rebuilt device list. It stays empty until the first Next from step 1 with the combo
    ''' visible.
    ''' </summary>
    Private sDeviceNumber As String = ""
    Public Sub New()
        MyBase.New()
        InitLanguage()

        'This call is required by the Win Form Designer.
        InitializeComponent()

        RTLAlignForm(Me)

        'Add any initialization after the InitializeComponent() call

        SetFormText()

        ' The wizard starts on step 1, so there is nothing to go back to.
        btnBack.Enabled = False

        ' This has to run before the Load handler, which reads the m_ProxyInfo values filled here
        ' to set chkProxy.
        CheckUserInformation()

        ' Fills cboDevice, and hides it and its label when no receiver is present.
        CheckStorageDevices()

    End Sub

    ''' <summary>
    ''' Copies localized captions from DISPLAYTEXT into the controls. Several captions share a key,
    ''' so the step 3 and step 4 or 5 headings match the option buttons.
    ''' </summary>
    Private Sub SetFormText()
        lblStorageDevice.Text = CStr(DISPLAYTEXT.Item("Activate-MultipleStorageFnd"))

        optPhone.Text = CStr(DISPLAYTEXT.Item("Activate-ByPhone"))
        optOnline.Text = CStr(DISPLAYTEXT.Item("Activate-ByWeb"))
        label1.Text = CStr(DISPLAYTEXT.Item("Activate-ChooseActMethod"))

        Label12.Text = CStr(DISPLAYTEXT.Item("Activate-AllFieldsReq"))
        Label17.Text = CStr(DISPLAYTEXT.Item("Activate-Country"))
        Label9.Text = CStr(DISPLAYTEXT.Item("Activate-LicCode"))
        Label8.Text = CStr(DISPLAYTEXT.Item("Activate-Postal"))
        Label7.Text = CStr(DISPLAYTEXT.Item("Activate-Organization"))
        Label6.Text = CStr(DISPLAYTEXT.Item("Activate-Email"))
        Label5.Text = CStr(DISPLAYTEXT.Item("Activate-Phone"))
        Label4.Text = CStr(DISPLAYTEXT.Item("Activate-Name") & " ")
        lblDongle.Text = CStr(DISPLAYTEXT.Item("Activate-WhatisDongle"))
        optCode.Text = CStr(DISPLAYTEXT.Item("Activate-HaveLicCode"))
        optDongle.Text = CStr(DISPLAYTEXT.Item("Activate-HaveDongle"))
        Label3.Text = CStr(DISPLAYTEXT.Item("Activate-FilloutInfo"))
        lblPrivacy.Text = CStr(DISPLAYTEXT.Item("Activate-Privacy"))

        Label18.Text = CStr(DISPLAYTEXT.Item("Activate-ClickFinish"))
        Label19.Text = CStr(DISPLAYTEXT.Item("Activate-Welcome"))

        Label10.Text = CStr(DISPLAYTEXT.Item("Activate-ByWeb"))

        Label16.Text = CStr(DISPLAYTEXT.Item("Activate-EntActCode"))
        GroupBox2.Text = CStr(DISPLAYTEXT.Item("Activate-ActCode"))
        Label15.Text = CStr(DISPLAYTEXT.Item("Activate-KeyCode"))
        Label13.Text = CStr(DISPLAYTEXT.Item("Activate-LicCode"))
        Label11.Text = CStr(DISPLAYTEXT.Item("Activate-ByPhone"))
        Label14.Text = CStr(DISPLAYTEXT.Item("Activate-CallToActivate"))

        btnNext.Text = CStr(DISPLAYTEXT.Item("Next"))
        btnBack.Text = CStr(DISPLAYTEXT.Item("Back"))
        btnCancel.Text = CStr(DISPLAYTEXT.Item("Cancel"))

        Me.Text = CStr("Turning - " & DISPLAYTEXT.Item("Activate"))

        chkProxy.Text = CStr(DISPLAYTEXT.Item("Activate-UseProxy"))
        btnProxy.Text = CStr(DISPLAYTEXT.Item("Activate-Settings"))
    End Sub
    ''' <summary>
    ''' Moves one panel per call. Forward goes from step 1 to step 3 only when a receiver is known,
    ''' and from step 3 to step 4 or 5 only after VerifyFields passes. Back reverses each move and
    ''' restores the Next caption.
    ''' </summary>
    Private Sub ChangeStep(ByVal Foward As Boolean)
        Dim OnlyBaseStation As Boolean = False

        If Not m_oRIAPI Is Nothing Then
            If m_oRIAPI.Count > 0 Then OnlyBaseStation = True
        End If

        ' Seeds Rnd so that the phone key shown on step 5 differs between runs.
        Randomize()

        If Foward Then

            'only next
            If CheckAbortWizard() Then Exit Sub

            If pnlStep1.Visible Then
                ' OnlyBaseStation is True when m_oRIAPI lists at least one device; with none, no
                ' receiver can receive the activation, so step 1 will not advance.
                If OnlyBaseStation = False Then
                    TPMessageBox(CStr(DISPLAYTEXT.Item("Activate-ReceiverRequired")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                'next just goes from pnlStep1 -> pnlStep3
                pnlStep1.Visible = False
                pnlStep3.Visible = True
                btnBack.Enabled = True

            ElseIf pnlStep3.Visible Then
                If VerifyFields() Then
                    pnlStep3.Visible = False
                    ' btnNext_Click compares the caption with this Finish text to choose
                    ' ActivateLicense over ChangeStep, so the caption also records the wizard
                    ' state.
                    btnNext.Text = CStr(DISPLAYTEXT.Item("Finish")) 'next becomes finish here.
                    If optOnline.Checked Then
                        pnlStep4.Visible = True
                    Else
                        ' Shows the code in four dash-separated groups so it can be read out over
                        ' the phone.
                        lblCode.Text = txtLC1.Text & "-" & txtLC2.Text & "-" & txtLC3.Text & "-" & txtLC4.Text
                        ' Int(Rnd() * 9000) is 0 to 8999, so the key is 1000 to 9999; for example,
                        ' Rnd 0.5 gives 4500 + 1000 = 5500. GenerateActivationCode reads this
                        ' label back as its multiplier.
                        lblKey.Text = CStr(Int(Rnd() * 9000) + 1000)
                        pnlStep5.Visible = True
                    End If
                End If
            End If

        Else 'only back

            ' Either final panel returns to step 3. Restoring the Next caption makes the next
            ' click validate again instead of activating.
            If pnlStep5.Visible Then
                pnlStep5.Visible = False
                pnlStep3.Visible = True
                btnNext.Text = CStr(DISPLAYTEXT.Item("Next"))

            ElseIf pnlStep4.Visible Then
                pnlStep4.Visible = False
                pnlStep3.Visible = True
                btnNext.Text = CStr(DISPLAYTEXT.Item("Next"))

            ElseIf pnlStep3.Visible Then
                pnlStep3.Visible = False
                pnlStep1.Visible = True
                btnBack.Enabled = False
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns True when the wizard had to be reset to step 1. Step 1 is exempt because no device
    ''' has been chosen yet. Otherwise the device list is rebuilt, and if sDeviceNumber is missing,
    ''' a Retry/Cancel prompt repeats with a fresh scan on each Retry. Only Cancel leaves CloseOut
    ''' True.
    ''' </summary>
    Private Function CheckAbortWizard() As Boolean

        If pnlStep1.Visible Then Return False

        Dim CloseOut As Boolean = False

        CheckStorageDevices()

        ' Contains compares the whole item text, so the receiver counts as present only if both
        ' the localized prefix and the serial are unchanged.
        If cboDevice.Items.Contains(sDeviceNumber) = False Then
            CloseOut = True
            While TPMessageBox(CStr(DISPLAYTEXT.Item("Activate-RecUnplugged")), "DraleZa", MessageBoxButtons.RetryCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Retry
                CheckStorageDevices()
                If cboDevice.Items.Contains(sDeviceNumber) = True Then
                    CloseOut = False
                    Exit While
                End If
            End While
        End If

        ' Shows only step 1 and disables Back; btnNext_Click then puts the Next caption back.
        If CloseOut Then
            pnlStep1.Visible = True
            pnlStep3.Visible = False
            pnlStep4.Visible = False
            pnlStep5.Visible = False
            btnBack.Enabled = False
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Rebuilds cboDevice from m_oRIAPI on each call, so the list always matches the devices
    ''' connected right now.
    ''' </summary>
    Private Sub CheckStorageDevices()
        Dim bDevices As Boolean = False
        Dim i As Integer

        cboDevice.Items.Clear()

        If Not m_oRIAPI Is Nothing Then
            If m_oRIAPI.Count > 0 Then
                bDevices = True
                For i = 0 To m_oRIAPI.Count - 1
                    ' Item text has the form "<Receiver text> - <serial>";
                    ' cboDevice_SelectedIndexChanged takes the serial from after the last "- ".
                    cboDevice.Items.Add(DISPLAYTEXT.Item("Activate-Receiver") & " - " & m_oRIAPI.SerialNumber(i))
                Next
            End If
        End If


        ' With an empty list, setting SelectedIndex to 0 throws, and the empty Catch lets the
        ' no-device case go on. Selecting the first item raises cboDevice_SelectedIndexChanged,
        ' which can replace m_oSerialToActivate with the first listed serial.
        Try
            cboDevice.SelectedIndex = 0
        Catch ex As Exception
        End Try

        lblStorageDevice.Visible = bDevices
        cboDevice.Visible = bDevices


    End Sub
    ''' <summary>
    ''' UseWeb comes from optOnline. Web activation passes when GetPage sees the expected page.
    ''' Phone activation passes when the typed code equals GenerateActivationCode. On success it
    ''' writes to the receiver, saves user.xml, sets m_bSuccess and closes. On failure the form
    ''' stays on the final panel so the user can try again.
    ''' </summary>
    Private Sub ActivateLicense(ByVal UseWeb As Boolean)
        Dim bLegitimate As Boolean = False
        Dim DConnect As String
        Dim i As Integer
        Dim sID As String
        Dim sSpecial As String
        Dim ci As CodeInfo

        If UseWeb Then
            ' The base URL is obtained by passing ACTCHK through DES.Decrypt; GetPage appends the
            ' query string to it.
            DConnect = DES.Decrypt(ACTCHK)
            If GetPage(DConnect) Then
                bLegitimate = True
            Else
                TPMessageBox(CStr(DISPLAYTEXT.Item("Activate-MsgActFailed")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Else 'phone activation
            ' Val reads the leading number, so non-numeric input gives 0 and "12a" gives 12; the
            ' comparison is numeric, so leading zeros do not matter.
            If GenerateActivationCode() = Val(txtActivation.Text) Then
                bLegitimate = True
            Else
                TPMessageBox(CStr(DISPLAYTEXT.Item("Activate-MsgInvalidActCode")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End If

        If bLegitimate Then
            ' Dashes are left out here; VerifyFields has already required 16 characters, so the
            ' Substring calls below stay in range.
            Dim sLC As String = txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text

            ci = ReadLicenseCode(sLC)

            Dim today As String = Now.ToShortDateString


            If Not m_oRIAPI Is Nothing Then
                If m_oRIAPI.Count > 0 Then
                    For i = 0 To m_oRIAPI.Count - 1
                        ' With exactly one receiver, that receiver is written whatever
                        ' m_oSerialToActivate holds. With several, only the one whose serial
                        ' matches is written, and Exit For limits the write to one device.
                        If m_oRIAPI.Count = 1 Or m_oRIAPI.SerialNumber(i) = m_oSerialToActivate Then
                            sID = m_oRIAPI.SerialNumber(i)
                            sSpecial = ci.Special
                            ' Appends the character at index 10 of the license code, then "000"
                            ' and a slash; for example, a "7" there adds "7000/".
                            sSpecial &= sLC.Substring(10, 1) & "000" & "/"
                            ' The record is the serial, the five characters at indices 3 to 7, the
                            ' character at index 2 and sSpecial. The same string is given to
                            ' GenKey, so the key is derived from exactly the text being stored.
                            If Not m_oRIAPI.SetUserArea(i, sID & sLC.Substring(3, 5) & sLC.Substring(2, 1) & sSpecial, GenKey(sID & sLC.Substring(3, 5) & sLC.Substring(2, 1) & sSpecial)) Then
                            End If

                            Exit For
                        End If
                    Next
                End If
            End If
            ' Runs after the device write. An exception while writing the file comes after the
            ' receiver has already been updated.
            SaveUserInformation()

            m_bSuccess = True

            TPMessageBox(CStr(DISPLAYTEXT.Item("Activate-MsgThankYou")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            ' m_bOnHold is False by now, so the Closing handler lets the form close.
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Switches every non-legacy receiver to UserData mode, enables keypad user data, and starts
    ''' polling only if at least one receiver was switched. m_oRIAPI is used without a Nothing
    ''' check, so callers must make sure it exists.
    ''' </summary>
    Public Sub ListenForUserData()
        Dim bPolling As Boolean = False
        Dim i As Integer

        For i = 0 To m_oRIAPI.Count - 1

            If Not m_oRIAPI.LegacyDevice(i) Then
                m_oRIAPI.ReceiveMode(i) = GarmeNexs.ReceiverModes.UserData
                bPolling = True
            End If
        Next

        m_oRIAPI.AcceptKeypadUserData = True

        If bPolling Then
            m_oRIAPI.StartPolling(-1)
        End If

    End Sub
    Private Function LocalAddress() As String
        Dim UnicastIPInformation As NetworkInformation.UnicastIPAddressInformation
        Dim aNetworkInterface As NetworkInformation.NetworkInterface
        Dim NICs As NetworkInformation.NetworkInterface() = NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()

        Dim sAddress As String

        For Each aNetworkInterface In NICs
            ' "Is Nothing = False" is read as (… Is Nothing) = False, and And does not
            ' short-circuit, so the gateway count is evaluated as well.
            If aNetworkInterface.GetIPProperties().GetIPv4Properties() Is Nothing = False And aNetworkInterface.GetIPProperties().GatewayAddresses.Count > 0 Then
                If aNetworkInterface.GetIPProperties().GatewayAddresses.Item(0).Address.ToString() <> "0.0.0.0" Then
                    For Each UnicastIPInformation In aNetworkInterface.GetIPProperties().UnicastAddresses
                        If UnicastIPInformation.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                            sAddress = UnicastIPInformation.Address.ToString
                            Return sAddress
                        End If
                    Next UnicastIPInformation
                End If
            End If
        Next aNetworkInterface

        Return "Unknown"

    End Function


    ''' <summary>
    ''' Sends the form data as a query string, reads the whole response, and returns True only when
    ''' the 15 characters just before "&lt;/title&gt;" match the expected marker. It holds
    ''' m_bOnHold, the wait cursor and a 0-to-10 progress bar for the duration; any exception shows
    ''' the connection-failure message and returns False.
    ''' </summary>
    Private Function GetPage(ByVal url As String) As Boolean
        Dim bReturnVal As Boolean = False
        Dim Request As WebRequest
        Dim Response As WebResponse
        Dim Stream As System.IO.Stream
        Dim BufferSize As Integer
        Dim StreamReader As System.IO.StreamReader
        Dim Encode As System.Text.Encoding
        Dim Buffer() As [Char]
        Dim reply As String
        Dim myString As String
        Dim GetIT As IPHostEntry
        Dim chr As Integer


        m_bOnHold = True
        Cursor.Current = Cursors.WaitCursor

        PBar.Value = 0
        PBar.Maximum = 10
        PBar.Visible = True
        ' Proxy settings are reloaded on every call, so changes made in the settings dialog take
        ' effect on the next attempt.
        Dim objSettings As New frmProxySettings
        objSettings.GetSettings()
        objSettings.SetProxyMode()
        m_oProxySettings = objSettings.oProxy
        Try
            ' The host lookup result is only written to the console, but a lookup failure or an
            ' empty address list throws into the Catch and fails the activation.
            GetIT = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
            PBar.Value = 1
            Console.WriteLine(CType(GetIT.AddressList.GetValue(0), IPAddress).ToString)

            ' Every "/" in the assembled query, values included, becomes "-", and the next two
            ' lines remove double and single quotes. Other characters are sent as typed. Fields
            ' the form does not collect are sent as "-".
            myString = Replace("?ip=" & LocalAddress.ToString & "&snum=" & txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text & "&name=" & txtName.Text & "&co=" & txtOrg.Text & "&zip=" & txtZip.Text & "&phn=" & txtPhone.Text & "&eml=" & txtEmail.Text & "&title=-&add1=-&add2=-&city=-&st=-&ctry=" & txtCountry.Text & "&fax=-&bt=-&cc=-&clg=-&dpt=-&cse=-&grd=-&elst=-&ctyp=-", "/", "-")
            myString = Replace(myString, """", "")
            myString = Replace(myString, "'", "")
            Console.WriteLine(url & myString)
            Request = HttpWebRequest.Create(url & myString)
            Request.Proxy = m_oProxySettings
            PBar.Value = 3
            reply = ""

            Response = Request.GetResponse()
            Stream = Response.GetResponseStream()
            Encode = System.Text.Encoding.GetEncoding("utf-8")
            StreamReader = New System.IO.StreamReader(Stream, Encode)
            PBar.Value = 5
            ' ReDim Buffer(256) gives 257 elements; each Read fills at most 256 of them.
            ReDim Buffer(256)

            ' Reads 256-character chunks and appends them until Read returns 0, at the end of the
            ' stream.
            BufferSize = StreamReader.Read(Buffer, 0, 256)
            Do While BufferSize > 0
                myString = New String(Buffer, 0, BufferSize)
                reply = reply & myString
                BufferSize = StreamReader.Read(Buffer, 0, 256)
            Loop

            PBar.Value = 8
            ' InStr is 1-based. If "</title>" starts at position 40, Mid(reply, 25, 15) takes
            ' characters 25 to 39. If the tag is missing, InStr returns 0 and Mid gets a negative
            ' start, throws, and ends in the Catch.
            chr = InStr(reply, "</title>")
            reply = Mid(reply, chr - 15, 15)
            Console.WriteLine(reply)

            ' The comparison is exact and case-sensitive against the literal as written.
            If reply = "ACTIVATI0N PAGE" Then
                bReturnVal = True
            End If

        Catch ex As Exception
            TPMessageBox(CStr(DISPLAYTEXT.Item("Activate-MsgServerConnectFailed")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally
            ' Response is Nothing only if GetResponse failed; closing it in Finally releases the
            ' connection on both paths.
            If Not Response Is Nothing Then
                Response.Close()
            End If
        End Try


        ' This cleanup runs after both success and the Catch, so m_bOnHold is cleared and the form
        ' can close again.
        PBar.Value = 10

        PBar.Visible = False
        m_bOnHold = False
        Cursor.Current = Cursors.Default

        Return bReturnVal

    End Function

    ''' <summary>
    ''' Fills the text boxes and m_ProxyInfo from the children of the root element of user.xml;
    ''' unrecognized element names are ignored. The license element is skipped, so the code boxes
    ''' start empty. Any error shows the full exception text and leaves the fields filled so far.
    ''' </summary>
    Private Sub CheckUserInformation()
        Dim docXML As New Xml.XmlDocument 'create an instance of xmldocument to hold screen data when necessary
        Dim child As XmlElement
        Dim sName As String

        If File.Exists(COMMONAPPDATA & "\user.xml") Then
            Try
                ' With no resolver, Load does not fetch external resources referenced by the file.
                docXML.XmlResolver = Nothing
                docXML.Load(COMMONAPPDATA & "\user.xml")
                ' The loop variable is an XmlElement, so a comment or text child would fail the
                ' cast and jump to the Catch. Files written by SaveUserInformation contain only
                ' elements.
                For Each child In docXML.DocumentElement.ChildNodes
                    sName = child.Name
                    Select Case sName
                        Case "license"
                            'nothing yet
                        Case "name"
                            txtName.Text = child.InnerText
                        Case "phone"
                            txtPhone.Text = child.InnerText
                        Case "email"
                            txtEmail.Text = child.InnerText
                        Case "org"
                            txtOrg.Text = child.InnerText
                        Case "zip"
                            txtZip.Text = child.InnerText
                        Case "country"
                            txtCountry.Text = child.InnerText
                        Case "webproxy"
                            ' GetAttribute returns "" for a missing attribute, which is treated as
                            ' "True"; SaveUserInformation applies the same default.
                            If child.GetAttribute("autodetect") = "" Then
                                m_ProxyInfo.gAutodetect = "True"
                            Else
                                m_ProxyInfo.gAutodetect = child.GetAttribute("autodetect")
                            End If
                            m_ProxyInfo.gAddress = child.InnerText
                            m_ProxyInfo.gPort = child.GetAttribute("port")
                            m_ProxyInfo.gAuth = child.GetAttribute("auth")
                    End Select
                Next
            Catch ex As Exception
                TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        End If

        docXML = Nothing
        child = Nothing

    End Sub
    ''' <summary>
    ''' Rebuilds the whole file from the current fields and m_ProxyInfo and overwrites it. The
    ''' element and attribute names must stay the same as those CheckUserInformation reads; the
    ''' license is stored with dashes.
    ''' </summary>
    Private Sub SaveUserInformation()
        Dim docXML As New Xml.XmlDocument 'create an instance of xmldocument to hold screen data when necessary
        Dim elmXML As XmlElement
        Dim child As XmlElement
        Dim writer As XmlTextWriter

        docXML.PreserveWhitespace = False

        elmXML = docXML.CreateElement("information")
        docXML.AppendChild(elmXML)

        child = docXML.CreateElement("license")
        child.InnerText = txtLC1.Text & "-" & txtLC2.Text & "-" & txtLC3.Text & "-" & txtLC4.Text
        elmXML.AppendChild(child)

        child = docXML.CreateElement("name")
        child.InnerText = txtName.Text
        elmXML.AppendChild(child)

        child = docXML.CreateElement("phone")
        child.InnerText = txtPhone.Text
        elmXML.AppendChild(child)

        child = docXML.CreateElement("email")
        child.InnerText = txtEmail.Text
        elmXML.AppendChild(child)

        child = docXML.CreateElement("org")
        child.InnerText = txtOrg.Text
        elmXML.AppendChild(child)

        child = docXML.CreateElement("zip")
        child.InnerText = txtZip.Text
        elmXML.AppendChild(child)

        child = docXML.CreateElement("country")
        child.InnerText = txtCountry.Text
        elmXML.AppendChild(child)

        child = docXML.CreateElement("webproxy")
        If m_ProxyInfo.gAutodetect = "" Then
            child.SetAttribute("autodetect", "True")
        Else
            child.SetAttribute("autodetect", m_ProxyInfo.gAutodetect)
        End If
        child.InnerText = m_ProxyInfo.gAddress
        child.SetAttribute("port", m_ProxyInfo.gPort)
        child.SetAttribute("auth", m_ProxyInfo.gAuth)

        elmXML.AppendChild(child)

        ' A Nothing encoding makes XmlTextWriter write UTF-8. There is no Try here, so an
        ' unwritable path throws to the caller.
        writer = New XmlTextWriter(COMMONAPPDATA & "\user.xml", Nothing)
        writer.Formatting = Formatting.None
        docXML.Save(writer)
        writer.WriteEndDocument()
        writer.Close()

        writer = Nothing
        elmXML = Nothing
        child = Nothing

    End Sub
    ''' <summary>
    ''' Collects every problem into one message instead of stopping at the first, and returns True
    ''' only when none is found.
    ''' </summary>
    Private Function VerifyFields() As Boolean
        Dim FailureText As String = ""
        Dim LicCode As String

        LicCode = txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text
        ' Only the combined length is checked, so a 5-3-4-4 split also passes as 16.
        If Len(txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text) <> 16 Then
            FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrLicCodeLength")
        End If

        If txtName.Text = "" Then
            FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrNameBlank")
        End If

        If txtPhone.Text = "" Then
            FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrPhoneBlank")
        End If

        If txtEmail.Text = "" Then
            FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrEmailBlank")
        ElseIf InStr(txtEmail.Text, "@") = 0 Or InStr(txtEmail.Text, ".") = 0 Then
            FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrEmailInvalid")
        End If

        If txtOrg.Text = "" Then
            FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrOrgBlank")
        End If

        If txtZip.Text = "" Then
            FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrZipBlank")
        End If

        If txtCountry.Text = "" Then
            FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrCountryBlank")
        End If

        ' This runs only at length 16 so that index 12 exists. The character at index 12 must be
        ' "C" and the third character of txtLC1 must be "A"; the second test reads txtLC1 on its
        ' own, so that box needs at least three characters.
        If Len(LicCode) = 16 Then
            If LicCode.Substring(12, 1) <> "C" OrElse txtLC1.Text.Substring(2, 1) <> "A" Then
                FailureText = FailureText & ControlChars.NewLine & "- " & DISPLAYTEXT.Item("Activate-ErrLicCodeInvalid")
            End If
        End If

        If FailureText = "" Then
            Return True
        Else
            TPMessageBox(CStr(DISPLAYTEXT.Item("Activate-MsgPleaseCorrect") & FailureText), CStr(DISPLAYTEXT.Item("Activate")), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

        Return False
    End Function
    Private Sub CheckOptions(ByVal DonglePresent As Boolean)
        txtLC1.ReadOnly = False
        txtLC2.ReadOnly = False
        txtLC3.ReadOnly = False
        txtLC4.ReadOnly = False
        If Not DonglePresent Or cboDevice.SelectedItem <> DISPLAYTEXT.Item("Activate-HardwareDongle") Then
            optCode.Enabled = True
            If optDongle.Checked And cboDevice.SelectedItem = DISPLAYTEXT.Item("Activate-Computer") Then
                optCode.Checked = True
            End If
            optCode.Checked = True

            optDongle.Enabled = False
        Else
            optDongle.Enabled = True
            optDongle.Checked = True
            txtLC1.Text = ""
            txtLC2.Text = ""
            txtLC3.Text = ""
            txtLC4.Text = ""
            optCode.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Dims the link, lets it repaint through DoEvents and a 200 ms pause, shows the dialog
    ''' modally, then restores the link color.
    ''' </summary>
    Private Sub lblDongle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDongle.Click
        lblDongle.ForeColor = Drawing.Color.FromKnownColor(KnownColor.ControlDark)
        Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        Dim fd As New frmDongle
        fd.ShowDialog()
        fd = Nothing

        lblDongle.ForeColor = Drawing.Color.FromKnownColor(KnownColor.IndianRed)

    End Sub
    ''' <summary>
    ''' When a box reaches four characters, focus moves to the next one; txtLC4 has no handler
    ''' because it is the last box.
    ''' </summary>
    Private Sub txtLC1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLC1.TextChanged
        If txtLC1.TextLength = 4 Then txtLC2.Focus()
    End Sub
    Private Sub txtLC2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLC2.TextChanged
        If txtLC2.TextLength = 4 Then txtLC3.Focus()
    End Sub
    Private Sub txtLC3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLC3.TextChanged
        If txtLC3.TextLength = 4 Then txtLC4.Focus()
    End Sub
    Private Sub lblPrivacy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPrivacy.Click
        lblPrivacy.ForeColor = Drawing.Color.FromKnownColor(KnownColor.ControlDark)
        Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        Dim fd As New frmPrivacy
        fd.ShowDialog()
        fd = Nothing

        lblPrivacy.ForeColor = Drawing.Color.FromKnownColor(KnownColor.IndianRed)

    End Sub

    ''' <summary>
    ''' Fills in a fixed code and makes the boxes read-only so it cannot be edited.
    ''' </summary>
    Private Sub optDongle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDongle.Click
        txtLC1.Text = "MUAL"
        txtLC2.Text = "MXWF"
        txtLC3.Text = "LP0N"
        txtLC4.Text = "ABUB"

        txtLC1.ReadOnly = True
        txtLC2.ReadOnly = True
        txtLC3.ReadOnly = True
        txtLC4.ReadOnly = True
    End Sub
    ''' <summary>
    ''' Blocks closing while GetPage holds m_bOnHold.
    ''' </summary>
    Private Sub frmActivate_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If m_bOnHold Then e.Cancel = True
    End Sub
    'This code no longer used
    Private Sub lblEvaluate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        Dim fd As New frmEvaluate
        fd.ShowDialog()
        fd = Nothing
    End Sub


    ''' <summary>
    ''' Adds up a value for each character of the code: a digit counts its face value, an uppercase
    ''' letter its position from 1 to 26, and anything else 0, because InStr finds nothing. It
    ''' returns Int(Sqrt(PI × Total² × key)). For sixteen "A"s and key 1000: Total is 16, PI × 256 ×
    ''' 1000 ≈ 804247.7, the square root ≈ 896.8, giving 896.
    ''' </summary>
    Private Function GenerateActivationCode() As Integer
        Dim surrogate As Char
        Dim iPos As Integer, Total As Integer, Main As Integer
        Dim s1 As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim LicCode As String

        LicCode = txtLC1.Text & txtLC2.Text & txtLC3.Text & txtLC4.Text

        For iPos = 1 To LicCode.Length
            If IsNumeric(Mid(LicCode, iPos, 1)) Then
                Total += Val(Mid(LicCode, iPos, 1))
            Else
                Total += InStr(s1, Mid(LicCode, iPos, 1))
            End If
        Next

        ' The key comes from lblKey, set by ChangeStep when step 5 was shown; an empty label gives
        ' 0, and the result is then 0.
        Main = CInt(Val(lblKey.Text))

        Return CInt(Int(System.Math.Sqrt(Math.PI * (Total * Total) * Main)))

    End Function

    ''' <summary>
    ''' Both the major and minor parts of the version must pass, so 5.1 qualifies but 6.0 and 10.0
    ''' do not. Only controls whose immediate base type is ButtonBase, such as Button, CheckBox and
    ''' RadioButton, get the System flat style.
    ''' </summary>
    Private Sub frmActivate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'change the .flatstyle object to .system if OS is win xp or above.
        If Environment.OSVersion.Version.Major > 4 And Environment.OSVersion.Version.Minor > 0 Then
            Dim iCount As Integer
            For iCount = 0 To Me.Controls.Count - 1
                If Me.Controls(iCount).GetType.BaseType Is GetType(System.Windows.Forms.ButtonBase) Then DirectCast(Me.Controls(iCount), System.Windows.Forms.ButtonBase).FlatStyle = Windows.Forms.FlatStyle.System
                RecursivelyFormatForWinXP(Me.Controls(iCount))
            Next
        End If

        ' chkProxy is checked only when the loaded proxy info has an address or a port. Setting
        ' Checked raises chkProxy_CheckedChanged only if the value actually changes.
        If m_ProxyInfo.gAddress = "" AndAlso m_ProxyInfo.gPort = "" Then
            chkProxy.Checked = False
        Else
            chkProxy.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Applies the same direct-ButtonBase test at every depth; inside the loop the count test
    ''' always succeeds, so it recurses into every child.
    ''' </summary>
    Private Sub RecursivelyFormatForWinXP(ByVal control As Control)
        Dim iCount As Integer
        For iCount = 0 To control.Controls.Count - 1
            If control.Controls(iCount).GetType.BaseType Is GetType(System.Windows.Forms.ButtonBase) Then DirectCast(control.Controls(iCount), System.Windows.Forms.ButtonBase).FlatStyle = Windows.Forms.FlatStyle.System
            If control.Controls.Count > 0 Then
                RecursivelyFormatForWinXP(control.Controls(iCount))
            End If
        Next
    End Sub
    Private Sub frmActivate_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Invalidate()
    End Sub
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If m_bOnHold Then Exit Sub
        ' cboDevice is visible only when it has items and SelectedIndex 0 was set, so SelectedItem
        ' is present here.
        If pnlStep1.Visible AndAlso cboDevice.Visible Then sDeviceNumber = cboDevice.SelectedItem.ToString
        If CheckAbortWizard() Then
            btnNext.Text = CStr(DISPLAYTEXT.Item("Next"))
            Exit Sub
        End If
        ' The caption set by ChangeStep decides whether this click moves forward or activates.
        If btnNext.Text <> DISPLAYTEXT.Item("Finish") Then
            ChangeStep(True)
        Else
            ActivateLicense(optOnline.Checked())
        End If

    End Sub
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If m_bOnHold Then Exit Sub
        ChangeStep(False)
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If m_bOnHold Then Exit Sub
        ' Hides instead of closing, so the instance remains and m_bSuccess is not set.
        Me.Hide()
    End Sub
    Private Sub chkProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProxy.CheckedChanged
        If chkProxy.Checked = True Then
            btnProxy.Visible = True
        Else
            btnProxy.Visible = False
            ' Unchecking resets the proxy info to autodetect with no address, port or auth, then
            ' applies that mode through a new frmProxySettings instance.
            m_ProxyInfo.gAutodetect = "True"
            m_ProxyInfo.gAuth = ""
            m_ProxyInfo.gAddress = ""
            m_ProxyInfo.gPort = ""
            Dim objSettings As New frmProxySettings
            objSettings.SetProxyMode()
        End If
    End Sub
    Private Sub optOnline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOnline.CheckedChanged
        If optOnline.Checked Then
            chkProxy.Enabled = True
        Else
            chkProxy.Enabled = False
            ' Unchecking here also runs chkProxy_CheckedChanged, so switching to phone activation
            ' clears any stored proxy settings.
            chkProxy.Checked = False
            btnProxy.Visible = False
        End If
    End Sub
    Private Sub btnProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProxy.Click
        Dim frmProxy As New frmProxySettings
        ' Shown modally; GetPage reloads the settings it saves.
        frmProxy.ShowDialog()
    End Sub


    Private Sub pnlStep4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlStep4.Paint

    End Sub

    Private Sub optPhone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPhone.CheckedChanged

    End Sub

    Private Sub cboDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDevice.SelectedIndexChanged
        ' Takes the text after the last "- " and trims it, so "Receiver - 12345" gives "12345"; if
        ' there is no "- ", LastIndexOf returns -1 and the whole text is used.
        m_oSerialToActivate = Trim(cboDevice.Text.Substring(cboDevice.Text.LastIndexOf("- ") + 1))
    End Sub
End Class
