' Three SOAP client proxies for user-management operations, each exposing one call: users by org
' unit role, active course offerings, and the extended active-course-offerings query. All three
' start at the same configured endpoint. Each sends its RequestHeader as a SOAP header and stores
' the reply's header in ResponseHeader. Each offers a blocking call and an event-based
' asynchronous variant whose completion passes through a lazily created callback. The constructor,
' the shadowed Url and UseDefaultCredentials properties, and a private flag work together so that
' a localhost endpoint on port 1024 or above gets the process's default credentials automatically,
' and loses them again if Url later moves away from it, unless the caller set credentials
' explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LUserWS

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="UserManagementService-v1_1", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrgUnitInfo))>  _
    Public Class UserManagementServicev1_1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Read at call time because the operation's SoapHeader attribute names the RequestHeader
        ''' property, so it must be assigned before calling; a value set once is reused by every
        ''' later call on this instance.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo

        ''' <summary>
        ''' The reply header is declared outbound only, so each completed call overwrites this
        ''' field; read it before issuing the next call.
        ''' </summary>
        Private responseHeaderField As ResponseHeaderInfo

        ''' <summary>
        ''' Created on the first asynchronous call and reused by every later one.
        ''' </summary>
        Private GetUsersByOrgUnitRoleOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' While false, the Url setter may switch default credentials off; any write through the
        ''' shadowed UseDefaultCredentials setter, or a non-local starting URL, sets it true for
        ''' good.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed setter while MyBase.Url is still empty, and
            ' IsLocalFileSystemWebService returns False for that, so this first assignment never
            ' touches credentials.
            Me.Url = My.MySettings.Default.TurningPoint_D2LUserWS_UserManagementService
            ' Example: a configured host of localhost on port 8080 takes this branch; the same
            ' host on port 80 falls to Else.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the line above, because the shadowed setter has just marked the
                ' choice explicit; resetting it lets a later move to a non-local Url undo this
                ' automatic choice.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Marking a non-local start as explicit means later Url changes never alter
                ' credentials on this instance.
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
        ''' Shadows hides the base member, so this logic runs only when Url is set through a
        ''' reference typed as this class; setting it through a SoapHttpClientProtocol reference
        ''' bypasses the credential check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: built with localhost on 8080 (default credentials on, flag false), then
                ' Url set to a remote host, so credentials are switched off before the change; if
                ' the caller had assigned UseDefaultCredentials in between, the flag is true and
                ' they stay as set.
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
                ' Any assignment, even one repeating the current value, marks the choice explicit
                ' and stops the Url setter from changing it later.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        '''<remarks/>
        Public Event GetUsersByOrgUnitRoleCompleted As GetUsersByOrgUnitRoleCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1/GetUsersByOrgUnitRole", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetUsersByOrgUnitRole(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_1")> ByVal GetUsersByOrgUnitRoleRequest As GetUsersByOrgUnitRoleRequest) As <System.Xml.Serialization.XmlElementAttribute("GetUsersByOrgUnitRoleResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_1")> GetUsersByOrgUnitRoleResponse
            ' Invoke serializes the request as the bare body element, attaches RequestHeader,
            ' posts to Url and blocks until the reply arrives; a SOAP fault comes back as an
            ' exception, not as a return value.
            Dim results() As Object = Me.Invoke("GetUsersByOrgUnitRole", New Object() {GetUsersByOrgUnitRoleRequest})
            ' With the Bare parameter style the whole response element is the single result, so
            ' index 0 is the only entry.
            Return CType(results(0),GetUsersByOrgUnitRoleResponse)
        End Function

        '''<remarks/>
        Public Overloads Sub GetUsersByOrgUnitRoleAsync(ByVal GetUsersByOrgUnitRoleRequest As GetUsersByOrgUnitRoleRequest)
            ' Nothing as user state means this call cannot be singled out later by CancelAsync.
            Me.GetUsersByOrgUnitRoleAsync(GetUsersByOrgUnitRoleRequest, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub GetUsersByOrgUnitRoleAsync(ByVal GetUsersByOrgUnitRoleRequest As GetUsersByOrgUnitRoleRequest, ByVal userState As Object)
            ' Lazy creation keeps one delegate per instance instead of allocating one on every
            ' call.
            If (Me.GetUsersByOrgUnitRoleOperationCompleted Is Nothing) Then
                Me.GetUsersByOrgUnitRoleOperationCompleted = AddressOf Me.OnGetUsersByOrgUnitRoleOperationCompleted
            End If
            ' Returns at once; the base class runs the request and invokes the callback on the
            ' synchronization context captured when the call started, so handlers attached from a
            ' UI thread run on that thread.
            Me.InvokeAsync("GetUsersByOrgUnitRole", New Object() {GetUsersByOrgUnitRoleRequest}, Me.GetUsersByOrgUnitRoleOperationCompleted, userState)
        End Sub

        Private Sub OnGetUsersByOrgUnitRoleOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result, including any error, is dropped silently.
            If (Not (Me.GetUsersByOrgUnitRoleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failed or cancelled call still raises the event, with Error or Cancelled set,
                ' so handlers must check those before reading the result.
                RaiseEvent GetUsersByOrgUnitRoleCompleted(Me, New GetUsersByOrgUnitRoleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call that was started with the same userState object.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Judges "local" only from the host text and the port, without a network lookup.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Null and String.Empty return False before a Uri is built.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string throws UriFormatException here, which can surface
            ' from the constructor or from the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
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
     System.Web.Services.WebServiceBindingAttribute(Name:="UserManagementService-v1_2", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrgUnitInfo))>  _
    Public Class UserManagementServicev1_2
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Header objects belong to each instance, so a proxy of this class needs its own
        ''' RequestHeader even if another proxy already has one.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo

        Private responseHeaderField As ResponseHeaderInfo

        ''' <summary>
        ''' Built on first use by the two-argument asynchronous overload.
        ''' </summary>
        Private GetActiveCourseOfferingsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Same rule as the first class: only explicit choices or a non-local start set this to
        ''' True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Reads the same setting as the other two classes, so all three target one endpoint
            ' until Url is reassigned.
            Me.Url = My.MySettings.Default.TurningPoint_D2LUserWS_UserManagementService
            ' The order of the next two lines matters for the same reason as in the first class:
            ' the setter raises the flag, and the reset must follow it.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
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

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are reset only for a move from a local to a non-local address while
                ' the choice is still automatic; local-to-local or remote-to-anything moves leave
                ' them alone.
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
                ' Writing the base property first and then the flag means a failed base assignment
                ' leaves the flag unchanged.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        '''<remarks/>
        Public Event GetActiveCourseOfferingsCompleted As GetActiveCourseOfferingsCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/UserManagementService-v1/GetActiveCourseOfferings", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetActiveCourseOfferings(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_2")> ByVal GetActiveCourseOfferingsRequest As GetActiveCourseOfferingsRequest) As <System.Xml.Serialization.XmlElementAttribute("GetActiveCourseOfferingsResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_2")> GetActiveCourseOfferingsResponse
            ' The SOAP action sent comes from the SoapDocumentMethod attribute above, not from
            ' Url, and its path differs from the one used by the first class's operation.
            Dim results() As Object = Me.Invoke("GetActiveCourseOfferings", New Object() {GetActiveCourseOfferingsRequest})
            Return CType(results(0),GetActiveCourseOfferingsResponse)
        End Function

        '''<remarks/>
        Public Overloads Sub GetActiveCourseOfferingsAsync(ByVal GetActiveCourseOfferingsRequest As GetActiveCourseOfferingsRequest)
            ' Delegates with Nothing as state, matching the first class's single-argument
            ' overload.
            Me.GetActiveCourseOfferingsAsync(GetActiveCourseOfferingsRequest, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub GetActiveCourseOfferingsAsync(ByVal GetActiveCourseOfferingsRequest As GetActiveCourseOfferingsRequest, ByVal userState As Object)
            If (Me.GetActiveCourseOfferingsOperationCompleted Is Nothing) Then
                Me.GetActiveCourseOfferingsOperationCompleted = AddressOf Me.OnGetActiveCourseOfferingsOperationCompleted
            End If
            ' Completion reaches OnGetActiveCourseOfferingsOperationCompleted with an
            ' InvokeCompletedEventArgs, which is what its cast expects.
            Me.InvokeAsync("GetActiveCourseOfferings", New Object() {GetActiveCourseOfferingsRequest}, Me.GetActiveCourseOfferingsOperationCompleted, userState)
        End Sub

        Private Sub OnGetActiveCourseOfferingsOperationCompleted(ByVal arg As Object)
            ' The generated backing field of the event is checked so that no argument object is
            ' built when nobody listens.
            If (Not (Me.GetActiveCourseOfferingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed through unchanged as the base array; the event argument type
                ' decides how the response is exposed to handlers.
                RaiseEvent GetActiveCourseOfferingsCompleted(Me, New GetActiveCourseOfferingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Hides the base member only by signature; cancellation still depends on the userState
            ' supplied when the call started.
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Ports below 1024 never count as local, even on localhost.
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
     System.Web.Services.WebServiceBindingAttribute(Name:="UserManagementService-v1_3", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrgUnitInfo))>  _
    Public Class UserManagementServicev1_3
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Sent with GetActiveCourseOfferingsEx through the SoapHeader attribute naming
        ''' RequestHeader.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo

        Private responseHeaderField As ResponseHeaderInfo

        ''' <summary>
        ''' Set on the first call to the two-argument asynchronous overload and kept for the
        ''' instance's life.
        ''' </summary>
        Private GetActiveCourseOfferingsExOperationCompleted As System.Threading.SendOrPostCallback

        Private useDefaultCredentialsSetExplicitly As Boolean

        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The flag starts False, so if the setting is a local address the constructor branch
            ' below decides the final state.
            Me.Url = My.MySettings.Default.TurningPoint_D2LUserWS_UserManagementService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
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

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Checks the current base Url before it is replaced, so the comparison is between
                ' the old and new addresses.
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
        Public Event GetActiveCourseOfferingsExCompleted As GetActiveCourseOfferingsExCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/UserManagementService-v1/GetActiveCourseOfferingsEx", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out)>  _
        Public Function GetActiveCourseOfferingsEx(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_3")> ByVal GetActiveCourseOfferingsExRequest As GetActiveCourseOfferingsExRequest) As <System.Xml.Serialization.XmlElementAttribute("GetActiveCourseOfferingsExResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_3")> GetActiveCourseOfferingsExResponse
            ' The attribute order on this method differs from the other two classes; this changes
            ' nothing, since each attribute is read by its type.
            Dim results() As Object = Me.Invoke("GetActiveCourseOfferingsEx", New Object() {GetActiveCourseOfferingsExRequest})
            Return CType(results(0),GetActiveCourseOfferingsExResponse)
        End Function

        '''<remarks/>
        Public Overloads Sub GetActiveCourseOfferingsExAsync(ByVal GetActiveCourseOfferingsExRequest As GetActiveCourseOfferingsExRequest)
            Me.GetActiveCourseOfferingsExAsync(GetActiveCourseOfferingsExRequest, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub GetActiveCourseOfferingsExAsync(ByVal GetActiveCourseOfferingsExRequest As GetActiveCourseOfferingsExRequest, ByVal userState As Object)
            If (Me.GetActiveCourseOfferingsExOperationCompleted Is Nothing) Then
                Me.GetActiveCourseOfferingsExOperationCompleted = AddressOf Me.OnGetActiveCourseOfferingsExOperationCompleted
            End If
            ' Each request is wrapped in a one-element array because the Bare style maps the
            ' single parameter to the whole SOAP body.
            Me.InvokeAsync("GetActiveCourseOfferingsEx", New Object() {GetActiveCourseOfferingsExRequest}, Me.GetActiveCourseOfferingsExOperationCompleted, userState)
        End Sub

        Private Sub OnGetActiveCourseOfferingsExOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetActiveCourseOfferingsExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with this proxy as sender, so one handler attached to several proxies can
                ' tell them apart.
                RaiseEvent GetActiveCourseOfferingsExCompleted(Me, New GetActiveCourseOfferingsExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Same test as the other classes: the host must read localhost ignoring case and the
            ' port must be at least 1024.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

End Namespace
