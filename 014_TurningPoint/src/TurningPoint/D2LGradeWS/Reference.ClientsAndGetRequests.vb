' Client proxies and request messages for a remote grades-management SOAP service. Two client
' classes, one per service binding, derive from SoapHttpClientProtocol; each call hands a request
' object to Invoke or InvokeAsync, which writes it as the bare SOAP body, sends the RequestHeader
' value as an outgoing header and fills ResponseHeader from the reply. Asynchronous calls finish
' through a cached SendOrPostCallback that re-raises the outcome as a typed Completed event. Both
' clients read their endpoint from one application setting and share a rule: default Windows
' credentials are switched on for a localhost endpoint on port 1024 or higher, and switched off
' again when the endpoint moves elsewhere, unless the caller chose the credential mode. The
' remaining classes are XML-serializable data holders: the shared SOAP header base, an Id/Source
' identifier, and request bodies built from identifiers.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LGradeWS
    
    ''' <summary>
    ''' Client for the v1_1 binding, with a single operation that fetches final grade values for one
    ''' user. The XmlInclude list lets the serializer recognise the named derived types when they
    ''' appear in messages for this binding.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GradesManagementService-v1_1", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrgUnitInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase))>  _
    Public Class GradesManagementServicev1_1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Outgoing SOAP header. Whatever object this holds when a call starts is serialized into
        ''' that request, so assign it before calling.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo
        
        ''' <summary>
        ''' Filled by the framework from the reply's header, because the operation marks it
        ''' Direction Out. Read it after the call whose reply you need.
        ''' </summary>
        Private responseHeaderField As ResponseHeaderInfo
        
        ''' <summary>
        ''' Completion delegate for the asynchronous call. It is created on the first async call and
        ''' reused for every later one.
        ''' </summary>
        Private GetFinalGradeValuesByUserOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the credential mode counts as chosen, either by a caller assignment or by the
        ''' constructor for a non-local URL. While it is False, a Url change away from localhost
        ''' switches default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigning through the shadowed Url setter, not MyBase.Url, runs the credential check
            ' for the first endpoint too.
            Me.Url = Global.My.MySettings.Default.TurningPoint_D2LGradeWS_GradesManagementService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed property, which sets the explicit flag to True.
                ' The next line must come after it to reset the flag, so the credentials count as
                ' switched on automatically. Example: with host localhost and port 8080 in the
                ' setting, UseDefaultCredentials ends True and the flag ends False.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint the credential mode counts as settled, so later Url
                ' changes never touch it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url. When the client moves from an auto-credentialed local endpoint to
        ''' a remote one, default credentials are dropped before the new address takes effect.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is local (localhost on port
                ' 1024 or higher), the credentials were switched on automatically, and the new
                ' address is not local. Example: moving from localhost port 8080 to port 443 on
                ' another host switches credentials off; moving to localhost port 9000 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly, so the explicit flag stays False. Only the
                    ' constructor ever switches credentials on automatically, so a later move back
                    ' to localhost does not switch them on again.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property. Any caller assignment, True or False, marks the choice as
        ''' explicit and stops the Url setter from changing it afterwards.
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
        
        '''<remarks/>
        Public Property RequestHeader() As RequestHeaderInfo
            Get
                Return Me.requestHeaderField
            End Get
            Set
                Me.requestHeaderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ResponseHeader() As ResponseHeaderInfo
            Get
                Return Me.responseHeaderField
            End Get
            Set
                Me.responseHeaderField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetF"& _ 
            "inalGradeValuesByUser", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetFinalGradeValuesByUser(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_1")> ByVal GetFinalGradeValuesByUserRequest As GetFinalGradeValuesByUserRequest) As <System.Xml.Serialization.XmlElementAttribute("GetFinalGradeValuesByUserResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_1")> GetFinalGradeValuesByUserResponse
            ' Invoke finds the SOAP method by this name and writes the request as the bare body
            ' element together with the RequestHeader value. On return it sets ResponseHeader. A
            ' SOAP fault from the service surfaces here as a thrown SoapException.
            Dim results() As Object = Me.Invoke("GetFinalGradeValuesByUser", New Object() {GetFinalGradeValuesByUserRequest})
            ' Element 0 of the results array holds the deserialized return value. The cast throws
            ' if that element is of another type.
            Return CType(results(0),GetFinalGradeValuesByUserResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFinalGradeValuesByUserAsync(ByVal GetFinalGradeValuesByUserRequest As GetFinalGradeValuesByUserRequest)
            ' Passes Nothing as userState, so the completion event carries no caller token.
            Me.GetFinalGradeValuesByUserAsync(GetFinalGradeValuesByUserRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFinalGradeValuesByUserAsync(ByVal GetFinalGradeValuesByUserRequest As GetFinalGradeValuesByUserRequest, ByVal userState As Object)
            ' The delegate is built once per client instance, and the field keeps it for later
            ' calls.
            If (Me.GetFinalGradeValuesByUserOperationCompleted Is Nothing) Then
                Me.GetFinalGradeValuesByUserOperationCompleted = AddressOf Me.OnGetFinalGradeValuesByUserOperationCompleted
            End If
            ' Returns at once. The reply goes later to the cached callback, and userState comes
            ' back in the completion event; it is also the key CancelAsync uses to find this call.
            Me.InvokeAsync("GetFinalGradeValuesByUser", New Object() {GetFinalGradeValuesByUserRequest}, Me.GetFinalGradeValuesByUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the asynchronous call finishes.
        ''' </summary>
        Private Sub OnGetFinalGradeValuesByUserOperationCompleted(ByVal arg As Object)
            ' GetFinalGradeValuesByUserCompletedEvent is the hidden delegate behind the event. If
            ' no handler is attached, the outcome, including any error, is dropped.
            If (Not (Me.GetFinalGradeValuesByUserCompletedEvent) Is Nothing) Then
                ' The framework passes InvokeCompletedEventArgs in arg for callbacks started by
                ' InvokeAsync above, so this cast matches.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the results, error, cancelled flag and user state into the typed event
                ' arguments, then raises the event for every attached handler.
                RaiseEvent GetFinalGradeValuesByUserCompleted(Me, New GetFinalGradeValuesByUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Event GetFinalGradeValuesByUserCompleted As GetFinalGradeValuesByUserCompletedEventHandler
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base class. To cancel a call, pass the same userState object that
            ' was given to the Async method that started it.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for a host named localhost, in any letter case, on a port of 1024 or
        ''' higher. A lower port, or any other host name such as a numeric loopback address, gives
        ''' False. Example: localhost:8080 gives True; localhost:80 gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or String.Empty returns False before any parsing, so an absent address never
            ' counts as local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for text that is not an absolute URI, so a
            ' malformed address fails here instead of returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' When no port is written, Port takes the scheme default. An http address on localhost
            ' without a port therefore reads as 80 and is not local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GradesManagementService-v1_2", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrgUnitInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase))>  _
    Public Class GradesManagementServicev1_2
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Sent as the outgoing header on all three operations of this client. The one field serves
        ''' every call made through this instance, so a change affects each later call.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo
        
        Private responseHeaderField As ResponseHeaderInfo
        
        ''' <summary>
        ''' Each operation keeps its own completion delegate, built on its first asynchronous call,
        ''' so each completion reaches its own event.
        ''' </summary>
        Private GetFinalGradeSymbolsByUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeSymbolsByUserOrgUnitOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeSymbolsByGradeObjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same role as in the v1_1 client: False only while credentials were switched on
        ''' automatically for a local endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Reads the same application setting as the v1_1 client, so both clients target one
            ' address unless Url is changed afterwards.
            Me.Url = Global.My.MySettings.Default.TurningPoint_D2LGradeWS_GradesManagementService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' As in the other client, the flag is reset on the next line because the property
                ' setter has just marked the choice as explicit.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Same three-part test as the v1_1 client. MyBase.Url is still the old address
                ' here, because the assignment comes after the check.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Property RequestHeader() As RequestHeaderInfo
            Get
                Return Me.requestHeaderField
            End Get
            Set
                Me.requestHeaderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ResponseHeader() As ResponseHeaderInfo
            Get
                Return Me.responseHeaderField
            End Get
            Set
                Me.responseHeaderField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetF"& _ 
            "inalGradeSymbolsByUser", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetFinalGradeSymbolsByUser(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")> ByVal GetFinalGradeSymbolsByUserRequest As GetFinalGradeSymbolsByUserRequest) As <System.Xml.Serialization.XmlElementAttribute("GetFinalGradeSymbolsByUserResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")> GetFinalGradeSymbolsByUserResponse
            ' Synchronous call: it blocks until the reply or a fault arrives, then returns element
            ' 0 cast to the response type.
            Dim results() As Object = Me.Invoke("GetFinalGradeSymbolsByUser", New Object() {GetFinalGradeSymbolsByUserRequest})
            Return CType(results(0),GetFinalGradeSymbolsByUserResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetFinalGradeSymbolsByUserAsync(ByVal GetFinalGradeSymbolsByUserRequest As GetFinalGradeSymbolsByUserRequest)
            Me.GetFinalGradeSymbolsByUserAsync(GetFinalGradeSymbolsByUserRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetFinalGradeSymbolsByUserAsync(ByVal GetFinalGradeSymbolsByUserRequest As GetFinalGradeSymbolsByUserRequest, ByVal userState As Object)
            ' Lazy creation keeps one delegate per instance; a new client builds its own on its
            ' first async call.
            If (Me.GetFinalGradeSymbolsByUserOperationCompleted Is Nothing) Then
                Me.GetFinalGradeSymbolsByUserOperationCompleted = AddressOf Me.OnGetFinalGradeSymbolsByUserOperationCompleted
            End If
            Me.InvokeAsync("GetFinalGradeSymbolsByUser", New Object() {GetFinalGradeSymbolsByUserRequest}, Me.GetFinalGradeSymbolsByUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFinalGradeSymbolsByUserOperationCompleted(ByVal arg As Object)
            ' With no subscribers the completion is ignored. Attach a handler before starting the
            ' call to see the results or errors.
            If (Not (Me.GetFinalGradeSymbolsByUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFinalGradeSymbolsByUserCompleted(Me, New GetFinalGradeSymbolsByUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Event GetFinalGradeSymbolsByUserCompleted As GetFinalGradeSymbolsByUserCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetG"& _ 
            "radeSymbolsByUserOrgUnit", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetGradeSymbolsByUserOrgUnit(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")> ByVal GetGradeSymbolsByUserOrgUnitRequest As GetGradeSymbolsByUserOrgUnitRequest) As <System.Xml.Serialization.XmlElementAttribute("GetGradeSymbolsByUserOrgUnitResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")> GetGradeSymbolsByUserOrgUnitResponse
            ' With the Bare parameter style the request object forms the whole SOAP body, and its
            ' OrgUnitId and UserId identifiers become child elements when set.
            Dim results() As Object = Me.Invoke("GetGradeSymbolsByUserOrgUnit", New Object() {GetGradeSymbolsByUserOrgUnitRequest})
            Return CType(results(0),GetGradeSymbolsByUserOrgUnitResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetGradeSymbolsByUserOrgUnitAsync(ByVal GetGradeSymbolsByUserOrgUnitRequest As GetGradeSymbolsByUserOrgUnitRequest)
            Me.GetGradeSymbolsByUserOrgUnitAsync(GetGradeSymbolsByUserOrgUnitRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetGradeSymbolsByUserOrgUnitAsync(ByVal GetGradeSymbolsByUserOrgUnitRequest As GetGradeSymbolsByUserOrgUnitRequest, ByVal userState As Object)
            If (Me.GetGradeSymbolsByUserOrgUnitOperationCompleted Is Nothing) Then
                Me.GetGradeSymbolsByUserOrgUnitOperationCompleted = AddressOf Me.OnGetGradeSymbolsByUserOrgUnitOperationCompleted
            End If
            Me.InvokeAsync("GetGradeSymbolsByUserOrgUnit", New Object() {GetGradeSymbolsByUserOrgUnitRequest}, Me.GetGradeSymbolsByUserOrgUnitOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeSymbolsByUserOrgUnitOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeSymbolsByUserOrgUnitCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGradeSymbolsByUserOrgUnitCompleted(Me, New GetGradeSymbolsByUserOrgUnitCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Event GetGradeSymbolsByUserOrgUnitCompleted As GetGradeSymbolsByUserOrgUnitCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetG"& _ 
            "radeSymbolsByGradeObject", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetGradeSymbolsByGradeObject(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")> ByVal GetGradeSymbolsByGradeObjectRequest As GetGradeSymbolsByGradeObjectRequest) As <System.Xml.Serialization.XmlElementAttribute("GetGradeSymbolsByGradeObjectResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")> GetGradeSymbolsByGradeObjectResponse
            ' The header attributes here list ResponseHeader first. Each attribute names its own
            ' property and direction, so both headers flow the same way as in the other
            ' operations.
            Dim results() As Object = Me.Invoke("GetGradeSymbolsByGradeObject", New Object() {GetGradeSymbolsByGradeObjectRequest})
            Return CType(results(0),GetGradeSymbolsByGradeObjectResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetGradeSymbolsByGradeObjectAsync(ByVal GetGradeSymbolsByGradeObjectRequest As GetGradeSymbolsByGradeObjectRequest)
            Me.GetGradeSymbolsByGradeObjectAsync(GetGradeSymbolsByGradeObjectRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetGradeSymbolsByGradeObjectAsync(ByVal GetGradeSymbolsByGradeObjectRequest As GetGradeSymbolsByGradeObjectRequest, ByVal userState As Object)
            If (Me.GetGradeSymbolsByGradeObjectOperationCompleted Is Nothing) Then
                Me.GetGradeSymbolsByGradeObjectOperationCompleted = AddressOf Me.OnGetGradeSymbolsByGradeObjectOperationCompleted
            End If
            ' userState comes back unchanged in the event arguments, so a caller can match results
            ' when several lookups are outstanding.
            Me.InvokeAsync("GetGradeSymbolsByGradeObject", New Object() {GetGradeSymbolsByGradeObjectRequest}, Me.GetGradeSymbolsByGradeObjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeSymbolsByGradeObjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeSymbolsByGradeObjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGradeSymbolsByGradeObjectCompleted(Me, New GetGradeSymbolsByGradeObjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Event GetGradeSymbolsByGradeObjectCompleted As GetGradeSymbolsByGradeObjectCompletedEventHandler
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels only the outstanding call that was started with this same userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Same rule as in the v1_1 client. Both copies must change together to keep the two
        ''' clients' credential behaviour the same.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlRootAttribute("RequestHeader", [Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0", IsNullable:=false)>  _
    Public Class RequestHeaderInfo
        Inherits SoapHeaderBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RequestHeaderInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseHeaderInfo))>  _
    Public MustInherit Class SoapHeaderBase
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Fields shared by the request and response headers. Both derived classes inherit them,
        ''' and the XmlInclude list on this base lets the serializer write and read either subtype.
        ''' </summary>
        Private versionField As String
        
        ''' <summary>
        ''' The name is kept as spelled because it sets the XML element name the service sees.
        ''' Renaming the property would change the serialized element.
        ''' </summary>
        Private corellationIdField As String
        
        ''' <summary>
        ''' Carried as plain string content in the header element. The caller supplies the value,
        ''' since nothing in these clients fills it.
        ''' </summary>
        Private authenticationTokenField As String
        
        ''' <summary>
        ''' XmlAnyAttribute collects any attributes on the header element that match no declared
        ''' property. They are kept when a header is read and written back out when it is
        ''' serialized.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CorellationId() As String
            Get
                Return Me.corellationIdField
            End Get
            Set
                Me.corellationIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AuthenticationToken() As String
            Get
                Return Me.authenticationTokenField
            End Get
            Set
                Me.authenticationTokenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")>  _
    Public Class GetGradeSymbolsByGradeObjectRequest
        
        ''' <summary>
        ''' Body for GetGradeSymbolsByGradeObject in the v1_2 namespace, carrying one org-unit
        ''' identifier and one grade-object identifier. Each is serialized only when set.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        Private gradeObjectIdField As Identifier
        
        '''<remarks/>
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set
                Me.gradeObjectIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>  _
    Public Class Identifier
        
        ''' <summary>
        ''' Pairs an Id string with a Source string. Each request class in this file refers to
        ''' entities through this pair rather than through a bare string.
        ''' </summary>
        Private idField As String
        
        Private sourceField As String
        
        '''<remarks/>
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Source() As String
            Get
                Return Me.sourceField
            End Get
            Set
                Me.sourceField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")>  _
    Public Class GetGradeSymbolsByUserOrgUnitRequest
        
        ''' <summary>
        ''' Body for GetGradeSymbolsByUserOrgUnit, combining an org-unit identifier with a user
        ''' identifier. Leave either Nothing and its element is left out of the message.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        Private userIdField As Identifier
        
        '''<remarks/>
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_2")>  _
    Public Class GetFinalGradeSymbolsByUserRequest
        
        ''' <summary>
        ''' Body for GetFinalGradeSymbolsByUser. A single user identifier is the only input.
        ''' </summary>
        Private userIdField As Identifier
        
        '''<remarks/>
        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_1")>  _
    Public Class GetFinalGradeValuesByUserRequest
        
        ''' <summary>
        ''' Body for the v1_1 GetFinalGradeValuesByUser operation. Its XML type sits in the v1_1
        ''' namespace, matching the parameter attribute on that client method.
        ''' </summary>
        Private userIdField As Identifier
        
        '''<remarks/>
        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>  _
    Public Class GetGradeValuesByOrgUnitRequest
        
        ''' <summary>
        ''' Carries a single org-unit identifier. Its XML type sits in the v1_0 service namespace,
        ''' unlike the v1_1 and v1_2 request bodies above.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        '''<remarks/>
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>  _
    Public Class GetGradeValuesByUserRequest
        
        ''' <summary>
        ''' A v1_0 request carrying only a user identifier.
        ''' </summary>
        Private userIdField As Identifier
        
        '''<remarks/>
        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>  _
    Public Class GetGradeValuesByGradeObjectRequest
        
        ''' <summary>
        ''' A v1_0 request that pairs an org-unit identifier with a grade-object identifier, like
        ''' the v1_2 grade-object request but in the older namespace.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        Private gradeObjectIdField As Identifier
        
        '''<remarks/>
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set
                Me.gradeObjectIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>  _
    Public Class GetGradeValuesByOrgUnitUserRequest
        
        ''' <summary>
        ''' A v1_0 request that narrows a lookup to one user within one org unit.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        Private userIdField As Identifier
        
        '''<remarks/>
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")>  _
    Public Class GetGradeValueByGradeObjectUserRequest
        
        ''' <summary>
        ''' Three identifiers that together select one grade object for one user in one org unit.
        ''' Each is serialized only when it is set.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        Private gradeObjectIdField As Identifier
        
        Private userIdField As Identifier
        
        '''<remarks/>
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GradeObjectId() As Identifier
            Get
                Return Me.gradeObjectIdField
            End Get
            Set
                Me.gradeObjectIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
    End Class
    
End Namespace
