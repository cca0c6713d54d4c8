Imports System.CodeDom.Compiler

Namespace TurningPoint.TPUpdater

    '''<remarks/>
    <GeneratedCode("System.Web.Services", "2.0.50727.4016")> _
    Public Delegate Sub CallRequestUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As CallRequestUpdateCompletedEventArgs)

    '''<remarks/>
    <GeneratedCode("System.Web.Services", "2.0.50727.4016")> _
    Public Delegate Sub VersionNotesCompletedEventHandler(ByVal sender As Object, ByVal e As VersionNotesCompletedEventArgs)

    '''<remarks/>
    Public Class CallRequestUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object
        ''' <summary>
        ''' Friend, so only code in this assembly creates it; the error, cancel flag and caller
        ''' state go to the base class, and the raw response values are kept for Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        Public ReadOnly Property Result() As String()
            Get
                ' Throws when the asynchronous call ended in an error or was cancelled, so Result
                ' is never read from a call that produced nothing.
                Me.RaiseExceptionIfNecessary()
                ' Element 0 carries the operation's return value; a Nothing element comes back as
                ' Nothing rather than an empty array.
                Return CType(Me.results(0), String())
            End Get
        End Property
    End Class

    '''<remarks/>
    Public Class VersionNotesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Private results() As Object
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        Public ReadOnly Property Result() As String
            Get
                ' Same guard as the other event args: an error or cancellation surfaces here, when
                ' the result is read.
                Me.RaiseExceptionIfNecessary()
                ' Here element 0 is a single string, not an array.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The SOAP client of the update service (settings key TurningPoint_TPUpdater_RequestUpdate).
    ''' CallRequestUpdate answers the newest release for a product and installed version as
    ''' {Version, Date, Size, DownloadPath, Filename, Parameters, ReleaseNotesPath}, or an empty
    ''' list when the installed version is the newest.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="RequestUpdateSoap", [Namespace]:="http://tempuri.org/"), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class RequestUpdate
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' The endpoint is read from application settings once, at construction; setting Url
            ' afterwards redirects later calls on this instance.
            Me.Url = My.MySettings.Default.TurningPoint_TPUpdater_RequestUpdate
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CallRequestUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CallRequestUpdate(ByVal Product As String, ByVal Version As String) As String()
            ' Invoke wraps Product and Version in a document-literal request under the SOAP action
            ' in the attribute above, blocks until the reply arrives, and returns the deserialized
            ' reply values.
            Dim results() As Object = Me.Invoke("CallRequestUpdate", New Object() {Product, Version})
            ' The return value comes first in the reply array.
            Return CType(results(0), String())
        End Function
    End Class

End Namespace
