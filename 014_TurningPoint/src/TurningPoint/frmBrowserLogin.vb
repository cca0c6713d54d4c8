Namespace TurningPoint
Public Class frmBrowserLogin

    ''' <summary>
    ''' An enumeration of recognized single sign-on strategies.
    ''' </summary>
    Public Enum SSOStrategy
        Blackboard = 1
        Sakai = 2
    End Enum

    Public bWatch As Boolean = False        'if true we are monitoring for authentication, false we probably arent

    Public Strategy As Object = SSOStrategy.Blackboard

    Private bValid As Boolean = False
    Private sAuthPage As String = ""
    Private sUser As String             'populated with the user id after the method Configure is called
    Private sHost As String             'populatesd with the host name for the LMS
    Private scrapedUser As String = Nothing
    Private oLms As LMS.API.ILMSDescriptor = Nothing

    Public Sub New(ByVal lms As LMS.API.ILMSDescriptor, Optional ByVal AuthPage As String = Nothing)
        InitializeComponent()
        RTLAlignForm(Me)
        oLms = lms

        Dim url As Object = oLms.URL
        If AuthPage Is Nothing Then
            ' Without an explicit page, the authenticate.jsp path is appended to the LMS URL.
            sAuthPage = url & "/webapps/trat-Blackboard-TurningPoint-bb_bb60/authenticate.jsp"
        Else
            sAuthPage = AuthPage
        End If
        sHost = CStr(url)
    End Sub

    Public ReadOnly Property Authenticating() As Boolean
        Get
            Return bWatch
        End Get
    End Property

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Try
            If Me.Strategy = SSOStrategy.Blackboard Then
                'this is @Blackboard - the URL is handled differently here
                Me.Enabled = False
                wbLogin.Navigate(Me.sAuthPage)
            End If
        Catch ex As Exception

        End Try
        ' Set even if Navigate throws, so the next completed document runs ConfigureUser.
        bWatch = True
    End Sub

    ''' <summary>
    ''' Returns the user ID if the login is completed.  You should check IsValid before calling this method.
    ''' </summary>
    Public ReadOnly Property UserID() As String
        Get
            ' Stays Nothing until a page with a userID field completes while watching.
            Return sUser
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean
        Get
            Return bValid
        End Get
    End Property

    ''' <summary>
    ''' return the host for the LMS we are logging into.  Particularly helpful in Sakai.
    ''' </summary>
    Public ReadOnly Property Host() As String
        Get
            Return sHost
        End Get
    End Property

    Private Sub wbLogin_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbLogin.DocumentCompleted
        Me.Text = wbLogin.Document.Title
        If bWatch = True Then
            'maybe we have a login?
            ConfigureUser()
        End If
    End Sub

    Private Sub frmBrowserLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnLogin.Text = LMSForm.TPLMSLanguage.DISPLAYTEXT("BB-BrowserLoginButton", oLms.Name)
        wbLogin.Visible = True
        ' Sakai opens the auth page at once; Blackboard opens the host and reaches the auth page
        ' only through the button.
        If Me.Strategy = SSOStrategy.Sakai Then
            wbLogin.Navigate(Me.sAuthPage)
        Else
            wbLogin.Navigate(Me.sHost)
        End If
    End Sub

    ''' <summary>
    ''' Supposed to scrape the user name out of the html text field prepopulated.
    ''' </summary>
    Private Sub wbLogin_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles wbLogin.Navigating
        ' Navigating fires before the next page loads, so this reads the username field of the
        ' page being left.
        If wbLogin.Document IsNot Nothing AndAlso wbLogin.Document.GetElementById("username") IsNot Nothing Then
            scrapedUser = wbLogin.Document.GetElementById("username").GetAttribute("value")

            If Me.Strategy = SSOStrategy.Sakai Then
                'turns the watch state on so the completed document is checked for a login.
                bWatch = True
            End If
        End If

    End Sub

    Private Sub ConfigureUser()
        ' If the page has no userID field, bValid stays False, yet watching still stops and the
        ' form still hides. Callers must check IsValid.
        If wbLogin.Document.GetElementById("userID") IsNot Nothing Then
            sUser = wbLogin.Document.GetElementById("userID").GetAttribute("value")

            ' For strategies other than Blackboard, a non-empty scraped username replaces the
            ' userID field value. Comparing with Nothing also treats an empty string as unset.
            If Me.Strategy <> SSOStrategy.Blackboard AndAlso scrapedUser <> Nothing Then
                'override for Sakai.
                sUser = scrapedUser
            End If

            bValid = True
        End If

        'toggles that user configuration is completed, so the navigating watch state
        'can toggle back on later if something goes wrong at the SSO login site.
        bWatch = False
        Me.Enabled = True

        'hides the form when finishes.
        Me.Visible = False

    End Sub

End Class
End Namespace
