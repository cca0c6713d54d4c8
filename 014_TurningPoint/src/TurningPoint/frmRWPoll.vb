' Drives the sign-in form for a web polling host through three panels that replace one another: a
' login panel, an agreement panel and a welcome panel with live session statistics. Logging in
' builds a new WebPadHost and publishes it to the shared m_oResponseDevices only on success. Then
' either the agreement panel waits for acceptance or, for a user already in the stored AgreedUsers
' list, the session starts at once. Starting a session shows the welcome panel, generates a
' session ID and saves the remembered settings. Most option controls write their choice into
' m_oRDSettings and persist it through UpdateRDSettings.
Option Explicit On

Imports System.Windows.Forms
Imports System.Xml

Imports TurningPoint.WebPadHost

Namespace TurningPoint
''' <summary>
''' At most one of pnlLogin, pnlAgreement and pnlWelcome is shown at a time, and the Activated
''' handler reads which one is visible to decide what to redraw.
''' </summary>
Public Class frmRWPoll

    ''' <summary>
    ''' The form's own host reference. It is reloaded from m_oResponseDevices on every activation
    ''' and replaced by a fresh instance on each login attempt, so it can briefly differ from the
    ''' shared one after a failed login.
    ''' </summary>
    Dim oWebPadHost As WebPadHost
    Dim APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Example Software\TurningPoint"

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' SetFormText must run before GetProxySettings. It fills the labels and restores saved
        ' credentials, and GetProxySettings then only syncs the proxy checkbox.
        Language.RTLAlignForm(Me)
        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
        ' If the saved proxy flag is True, checking the box here raises chkProxy_CheckedChanged,
        ' which writes the same value back and calls UpdateRDSettings.
        GetProxySettings()
    End Sub

    ' Centralize all displaytext strings to SetFormText
#Region "SetFormText"
    Private Sub SetFormText()
        'Form 
        Me.Text = "TurningPoint - ResponseWare"
        ' Labels
        Me.lblTitle.Text = "ResponseWare"
        ' Static captions come from DISPLAYTEXT. The value labels filled further down start at
        ' zero or empty until a session supplies real figures.
        Me.lblURLData.Text = DISPLAYTEXT("RWW-URL")
        Me.lblUserName.Text = DISPLAYTEXT("RWW-Username")
        Me.lblPassword.Text = DISPLAYTEXT("RWW-Password")
        'Buttons
        Me.btnChangeURL.Text = DISPLAYTEXT("RWW-Change")
        Me.btnLogin.Text = DISPLAYTEXT("RWW-Login")
        Me.btnLogout.Text = DISPLAYTEXT("RWW-Logout")

        Me.btnClose.Text = DISPLAYTEXT("RWW-Close")
        Me.btnGenerateID.Text = DISPLAYTEXT("RWW-Generate")
        'Labels
        Me.lblWelcome.Text = DISPLAYTEXT("RWW-Welcome")
        Me.lblSessionIDData.Text = DISPLAYTEXT("RWW-SessionID")
        Me.lblCurConnectData.Text = DISPLAYTEXT("RWW-CurConnect")
        ' Check Boxes
        Me.chkRememberMe.Text = DISPLAYTEXT("RWW-RememberMe")

        Me.lblAvgRespTimeData.Text = DISPLAYTEXT("RWW-AvgRespTime")
        Me.lblErrorRateData.Text = DISPLAYTEXT("RWW-ErrorRate")

        Me.lblEventCode.Text = DISPLAYTEXT("RWW-EventCode")
        Me.lblOptional.Text = "(" & DISPLAYTEXT("RWW-Optional") & ")"
        ' The same two-line tooltip is attached to both the event code box and its label, so
        ' hovering either shows it.
        Me.toolTips.SetToolTip(Me.txtEventCode, DISPLAYTEXT("RWW-EventCode-tt-1") & vbCrLf & DISPLAYTEXT("RWW-EventCode-tt-2"))
        Me.toolTips.SetToolTip(Me.lblEventCode, DISPLAYTEXT("RWW-EventCode-tt-1") & vbCrLf & DISPLAYTEXT("RWW-EventCode-tt-2"))

        'Reservation scheme
        Me.btnAccept.Text = DISPLAYTEXT("RWW-Accept")
        Me.btnDecline.Text = DISPLAYTEXT("RWW-Decline")
        Me.btnTerms.Text = DISPLAYTEXT("RWW-Terms")
        Me.btnPrivacy.Text = DISPLAYTEXT("RWW-Privacy")
        Me.chkAgree.Text = DISPLAYTEXT("RWW-Agree")
        Me.lblDescription.Text = DISPLAYTEXT("RWW-Description")

        'Login boxes

        Me.gbLogin.Text = DISPLAYTEXT("RWW-Login")
        Me.gbOptions.Text = DISPLAYTEXT("RWW-PartOpts")
        Me.optForceLogin.Text = DISPLAYTEXT("RWW-ForceLogin")
        Me.optAllowGuests.Text = DISPLAYTEXT("RWW-AllowGuests")
        Me.lblRequireLoginDesc.Text = DISPLAYTEXT("RWW-ForceLoginDescr")
        Me.lblGuestDesc.Text = DISPLAYTEXT("RWW-AllowGuestsDescr")

        'Welcome boxes
        Me.lblBasicModeData.Text = DISPLAYTEXT("RWW-LowBandwidthEnabled")

        Me.gbReservedSession.Text = DISPLAYTEXT("RWW-ReservedSessionID")

        'proxy
        Me.chkProxy.Text = DISPLAYTEXT("Activate-UseProxy")
        Me.btnProxy.Text = DISPLAYTEXT("Activate-Settings")

        Me.lblBasicMode.Text = DISPLAYTEXT("False")
        Me.lblSessionID.Text = ""
        Me.lblCurConnect.Text = "0"
        Me.lblAvgRespTime.Text = "0 ms"
        Me.lblErrorRate.Text = "0%"
        Me.ssRWSite.TestSignal = 0

        ' The saved URL goes into both the label and the text box. CheckEnableLogin then sees a
        ' URL in whichever of the two is visible.
        Me.lblURL.Text = m_oResponseDevices.m_oRDSettings.WebPadURL.ToString
        Me.txtURL.Text = Me.lblURL.Text
        Me.lblName.Text = ""

        ' A non-empty saved username counts as proof that "remember me" was on last time. The
        ' password, guest option and event code are restored only in that case.
        If m_oResponseDevices.m_oRDSettings.WebPadUsername <> "" Then
            Me.txtUserName.Text = m_oResponseDevices.m_oRDSettings.WebPadUsername
            Me.txtPassword.Text = m_oResponseDevices.m_oRDSettings.WebPadPassword
            Me.optForceLogin.Checked = m_oResponseDevices.m_oRDSettings.DontAllowGuests
            Me.txtEventCode.Text = m_oResponseDevices.m_oRDSettings.WebPadSessionName
            Me.chkRememberMe.Checked = True
        Else
            Me.txtUserName.Text = ""
            Me.txtPassword.Text = ""
            Me.optForceLogin.Checked = False
            Me.chkRememberMe.Checked = False
        End If

    End Sub
#End Region

    Private Sub btnChangeURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeURL.Click
        ' Passing the label's current visibility makes the button toggle: a visible label switches
        ' to editing, and a visible text box commits its text back to the label.
        ToggleURLLabel(Me.lblURL.Visible)
    End Sub

#Region "Get Proxy Information"
    Public Sub GetProxySettings()
        Dim doc As XmlDocument = New XmlDocument
        Dim oNode As XmlElement = Nothing

        ' Only the proxy checkbox is synced here. The proxy details themselves are edited in
        ' frmProxySettings through btnProxy.
        If m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gUseProxy Then
            Me.chkProxy.Checked = True
        Else
            Me.chkProxy.Checked = False
        End If

        ' The settings button is usable only while proxy use is on, matching
        ' chkProxy_CheckedChanged.
        Me.btnProxy.Enabled = Me.chkProxy.Checked

        doc = Nothing : oNode = Nothing
    End Sub
#End Region


    ''' <summary>
    ''' bIsLabel is True when the label is currently shown. The URL is copied in the direction of
    ''' the control being switched to, so both controls end up holding the same text.
    ''' </summary>
    Private Sub ToggleURLLabel(ByVal bIsLabel As Boolean)
        If bIsLabel Then
            Me.txtURL.Text = lblURL.Text
            Me.txtURL.Visible = True
            Me.lblURL.Visible = False
            Me.txtURL.Focus()
        Else
            Me.lblURL.Text = Me.txtURL.Text
            Me.lblURL.Visible = True
            Me.txtURL.Visible = False
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        'If the user doesn't want us to remember him, clear the login credentials
        If Me.chkRememberMe.Checked = False Then
            m_oResponseDevices.m_oRDSettings.WebPadUsername = ""
            m_oResponseDevices.m_oRDSettings.WebPadPassword = ""
            m_oResponseDevices.m_oRDSettings.WebPadSessionName = ""
        End If

        If oWebPadHost IsNot Nothing Then
            ' Logout is called only for a host that is not connected, so a connected session is
            ' not ended by closing the form.
            If Not oWebPadHost.IsConnected Then
                oWebPadHost.Logout()
            End If
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Despite its name, this switches to the welcome panel. It requires oWebPadHost to be set,
    ''' because the name and session ID are read from it.
    ''' </summary>
    Private Sub ShowLogin()
        ' Committing the text box into the label first means the URL saved below is the one the
        ' user last edited.
        ToggleURLLabel(False)
        ' Statistics are reset only when coming from another panel. A redisplay of an already
        ' visible welcome panel keeps the current figures.
        If Me.pnlWelcome.Visible = False Then
            Me.lblBasicMode.Text = m_oResponseDevices.m_oWebPadHost.SessionFlags(eSessionFlags.BasicMode)
            Me.lblSessionID.Text = ""
            Me.lblCurConnect.Text = "0"
            Me.lblAvgRespTime.Text = "0 ms"
            Me.lblErrorRate.Text = "0%"
            Me.ssRWSite.TestSignal = 0
        End If
        m_oResponseDevices.m_oRDSettings.WebPadURL = Me.lblURL.Text

        ' The URL is persisted before InitializeWebPadHost so that the shared object is set up
        ' with the address just used.
        m_oResponseDevices.UpdateRDSettings()

        m_oResponseDevices.InitializeWebPadHost()

        Me.pnlLogin.Visible = False
        Me.btnLogin.Visible = False

        Me.pnlWelcome.Visible = True

        Me.lblName.Text = oWebPadHost.FirstName() + " " + oWebPadHost.LastName()

        ' A host that is logged in but has no session yet shows the localized "None" until
        ' btnGenerateID_Click fills in an ID.
        If oWebPadHost.IsConnected Then
            Me.lblSessionID.Text = oWebPadHost.SessionID
            Me.ssRWSite.SetSignal(oWebPadHost.OverallCommunicationCondition)
        Else
            Me.lblSessionID.Text = DISPLAYTEXT("None")
        End If
    End Sub

    Private Sub frmRWPoll_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Reloading from the shared object picks up any host that another part of the program
        ' created or replaced while the form was inactive.
        oWebPadHost = m_oResponseDevices.m_oWebPadHost

        'Don't muck with the display if the reservation scheme is up if the user deactivated and then reactivated the app
        If pnlAgreement.Visible = True Then
            Return
        End If

        lblEventCode.Visible = True
        txtEventCode.Visible = True
        lblOptional.Visible = True

        ' Without a connected host the login panel is shown. Otherwise control goes straight to
        ' the welcome panel with the existing session.
        If oWebPadHost Is Nothing OrElse oWebPadHost.IsConnected = False Then
            Me.pnlWelcome.Visible = False
            Me.pnlLogin.Visible = True
            Me.btnLogin.Visible = True
            ' Setting Checked from code does not raise the options' Click handlers, so this
            ' restores the saved choice without saving it again. Any other GuestAccounts value
            ' leaves both options as they were.
            If m_oResponseDevices.m_oRDSettings.GuestAccounts = ResponseDevices.GuestAccountType.AllowGuests Then
                'allow guests
                optAllowGuests.Checked = True
            ElseIf m_oResponseDevices.m_oRDSettings.GuestAccounts = ResponseDevices.GuestAccountType.DoNotAllowGuests Then
                'require login
                optForceLogin.Checked = True
            End If
            CheckEnableLogin()
        Else
            ShowLogin()
        End If
    End Sub

    ''' <summary>
    ''' The button is enabled only when all three hold: a URL in the visible URL control, a
    ''' non-empty username and password, and one participant option chosen. For example, a URL and
    ''' username with an empty password disables it, and lblError is cleared if an option is
    ''' selected.
    ''' </summary>
    Private Sub CheckEnableLogin()
        Dim bEnabled As Boolean = True

        If txtURL.Visible Then
            If txtURL.Text = "" Then
                bEnabled = False
            End If
        Else
            If lblURL.Text = "" Then
                bEnabled = False
            End If
        End If

        If txtUserName.Text = "" OrElse txtPassword.Text = "" Then
            bEnabled = False
        End If

        If optAllowGuests.Checked = False AndAlso Me.optForceLogin.Checked = False Then
            bEnabled = False
            Me.lblError.Text = DISPLAYTEXT("RWW-SelectPartOpt")
        Else
            Me.lblError.Text = ""
        End If

        btnLogin.Enabled = bEnabled
    End Sub


    ''' <summary>
    ''' Server codes are compared after UCase, so case does not matter. Any unlisted code, including
    ''' the literal "Unknown Error" passed by btnGenerateID_Click, maps to the generic message.
    ''' </summary>
    Private Function LookupError(ByVal sError As String) As String
        Select Case UCase(sError)
            Case "ERR_EV_REQ"
                Return DISPLAYTEXT("RWW-EventRequired")
            Case "ERR_EV_END"
                Return DISPLAYTEXT("RWW-EventOver")
            Case "ERR_EV_NOSTART"
                Return DISPLAYTEXT("RWW-EventNotStarted")
            Case "ERR_EV_INVALID"
                Return DISPLAYTEXT("RWW-EventInvalid")
            Case "ERR_EV_NOTIME"
                Return DISPLAYTEXT("RWW-EventUnlicensed")
            Case "ERR_LOGIN_INVALID"
                Return DISPLAYTEXT("RWW-LoginInvalid")
            Case "ERR_LOGIN_DISABLED"
                Return DISPLAYTEXT("RWW-LoginDisabled")
            Case "ERR_LOGIN_NOHOST"
                Return DISPLAYTEXT("RWW-LoginNoHost")
            Case "ERR_ACCOUNT_DISABLED"
                Return DISPLAYTEXT("RWW-AccountDisabled")
            Case "ERR_ACCOUNT_NOLICENSE"
                Return DISPLAYTEXT("RWW-AccountNotLicensed")
            Case "ERROR_COMM"
                Return DISPLAYTEXT("RWW-CommFailure")
            Case Else
                Return DISPLAYTEXT("RWW-UnknownError")
        End Select
    End Function

    Private Sub Login()
        ' A blank or all-space event code is sent as Nothing rather than as an empty string.
        Dim scode As String = Trim(txtEventCode.Text)
        Dim sErrorCode As String

        ' The host is built from txtURL.Text whether or not the text box is visible.
        ' ToggleURLLabel keeps it equal to the label.
        oWebPadHost = New WebPadHost(txtURL.Text, "")
        ' The must-login flag has to be set before Login so that the sign-in carries the chosen
        ' participant option.
        oWebPadHost.set_SessionFlags(eSessionFlags.MustLogin, Me.optForceLogin.Checked)
        If scode <> "" Then
            sErrorCode = oWebPadHost.Login(txtUserName.Text, txtPassword.Text, scode)
        Else
            sErrorCode = oWebPadHost.Login(txtUserName.Text, txtPassword.Text, Nothing)
        End If

        ' Only the exact string "Success" counts. On failure the login panel stays up, and the
        ' shared m_oResponseDevices host is not replaced.
        If sErrorCode <> "Success" Then
            MessageBox.Show(LookupError(sErrorCode), "TurningPoint")
            Return
        End If

        Me.lblError.Text = ""

        ' The host is published to the rest of the program only after a successful login.
        m_oResponseDevices.m_oWebPadHost = oWebPadHost

        Me.pnlLogin.Visible = False
        Me.btnLogin.Visible = False
        ' The agreement panel is shown first, and StartSession hides it again at once for a
        ' returning user.
        Me.pnlAgreement.Visible = True

        'Check if they've already accepted the agreement before.
        If HasAgreed() Then
            StartSession()
        End If

    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        ' Trimmed values are written back to the text boxes. The name stored by Agreed and
        ' compared by HasAgreed is therefore the trimmed one.
        Me.txtUserName.Text = Trim(txtUserName.Text)
        Me.txtPassword.Text = Trim(txtPassword.Text)

        ' The URL format is checked before any network login is tried.
        If Not WebPadHost.IsValidURL(Me.txtURL.Text) Then
            MessageBox.Show(DISPLAYTEXT("WebPadHost-BadURL"), "TurningPoint")
        Else
            Me.Login()
        End If
    End Sub

    Private Sub btnGenerateID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateID.Click
        ' The button stays disabled for the whole call and is re-enabled on both the success and
        ' failure paths.
        Me.btnGenerateID.Enabled = False

        ' An existing session is disconnected and its statistics are zeroed before a new one is
        ' generated.
        If oWebPadHost.IsConnected Then
            oWebPadHost.Disconnect()
            Me.lblSessionID.Text = DISPLAYTEXT("None")
            Me.lblSessionID.Text = ""
            Me.lblCurConnect.Text = "0"
            Me.lblAvgRespTime.Text = "0 ms"
            Me.lblErrorRate.Text = "0%"
            Me.ssRWSite.TestSignal = 0
        End If

        ' The flag is applied again because the participant option may have changed since login.
        oWebPadHost.set_SessionFlags(eSessionFlags.MustLogin, Me.optForceLogin.Checked)

        If oWebPadHost.GenerateSession() Then
            m_oResponseDevices.m_oWebPadHost = oWebPadHost
            ' The participant list is uploaded only after the shared host points at the new
            ' session.
            m_oResponseDevices.UploadParticipantList()

            Me.lblSessionID.Text = oWebPadHost.SessionID()

            ' Polling that was already open is restarted so that it runs against the new session.
            If m_oResponseDevices.PollingOpen Then
                m_oResponseDevices.StartPolling_RWW()
            End If
            If ControlModule.m_oShowbar IsNot Nothing AndAlso ControlModule.m_oShowbar.m_ofrmLoginInfo IsNot Nothing Then
                If ControlModule.m_oShowbar.m_ofrmLoginInfo.Visible Then
                    ControlModule.m_oShowbar.ShowLoginInfo()
                End If
            End If
        Else
            ' On failure, logging out returns to the login panel, and the generic error text is
            ' then shown in lblError.
            btnLogout_Click(Nothing, Nothing)
            Me.lblError.Visible = True
            Me.lblError.Text = LookupError("Unknown Error")
        End If

        Me.btnGenerateID.Enabled = True
    End Sub

    Private Sub btnLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogout.Click
        ' Calls oWebPadHost without a null check, so it relies on a host having been set by
        ' activation or login.
        oWebPadHost.Logout()
        Me.pnlWelcome.Visible = False
        Me.pnlLogin.Visible = True
        Me.btnLogin.Visible = True
        If ControlModule.m_oShowbar IsNot Nothing AndAlso ControlModule.m_oShowbar.m_ofrmLoginInfo IsNot Nothing AndAlso ControlModule.m_oShowbar.m_ofrmLoginInfo.Visible Then
            ControlModule.m_oShowbar.ShowLoginInfo()
        End If

        'Don't check to allow guests unless the host has selected that option
        If m_oResponseDevices.m_oRDSettings.GuestAccounts = ResponseDevices.GuestAccountType.AllowGuests Then
            'allow guests
            Me.lblError.Visible = False
            optAllowGuests.Checked = True
            Me.optForceLogin.Checked = False
        ElseIf m_oResponseDevices.m_oRDSettings.GuestAccounts = ResponseDevices.GuestAccountType.DoNotAllowGuests Then
            'require login
            Me.lblError.Visible = False
            optAllowGuests.Checked = False
            Me.optForceLogin.Checked = True
        Else
            Me.lblError.Visible = True
            optAllowGuests.Checked = False
            optForceLogin.Checked = False
        End If
        ' This repeats CheckEnableLogin's rule, except that the URL check fails only when both the
        ' text box and the label are empty.
        If txtUserName.Text <> "" AndAlso txtPassword.Text <> "" Then
            If optAllowGuests.Checked OrElse Me.optForceLogin.Checked Then
                If txtURL.Text = "" AndAlso lblURL.Text = "" Then
                    Me.btnLogin.Enabled = False
                Else
                    Me.btnLogin.Enabled = True
                End If
            Else
                Me.btnLogin.Enabled = False
            End If
        Else
            Me.btnLogin.Enabled = False
        End If
    End Sub

    Private Sub tmrUpdateSignalStrength_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdateSignalStrength.Tick
        If oWebPadHost Is Nothing Then
            Return
        End If
        ' Figures are refreshed only while connected, so a disconnected host leaves the last
        ' displayed values.
        If oWebPadHost.IsConnected Then
            Me.ssRWSite.SetSignal(oWebPadHost.OverallCommunicationCondition())

            ' CInt rounds the average to whole milliseconds, for example 12.6 becomes 13 ms.
            Me.lblAvgRespTime.Text = CInt(oWebPadHost.AverageResponseTime()) & " ms"
            ' The error rate is errors divided by reads, as a percentage with two decimals. For
            ' example, 3 errors in 200 reads gives 1.50%.
            Me.lblErrorRate.Text = FormatNumber((oWebPadHost.ReadErrors / oWebPadHost.ReadCount * 100), 2) & "%"

            Me.lblCurConnect.Text = CStr(oWebPadHost.CurrentConnections())
        End If

    End Sub

    Private Sub btnDecline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecline.Click
        ' Declining ends the login and returns to the login panel without recording the user, so
        ' the agreement is asked for again next time.
        If oWebPadHost IsNot Nothing Then
            oWebPadHost.Logout()
        End If
        Me.pnlAgreement.Visible = False
        Me.pnlLogin.Visible = True
        Me.btnLogin.Visible = True
        If ControlModule.m_oShowbar IsNot Nothing AndAlso ControlModule.m_oShowbar.m_ofrmLoginInfo IsNot Nothing AndAlso ControlModule.m_oShowbar.m_ofrmLoginInfo.Visible Then
            ControlModule.m_oShowbar.ShowLoginInfo()
        End If
    End Sub

    'Called when the user presses the accept button on the reservation scheme.
    'Keep track of agreed users so their login info can be remembered.
    'Keep track of 10 most recent agreed users.
    Private Sub Agreed()
        ' AgreedUsers always starts with ";", so splitting it gives an empty first element plus
        ' one per name. For example, ";a;…;j" (ten names) splits into 11 elements. That exceeds
        ' 10, so elements 2 to 10 (b to j) are kept and the new name is appended, which keeps the
        ' list at ten names.
        If Split(m_oResponseDevices.m_oRDSettings.AgreedUsers, ";").Length > 10 Then
            Dim new_string As String = ""
            Dim arr() As String
            arr = Split(m_oResponseDevices.m_oRDSettings.AgreedUsers, ";")
            For i As Integer = arr.Length - 9 To arr.Length - 1
                new_string = new_string & ";" & arr(i)
            Next
            m_oResponseDevices.m_oRDSettings.AgreedUsers = new_string & ";" & Me.txtUserName.Text
        Else
            ' While the list is short, the new name is simply appended after a separator.
            m_oResponseDevices.m_oRDSettings.AgreedUsers &= ";" & Me.txtUserName.Text
        End If

    End Sub

    'Check if the current user has already agreed before
    Private Function HasAgreed() As Boolean
        ' Matches whole names in the list.
        Return Array.IndexOf(Split(m_oResponseDevices.m_oRDSettings.AgreedUsers, ";"), Me.txtUserName.Text) >= 0
    End Function

    'Reset the display, generate a session ID, and save the defaults
    Private Sub StartSession()
        ' The agreement panel is hidden before ShowLogin so that a later activation does not treat
        ' the agreement as still pending.
        pnlAgreement.Visible = False
        ShowLogin()
        Me.lblError.Text = ""
        ' A session ID is generated right after the welcome panel appears, replacing the "None"
        ' that ShowLogin shows for an unconnected host.
        btnGenerateID_Click(Nothing, Nothing)

        Me.lblURL.Text = Me.txtURL.Text
        Me.txtURL.Visible = False

        If oWebPadHost.SessionFlags(eSessionFlags.BasicMode) Then
            Me.lblBasicMode.Text = DISPLAYTEXT("True")
        Else
            Me.lblBasicMode.Text = DISPLAYTEXT("False")
        End If

        ' The URL is saved in both branches. Username, password and event code are kept only when
        ' "remember me" is checked, and are otherwise cleared and persisted.
        If chkRememberMe.Checked = True Then

            m_oResponseDevices.m_oRDSettings.WebPadUsername = Me.txtUserName.Text
            m_oResponseDevices.m_oRDSettings.WebPadPassword = Me.txtPassword.Text
            m_oResponseDevices.m_oRDSettings.WebPadURL = Me.txtURL.Text
            m_oResponseDevices.m_oRDSettings.WebPadSessionName = Me.txtEventCode.Text
            m_oResponseDevices.UpdateRDSettings()
        Else
            m_oResponseDevices.m_oRDSettings.WebPadUsername = ""
            m_oResponseDevices.m_oRDSettings.WebPadPassword = ""
            m_oResponseDevices.m_oRDSettings.WebPadURL = Me.txtURL.Text
            m_oResponseDevices.m_oRDSettings.WebPadSessionName = ""
            m_oResponseDevices.UpdateRDSettings()
        End If
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' The user is recorded before the session starts, so the next login by the same name skips
        ' the agreement.
        Agreed()
        StartSession()
    End Sub

    Private Sub chkAgree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAgree.CheckedChanged
        ' Accept can be clicked only while the agreement checkbox is ticked.
        Me.btnAccept.Enabled = Me.chkAgree.Checked
    End Sub

    Private Sub btnPrivacy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrivacy.Click
        Try
            ' The page opens in the default browser. Any failure to launch it shows a message
            ' instead of raising an error.
            Process.Start("http://www.responsepoll.example/privacy.htm")
        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("CantDisplayPage"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub btnTerms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTerms.Click
        Try
            Process.Start("http://www.responsepoll.example/terms.htm")
        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("CantDisplayPage"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' The login rule is re-evaluated on every edit of the URL, username or password.
    ''' </summary>
    Private Sub LoginTextBoxes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtURL.TextChanged, txtUserName.TextChanged, txtPassword.TextChanged
        CheckEnableLogin()
    End Sub

    Private Sub optAllowGuests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllowGuests.Click

        ' Set the option values based on default
        CheckEnableLogin()

        ' Only a user click reaches this handler. The choice is saved when the option ends up
        ' checked, so clearing it elsewhere never rewrites the setting.
        If optAllowGuests.Checked Then
            m_oResponseDevices.m_oRDSettings.GuestAccounts = ResponseDevices.GuestAccountType.AllowGuests
            m_oResponseDevices.UpdateRDSettings()
        End If
    End Sub

    Private Sub optForceLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optForceLogin.Click

        CheckEnableLogin()

        ' Set the option values based on default
        If optForceLogin.Checked Then
            ' Same rule as for guests: a checked force-login option stores DoNotAllowGuests and
            ' persists it immediately.
            m_oResponseDevices.m_oRDSettings.GuestAccounts = ResponseDevices.GuestAccountType.DoNotAllowGuests
            m_oResponseDevices.UpdateRDSettings()
        End If
    End Sub

    ''' <summary>
    ''' Every change is written to the proxy settings and saved, including the change made by
    ''' GetProxySettings during construction.
    ''' </summary>
    Private Sub chkProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProxy.CheckedChanged
        If chkProxy.Checked Then
            Me.btnProxy.Enabled = True
            m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gUseProxy = True
        Else
            Me.btnProxy.Enabled = False
            m_oResponseDevices.m_oRDSettings.m_ProxyInfo.gUseProxy = False
        End If
        m_oResponseDevices.UpdateRDSettings()
    End Sub

    Private Sub btnProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProxy.Click
        Dim ofrmProxySettings As New frmProxySettings()

        ' The dialog is modal, and settings are saved after it closes whatever button was used to
        ' leave it.
        ofrmProxySettings.ShowDialog()
        ofrmProxySettings.Dispose()

        m_oResponseDevices.UpdateRDSettings()
    End Sub
End Class
End Namespace
