Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.SolvaLinWS

    ''' <summary>
    ''' Client of the web registration roster service (download.asmx). Each call takes the
    ''' authentication block "user|password" and answers text: "SUCCESS" or "FAILURE", followed for the
    ''' lists by one line per course ("id|name") or student ("device|first|last|id").
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DownloadSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Download
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_SolvaLinWS_Download
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Login", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/")>  _
        Public Function Login(ByVal authenticationBlock As String) As String
            Dim results() As Object = Me.Invoke("Login", New Object() {authenticationBlock})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RosterList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/")>  _
        Public Function RosterList(ByVal authenticationBlock As String) As String
            Dim results() As Object = Me.Invoke("RosterList", New Object() {authenticationBlock})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Roster", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/")>  _
        Public Function Roster(ByVal authenticationBlock As String, ByVal courseId As String) As String
            Dim results() As Object = Me.Invoke("Roster", New Object() {authenticationBlock, courseId})
            Return CType(results(0), String)
        End Function
    End Class

End Namespace
