''' <summary>
''' A form for viewing and editing the proxy settings held in the shared strings of
''' VellaRiaOther.m_ProxyInfo. On load, GetSettings fills the controls from those strings. When the
''' address and port are both empty, it fills them instead from the webproxy element of settings.xml
''' under COMMONAPPDATA, copying what it reads into m_ProxyInfo. SetProxyMode turns the current
''' controls into the oProxy WebProxy, using either the typed address, port and credentials or the
''' system default proxy. The test button sends requests through that proxy. btnDone writes the
''' controls back into m_ProxyInfo, storing the credentials as one encrypted string, and then closes
''' the form.
''' </summary>
Public Class frmProxySettings

    ''' <summary>
    ''' Public, so it can be reached outside the form. SetProxyMode updates it in manual mode and
    ''' replaces it in auto mode, and TestPage routes every request through it.
    ''' </summary>
    Public oProxy As New System.Net.WebProxy
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Language.RTLAlignForm(Me)
        ' Runs after InitializeComponent, so the looked-up captions replace the designer text.
        SetFormText()

    End Sub

    'MULTILANG****************************
    Private Sub SetFormText()
        ' Each caption is looked up by key in Language.DISPLAYTEXT. The form title reuses the
        ' "Proxy-ProxySettings" key of the settings group.
        btnDone.Text = Language.DISPLAYTEXT.Item("Done")
        btnTest.Text = Language.DISPLAYTEXT.Item("Proxy-Test")
        grpAuth.Text = Language.DISPLAYTEXT.Item("Proxy-Auth")
        Label3.Text = Language.DISPLAYTEXT.Item("Proxy-Domain")
        Label2.Text = Language.DISPLAYTEXT.Item("Proxy-Pwd")
        Label1.Text = Language.DISPLAYTEXT.Item("Proxy-User")
        radManual.Text = Language.DISPLAYTEXT.Item("Proxy-Manual")
        radAuto.Text = Language.DISPLAYTEXT.Item("Proxy-Auto")
        grpSettings.Text = Language.DISPLAYTEXT.Item("Proxy-ProxySettings")
        chkAuth.Text = Language.DISPLAYTEXT.Item("Proxy-ReqAuth")
        lblPort.Text = Language.DISPLAYTEXT.Item("Proxy-Port")
        lblAddress.Text = Language.DISPLAYTEXT.Item("Proxy-Address")
        Me.Text = Language.DISPLAYTEXT.Item("Proxy-ProxySettings")
    End Sub
    'MULTILANG****************************

    Public Sub GetSettings()

        Dim XMLDoc As New System.Xml.XmlDocument
        Dim ndSettings As System.Xml.XmlElement
        Dim strConvert As String
        Dim UsrPwdDomain() As String
        ' ed is never assigned, so the handler calls below pass Nothing as their EventArgs.
        ' radAuto_CheckedChanged never reads e.
        Dim ed As System.EventArgs


        ' Both strings empty means m_ProxyInfo holds nothing yet, so the settings file is the only
        ' source. Otherwise the in-memory values are used and the file is not read.
        If VellaRiaOther.m_ProxyInfo.gAddress = "" AndAlso VellaRiaOther.m_ProxyInfo.gPort = "" Then 'First time ever. NO proxy info ANYWHERE!
            If System.IO.File.Exists(VellaRiaOther.COMMONAPPDATA & "\settings.xml") Then

                Try
                    ' With no resolver, Load resolves no external resources such as a DTD.
                    XMLDoc.XmlResolver = Nothing
                    XMLDoc.Load(VellaRiaOther.COMMONAPPDATA & "\settings.xml")
                    ' Item returns the first child element named webproxy, or Nothing when there
                    ' is none, which the next test handles.
                    ndSettings = XMLDoc.DocumentElement.Item("webproxy")

                    If Not ndSettings Is Nothing Then
                        ' The comparison is exact and case-sensitive. Any other value, including a
                        ' missing attribute (read as an empty string), takes the manual branch.
                        If ndSettings.GetAttribute("autodetect") = "True" Then

                            radAuto.Checked = True
                            radManual.Checked = False
                            VellaRiaOther.m_ProxyInfo.gAutodetect = "True"
                            ' The explicit call disables both groups and runs SetProxyMode even
                            ' when radAuto was already checked and no CheckedChanged event fired.
                            radAuto_CheckedChanged(radAuto, ed)
                        Else
                            radAuto.Checked = False
                            radManual.Checked = True
                            VellaRiaOther.m_ProxyInfo.gAutodetect = "False"
                            ' The address is the element's text and the port is an attribute. For
                            ' example, an element with port="8080" and text "proxyhost" fills the
                            ' address with "proxyhost" and the port with "8080".
                            txtAddress.Text = ndSettings.InnerText
                            VellaRiaOther.m_ProxyInfo.gAddress = ndSettings.InnerText
                            txtPort.Text = ndSettings.GetAttribute("port")
                            VellaRiaOther.m_ProxyInfo.gPort = ndSettings.GetAttribute("port")

                            If ndSettings.GetAttribute("auth") <> "" Then
                                'check for authentication...the attribute (if there) should 
                                'contain the user/pass/domain group

                                VellaRiaOther.m_ProxyInfo.gAuth = ndSettings.GetAttribute("auth")
                                ' gAuth keeps the encrypted form from the file; only the decrypted
                                ' text reaches the credential boxes.
                                strConvert = VellaRiaOther.DES.Decrypt(ndSettings.GetAttribute("auth"))
                                chkAuth.Checked = True
                                ' For example, "u||p||d" splits into three parts. A result with
                                ' fewer parts leaves the later boxes as they were.
                                UsrPwdDomain = Split(strConvert, "||") 'divvy up the credentials
                                If UsrPwdDomain.Length > 0 Then txtuser.Text = UsrPwdDomain(0)
                                If UsrPwdDomain.Length > 1 Then txtpass.Text = UsrPwdDomain(1)
                                If UsrPwdDomain.Length > 2 Then txtdomain.Text = UsrPwdDomain(2)
                            Else
                                chkAuth.Checked = False
                            End If
                        End If


                    End If

                Catch ex As Exception
                    ' Any failure while loading, parsing or decrypting is only written to the
                    ' console. Controls set before the failure keep their new values.
                    Console.WriteLine(ex.ToString)
                End Try


            End If
        ElseIf VellaRiaOther.m_ProxyInfo.gAutodetect = "True" Then
            radAuto.Checked = True
            radManual.Checked = False
            ' Same reasoning as the call in the file branch: it disables the groups and reads the
            ' system proxy.
            radAuto_CheckedChanged(radAuto, ed)
        Else
            'We may have come from first time, or this form SET the proxy info.  
            radAuto.Checked = False
            radManual.Checked = True

            ' Reached when m_ProxyInfo already has values and gAutodetect is not "True", for
            ' example after btnDone saved manual settings.
            txtAddress.Text = VellaRiaOther.m_ProxyInfo.gAddress
            txtPort.Text = VellaRiaOther.m_ProxyInfo.gPort
            If VellaRiaOther.m_ProxyInfo.gAuth <> "" Then

                strConvert = VellaRiaOther.DES.Decrypt(VellaRiaOther.m_ProxyInfo.gAuth)
                chkAuth.Checked = True
                UsrPwdDomain = Split(strConvert, "||") 'divvy up the credentials
                If UsrPwdDomain.Length > 0 Then txtuser.Text = UsrPwdDomain(0)
                If UsrPwdDomain.Length > 1 Then txtpass.Text = UsrPwdDomain(1)
                If UsrPwdDomain.Length > 2 Then txtdomain.Text = UsrPwdDomain(2)
            End If
        End If


        XMLDoc = Nothing
        ndSettings = Nothing

    End Sub

    ''' <summary>
    ''' Returns True only when a response arrives through oProxy within ms milliseconds (500 by
    ''' default) and has a stream. A null stream falls through to the function's default of False,
    ''' and any exception, including a timeout, also gives False.
    ''' </summary>
    Private Function TestPage(ByVal sAddress As String, Optional ByVal ms As Integer = 500) As Boolean

        Try
            Dim oReq As System.Net.WebRequest
            Dim oRes As System.Net.WebResponse
            oReq = System.Net.WebRequest.Create(sAddress)
            oReq.Timeout = ms
            oReq.Proxy = oProxy
            oRes = oReq.GetResponse()
            If Not oRes.GetResponseStream Is Nothing Then
                oRes.Close()
                TestPage = True
                Exit Function
            End If
            oRes.Close()

        Catch ex As Exception
            TestPage = False
        End Try
    End Function


    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click

        ' SetProxyMode returns False only when the manual address and port do not form a valid
        ' Uri, so in that case no request is sent.
        If Not SetProxyMode() Then
            Language.TPMessageBox(Language.DISPLAYTEXT.Item("Proxy-MsgTestFailed"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If


        Cursor = Cursors.WaitCursor

        Dim bSuccess As Boolean = False
        ' Makes fifteen tries, five per host in turn, each with a 2000 ms timeout, and stops at
        ' the first success. In the worst case this waits about 30 seconds on the UI thread.
        For i As Integer = 1 To 15
            If i < 6 Then
                If TestPage("http://www.vendor.example", 2000) Then
                    bSuccess = True
                End If
            End If
            If i > 5 And i < 11 Then
                If TestPage("http://www.google.com", 2000) Then
                    bSuccess = True
                End If
            End If
            If i > 10 Then
                If TestPage("http://www.msn.com", 2000) Then
                    bSuccess = True
                End If
            End If

            If bSuccess = True Then

                Cursor = Cursors.Default
                Language.TPMessageBox(Language.DISPLAYTEXT.Item("Proxy-MsgTestSuccess"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                Exit Sub
            End If
        Next

        Cursor = Cursors.Default
        Language.TPMessageBox(Language.DISPLAYTEXT.Item("Proxy-MsgTestFailed"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)


    End Sub

    ''' <summary>
    ''' Manual mode joins address, ":" and port into a Uri, for example "proxyhost" and "8080" into
    ''' "proxyhost:8080", and sets or clears the credentials on the existing oProxy. Auto mode
    ''' replaces oProxy, clears every box, then refills the address and port from the system default
    ''' proxy. It returns False only when the manual Uri cannot be built.
    ''' </summary>
    Public Function SetProxyMode() As Boolean

        If radManual.Checked Then
            'Setting manually
            Try
                Dim oUri As New Uri(txtAddress.Text & ":" & txtPort.Text)
                oProxy.Address = oUri

                If chkAuth.Checked = True Then
                    oProxy.Credentials = New System.Net.NetworkCredential(txtuser.Text, txtpass.Text, txtdomain.Text)
                Else
                    oProxy.Credentials = Nothing
                End If

            Catch ex As Exception

                Return False
            End Try

        Else

            'Proxy settings from registry key or auto detect

            oProxy = New System.Net.WebProxy
            txtAddress.Text = ""
            txtPort.Text = ""
            txtuser.Text = ""
            txtpass.Text = ""
            txtdomain.Text = ""


            ' GetProxy returns the target itself when no proxy applies. Equality therefore means a
            ' direct connection, and oProxy.Address stays Nothing.
            If System.Net.WebRequest.DefaultWebProxy.GetProxy(New Uri("http://www.vendor.example/")).AbsoluteUri = "http://www.vendor.example/" Then
                'turn proxy server off
            Else
                oProxy.Address = System.Net.WebRequest.DefaultWebProxy.GetProxy(New Uri("http://www.vendor.example"))
            End If


            If Not oProxy.Address Is Nothing Then

                Dim sProxyAddress As String = oProxy.Address.ToString
                Dim aHostAndPort(2) As String

                If sProxyAddress.LastIndexOf(":") > -1 Then
                    'Why the LastIndexOf?  Proxy addresses can look like
                    'http://203.0.113.1:8080
                    'and some like simply:
                    'http://203.0.113.1.
                    'Some stock configurations deliver the proxy address with a
                    'trailing slash, such as http://proxy.example/
                    'So on a LastIndexOf(":") another test gets called.  If the text from
                    'the LastIndexOf(":") is ":/" then just take the whole string.

                    If sProxyAddress.Substring(sProxyAddress.LastIndexOf(":"), 2) = ":/" Then
                        'stock configured proxy without a port
                        txtAddress.Text = sProxyAddress
                    Else
                        ' For an address ending in ":8080/", the text before the last colon
                        ' becomes the address.
                        aHostAndPort(0) = (sProxyAddress.Substring(0, sProxyAddress.LastIndexOf(":")))
                        ' Length - 1 - index takes everything after the last colon, here "8080/".
                        ' Replace then strips the slash, leaving "8080".
                        aHostAndPort(1) = (sProxyAddress.Substring(sProxyAddress.LastIndexOf(":") + 1, sProxyAddress.Length - 1 - sProxyAddress.LastIndexOf(":"))).Replace("/", "")

                        txtAddress.Text = aHostAndPort(0)
                        txtPort.Text = aHostAndPort(1)
                    End If

                End If


            End If



        End If

        Return True
    End Function

    ''' <summary>
    ''' Checking Auto disables both groups and refills the boxes from the system proxy. Unchecking
    ''' re-enables the settings group, and the auth group only when chkAuth is checked.
    ''' </summary>
    Private Sub radAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAuto.CheckedChanged

        If radAuto.Checked = True Then
            grpSettings.Enabled = False
            grpAuth.Enabled = False
            SetProxyMode()
        Else
            grpSettings.Enabled = True
            If chkAuth.Checked = True Then
                grpAuth.Enabled = True
            End If
        End If
    End Sub

    Private Sub chkAuth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAuth.CheckedChanged
        If chkAuth.Checked = True Then
            grpAuth.Enabled = True
        Else
            grpAuth.Enabled = False

        End If
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' Only manual mode is rebuilt here, because auto mode already refilled the boxes when
        ' radAuto became checked.
        If radManual.Checked = True Then
            SetProxyMode()
        End If

        If radAuto.Checked = True Then
            VellaRiaOther.m_ProxyInfo.gAutodetect = "True"
        Else
            VellaRiaOther.m_ProxyInfo.gAutodetect = "False"
        End If

        ' In auto mode these are the values SetProxyMode read from the system proxy, and they may
        ' be empty.
        VellaRiaOther.m_ProxyInfo.gAddress = txtAddress.Text
        VellaRiaOther.m_ProxyInfo.gPort = txtPort.Text

        If chkAuth.Checked Then

            ' If all three boxes are empty, no credentials are stored even when chkAuth is
            ' checked, so GetSettings later finds no gAuth to decrypt.
            If txtuser.Text = "" AndAlso txtpass.Text = "" AndAlso txtdomain.Text = "" Then

                VellaRiaOther.m_ProxyInfo.gAuth = ""
            Else

                ' The fields are joined with "||", the same separator GetSettings splits on. A
                ' field that itself contains "||" would shift the later fields when read back.
                VellaRiaOther.m_ProxyInfo.gAuth = VellaRiaOther.DES.Encrypt(txtuser.Text & "||" & txtpass.Text & "||" & txtdomain.Text)

            End If
        Else

            VellaRiaOther.m_ProxyInfo.gAuth = ""
        End If

        Close()
    End Sub

    ''' <summary>
    ''' A mouse press on either radio button first checks radManual and unchecks radAuto.
    ''' </summary>
    Private Sub _MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radAuto.MouseDown, radManual.MouseDown

        radManual.Checked = True
        radAuto.Checked = False

    End Sub

    Private Sub frmProxySettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs on Load, after the constructor has already set the captions.
        GetSettings()

    End Sub

    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        ' Only digits and control keys such as Backspace get through. This handler does not filter
        ' pasted text.
        If Not (Char.IsControl(e.KeyChar) Or Char.IsDigit(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub
End Class
