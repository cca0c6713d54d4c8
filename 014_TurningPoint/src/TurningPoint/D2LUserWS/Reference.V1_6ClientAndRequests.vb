' Holds a SOAP client for version 1_6 of a user management web service, built on
' SoapHttpClientProtocol, along with the XML-serializable header and request types it sends. Each
' of the six operations has three parts: a blocking function that calls Invoke, two async
' overloads that call InvokeAsync with a callback created on first use, and a private handler that
' turns the completion into a public event. The RequestHeader property is written into every
' outgoing message, and the reply header is read back into ResponseHeader. Set RequestHeader
' before calling, and read ResponseHeader after the call returns. The shadowed Url and
' UseDefaultCredentials properties share a flag. Default credentials that the constructor turned
' on for a localhost endpoint are dropped when the client is pointed at a non-localhost endpoint.
Namespace TurningPoint.D2LUserWS
    
    ''' <summary>
    ''' The XmlInclude attributes register the derived header, error, org unit and response types
    ''' with the serializer. That lets it write and read them wherever a base type is declared.
    ''' Without them, a derived instance would fail to serialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="UserManagementService-v1_6", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrgUnitInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase))>  _
    Public Class UserManagementServicev1_6
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each operation's SoapHeaderAttribute("RequestHeader") names the public RequestHeader
        ''' property, and the framework reads it by that name. If it is Nothing, no request header
        ''' element is sent. Renaming the property without updating the attributes breaks every
        ''' call.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo
        
        ''' <summary>
        ''' Every operation declares this header with Direction Out, so it is overwritten from the
        ''' reply after each call. It reflects only the most recent completed operation. With
        ''' concurrent async calls, it holds whichever reply arrived last.
        ''' </summary>
        Private responseHeaderField As ResponseHeaderInfo
        
        ''' <summary>
        ''' Callback delegates for InvokeAsync, one per operation. Each stays Nothing until the
        ''' first async call of its operation creates it, and it is then reused for all later calls.
        ''' </summary>
        Private GetProfileByUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProfilePictureOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateProfileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUsersByGroupOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUsersBySectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUsersByCourseOfferingsIndexOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor itself turned on default credentials because the URL
        ''' pointed at localhost. Any later assignment through the shadowed UseDefaultCredentials
        ''' property sets it to True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings. The assignment goes through the
            ' shadowed Url setter, not straight to the base property.
            Me.Url = My.MySettings.Default.TurningPoint_D2LUserWS_UserManagementService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other URL the flag is set to True, so later Url changes never touch
                ' UseDefaultCredentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Property RequestHeader() As RequestHeaderInfo
            Get
                Return Me.requestHeaderField
            End Get
            Set
                Me.requestHeaderField = value
            End Set
        End Property
        
        Public Property ResponseHeader() As ResponseHeaderInfo
            Get
                Return Me.responseHeaderField
            End Get
            Set
                Me.responseHeaderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The setter clears default credentials only when all three conditions hold: the current
        ''' URL is localhost, the credentials were not set by the caller, and the new URL is not
        ''' localhost. For example, the constructor loads a localhost URL on port 8080 and turns
        ''' credentials on with the flag False. Assigning a URL for another host then turns them
        ''' off. Assigning localhost on port 9090 keeps them on.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is changed after the credential check, because the check must
                ' compare the old URL with the new value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, marks the setting as the caller's choice.
        ''' From then on the Url setter leaves it alone.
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
        ''' These events are raised only for calls started through the Async overloads. The
        ''' InvokeAsync machinery delivers the completion through the synchronization context
        ''' captured when the call began.
        ''' </summary>
        Public Event GetProfileByUserCompleted As GetProfileByUserCompletedEventHandler
        
        Public Event GetProfilePictureCompleted As GetProfilePictureCompletedEventHandler
        
        Public Event UpdateProfileCompleted As UpdateProfileCompletedEventHandler
        
        Public Event GetUsersByGroupCompleted As GetUsersByGroupCompletedEventHandler
        
        Public Event GetUsersBySectionCompleted As GetUsersBySectionCompletedEventHandler
        
        Public Event GetUsersByCourseOfferingsIndexCompleted As GetUsersByCourseOfferingsIndexCompletedEventHandler
        
        ''' <summary>
        ''' The Bare parameter style makes the request object itself the SOAP body element, in the
        ''' v1_6 namespace, and the reply body is read back as GetProfileByUserResponse. The
        ''' SOAPAction value uses a different path from the body namespace, so both strings must
        ''' match what the service expects.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/client/UserManagementService-v1/GetProfileByUser"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out)>  _
        Public Function GetProfileByUser(  _
                    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
                    ByVal GetProfileByUserRequest As GetProfileByUserRequest) As <System.Xml.Serialization.XmlElementAttribute("GetProfileByUserResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")> GetProfileByUserResponse
            ' Invoke finds this method's SOAP attributes by the name passed here, so the string
            ' must match the method name exactly. A SOAP fault in the reply is raised as a
            ' SoapException rather than returned.
            Dim results() As Object = Me.Invoke("GetProfileByUser", New Object() {GetProfileByUserRequest})
            ' Only one part is returned, so the result array has a single element that is cast to
            ' the response type.
            Return CType(results(0),GetProfileByUserResponse)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. The caller then has no state object for telling overlapping
        ''' completions apart or for cancelling this call with CancelAsync.
        ''' </summary>
        Public Overloads Sub GetProfileByUserAsync(ByVal GetProfileByUserRequest As GetProfileByUserRequest)
            Me.GetProfileByUserAsync(GetProfileByUserRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetProfileByUserAsync(ByVal GetProfileByUserRequest As GetProfileByUserRequest, ByVal userState As Object)
            ' The delegate is created lazily and cached in the field, so repeated async calls
            ' share a single callback instance.
            If (Me.GetProfileByUserOperationCompleted Is Nothing) Then
                Me.GetProfileByUserOperationCompleted = AddressOf Me.OnGetProfileByUserOperationCompleted
            End If
            Me.InvokeAsync("GetProfileByUser", New Object() {GetProfileByUserRequest}, Me.GetProfileByUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the async call finishes. If no handler is attached to
        ''' GetProfileByUserCompleted, the result is dropped, including any error, and the caller is
        ''' never told.
        ''' </summary>
        Private Sub OnGetProfileByUserOperationCompleted(ByVal arg As Object)
            ' GetProfileByUserCompletedEvent is the backing delegate field that VB creates for the
            ' event. Testing it for Nothing is how the code detects that no handler is attached.
            If (Not (Me.GetProfileByUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the results array, any error, the cancelled flag and the caller's
                ' userState into the event arguments unchanged.
                RaiseEvent GetProfileByUserCompleted(Me, New GetProfileByUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as GetProfileByUser: a bare literal body, the RequestHeader sent, and the
        ''' ResponseHeader filled from the reply. The order of the attributes in this list has no
        ''' effect.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/client/UserManagementService-v1/GetProfilePicture"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader")>  _
        Public Function GetProfilePicture(  _
                    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
                    ByVal GetProfilePictureRequest As GetProfilePictureRequest) As <System.Xml.Serialization.XmlElementAttribute("GetProfilePictureResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")> GetProfilePictureResponse
            ' The operation name string must match this method's name so Invoke can find its
            ' attributes.
            Dim results() As Object = Me.Invoke("GetProfilePicture", New Object() {GetProfilePictureRequest})
            Return CType(results(0),GetProfilePictureResponse)
        End Function
        
        Public Overloads Sub GetProfilePictureAsync(ByVal GetProfilePictureRequest As GetProfilePictureRequest)
            Me.GetProfilePictureAsync(GetProfilePictureRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached callback is created on the first call and reused afterward. userState is
        ''' handed back in the completed event.
        ''' </summary>
        Public Overloads Sub GetProfilePictureAsync(ByVal GetProfilePictureRequest As GetProfilePictureRequest, ByVal userState As Object)
            If (Me.GetProfilePictureOperationCompleted Is Nothing) Then
                Me.GetProfilePictureOperationCompleted = AddressOf Me.OnGetProfilePictureOperationCompleted
            End If
            Me.InvokeAsync("GetProfilePicture", New Object() {GetProfilePictureRequest}, Me.GetProfilePictureOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetProfilePictureCompleted only if a handler is attached. Otherwise the outcome,
        ''' including any error, is discarded.
        ''' </summary>
        Private Sub OnGetProfilePictureOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProfilePictureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProfilePictureCompleted(Me, New GetProfilePictureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' UpdateProfile sends an UpdateProfileRequest as the bare body element and returns the
        ''' deserialized UpdateProfileResponse. It sends and receives headers like the other
        ''' operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/client/UserManagementService-v1/UpdateProfile", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out)>  _
        Public Function UpdateProfile(  _
                    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
                    ByVal UpdateProfileRequest As UpdateProfileRequest) As <System.Xml.Serialization.XmlElementAttribute("UpdateProfileResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")> UpdateProfileResponse
            ' Any fault from the service surfaces as an exception here, so callers of the blocking
            ' form must handle it. The async form reports it through the event's error instead.
            Dim results() As Object = Me.Invoke("UpdateProfile", New Object() {UpdateProfileRequest})
            Return CType(results(0),UpdateProfileResponse)
        End Function
        
        Public Overloads Sub UpdateProfileAsync(ByVal UpdateProfileRequest As UpdateProfileRequest)
            Me.UpdateProfileAsync(UpdateProfileRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the callback once, then starts the call. The method returns before any network
        ''' work completes.
        ''' </summary>
        Public Overloads Sub UpdateProfileAsync(ByVal UpdateProfileRequest As UpdateProfileRequest, ByVal userState As Object)
            If (Me.UpdateProfileOperationCompleted Is Nothing) Then
                Me.UpdateProfileOperationCompleted = AddressOf Me.OnUpdateProfileOperationCompleted
            End If
            Me.InvokeAsync("UpdateProfile", New Object() {UpdateProfileRequest}, Me.UpdateProfileOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the generic completion argument into the typed UpdateProfileCompleted event,
        ''' but only when a handler is attached.
        ''' </summary>
        Private Sub OnUpdateProfileOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateProfileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateProfileCompleted(Me, New UpdateProfileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetUsersByGroup sends a GetUsersByGroupRequest, which carries a single org unit
        ''' Identifier, as the bare body element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/client/UserManagementService-v1/GetUsersByGroup"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out)>  _
        Public Function GetUsersByGroup(  _
                    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
                    ByVal GetUsersByGroupRequest As GetUsersByGroupRequest) As <System.Xml.Serialization.XmlElementAttribute("GetUsersByGroupResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")> GetUsersByGroupResponse
            ' The string must match the method name so Invoke can locate its attributes.
            Dim results() As Object = Me.Invoke("GetUsersByGroup", New Object() {GetUsersByGroupRequest})
            Return CType(results(0),GetUsersByGroupResponse)
        End Function
        
        Public Overloads Sub GetUsersByGroupAsync(ByVal GetUsersByGroupRequest As GetUsersByGroupRequest)
            Me.GetUsersByGroupAsync(GetUsersByGroupRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the GetUsersByGroup callback on first use. Each operation has its own callback
        ''' field, so the six operations never share one.
        ''' </summary>
        Public Overloads Sub GetUsersByGroupAsync(ByVal GetUsersByGroupRequest As GetUsersByGroupRequest, ByVal userState As Object)
            If (Me.GetUsersByGroupOperationCompleted Is Nothing) Then
                Me.GetUsersByGroupOperationCompleted = AddressOf Me.OnGetUsersByGroupOperationCompleted
            End If
            Me.InvokeAsync("GetUsersByGroup", New Object() {GetUsersByGroupRequest}, Me.GetUsersByGroupOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUsersByGroupCompleted with the raw result array when a handler is attached.
        ''' Otherwise nothing happens.
        ''' </summary>
        Private Sub OnGetUsersByGroupOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUsersByGroupCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUsersByGroupCompleted(Me, New GetUsersByGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAPAction literal is split across two strings joined with &amp;. The full action is
        ''' their concatenation, so an edit must keep both halves together.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/client/UserManagementService-v1/GetUsersBySectio"& _ 
            "n", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out)>  _
        Public Function GetUsersBySection(  _
                    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
                    ByVal GetUsersBySectionRequest As GetUsersBySectionRequest) As <System.Xml.Serialization.XmlElementAttribute("GetUsersBySectionResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")> GetUsersBySectionResponse
            ' The single returned element is cast to GetUsersBySectionResponse.
            Dim results() As Object = Me.Invoke("GetUsersBySection", New Object() {GetUsersBySectionRequest})
            Return CType(results(0),GetUsersBySectionResponse)
        End Function
        
        Public Overloads Sub GetUsersBySectionAsync(ByVal GetUsersBySectionRequest As GetUsersBySectionRequest)
            Me.GetUsersBySectionAsync(GetUsersBySectionRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the section lookup asynchronously through the lazily created callback.
        ''' </summary>
        Public Overloads Sub GetUsersBySectionAsync(ByVal GetUsersBySectionRequest As GetUsersBySectionRequest, ByVal userState As Object)
            If (Me.GetUsersBySectionOperationCompleted Is Nothing) Then
                Me.GetUsersBySectionOperationCompleted = AddressOf Me.OnGetUsersBySectionOperationCompleted
            End If
            Me.InvokeAsync("GetUsersBySection", New Object() {GetUsersBySectionRequest}, Me.GetUsersBySectionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUsersBySectionCompleted only when a handler is attached. Errors are otherwise
        ''' lost.
        ''' </summary>
        Private Sub OnGetUsersBySectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUsersBySectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUsersBySectionCompleted(Me, New GetUsersBySectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The request for this operation holds a list of course offerings plus two optional index
        ''' values, all sent as the bare body element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/client/UserManagementService-v1/GetUsersByCourseO"& _ 
            "fferingsIndex", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetUsersByCourseOfferingsIndex(  _
                    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
                    ByVal GetUsersByCourseOfferingsIndexRequest As GetUsersByCourseOfferingsIndexRequest) As <System.Xml.Serialization.XmlElementAttribute("GetUsersByCourseOfferingsIndexResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")> GetUsersByCourseOfferingsIndexResponse
            ' Blocks until the reply arrives or a fault is raised as an exception.
            Dim results() As Object = Me.Invoke("GetUsersByCourseOfferingsIndex", New Object() {GetUsersByCourseOfferingsIndexRequest})
            Return CType(results(0),GetUsersByCourseOfferingsIndexResponse)
        End Function
        
        Public Overloads Sub GetUsersByCourseOfferingsIndexAsync(ByVal GetUsersByCourseOfferingsIndexRequest As GetUsersByCourseOfferingsIndexRequest)
            Me.GetUsersByCourseOfferingsIndexAsync(GetUsersByCourseOfferingsIndexRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the callback on first use and hands userState to InvokeAsync, which returns it
        ''' in the completed event.
        ''' </summary>
        Public Overloads Sub GetUsersByCourseOfferingsIndexAsync(ByVal GetUsersByCourseOfferingsIndexRequest As GetUsersByCourseOfferingsIndexRequest, ByVal userState As Object)
            If (Me.GetUsersByCourseOfferingsIndexOperationCompleted Is Nothing) Then
                Me.GetUsersByCourseOfferingsIndexOperationCompleted = AddressOf Me.OnGetUsersByCourseOfferingsIndexOperationCompleted
            End If
            Me.InvokeAsync("GetUsersByCourseOfferingsIndex", New Object() {GetUsersByCourseOfferingsIndexRequest}, Me.GetUsersByCourseOfferingsIndexOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUsersByCourseOfferingsIndexCompleted when a handler is attached. Otherwise the
        ''' completion is discarded.
        ''' </summary>
        Private Sub OnGetUsersByCourseOfferingsIndexOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUsersByCourseOfferingsIndexCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUsersByCourseOfferingsIndexCompleted(Me, New GetUsersByCourseOfferingsIndexCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending async call that was started with
        ''' the same userState object. The Shadows keyword only hides the inherited member under the
        ''' same signature.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as local: the host must be "localhost" in any letter
        ''' case, and the port must be 1024 or higher. Nothing and String.Empty return False before
        ''' parsing. Any other string must be an absolute URI, or New Uri throws UriFormatException.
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
    
    ''' <summary>
    ''' RequestHeaderInfo is written as the RequestHeader root element in the common namespace. It
    ''' adds no members of its own, so it carries only Version, CorellationId, AuthenticationToken
    ''' and any extra attributes from SoapHeaderBase.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlRootAttribute("RequestHeader", [Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0", IsNullable:=false)>  _
    Public Class RequestHeaderInfo
        Inherits SoapHeaderBase
    End Class
    
    ''' <summary>
    ''' SoapHeaderBase is the MustInherit base for the request and response headers, and it derives
    ''' from SoapHeader so the framework can attach it to messages. The XmlInclude attributes let a
    ''' declared base type hold either concrete header.
    ''' </summary>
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
        ''' The Version, CorellationId and AuthenticationToken fields are plain strings that the
        ''' code passes through unchecked. A member left as Nothing is omitted from the serialized
        ''' header.
        ''' </summary>
        Private versionField As String
        
        Private corellationIdField As String
        
        ''' <summary>
        ''' The AuthenticationToken value goes out in the RequestHeader of every call made while
        ''' this header object is assigned to the client.
        ''' </summary>
        Private authenticationTokenField As String
        
        ''' <summary>
        ''' XmlAnyAttribute collects any attributes on the header element that map to no other
        ''' member, so attributes received in a reply header can still be read here. Set this array
        ''' to add extra attributes to an outgoing header.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property CorellationId() As String
            Get
                Return Me.corellationIdField
            End Get
            Set
                Me.corellationIdField = value
            End Set
        End Property
        
        Public Property AuthenticationToken() As String
            Get
                Return Me.authenticationTokenField
            End Get
            Set
                Me.authenticationTokenField = value
            End Set
        End Property
        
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>  _
    Public Class OrgUnitIdentifier
        
        Private orgUnitIdField As Identifier
        
        Private orgUnitRoleField As OrgUnitSemanticRole
        
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
        
        Public Property OrgUnitRole() As OrgUnitSemanticRole
            Get
                Return Me.orgUnitRoleField
            End Get
            Set
                Me.orgUnitRoleField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>  _
    Public Class Identifier
        
        Private idField As String
        
        Private sourceField As String
        
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property Source() As String
            Get
                Return Me.sourceField
            End Get
            Set
                Me.sourceField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
    Public Class GetUsersByCourseOfferingsIndexRequest
        
        Private courseOfferingsField() As OrgUnitIdentifier
        
        Private minIndexField As System.Nullable(Of Integer)
        
        Private maxIndexField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Serialized as a CourseOfferings wrapper element containing one item element per entry.
        ''' The items are in the org units namespace, not the request's own namespace. A Nothing
        ''' array is omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>  _
        Public Property CourseOfferings() As OrgUnitIdentifier()
            Get
                Return Me.courseOfferingsField
            End Get
            Set
                Me.courseOfferingsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable True means a MinIndex of Nothing is still written, as an element marked
        ''' xsi:nil, rather than left out. A value such as 0 is written as a plain number.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MinIndex() As System.Nullable(Of Integer)
            Get
                Return Me.minIndexField
            End Get
            Set
                Me.minIndexField = value
            End Set
        End Property
        
        ''' <summary>
        ''' MaxIndex follows the same rule as MinIndex. Nothing produces a nil element. The code
        ''' neither checks this value against MinIndex nor limits its range.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MaxIndex() As System.Nullable(Of Integer)
            Get
                Return Me.maxIndexField
            End Get
            Set
                Me.maxIndexField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
    Public Class GetUsersBySectionRequest
        
        Private orgUnitIdField As Identifier
        
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
    Public Class GetUsersByGroupRequest
        
        Private orgUnitIdField As Identifier
        
        Public Property OrgUnitId() As Identifier
            Get
                Return Me.orgUnitIdField
            End Get
            Set
                Me.orgUnitIdField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>  _
    Public Class UpdateProfileRequest
        
        Private userIdField As Identifier
        
        Private userProfileField As UserProfileType
        
        Public Property UserId() As Identifier
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
        
        Public Property UserProfile() As UserProfileType
            Get
                Return Me.userProfileField
            End Get
            Set
                Me.userProfileField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_1")>  _
    Public Class UserProfileType
        
        Private fieldsField() As UserProfileFieldType
        
        Private userIdField As Identifier
        
        ''' <summary>
        ''' XmlElement("Fields") on an array flattens it: each entry is written as a repeated Fields
        ''' element with no wrapper. CourseOfferings in the index request is written the other way,
        ''' inside a wrapper. An empty or Nothing array writes no Fields elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Fields")>  _
        Public Property Fields() As UserProfileFieldType()
            Get
                Return Me.fieldsField
            End Get
            Set
                Me.fieldsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This UserId sits inside the profile and is serialized separately from the UserId on
        ''' UpdateProfileRequest.
        ''' </summary>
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
