Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LLoginWS

    ''' <summary>
    ''' Client for the authentication token service: trades a user name and password for the token
    ''' that the D2L adapter puts in the RequestHeader of the other services.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AuthenticationTokenService", [Namespace]:="http://www.desire2learn.com/services/AuthenticationTokenService")>  _
    Public Class AuthenticationTokenService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_D2LLoginWS_AuthenticationTokenService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/AuthenticationTokenService/Authenticate", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function Authenticate(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/AuthenticationTokenService")> ByVal AuthenticateRequest As AuthenticateRequest) As <System.Xml.Serialization.XmlElementAttribute("AuthenticateResponse", [Namespace]:="http://www.desire2learn.com/services/AuthenticationTokenService")> AuthenticateResponse
            Dim results() As Object = Me.Invoke("Authenticate", New Object() {AuthenticateRequest})
            Return CType(results(0), AuthenticateResponse)
        End Function
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/AuthenticationTokenService")>
    Public Class AuthenticateRequest
        Public Property username As String
        Public Property password As String
        Public Property purpose As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/AuthenticationTokenService")>
    Public Class AuthenticateResponse
        Public Property status As AuthenticationStatus
        Public Property token As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/AuthenticationTokenService")>
    Public Enum AuthenticationStatus
        Success
        InvalidCredentials
    End Enum

End Namespace
