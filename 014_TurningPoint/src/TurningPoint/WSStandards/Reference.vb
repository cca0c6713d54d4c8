Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.WSStandards

    ''' <summary>
    ''' Client of the standards download service: lists the states/countries whose standards can be
    ''' downloaded and gives the address of one set's zip file. StandardsSelection sets Url.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="StandardsDownloadSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class StandardsDownload
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_WSStandards_StandardsDownload
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AvailableStandards", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/")>  _
        Public Function AvailableStandards() As TTStandardInfo()
            Dim results() As Object = Me.Invoke("AvailableStandards", New Object(-1) {})
            Return CType(results(0), TTStandardInfo())
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DownloadPath", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/")>  _
        Public Function DownloadPath(ByVal StateCode As String) As String
            Dim results() As Object = Me.Invoke("DownloadPath", New Object() {StateCode})
            Return CType(results(0), String)
        End Function
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class TTStandardInfo
        Public Property StateCode As String
    End Class

End Namespace
