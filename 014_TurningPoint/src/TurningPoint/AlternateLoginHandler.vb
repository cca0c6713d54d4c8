' Drives a WinForms WebBrowser through an LMS login page and reads the signed-in user ID from the
' page it lands on. The constructor chooses a Blackboard or Sakai strategy from the LMS name and
' builds the authentication URL. SetBrowser must be called first; without a browser,
' AuthenticateUser and Logout do nothing. For Blackboard, AuthenticateUser navigates and pumps
' messages until the DocumentCompleted handler runs ConfigureUser, which clears bWatch and raises
' a success or failure event. For Sakai, the Navigating handler captures the typed username and
' arms bWatch, so the next completed page is checked.
Imports System
Imports System.Web
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Xml.XPath
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.WebRequestMethods
Namespace TurningPoint
                
Public Class AlternateLoginHandler


    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind DocumentCompleted and Navigating to whichever
    ''' browser SetBrowser assigns.
    ''' </summary>
    WithEvents oBrowser As WebBrowser

    Enum SSOStrategy
        Blackboard = 1
        Sakai = 2
    End Enum


    ''' <summary>
    ''' Only an LMS named exactly "Sakai" changes the strategy; every other name keeps the
    ''' Blackboard default. Without AuthPage, an LMS URL of X gives X &amp;
    ''' "/webapps/trat-Blackboard-TurningPoint-bb_bb60/authenticate.jsp". LogoutPage is stored as
    ''' given, even Nothing.
    ''' </summary>
    Public Sub New(lms As TurningPoint.LMS.API.ILMSDescriptor, Optional AuthPage As String = Nothing, Optional LogoutPage As String = Nothing)

        bWatch = False
        bLoggingOut = False

        bValid = False
        sAuthPage = ""
        sLogoutPage = ""

        scrapedUser = Nothing

        oLms = Nothing

        oLms = lms
        Dim LMSUrl = oLms.URL

        sLogoutPage = LogoutPage
        If oLms.Name = "Sakai" Then
            eStrategy = SSOStrategy.Sakai
        End If

        If AuthPage Is Nothing Then
            sAuthPage = LMSUrl & "/webapps/trat-Blackboard-TurningPoint-bb_bb60/authenticate.jsp"
        Else
            sAuthPage = AuthPage
        End If
        sHost = LMSUrl

    End Sub

    Public Sub SetBrowser(ByRef browser As WebBrowser)
        oBrowser = browser
        oBrowser.ScriptErrorsSuppressed = True
    End Sub

    ''' <summary>
    ''' The DoEvents loop lets DocumentCompleted run on this same UI thread; the method returns once
    ''' ConfigureUser sets bWatch False. Sakai returns at once, and its login is detected later
    ''' through Navigating. Exceptions are caught and dropped, so callers check IsValid or the
    ''' events.
    ''' </summary>
    Public Sub AuthenticateUser()

        Try
            If eStrategy = SSOStrategy.Blackboard AndAlso Not oBrowser Is Nothing Then
                bWatch = True
                oBrowser.Navigate(sAuthPage)

                While bWatch
                    System.Windows.Forms.Application.DoEvents()
                End While
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public ReadOnly Property Authenticating As Boolean
        Get
            Return bWatch
        End Get
    End Property

    ''' <summary>
    ''' Validity is cleared for both strategies, but only Sakai navigates away. bLoggingOut makes
    ''' the next Navigating and DocumentCompleted skip user handling, and DocumentCompleted resets
    ''' it.
    ''' </summary>
    Public Sub Logout()
        bValid = False
        If Not oBrowser Is Nothing Then
            If eStrategy = SSOStrategy.Sakai Then
                bLoggingOut = True

                oBrowser.Navigate(sLogoutPage)

            End If
        End If
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return sText
        End Get
    End Property

    Public ReadOnly Property Host As String
        Get
            Return sHost
        End Get
    End Property

    Public ReadOnly Property AuthURL As String
        Get
            Return sAuthPage
        End Get

    End Property

    Public ReadOnly Property UserID As String
        Get
            Return sUser
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            Return bValid
        End Get
    End Property

    Private Sub wbLogin_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs) Handles oBrowser.DocumentCompleted


        If bLoggingOut Then
            bLoggingOut = False
            Exit Sub
        End If

        If bWatch Then
            ConfigureUser()
        End If

    End Sub

    Private Sub wbLogin_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs) Handles oBrowser.Navigating
        'This line is needed to capture the data in the username textfield when the user clicks the submit button
        If bLoggingOut Then
            Exit Sub
        End If
        ' Reads the username field of the page being left, i.e. what the user typed before
        ' submitting.
        If Not (oBrowser.Document Is Nothing) AndAlso Not (oBrowser.Document.GetElementById("username") Is Nothing) Then
            scrapedUser = oBrowser.Document.GetElementById("username").GetAttribute("value")

            ' Arming bWatch here is what makes the following DocumentCompleted call ConfigureUser
            ' for Sakai.
            If eStrategy = SSOStrategy.Sakai Then
                bWatch = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The user ID comes from the page's "userID" element. For Sakai, a non-empty scraped username
    ''' replaces it. Because VB compares a string with Nothing as with "", an empty value counts as
    ''' missing and fails, as does "INVALID". A page without "userID" raises neither event, yet
    ''' bWatch is still cleared, ending AuthenticateUser's loop.
    ''' </summary>
    Private Sub ConfigureUser()
        If Not (oBrowser.Document.GetElementById("userID") Is Nothing) Then
            sUser = oBrowser.Document.GetElementById("userID").GetAttribute("value")

            If eStrategy <> SSOStrategy.Blackboard AndAlso scrapedUser <> Nothing Then
                sUser = scrapedUser
                oLms.Password = "<LMS_PASSWORD>"

            End If
            If sUser <> Nothing AndAlso sUser <> "INVALID" Then
                bValid = True
                oLms.UserName = sUser
                RaiseEvent AuthenticationSuccessful()
            Else
                RaiseEvent AuthenticationFailed()
            End If
        End If
        bWatch = False
    End Sub

    Event AuthenticationSuccessful()
    Event AuthenticationFailed()

    ''' <summary>
    ''' Declared without a type, so it holds an Object; the constructor changes it only for Sakai.
    ''' </summary>
    Private eStrategy = SSOStrategy.Blackboard
    Private bWatch As Boolean
    Private bLoggingOut

    Private sText As String
    Private bValid As Boolean
    Private sAuthPage As String
    Private sLogoutPage As String
    Private sUser As String
    Private sHost As String
    Private scrapedUser As String


    Private oLms As TurningPoint.LMS.API.ILMSDescriptor

End Class

End Namespace
