Imports System.Net

Namespace TurningPoint
Public Class frmProxySettings

    ''' <summary>
    ''' Proxy built by SetProxyMode and used by TestPage; btnTest_Click sets it to Nothing after
    ''' each test, and SetProxyMode creates a new one when it finds Nothing.
    ''' </summary>
    Public oProxy As New Net.WebProxy
    Private APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
    'Encryption Key
    Private ReadOnly bKey() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}
    'Encryption IV
    Private ReadOnly bIV() As Byte = {8, 7, 6, 5, 4, 3, 2, 1}
    ''' <summary>
    ''' Encrypts and decrypts the stored proxy credentials using the key and IV above;
    ''' DisplayProxySettings and btnDone_Click must share it so saved values can be read back.
    ''' </summary>
    Private DES As New DESEncryption(bKey, bIV)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RTLAlignForm(Me)
        SetFormText()
    End Sub


    ''' <summary>
    ''' Replaces every caption with the localized text looked up by key, so the designer captions
    ''' are never shown.
    ''' </summary>
    Private Sub SetFormText()
        btnDone.Text = DISPLAYTEXT("Done")
        btnTest.Text = DISPLAYTEXT("Proxy-Test")
        grpAuth.Text = DISPLAYTEXT("Proxy-Auth")
        Label3.Text = DISPLAYTEXT("Proxy-Domain")
        Label2.Text = DISPLAYTEXT("Proxy-Pwd")
        Label1.Text = DISPLAYTEXT("Proxy-User")
        radManual.Text = DISPLAYTEXT("Proxy-Manual")
        radAuto.Text = DISPLAYTEXT("Proxy-Auto")
        grpSettings.Text = DISPLAYTEXT("Proxy-ProxySettings")
        chkAuth.Text = DISPLAYTEXT("Proxy-ReqAuth")
        lblPort.Text = DISPLAYTEXT("Proxy-Port")
        lblAddress.Text = DISPLAYTEXT("Proxy-Address")
        Me.Text = DISPLAYTEXT("Proxy-ProxySettings")
    End Sub

    ''' <summary>
    ''' Fills the controls from the stored proxy settings; it runs from the Load handler, before the
    ''' user can press Test or Done.
    ''' </summary>
    Public Sub DisplayProxySettings()

        ' Autodetect is stored as the string "True" or "False" by btnDone_Click, so only the exact
        ' text "True" selects automatic mode.
        If m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAutodetect = "True" Then
            radAuto.Checked = True
            radManual.Checked = False
            ' Called directly because setting Checked to a value it already has raises no
            ' CheckedChanged event, yet the groups still need disabling and the detected proxy
            ' still needs filling in.
            radAuto_CheckedChanged(radAuto, Nothing)
        Else
            radAuto.Checked = False
            radManual.Checked = True

            txtAddress.Text = m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAddress
            txtPort.Text = m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gPort

            'Decyrpt pass and populate textbox
            If m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAuth <> "" Then
                Dim passwordDecrypt As String
                ' The stored value decrypts to user, password and domain joined by "||", as
                ' written in btnDone_Click.
                passwordDecrypt = DES.Decrypt(m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAuth)

                chkAuth.Checked = True

                Dim sTmp() As String

                ' Missing trailing parts leave their textboxes as they are; for example
                ' "bob||secret" fills user and password but not domain.
                sTmp = Split(passwordDecrypt, "||")
                If sTmp.Length > 0 Then txtuser.Text = sTmp(0)
                If sTmp.Length > 1 Then txtpass.Text = sTmp(1)
                If sTmp.Length > 2 Then txtdomain.Text = sTmp(2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True if a response with a stream arrives through oProxy within ms milliseconds, and
    ''' False on any exception, including a timeout.
    ''' </summary>
    Private Function TestPage(ByVal sAddress As String, Optional ByVal ms As Integer = 500) As Boolean

        Dim webRquest As System.Net.WebRequest
        Dim webResponse As System.Net.WebResponse
        Try
            webRquest = System.Net.WebRequest.Create(sAddress)
            webRquest.Timeout = ms
            webRquest.Proxy = Me.oProxy

            ' Lets the form process pending UI messages before the synchronous GetResponse call
            ' blocks.
            System.Windows.Forms.Application.DoEvents()

            webResponse = webRquest.GetResponse

            If Not webResponse.GetResponseStream() Is Nothing Then
                webResponse.Close()
                webResponse = Nothing
                System.GC.Collect()
                Return True
            End If
            webResponse.Close()
        Catch ex As Exception
            If Not webResponse Is Nothing Then
                webResponse.Close()
            End If
            webResponse = Nothing
            System.GC.Collect()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the proxy from the current fields and tries to reach a test page through it,
    ''' reporting success or failure in a message box.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click

        ' A False result means the manual address or port could not form a valid Uri, so no
        ' request is attempted.
        If SetProxyMode() = False Then
            TPMessageBox(DISPLAYTEXT("Proxy-MsgTestFailed"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Dim bTest As Boolean = False

        Dim i As Integer
        For i = 1 To 2
            If i < 3 Then
                If TestPage("http://www.pollservice.example", 2000) Then
                    bTest = True
                End If
            End If

            If i > 2 And i < 5 Then
                If TestPage("http://www.google.com", 2000) Then
                    bTest = True
                End If
            End If

            If i > 4 Then
                If TestPage("http://www.msn.com", 2000) Then
                    bTest = True
                End If
            End If

            ' Stops at the first successful page, so later attempts are skipped once one succeeds.
            If bTest Then
                Me.Cursor = Cursors.Default
                TPMessageBox(DISPLAYTEXT("Proxy-MsgTestSuccess"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                oProxy = Nothing
                System.GC.Collect()
                Exit Sub
            End If
        Next

        Me.Cursor = Cursors.Default
        TPMessageBox(DISPLAYTEXT("Proxy-MsgTestFailed"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        oProxy = Nothing
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Applies the chosen mode to oProxy and returns False only when manual settings throw, for
    ''' example when the address and port don't form a valid Uri.
    ''' </summary>
    Public Function SetProxyMode() As Boolean
        'Set up proxy settings
        If radManual.Checked Then
            Try
                If oProxy Is Nothing Then oProxy = New Net.WebProxy

                Dim urlAddress As System.Uri
                Dim tempaddress, tmppath As String
                tempaddress = Trim(txtAddress.Text)

                If Not tempaddress.StartsWith("http://") AndAlso Not tempaddress.StartsWith("https://") Then

                    txtAddress.Text = "http://" + tempaddress
                    tempaddress = Trim(txtAddress.Text)
                End If

                If txtPort.Text = "" Then
                    txtPort.Text = "80"
                Else
                    If Not IsNumeric(txtPort.Text) Then
                        txtPort.Text = "80"
                    End If
                End If

                tmppath = tempaddress + ":" + Me.txtPort.Text
                urlAddress = New Uri(tmppath)

                oProxy.Address = urlAddress
                oProxy.Credentials = Nothing
                oProxy.BypassProxyOnLocal = True

                ' Exit Try skips the next step, so the explicit credentials are not replaced by
                ' the default ones.
                If Me.chkAuth.Checked = True Then
                    oProxy.Credentials = New NetworkCredential(Me.txtuser.Text, Me.txtpass.Text, Me.txtdomain.Text)
                    Exit Try
                End If

                oProxy.UseDefaultCredentials = True
            Catch ex As Exception
                Return False

            End Try
        Else
            ' In automatic mode the manual fields are cleared and then refilled only from what the
            ' system proxy reports.
            If oProxy Is Nothing Then oProxy = New Net.WebProxy
            oProxy.Credentials = Nothing

            txtAddress.Text = ""
            txtPort.Text = ""
            txtuser.Text = ""
            txtpass.Text = ""
            txtdomain.Text = ""

            ' GetProxy returns the destination itself when no proxy applies, so a different Uri
            ' means a system proxy is set.
            If WebRequest.DefaultWebProxy.GetProxy(New System.Uri("http://www.alvatra.com/")).AbsoluteUri _
            <> "http://www.alvatra.com/" Then

                oProxy.Address = WebRequest.DefaultWebProxy.GetProxy(New System.Uri("http://www.alvatra.com"))
            End If

            If oProxy.Address Is Nothing = False Then
                Dim tmpaddy As String = oProxy.Address.ToString
                Dim tmp(2) As String

                If tmpaddy.LastIndexOf(":") > -1 Then
                    If tmpaddy.Substring(tmpaddy.LastIndexOf(":"), 2) = ":/" Then

                        txtAddress.Text = tmpaddy

                    Else
                        tmp(0) = tmpaddy.Substring(0, tmpaddy.LastIndexOf(":"))
                        tmp(1) = tmpaddy.Substring(tmpaddy.LastIndexOf(":") + 1, tmpaddy.Length - 1 - tmpaddy.LastIndexOf(":")).Replace("/", "")

                        txtAddress.Text = tmp(0)
                        txtPort.Text = tmp(1)
                    End If
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Automatic mode locks both groups and refreshes the detected proxy; manual mode re-enables
    ''' the authentication group only when authentication is checked.
    ''' </summary>
    Private Sub radAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAuto.CheckedChanged

        If radAuto.Checked Then
            grpSettings.Enabled = False
            grpAuth.Enabled = False
            SetProxyMode()
        Else
            grpSettings.Enabled = True
            If Me.chkAuth.Checked Then
                grpAuth.Enabled = True
            End If
        End If
    End Sub

    Private Sub chkAuth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAuth.CheckedChanged
        If chkAuth.Checked Then
            grpAuth.Enabled = True
        Else
            grpAuth.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Saves the settings only after a manual configuration passes SetProxyMode; a failure keeps
    ''' the form open without saving anything.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        'Determine which options the user chose and store them in the settings

        If radManual.Checked Then
            If SetProxyMode() = False Then
                TPMessageBox(DISPLAYTEXT("Proxy-MsgTestFailed"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

        ' Written as the strings DisplayProxySettings compares against.
        If radAuto.Checked Then
            m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAutodetect = "True"
        Else
            m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAutodetect = "False"
        End If

        m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAddress = txtAddress.Text
        m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gPort = txtPort.Text

        'Encrypt and save password
        If chkAuth.Checked = True Then
            ' Authentication checked with all three fields empty is stored as no authentication,
            ' so the next load leaves the box unchecked.
            If txtuser.Text = "" AndAlso txtpass.Text = "" AndAlso txtdomain.Text = "" Then
                m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAuth = ""
            Else
                ' The "||" separator must match the Split in DisplayProxySettings, so a user name
                ' containing "||" would shift the fields when read back.
                m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAuth = _
                DES.Encrypt(txtuser.Text & "||" & txtpass.Text & "||" & txtdomain.Text)
            End If
        Else
            m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gAuth = ""

        End If

        Me.Close()

    End Sub

    Private Sub _MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radManual.MouseDown, radAuto.MouseDown
        radManual.Checked = True
        radAuto.Checked = False
    End Sub

    Private Sub frmProxySettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DisplayProxySettings()
    End Sub

    ''' <summary>
    ''' Discards any typed character that is neither a digit nor a control key such as Backspace,
    ''' keeping the port numeric while typing.
    ''' </summary>
    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        If Char.IsControl(e.KeyChar) = False And Char.IsDigit(e.KeyChar) = False Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
End Class
End Namespace
