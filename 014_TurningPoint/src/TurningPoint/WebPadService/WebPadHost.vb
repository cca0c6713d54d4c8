Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols

' The SOAP client of the web-polling (ResponseWare) service, beside the message classes of
' Reference.vb. Only the operations the WebPadHost wrapper calls. The address comes from the
' settings (TurningPoint_WebPadService_WebPadHost); WebPadHost sets it from the session URL.
Namespace TurningPoint.WebPadService

    <System.Web.Services.WebServiceBindingAttribute(Name:="WebPadHostSoap", [Namespace]:="http://alvatra.com/webservices/"), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class WebPadHost
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_WebPadService_WebPadHost
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/Login", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function Login(ByVal UserName As String, ByVal Password As String, ByVal EventCode As String) As LoginInfo
            Dim results() As Object = Me.Invoke("Login", New Object() {UserName, Password, EventCode})
            Return CType(results(0), LoginInfo)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/GenerateSession", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GenerateSession(ByVal UserTicket As String, ByVal SessionFlags As Long) As SessionStruct
            Dim results() As Object = Me.Invoke("GenerateSession", New Object() {UserTicket, SessionFlags})
            Return CType(results(0), SessionStruct)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/EndSession", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function EndSession(ByVal SessionID As String, ByVal SessionTicket As String) As String
            Dim results() As Object = Me.Invoke("EndSession", New Object() {SessionID, SessionTicket})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/ResetSession", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ResetSession(ByVal SessionID As String, ByVal SessionTicket As String) As String
            Dim results() As Object = Me.Invoke("ResetSession", New Object() {SessionID, SessionTicket})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/ChangeSessionFlags", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ChangeSessionFlags(ByVal SessionID As String, ByVal SessionTicket As String, ByVal SessionFlags As Long) As String
            Dim results() As Object = Me.Invoke("ChangeSessionFlags", New Object() {SessionID, SessionTicket, SessionFlags})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/UploadParticipantList", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UploadParticipantList(ByVal SessionID As String, ByVal SessionTicket As String, ByVal EnforceList As Boolean, ByVal Participants As PartStruc()) As String
            Dim results() As Object = Me.Invoke("UploadParticipantList", New Object() {SessionID, SessionTicket, EnforceList, Participants})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/GetData", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetData(ByVal SessionID As String, ByVal SessionTicket As String) As WebPadData
            Dim results() As Object = Me.Invoke("GetData", New Object() {SessionID, SessionTicket})
            Return CType(results(0), WebPadData)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/AcceptDevice", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function AcceptDevice(ByVal SessionID As String, ByVal SessionTicket As String, ByVal DeviceID As String) As String
            Dim results() As Object = Me.Invoke("AcceptDevice", New Object() {SessionID, SessionTicket, DeviceID})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/RejectDevice", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function RejectDevice(ByVal SessionID As String, ByVal SessionTicket As String, ByVal DeviceID As String, ByVal Message As String) As String
            Dim results() As Object = Me.Invoke("RejectDevice", New Object() {SessionID, SessionTicket, DeviceID, Message})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/ShowMessage", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ShowMessage(ByVal SessionID As String, ByVal SessionTicket As String, ByVal DeviceID As String, ByVal Message As String) As String
            Dim results() As Object = Me.Invoke("ShowMessage", New Object() {SessionID, SessionTicket, DeviceID, Message})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/SetQuestionData", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function SetQuestionData(ByVal SessionID As String, ByVal SessionTicket As String, ByVal Question As String, ByVal Answers As String()) As String
            Dim results() As Object = Me.Invoke("SetQuestionData", New Object() {SessionID, SessionTicket, Question, Answers})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/StartPolling", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function StartPolling(ByVal SessionID As String, ByVal SessionTicket As String, ByVal PollMode As Integer, ByVal NumResponses As Integer, ByVal ZeroBased As Boolean, ByVal LowAnswer As Integer, ByVal HighAnswer As Integer) As String
            Dim results() As Object = Me.Invoke("StartPolling", New Object() {SessionID, SessionTicket, PollMode, NumResponses, ZeroBased, LowAnswer, HighAnswer})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/EndPolling", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function EndPolling(ByVal SessionID As String, ByVal SessionTicket As String) As WebPadData
            Dim results() As Object = Me.Invoke("EndPolling", New Object() {SessionID, SessionTicket})
            Return CType(results(0), WebPadData)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/ShowClosed", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ShowClosed(ByVal SessionID As String, ByVal SessionTicket As String) As String
            Dim results() As Object = Me.Invoke("ShowClosed", New Object() {SessionID, SessionTicket})
            Return CType(results(0), String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/ShowResults", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ShowResults(ByVal SessionID As String, ByVal SessionTicket As String, ByVal Question As String, ByVal Answers As String(), ByVal Values As Double(), ByVal TotalResponses As Integer) As String
            Dim results() As Object = Me.Invoke("ShowResults", New Object() {SessionID, SessionTicket, Question, Answers, Values, TotalResponses})
            Return CType(results(0), String)
        End Function
    End Class

End Namespace
