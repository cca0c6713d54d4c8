' A SOAP client for a remote user management service that sends four auditor-relationship
' operations (create, remove, list auditors, list auditees) over HTTP, each as a blocking call and
' as an event-based asynchronous call. Every call sends the RequestHeader value as a SOAP header
' and writes any returned header into ResponseHeader, so callers set RequestHeader before calling
' and read ResponseHeader afterwards. The asynchronous methods pass the request to InvokeAsync
' with a per-operation callback, and that callback turns the completion data into a typed event.
' The constructor, the Url setter and the UseDefaultCredentials setter share one flag. Default
' credentials switched on automatically for a localhost endpoint are dropped when the endpoint
' moves elsewhere, while a value the caller set is kept.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LUserWS
    
    ''' <summary>
    ''' XmlInclude tells the serializer about these types, so their instances can be written and
    ''' read wherever a more general declared type appears in a message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="UserManagementService-v1_4", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrgUnitInfo))>  _
    Public Class UserManagementServicev1_4
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Shared by all four operations, so one header value set here goes out with every call on
        ''' this instance.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo
        
        ''' <summary>
        ''' Overwritten when a call returns, because of the Out header attributes, so with
        ''' overlapping asynchronous calls it holds the header of whichever call finished last.
        ''' </summary>
        Private responseHeaderField As ResponseHeaderInfo
        
        ''' <summary>
        ''' Each callback delegate is created on first asynchronous use and then reused for later
        ''' calls of the same operation.
        ''' </summary>
        Private CreateAuditorRelationshipOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RemoveAuditorRelationshipOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAuditorsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAuditeesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials are the constructor's automatic choice for a
        ''' localhost URL. It becomes true once any caller sets UseDefaultCredentials through this
        ''' class.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter. The constructor has not turned on
            ' default credentials yet, so that setter leaves credentials alone here.
            Me.Url = My.MySettings.Default.TurningPoint_D2LUserWS_UserManagementService
            ' For example, a localhost URL on port 8080 passes the check, but localhost on the
            ' default HTTP port 80 does not.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the previous line, because the UseDefaultCredentials setter sets the
                ' flag to true. Resetting it marks the value as automatic, so the Url setter may
                ' undo it later.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting URL counts as an explicit choice, so later Url changes
                ' never touch the credentials setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Bound by name in each operation's SoapHeader attribute, so renaming this property breaks
        ''' header sending.
        ''' </summary>
        Public Property RequestHeader() As RequestHeaderInfo
            Get
                Return Me.requestHeaderField
            End Get
            Set
                Me.requestHeaderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Bound by name in the Out SoapHeader attributes, so renaming it stops the reply header
        ''' from being stored.
        ''' </summary>
        Public Property ResponseHeader() As ResponseHeaderInfo
            Get
                Return Me.responseHeaderField
            End Get
            Set
                Me.responseHeaderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows, not Overrides: code that holds this object as a base-class reference sets the
        ''' base Url directly and skips the credential handling below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three must hold: the current URL is localhost on a high port, default
                ' credentials are still the automatic choice, and the new URL is not local. Thanks
                ' to AndAlso short-circuiting, the new value is parsed only when the first two
                ' hold.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Sets the base property directly, so the flag stays false and is not mistaken
                    ' for a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment here, even to the current value, marks credentials as caller-chosen and
        ''' stops the Url setter from changing them.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only for the asynchronous overloads, and on the completion callback rather than
        ''' inside the call that started the operation.
        ''' </summary>
        Public Event CreateAuditorRelationshipCompleted As CreateAuditorRelationshipCompletedEventHandler
        
        Public Event RemoveAuditorRelationshipCompleted As RemoveAuditorRelationshipCompletedEventHandler
        
        Public Event GetAuditorsCompleted As GetAuditorsCompletedEventHandler
        
        Public Event GetAuditeesCompleted As GetAuditeesCompletedEventHandler
        
        ''' <summary>
        ''' Bare parameter style makes the request object itself the body element, so the request
        ''' type's XML shape must match the service exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/UserManagementService-v1/CreateAuditorRe"& _ 
            "lationship", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateAuditorRelationship(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_4")> ByVal CreateAuditorRelationshipRequest As CreateAuditorRelationshipRequest) As <System.Xml.Serialization.XmlElementAttribute("CreateAuditorRelationshipResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_4")> CreateAuditorRelationshipResponse
            ' Invoke serializes the request, sends it, and returns the deserialized reply. Element
            ' 0 is the single response object, and a SOAP fault surfaces as an exception rather
            ' than a result.
            Dim results() As Object = Me.Invoke("CreateAuditorRelationship", New Object() {CreateAuditorRelationshipRequest})
            Return CType(results(0),CreateAuditorRelationshipResponse)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so this call cannot be singled out later by CancelAsync.
        ''' </summary>
        Public Overloads Sub CreateAuditorRelationshipAsync(ByVal CreateAuditorRelationshipRequest As CreateAuditorRelationshipRequest)
            Me.CreateAuditorRelationshipAsync(CreateAuditorRelationshipRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels to the completion event and identifies the call to CancelAsync. A
        ''' non-null state should differ for each call still pending.
        ''' </summary>
        Public Overloads Sub CreateAuditorRelationshipAsync(ByVal CreateAuditorRelationshipRequest As CreateAuditorRelationshipRequest, ByVal userState As Object)
            If (Me.CreateAuditorRelationshipOperationCompleted Is Nothing) Then
                Me.CreateAuditorRelationshipOperationCompleted = AddressOf Me.OnCreateAuditorRelationshipOperationCompleted
            End If
            Me.InvokeAsync("CreateAuditorRelationship", New Object() {CreateAuditorRelationshipRequest}, Me.CreateAuditorRelationshipOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateAuditorRelationshipOperationCompleted(ByVal arg As Object)
            ' Reads the event's hidden backing field. With no subscribers the result, including
            ' any error, is quietly dropped.
            If (Not (Me.CreateAuditorRelationshipCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed to the event args, which expose the typed
                ' response. Error and Cancelled come through unchanged, so handlers should check
                ' them before reading the result.
                RaiseEvent CreateAuditorRelationshipCompleted(Me, New CreateAuditorRelationshipCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/UserManagementService-v1/RemoveAuditorRela"& _ 
            "tionship", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function RemoveAuditorRelationship(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_4")> ByVal RemoveAuditorRelationshipRequest As RemoveAuditorRelationshipRequest) As <System.Xml.Serialization.XmlElementAttribute("RemoveAuditorRelationshipResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_4")> RemoveAuditorRelationshipResponse
            ' Same blocking path as CreateAuditorRelationship: one request in, one typed response
            ' out of element 0.
            Dim results() As Object = Me.Invoke("RemoveAuditorRelationship", New Object() {RemoveAuditorRelationshipRequest})
            Return CType(results(0),RemoveAuditorRelationshipResponse)
        End Function
        
        Public Overloads Sub RemoveAuditorRelationshipAsync(ByVal RemoveAuditorRelationshipRequest As RemoveAuditorRelationshipRequest)
            Me.RemoveAuditorRelationshipAsync(RemoveAuditorRelationshipRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same pattern as the create overload: lazy callback, shared state and
        ''' InvokeAsync.
        ''' </summary>
        Public Overloads Sub RemoveAuditorRelationshipAsync(ByVal RemoveAuditorRelationshipRequest As RemoveAuditorRelationshipRequest, ByVal userState As Object)
            If (Me.RemoveAuditorRelationshipOperationCompleted Is Nothing) Then
                Me.RemoveAuditorRelationshipOperationCompleted = AddressOf Me.OnRemoveAuditorRelationshipOperationCompleted
            End If
            Me.InvokeAsync("RemoveAuditorRelationship", New Object() {RemoveAuditorRelationshipRequest}, Me.RemoveAuditorRelationshipOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemoveAuditorRelationshipOperationCompleted(ByVal arg As Object)
            ' No subscribers means the removal outcome is never reported.
            If (Not (Me.RemoveAuditorRelationshipCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RemoveAuditorRelationshipCompleted(Me, New RemoveAuditorRelationshipCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/UserManagementService-v1/GetAuditors", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetAuditors(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_4")> ByVal GetAuditorsRequest As GetAuditorsRequest) As <System.Xml.Serialization.XmlElementAttribute("GetAuditorsResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_4")> GetAuditorsResponse
            ' The returned object carries the auditor data from the service. An empty list is
            ' passed back as received.
            Dim results() As Object = Me.Invoke("GetAuditors", New Object() {GetAuditorsRequest})
            Return CType(results(0),GetAuditorsResponse)
        End Function
        
        Public Overloads Sub GetAuditorsAsync(ByVal GetAuditorsRequest As GetAuditorsRequest)
            Me.GetAuditorsAsync(GetAuditorsRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Concurrent GetAuditors calls share one callback delegate and tell their results apart
        ''' only by userState.
        ''' </summary>
        Public Overloads Sub GetAuditorsAsync(ByVal GetAuditorsRequest As GetAuditorsRequest, ByVal userState As Object)
            If (Me.GetAuditorsOperationCompleted Is Nothing) Then
                Me.GetAuditorsOperationCompleted = AddressOf Me.OnGetAuditorsOperationCompleted
            End If
            Me.InvokeAsync("GetAuditors", New Object() {GetAuditorsRequest}, Me.GetAuditorsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAuditorsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAuditorsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Same repackaging as the other completions, typed for GetAuditors.
                RaiseEvent GetAuditorsCompleted(Me, New GetAuditorsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/UserManagementService-v1/GetAuditees", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetAuditees(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_4")> ByVal GetAuditeesRequest As GetAuditeesRequest) As <System.Xml.Serialization.XmlElementAttribute("GetAuditeesResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_4")> GetAuditeesResponse
            ' Mirrors GetAuditors with the lookup in the opposite direction, and returns the
            ' deserialized response unchanged.
            Dim results() As Object = Me.Invoke("GetAuditees", New Object() {GetAuditeesRequest})
            Return CType(results(0),GetAuditeesResponse)
        End Function
        
        Public Overloads Sub GetAuditeesAsync(ByVal GetAuditeesRequest As GetAuditeesRequest)
            Me.GetAuditeesAsync(GetAuditeesRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same asynchronous pattern; the completion event is GetAuditeesCompleted.
        ''' </summary>
        Public Overloads Sub GetAuditeesAsync(ByVal GetAuditeesRequest As GetAuditeesRequest, ByVal userState As Object)
            If (Me.GetAuditeesOperationCompleted Is Nothing) Then
                Me.GetAuditeesOperationCompleted = AddressOf Me.OnGetAuditeesOperationCompleted
            End If
            Me.InvokeAsync("GetAuditees", New Object() {GetAuditeesRequest}, Me.GetAuditeesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAuditeesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAuditeesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the sender plus typed arguments built from the generic
                ' completion data.
                RaiseEvent GetAuditeesCompleted(Me, New GetAuditeesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call started with this userState. Its completion event
        ''' then reports Cancelled instead of a result.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for an absolute URL whose host is localhost, in any letter case, on a port of
        ''' 1024 or higher. Null and empty input return false before parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string throws here, so a bad URL can make the constructor or
            ' the Url setter fail.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' A URL without a port uses its scheme's default, such as 80 or 443, which is below
            ' 1024, so plain localhost addresses count as non-local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
