' A SOAP client proxy and its XML-serializable data types for an org unit management web service.
' A caller builds a request object, such as a LinkCourseOfferingToNavbarRequest holding Identifier
' values, and fills RequestHeader on the proxy. It then calls a synchronous method, which hands
' the request to SoapHttpClientProtocol.Invoke; the response header comes back into
' ResponseHeader. Each Async variant uses InvokeAsync with a lazily cached callback that raises
' the matching Completed event. The constructor takes the URL from application settings. The
' shadowed Url and UseDefaultCredentials properties share one flag, which decides whether default
' Windows credentials are switched off when the URL moves away from a high-port localhost.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LCourseWS
    
    ''' <summary>
    ''' Every SOAP operation below is bound to this binding name and namespace. The XmlInclude
    ''' entries register ResponseBase, BaseErrorInfo and SoapHeaderBase with the serializer, so that
    ''' derived types appearing in messages can be written and read polymorphically.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="OrgUnitManagementService-v1_2", [Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase))>  _
    Public Class OrgUnitManagementServicev1_2
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Sent as a SOAP header with every operation, because each proxy method carries
        ''' SoapHeaderAttribute("RequestHeader"). The framework finds the header member by that name
        ''' through reflection, so renaming the RequestHeader property without updating the
        ''' attributes would stop the header being bound.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo
        
        ''' <summary>
        ''' Filled by the framework when a call returns, because the attributes mark
        ''' "ResponseHeader" with Direction Out. Each completed call on this instance overwrites it,
        ''' so read it right after the call it belongs to.
        ''' </summary>
        Private responseHeaderField As ResponseHeaderInfo
        
        ''' <summary>
        ''' Each of these four callbacks stays Nothing until its first asynchronous call, then is
        ''' created once and reused for every later call of the same operation.
        ''' </summary>
        Private LinkCourseOfferingToNavbarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LinkCourseOfferingToHomepageOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetCourseOfferingColorsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConfigureCourseOfferingAppearanceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the credential choice is settled. It is True after any assignment
        ''' through the shadowed UseDefaultCredentials, and also when the constructor starts on a
        ''' non-local URL. The Url setter reads it to decide whether it may reset default
        ''' credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base SoapHttpClientProtocol must be initialised before Url and credentials are
            ' touched below.
            MyBase.New
            ' The endpoint comes from the generated application settings and is assigned through
            ' the shadowed Url setter of this class, not directly on the base.
            Me.Url = Global.My.MySettings.Default.TurningPoint_D2LCourseWS_OrgUnitManagementService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Assign this before calling an operation. The same header object is reused for every call
        ''' on this proxy instance until it is replaced.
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
        ''' Populated by the framework after each call rather than by callers. Because one field
        ''' serves all operations, concurrent calls on the same instance overwrite each other's
        ''' header.
        ''' </summary>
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
                ' All three must hold: the old URL is local, credentials were never set
                ' explicitly, and the new URL is not local. Going from one local URL to another
                ' leaves credentials unchanged.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This goes straight to the base property, so it does not mark the choice as
                    ' explicit. A later return to a local URL does not turn default credentials
                    ' back on, because nothing here enables them again.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is updated in every case, whether or not credentials were changed.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that every assignment, even of False, counts as an explicit
        ''' choice. Code that sets UseDefaultCredentials through a SoapHttpClientProtocol-typed
        ''' reference reaches the base property instead and does not set the flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once set, the flag is never cleared by this class, so the Url setter stops
                ' adjusting credentials for the life of the instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event LinkCourseOfferingToNavbarCompleted As LinkCourseOfferingToNavbarCompletedEventHandler
        
        '''<remarks/>
        Public Event LinkCourseOfferingToHomepageCompleted As LinkCourseOfferingToHomepageCompletedEventHandler
        
        '''<remarks/>
        Public Event SetCourseOfferingColorsCompleted As SetCourseOfferingColorsCompletedEventHandler
        
        '''<remarks/>
        Public Event ConfigureCourseOfferingAppearanceCompleted As ConfigureCourseOfferingAppearanceCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1/LinkCour"& _ 
            "seOfferingToNavbar", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function LinkCourseOfferingToNavbar(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")> ByVal LinkCourseOfferingToNavbarRequest As LinkCourseOfferingToNavbarRequest) As <System.Xml.Serialization.XmlElementAttribute("LinkCourseOfferingToNavbarResponse", [Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")> LinkCourseOfferingToNavbarResponse
            ' Invoke locates the attributes of the method named by the string, so the string must
            ' match this method's name. It serializes the request as the single bare literal body
            ' element, attaches RequestHeader, and returns the out values; element 0 is the
            ' deserialized response body. A SOAP fault surfaces as an exception rather than a
            ' return value.
            Dim results() As Object = Me.Invoke("LinkCourseOfferingToNavbar", New Object() {LinkCourseOfferingToNavbarRequest})
            ' The cast assumes the first result is the response type declared on the return
            ' attribute.
            Return CType(results(0),LinkCourseOfferingToNavbarResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LinkCourseOfferingToNavbarAsync(ByVal LinkCourseOfferingToNavbarRequest As LinkCourseOfferingToNavbarRequest)
            ' Passes Nothing as the user state, so handlers see UserState as Nothing and cannot
            ' tell calls apart by state.
            Me.LinkCourseOfferingToNavbarAsync(LinkCourseOfferingToNavbarRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LinkCourseOfferingToNavbarAsync(ByVal LinkCourseOfferingToNavbarRequest As LinkCourseOfferingToNavbarRequest, ByVal userState As Object)
            ' The delegate is built on the first async call only, so repeated calls do not
            ' allocate new callbacks.
            If (Me.LinkCourseOfferingToNavbarOperationCompleted Is Nothing) Then
                Me.LinkCourseOfferingToNavbarOperationCompleted = AddressOf Me.OnLinkCourseOfferingToNavbarOperationCompleted
            End If
            ' Returns at once. The framework sends the request in the background and later calls
            ' the cached callback, passing the state object that CancelAsync also uses to identify
            ' this call.
            Me.InvokeAsync("LinkCourseOfferingToNavbar", New Object() {LinkCourseOfferingToNavbarRequest}, Me.LinkCourseOfferingToNavbarOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the InvokeCompletedEventArgs the framework built and converts it into this
        ''' operation's typed event arguments.
        ''' </summary>
        Private Sub OnLinkCourseOfferingToNavbarOperationCompleted(ByVal arg As Object)
            ' LinkCourseOfferingToNavbarCompletedEvent is the backing delegate VB generates for
            ' the event. When no handler is attached, the result is dropped without being read.
            If (Not (Me.LinkCourseOfferingToNavbarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged. A failed
                ' call therefore reaches handlers through Error instead of being thrown on this
                ' path.
                RaiseEvent LinkCourseOfferingToNavbarCompleted(Me, New LinkCourseOfferingToNavbarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1/LinkCour"& _ 
            "seOfferingToHomepage", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function LinkCourseOfferingToHomepage(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")> ByVal LinkCourseOfferingToHomepageRequest As LinkCourseOfferingToHomepageRequest) As <System.Xml.Serialization.XmlElementAttribute("LinkCourseOfferingToHomepageResponse", [Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")> LinkCourseOfferingToHomepageResponse
            ' The request element uses the OrgUnitManagementService-v1_2 namespace, while the SOAP
            ' action in the attribute uses the v1 WSDL path. Both strings must match what the
            ' service expects, or the call is routed or deserialized wrongly.
            Dim results() As Object = Me.Invoke("LinkCourseOfferingToHomepage", New Object() {LinkCourseOfferingToHomepageRequest})
            ' The first out value is the homepage response body, cast to its generated type.
            Return CType(results(0),LinkCourseOfferingToHomepageResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LinkCourseOfferingToHomepageAsync(ByVal LinkCourseOfferingToHomepageRequest As LinkCourseOfferingToHomepageRequest)
            ' The convenience overload simply forwards with no user state.
            Me.LinkCourseOfferingToHomepageAsync(LinkCourseOfferingToHomepageRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LinkCourseOfferingToHomepageAsync(ByVal LinkCourseOfferingToHomepageRequest As LinkCourseOfferingToHomepageRequest, ByVal userState As Object)
            ' Lazy one-time creation of the homepage completion callback, kept in its own field so
            ' each operation raises only its own event.
            If (Me.LinkCourseOfferingToHomepageOperationCompleted Is Nothing) Then
                Me.LinkCourseOfferingToHomepageOperationCompleted = AddressOf Me.OnLinkCourseOfferingToHomepageOperationCompleted
            End If
            ' The operation name passed here must equal the one used in the synchronous
            ' LinkCourseOfferingToHomepage, because both look up the same method attributes.
            Me.InvokeAsync("LinkCourseOfferingToHomepage", New Object() {LinkCourseOfferingToHomepageRequest}, Me.LinkCourseOfferingToHomepageOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises LinkCourseOfferingToHomepageCompleted only when a handler is subscribed, wrapping
        ''' the framework's results in the typed homepage event arguments.
        ''' </summary>
        Private Sub OnLinkCourseOfferingToHomepageOperationCompleted(ByVal arg As Object)
            If (Not (Me.LinkCourseOfferingToHomepageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LinkCourseOfferingToHomepageCompleted(Me, New LinkCourseOfferingToHomepageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1/SetCours"& _ 
            "eOfferingColors", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function SetCourseOfferingColors(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")> ByVal SetCourseOfferingColorsRequest As SetCourseOfferingColorsRequest) As <System.Xml.Serialization.XmlElementAttribute("SetCourseOfferingColorsResponse", [Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")> SetCourseOfferingColorsResponse
            ' On this method the header attributes list ResponseHeader before RequestHeader; the
            ' order has no effect. RequestHeader is still sent and ResponseHeader still filled in.
            Dim results() As Object = Me.Invoke("SetCourseOfferingColors", New Object() {SetCourseOfferingColorsRequest})
            ' Returns the colors response taken from slot 0 of the Invoke results.
            Return CType(results(0),SetCourseOfferingColorsResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SetCourseOfferingColorsAsync(ByVal SetCourseOfferingColorsRequest As SetCourseOfferingColorsRequest)
            ' Forwards to the two-argument overload with Nothing as state.
            Me.SetCourseOfferingColorsAsync(SetCourseOfferingColorsRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SetCourseOfferingColorsAsync(ByVal SetCourseOfferingColorsRequest As SetCourseOfferingColorsRequest, ByVal userState As Object)
            ' The colors callback is built on first use, like the other three operations.
            If (Me.SetCourseOfferingColorsOperationCompleted Is Nothing) Then
                Me.SetCourseOfferingColorsOperationCompleted = AddressOf Me.OnSetCourseOfferingColorsOperationCompleted
            End If
            ' The request object is passed inside a one-element array because the bare parameter
            ' style maps the single argument to the whole SOAP body.
            Me.InvokeAsync("SetCourseOfferingColors", New Object() {SetCourseOfferingColorsRequest}, Me.SetCourseOfferingColorsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Only converts and raises when SetCourseOfferingColorsCompleted has subscribers.
        ''' </summary>
        Private Sub OnSetCourseOfferingColorsOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetCourseOfferingColorsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled from the framework are carried into the event arguments
                ' untouched.
                RaiseEvent SetCourseOfferingColorsCompleted(Me, New SetCourseOfferingColorsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1/Configur"& _ 
            "eCourseOfferingAppearance", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ConfigureCourseOfferingAppearance(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")> ByVal ConfigureCourseOfferingAppearanceRequest As ConfigureCourseOfferingAppearanceRequest) As <System.Xml.Serialization.XmlElementAttribute("ConfigureCourseOfferingAppearanceResponse", [Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")> ConfigureCourseOfferingAppearanceResponse
            ' Sends ConfigureCourseOfferingAppearanceRequest, which bundles the org unit, navbar,
            ' homepage and colors into one call. The separate link and colors operations each send
            ' a subset of these fields.
            Dim results() As Object = Me.Invoke("ConfigureCourseOfferingAppearance", New Object() {ConfigureCourseOfferingAppearanceRequest})
            ' Casts the first Invoke result to the appearance response type.
            Return CType(results(0),ConfigureCourseOfferingAppearanceResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConfigureCourseOfferingAppearanceAsync(ByVal ConfigureCourseOfferingAppearanceRequest As ConfigureCourseOfferingAppearanceRequest)
            ' Forwarding overload with no user state.
            Me.ConfigureCourseOfferingAppearanceAsync(ConfigureCourseOfferingAppearanceRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConfigureCourseOfferingAppearanceAsync(ByVal ConfigureCourseOfferingAppearanceRequest As ConfigureCourseOfferingAppearanceRequest, ByVal userState As Object)
            ' Creates the appearance completion delegate on the first async request only.
            If (Me.ConfigureCourseOfferingAppearanceOperationCompleted Is Nothing) Then
                Me.ConfigureCourseOfferingAppearanceOperationCompleted = AddressOf Me.OnConfigureCourseOfferingAppearanceOperationCompleted
            End If
            ' Starts the asynchronous appearance call. Completion is reported through
            ' OnConfigureCourseOfferingAppearanceOperationCompleted.
            Me.InvokeAsync("ConfigureCourseOfferingAppearance", New Object() {ConfigureCourseOfferingAppearanceRequest}, Me.ConfigureCourseOfferingAppearanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the appearance operation, mirroring the other three.
        ''' </summary>
        Private Sub OnConfigureCourseOfferingAppearanceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConfigureCourseOfferingAppearanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the results in ConfigureCourseOfferingAppearanceCompletedEventArgs for
                ' subscribers.
                RaiseEvent ConfigureCourseOfferingAppearanceCompleted(Me, New ConfigureCourseOfferingAppearanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The userState must be the same object passed to the Async call being cancelled,
            ' since the base class uses it to find the pending operation.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A URL that is Nothing, or the String.Empty instance, counts as non-local without
            ' being parsed.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for relative or malformed strings, so such a
            ' URL makes the Url setter or the constructor throw.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions are required: a high port alone, or localhost on a low port, gives
            ' False.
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
        ''' The version string is sent inside the SOAP header. Because SoapHeaderBase derives from
        ''' SoapHeader, RequestHeaderInfo instances serialize as a RequestHeader element in the
        ''' common-v1_0 namespace.
        ''' </summary>
        Private versionField As String
        
        ''' <summary>
        ''' The XML element name is taken from the property name CorellationId as spelled. Renaming
        ''' the property would change the element the service sees.
        ''' </summary>
        Private corellationIdField As String
        
        ''' <summary>
        ''' The authentication token is carried as plain header text in every call that uses this
        ''' header object; nothing here checks or refreshes it.
        ''' </summary>
        Private authenticationTokenField As String
        
        ''' <summary>
        ''' XmlAnyAttribute makes the serializer collect header attributes that match no property
        ''' into this array and write them back on output. Nothing means there are none.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")>  _
    Public Class ConfigureCourseOfferingAppearanceRequest
        
        ''' <summary>
        ''' Identifies the org unit the appearance settings apply to. The XmlSerializer omits a
        ''' reference-typed property that is Nothing, so an unset field produces no element.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        ''' <summary>
        ''' Navbar to link in the same call, given as an Identifier.
        ''' </summary>
        Private navbarIdField As Identifier
        
        ''' <summary>
        ''' Homepage to link in the same call, given as an Identifier.
        ''' </summary>
        Private homepageIdField As Identifier
        
        ''' <summary>
        ''' Nested colors object whose type is declared in the orgunits-v1_2 namespace rather than
        ''' the request's v1_2 WSDL namespace, so its child elements serialize in that namespace.
        ''' </summary>
        Private colorsField As ColorSettingsInfo
        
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
        Public Property NavbarId() As Identifier
            Get
                Return Me.navbarIdField
            End Get
            Set
                Me.navbarIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HomepageId() As Identifier
            Get
                Return Me.homepageIdField
            End Get
            Set
                Me.homepageIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Colors() As ColorSettingsInfo
            Get
                Return Me.colorsField
            End Get
            Set
                Me.colorsField = value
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
        ''' Id and Source are sent exactly as assigned. This class does not validate or normalise
        ''' either one.
        ''' </summary>
        Private idField As String
        
        ''' <summary>
        ''' A second string that is serialized alongside Id in the common-v1_0 namespace.
        ''' </summary>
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_2")>  _
    Public Class ColorSettingsInfo
        
        ''' <summary>
        ''' The three color strings pass through unchanged. Their format is not checked here, so any
        ''' value is sent to the service as is.
        ''' </summary>
        Private darkColorField As String
        
        ''' <summary>
        ''' Serialized as LightColor beside DarkColor and SoftColor.
        ''' </summary>
        Private lightColorField As String
        
        ''' <summary>
        ''' Serialized as the SoftColor element; like the others it is omitted when Nothing.
        ''' </summary>
        Private softColorField As String
        
        '''<remarks/>
        Public Property DarkColor() As String
            Get
                Return Me.darkColorField
            End Get
            Set
                Me.darkColorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LightColor() As String
            Get
                Return Me.lightColorField
            End Get
            Set
                Me.lightColorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SoftColor() As String
            Get
                Return Me.softColorField
            End Get
            Set
                Me.softColorField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")>  _
    Public Class SetCourseOfferingColorsRequest
        
        ''' <summary>
        ''' Org unit whose colors are set by SetCourseOfferingColors.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        ''' <summary>
        ''' The property shares its name with its type ColorSettingsInfo, which VB allows. The
        ''' element is written as ColorSettingsInfo, whereas the appearance request names the same
        ''' type Colors.
        ''' </summary>
        Private colorSettingsInfoField As ColorSettingsInfo
        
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
        Public Property ColorSettingsInfo() As ColorSettingsInfo
            Get
                Return Me.colorSettingsInfoField
            End Get
            Set
                Me.colorSettingsInfoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")>  _
    Public Class LinkCourseOfferingToHomepageRequest
        
        ''' <summary>
        ''' Org unit to link. It is paired with HomepageId and sent by LinkCourseOfferingToHomepage.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        ''' <summary>
        ''' Target homepage Identifier for the link operation.
        ''' </summary>
        Private homepageIdField As Identifier
        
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
        Public Property HomepageId() As Identifier
            Get
                Return Me.homepageIdField
            End Get
            Set
                Me.homepageIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_2")>  _
    Public Class LinkCourseOfferingToNavbarRequest
        
        ''' <summary>
        ''' Org unit to link, sent by LinkCourseOfferingToNavbar together with NavbarId.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        ''' <summary>
        ''' Target navbar Identifier for the link operation.
        ''' </summary>
        Private navbarIdField As Identifier
        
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
        Public Property NavbarId() As Identifier
            Get
                Return Me.navbarIdField
            End Get
            Set
                Me.navbarIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_1")>  _
    Public Class GetChildOrgUnitsRequest
        
        ''' <summary>
        ''' Its XmlType namespace is OrgUnitManagementService-v1_1, unlike the v1_2 requests above,
        ''' so its OrgUnitId element serializes in the v1_1 namespace.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetChildCustomOrgUnitsByTypeRequest
        
        ''' <summary>
        ''' This request and the other GetChild types below it are declared in the v1_0 namespace. A
        ''' single parent OrgUnitId is serialized as their key.
        ''' </summary>
        Private orgUnitIdField As Identifier
        
        ''' <summary>
        ''' A second Identifier that names the custom org unit type, sent next to the parent
        ''' OrgUnitId.
        ''' </summary>
        Private customOrgUnitTypeIdField As Identifier
        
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
        Public Property CustomOrgUnitTypeId() As Identifier
            Get
                Return Me.customOrgUnitTypeIdField
            End Get
            Set
                Me.customOrgUnitTypeIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetChildCustomOrgUnitsRequest
        
        ''' <summary>
        ''' The parent org unit is the only field of this v1_0 request.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetChildSemestersRequest
        
        ''' <summary>
        ''' Parent org unit Identifier; it is the sole member serialized for this request.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetChildDepartmentsRequest
        
        ''' <summary>
        ''' Single parent Identifier serialized in the v1_0 namespace.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetChildCourseTemplatesRequest
        
        ''' <summary>
        ''' Carries just the parent org unit's Identifier, written in the v1_0 namespace.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetChildCourseOfferingsRequest
        
        ''' <summary>
        ''' As with the other v1_0 GetChild requests, the parent Identifier is its only content.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetChildSectionsRequest
        
        ''' <summary>
        ''' Parent org unit Identifier, the only member this v1_0 request serializes.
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
End Namespace
