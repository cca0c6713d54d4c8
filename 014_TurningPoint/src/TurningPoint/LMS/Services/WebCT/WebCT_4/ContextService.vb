Imports System

Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.LMS.Services.WebCT.WebCT_4
''' <summary>
''' SOAP client proxy for a remote context service using RPC encoding. Each operation has a
''' synchronous form and a Begin/End pair for asynchronous calls. The SoapInclude attribute lets
''' Role objects be serialized inside results.
''' </summary>
<System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.SoapIncludeAttribute(GetType(Role)), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Web.Services.WebServiceBindingAttribute(Name:="ContextSoapBinding", [Namespace]:="http://gen.context.pdk.cms.webct.com")> _
Public Class ContextService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Points the client at a fixed local default address; callers can overwrite Url afterwards.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = "http://localhost:8900/webct/axis/services/Context"
    End Sub
    
    ''' <summary>
    ''' Uses the given address instead of the default; the base constructor still runs implicitly.
    ''' </summary>
    Public Sub New(ByVal nURL As String)
        Me.Url = nURL
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://gen.context.pdk.cms.webct.com", ResponseNamespace:="http://gen.context.pdk.cms.webct.com")>  _
    Public Function login(ByVal user As String, ByVal password As String, ByVal trustedMode As Integer) As <System.Xml.Serialization.SoapElementAttribute("loginReturn")> Session
        ' The arguments are sent in this order under the operation name "login", and the first
        ' element of the result array is the returned Session.
        Dim results() As Object = Me.Invoke("login", New Object() {user, password, trustedMode})
        Return CType(results(0),Session)
    End Function
    
    ''' <summary>
    ''' Starts the same login call without blocking. Pass the returned IAsyncResult to Endlogin to
    ''' get the Session.
    ''' </summary>
    Public Function Beginlogin(ByVal user As String, ByVal password As String, ByVal trustedMode As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("login", New Object() {user, password, trustedMode}, callback, asyncState)
    End Function
    
    Public Function Endlogin(ByVal asyncResult As System.IAsyncResult) As Session
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Session)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://gen.context.pdk.cms.webct.com", ResponseNamespace:="http://gen.context.pdk.cms.webct.com")>  _
    Public Function getRoles(ByVal session As Session, ByVal webctId As String) As <System.Xml.Serialization.SoapElementAttribute("getRolesReturn")> Role()
        ' Needs the Session returned by login, so login must be called first; the first result
        ' element is cast to a Role array.
        Dim results() As Object = Me.Invoke("getRoles", New Object() {session, webctId})
        Return CType(results(0),Role())
    End Function
    
    ''' <summary>
    ''' Asynchronous form of getRoles; EndgetRoles completes it and applies the same Role array
    ''' cast.
    ''' </summary>
    Public Function BegingetRoles(ByVal session As Session, ByVal webctId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getRoles", New Object() {session, webctId}, callback, asyncState)
    End Function
    
    Public Function EndgetRoles(ByVal asyncResult As System.IAsyncResult) As Role()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Role())
    End Function
End Class

''' <summary>
''' Holds the user, password and mode that come back from login, and is sent back unchanged with
''' each getRoles call.
''' </summary>
<System.Xml.Serialization.SoapTypeAttribute("Session", "http://gen.context.pdk.cms.webct.com")>  _
Public Class Session
    
    Public user As String
    
    Public password As String
    
    Public trustedMode As Integer
End Class

<System.Xml.Serialization.SoapTypeAttribute("Role", "http://gen.context.pdk.cms.webct.com")>  _
Public Class Role
    
    Public courseId As String
    
    Public roleLabel As String
    
    ''' <summary>
    ''' For courseId C1 and roleLabel Student, the result is "C1 Student".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return courseId & " " & roleLabel
    End Function 'ToString

    Public Function getRole() As String
        Return roleLabel
    End Function

    Public Function getID() As String
        Return courseId
    End Function

End Class

End Namespace
