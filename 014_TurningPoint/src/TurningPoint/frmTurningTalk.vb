' Hosts an embedded browser on a forum page and hands link clicks to the system's default handler
' instead of following them inside the form. The constructor sets the browser's Url. Each
' DocumentCompleted then hooks onclick on every link. LinkClick raises m_bCancel and launches the
' target externally. Navigating consumes that flag to cancel the in-browser navigation, so it
' depends on the click handler running before Navigating fires.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Math
Imports System.Xml.XPath
Imports TurningPoint.ControlModule
Imports System.Reflection

Namespace TurningPoint
Public Class frmTurningTalk

    Private m_bCancel As Boolean = False
    ''' <summary>
    ''' The running assembly's version is appended to the query string, so the requested page
    ''' matches this build.
    ''' </summary>
    Private m_sStartString As String = "http://forum.vendor.example/index.cfm?id=" & Assembly.GetExecutingAssembly.GetName().Version.ToString()

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.GetPageFromServer()
        Me.SetFormText()
        Me.StartPosition = FormStartPosition.CenterScreen

    End Sub

    Public Sub SetFormText()
        Me.Text = ControlModule.DISPLAYTEXT("TTownTitle")
    End Sub

    Public Sub GetPageFromServer()
        Try
            ' Errors from building the Uri are swallowed, which leaves the browser without a page.
            wbTTown.Url = New Uri(m_sStartString)

        Catch ex As Exception
            'do nothing
        End Try

    End Sub

    Private Sub wbTTown_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbTTown.DocumentCompleted
        'First time? - traverse through link list - you could also hard code a list.
        For i As Integer = 0 To wbTTown.Document.Links.Count - 1
            'Assign the OnClick Property of each Link
            wbTTown.Document.Links(i).DetachEventHandler("onclick", New EventHandler(AddressOf LinkClick))
            wbTTown.Document.Links(i).AttachEventHandler("onclick", New EventHandler(AddressOf LinkClick))
        Next
    End Sub
    Private Sub LinkClick(ByVal sender As Object, ByVal e As EventArgs)
        m_bCancel = True
        ' The target is read from the document's active element, meaning the link focused by the
        ' click, not from sender.
        Dim sHref As String = wbTTown.Document.ActiveElement.GetAttribute("HREF")
        Dim oUri As Uri = Nothing
        ' Only absolute http, https and mailto addresses are launched. Relative hrefs fail
        ' TryCreate, but the flag is already set, so the navigation is still cancelled.
        If Uri.TryCreate(sHref, UriKind.Absolute, oUri) AndAlso _
           (oUri.Scheme = Uri.UriSchemeHttp OrElse oUri.Scheme = Uri.UriSchemeHttps OrElse oUri.Scheme = Uri.UriSchemeMailto) Then
            Process.Start(sHref)
        End If
    End Sub


    Private Sub wbTTown_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles wbTTown.Navigating
        ' The flag is cleared after one cancellation, so navigations not started by a link click
        ' go ahead.
        If m_bCancel Then
            e.Cancel = True
            m_bCancel = False
        End If
    End Sub
End Class
End Namespace
