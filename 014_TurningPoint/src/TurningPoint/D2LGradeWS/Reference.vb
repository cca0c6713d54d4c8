' Wraps a SOAP grades web service in one client class: callers build a request object, pass it to
' one of twenty operations, and get the matching response object back either by blocking or
' through a completion event. Every operation takes the same path. The synchronous method hands
' its request to the base protocol's Invoke, which serializes it as a document/literal SOAP body,
' sends RequestHeader as a SOAP header, posts to Url and reads the reply's header into
' ResponseHeader. The asynchronous overloads go through InvokeAsync with a callback created on
' first use, which turns the library's completion data into a typed event. Url and
' UseDefaultCredentials are shadowed so that a localhost endpoint on a high port gets the
' process's default credentials until the caller decides otherwise or moves to a non-local
' endpoint.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LGradeWS
    
    ''' <summary>
    ''' The debugger steps over these members and the designer opens the class as code. The
    ''' XmlInclude list makes the XmlSerializer built for this client aware of SoapHeaderBase,
    ''' ResponseBase, BaseErrorInfo and OrgUnitInfo, so instances of those types can be written and
    ''' read where the message contracts declare a more general type. The binding name and namespace
    ''' tie every SoapDocumentMethod attribute below to one WSDL binding, and changing them changes
    ''' what the service receives.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseErrorInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OrgUnitInfo)),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GradesManagementService-v1_0", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1")>  _
    Public Class GradesManagementServicev1_0
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for RequestHeader. Each operation carries a SoapHeader attribute that
        ''' names RequestHeader, so the base protocol reads this member when a call is made and
        ''' writes the object into the outgoing envelope's header. The same instance goes out with
        ''' every operation until it is replaced, so it is set once before the first call and is
        ''' shared by all twenty operations.
        ''' </summary>
        Private requestHeaderField As RequestHeaderInfo
        
        ''' <summary>
        ''' Backing store for ResponseHeader, written by the base protocol rather than by this
        ''' class. The Out direction on each operation's second SoapHeader attribute makes the
        ''' protocol deserialize the matching header from the reply into this member. There is one
        ''' field for all operations, so it reflects the most recently processed reply, and
        ''' overlapping calls on one instance write to the same place.
        ''' </summary>
        Private responseHeaderField As ResponseHeaderInfo
        
        ''' <summary>
        ''' Callback handed to InvokeAsync for RecalculateCalculatedFinalGrade. It starts as Nothing
        ''' and is bound to the private completion handler on the first asynchronous call, then
        ''' reused, so later calls do not create a new delegate. Each ...OperationCompleted field
        ''' below follows the same pattern for its own operation.
        ''' </summary>
        Private RecalculateCalculatedFinalGradeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateTextGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateNumericGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreatePassFailGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeObjectsByOrgUnitOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetNumericGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPassFailGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTextGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCalculatedFinalGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAdjustedFinalGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteGradeItemOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' SetTextGradeValue, SetNumericGradeValue, SetPassFailGradeValue and
        ''' SetAdjustedFinalGradeValue each get their own callback field even though their
        ''' synchronous forms return the same SetGradeValueResponse type, because each callback
        ''' raises a different event.
        ''' </summary>
        Private SetTextGradeValueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetNumericGradeValueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetPassFailGradeValueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetAdjustedFinalGradeValueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeValueByGradeObjectUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeValuesByOrgUnitUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeValuesByGradeObjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeValuesByUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetGradeValuesByOrgUnitOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the default-credentials setting came from a caller (True) or from the
        ''' constructor's localhost detection (False). Only the Url setter reads it. While it is
        ''' False, moving from a local endpoint to a non-local one switches default credentials back
        ''' off. Once it is True, the setter leaves credentials alone. The public
        ''' UseDefaultCredentials setter sets it True, and so does the constructor whenever the
        ''' configured URL is not local.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            ' Runs the base constructor, which VB requires first, so the base URL and credential
            ' state exist before the assignments below go through the shadowed setters.
            MyBase.New
            ' Loads the endpoint from application settings through the shadowed Url setter. The
            ' setter's local-to-remote test looks at MyBase.Url before the store. When that base
            ' value is Nothing or empty, IsLocalFileSystemWebService returns False, and the setter
            ' only stores the new address.
            Me.Url = My.MySettings.Default.TurningPoint_D2LGradeWS_GradesManagementService
            ' Example: a configured URL with host localhost and port 8080 passes both tests (8080
            ' is at least 1024), so default credentials are turned on. The same host with no port
            ' uses http's default port 80 and takes the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must come after the line above. Assigning through the shadowed
                ' UseDefaultCredentials setter marks the flag True, and this reset records that
                ' the choice was automatic, so a later change of Url to a non-local address can
                ' undo it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local configured URL the flag is marked explicit, so later Url changes
                ' never alter credentials. UseDefaultCredentials keeps whatever value the base
                ' class starts with.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Plain accessor over requestHeaderField. The operations' SoapHeader attributes refer to
        ''' this member by the string "RequestHeader", so renaming it without changing those strings
        ''' breaks header handling for every operation.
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
        ''' Read it after a call to see the header the service returned. Callers may also assign it,
        ''' but the base protocol writes this member again when it processes a reply.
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
        ''' Shadows the base Url so every change passes through the credential rule below. Shadows
        ''' hides the base member only for references typed as this class. Code that sets Url
        ''' through a SoapHttpClientProtocol or WebClientProtocol reference calls the base setter
        ''' directly and skips the rule.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: built with a localhost URL on port 8080, so default credentials are on
                ' and the flag is False. Setting Url to a URL on another host makes the old URL
                ' local, the flag False and the new URL non-local, so default credentials are
                ' turned off. Setting Url to localhost on port 9000 instead keeps them on. If the
                ' caller has ever assigned UseDefaultCredentials, nothing changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, not the shadowed one, so the flag stays
                    ' False. A later change back to a local URL does not turn default credentials
                    ' on again, because this setter only ever switches them off.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The store comes last because the rule compares the previous URL, still in
                ' MyBase.Url, with the incoming one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any caller assignment, True or False, counts as explicit, and the Url
        ''' setter then stops adjusting credentials.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Set after the base write. The constructor clears this again right after its own
                ' automatic assignment, which is how the two cases are told apart.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once per RecalculateCalculatedFinalGradeAsync call when that call finishes, fails
        ''' or is cancelled, with typed event args built from the library's completion data. Each
        ''' operation has its own event, so a subscriber hears only about the operation it
        ''' registered for.
        ''' </summary>
        Public Event RecalculateCalculatedFinalGradeCompleted As RecalculateCalculatedFinalGradeCompletedEventHandler
        
        Public Event CreateTextGradeItemCompleted As CreateTextGradeItemCompletedEventHandler
        
        Public Event CreateNumericGradeItemCompleted As CreateNumericGradeItemCompletedEventHandler
        
        Public Event CreatePassFailGradeItemCompleted As CreatePassFailGradeItemCompletedEventHandler
        
        Public Event GetGradeObjectsByOrgUnitCompleted As GetGradeObjectsByOrgUnitCompletedEventHandler
        
        Public Event GetNumericGradeItemCompleted As GetNumericGradeItemCompletedEventHandler
        
        Public Event GetPassFailGradeItemCompleted As GetPassFailGradeItemCompletedEventHandler
        
        Public Event GetTextGradeItemCompleted As GetTextGradeItemCompletedEventHandler
        
        Public Event GetCalculatedFinalGradeItemCompleted As GetCalculatedFinalGradeItemCompletedEventHandler
        
        Public Event GetAdjustedFinalGradeItemCompleted As GetAdjustedFinalGradeItemCompletedEventHandler
        
        Public Event DeleteGradeItemCompleted As DeleteGradeItemCompletedEventHandler
        
        ''' <summary>
        ''' The four Set...Completed events are separate even though their synchronous calls share
        ''' one response type. A handler on SetTextGradeValueCompleted is not told about numeric,
        ''' pass/fail or adjusted-final completions.
        ''' </summary>
        Public Event SetTextGradeValueCompleted As SetTextGradeValueCompletedEventHandler
        
        Public Event SetNumericGradeValueCompleted As SetNumericGradeValueCompletedEventHandler
        
        Public Event SetPassFailGradeValueCompleted As SetPassFailGradeValueCompletedEventHandler
        
        Public Event SetAdjustedFinalGradeValueCompleted As SetAdjustedFinalGradeValueCompletedEventHandler
        
        Public Event GetGradeValueByGradeObjectUserCompleted As GetGradeValueByGradeObjectUserCompletedEventHandler
        
        Public Event GetGradeValuesByOrgUnitUserCompleted As GetGradeValuesByOrgUnitUserCompletedEventHandler
        
        Public Event GetGradeValuesByGradeObjectCompleted As GetGradeValuesByGradeObjectCompletedEventHandler
        
        Public Event GetGradeValuesByUserCompleted As GetGradeValuesByUserCompletedEventHandler
        
        Public Event GetGradeValuesByOrgUnitCompleted As GetGradeValuesByOrgUnitCompletedEventHandler
        
        ''' <summary>
        ''' Each SOAP operation pairs two header attributes with a document-style method attribute.
        ''' The first sends the RequestHeader member with the request. The second, with Direction
        ''' Out, reads a header from the reply into ResponseHeader. SoapDocumentMethod sets the
        ''' SOAPAction value and uses literal encoding with Bare parameters, so the request object
        ''' itself becomes the single body element instead of being wrapped in an element named
        ''' after the method.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/RecalculateC"& _
            "alculatedFinalGrade", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function RecalculateCalculatedFinalGrade(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal RecalculateCalculatedFinalGradeRequest As RecalculateCalculatedFinalGradeRequest) As <System.Xml.Serialization.XmlElementAttribute("RecalculateCalculatedFinalGradeResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> RecalculateCalculatedFinalGradeResponse
            ' Invoke finds this method's SOAP metadata by the name passed, so the string must
            ' match the method name. It serializes the one-element argument array into the body,
            ' posts to Url and blocks until the reply arrives. A SOAP fault from the service
            ' surfaces as a SoapException and a transport failure as a WebException, and no result
            ' is returned in either case.
            Dim results() As Object = Me.Invoke("RecalculateCalculatedFinalGrade", New Object() {RecalculateCalculatedFinalGradeRequest})
            ' Invoke returns the deserialized reply values as an array, and with one Bare response
            ' element the response object sits at index 0. CType to a reference type passes
            ' Nothing through unchanged, so a Nothing at index 0 is returned as Nothing.
            Return CType(results(0),RecalculateCalculatedFinalGradeResponse)
        End Function
        
        ''' <summary>
        ''' Starts the call with a Nothing userState, so the completion event's UserState is Nothing
        ''' and this call cannot be told apart from others of the same operation by token.
        ''' </summary>
        Public Overloads Sub RecalculateCalculatedFinalGradeAsync(ByVal RecalculateCalculatedFinalGradeRequest As RecalculateCalculatedFinalGradeRequest)
            Me.RecalculateCalculatedFinalGradeAsync(RecalculateCalculatedFinalGradeRequest, Nothing)
        End Sub
        
        Public Overloads Sub RecalculateCalculatedFinalGradeAsync(ByVal RecalculateCalculatedFinalGradeRequest As RecalculateCalculatedFinalGradeRequest, ByVal userState As Object)
            ' The callback field is filled on first use and reused afterwards. Every call of this
            ' operation then completes through the same handler, which can tell calls apart only
            ' by the userState carried in the completion data.
            If (Me.RecalculateCalculatedFinalGradeOperationCompleted Is Nothing) Then
                Me.RecalculateCalculatedFinalGradeOperationCompleted = AddressOf Me.OnRecalculateCalculatedFinalGradeOperationCompleted
            End If
            ' InvokeAsync returns at once. The request runs in the background, and the callback is
            ' posted back through the synchronization context captured here, so in a UI
            ' application the completion event runs on the UI thread that started the call. A
            ' non-Nothing userState that a pending call is already using makes InvokeAsync throw
            ' an ArgumentException.
            Me.InvokeAsync("RecalculateCalculatedFinalGrade", New Object() {RecalculateCalculatedFinalGradeRequest}, Me.RecalculateCalculatedFinalGradeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The library passes its InvokeCompletedEventArgs typed as Object, so the cast below is
        ''' needed before Results, Error, Cancelled and UserState can be read.
        ''' </summary>
        Private Sub OnRecalculateCalculatedFinalGradeOperationCompleted(ByVal arg As Object)
            ' Reads the hidden delegate field VB creates for the event. If nobody has subscribed,
            ' the handler returns and the result, or any error, is dropped without notice.
            If (Not (Me.RecalculateCalculatedFinalGradeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four completion values pass through unchanged into the typed args, which
                ' carry the response or the error to subscribers. Subscribing after the call has
                ' completed does not bring the result back.
                RaiseEvent RecalculateCalculatedFinalGradeCompleted(Me, New RecalculateCalculatedFinalGradeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same header and binding pattern as above. Here the body element is
        ''' CreateTextGradeItemRequest and the reply element is CreateTextGradeItemResponse, both in
        ''' the namespace given on the parameter and the return value. The SOAPAction string is
        ''' split across two concatenated literals, so an edit has to keep the joined value intact.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/CreateText"& _
            "GradeItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateTextGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal CreateTextGradeItemRequest As CreateTextGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("CreateTextGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> CreateTextGradeItemResponse
            ' Blocks the calling thread for the full network round trip. A UI caller that must
            ' stay responsive uses the Async overloads instead.
            Dim results() As Object = Me.Invoke("CreateTextGradeItem", New Object() {CreateTextGradeItemRequest})
            Return CType(results(0),CreateTextGradeItemResponse)
        End Function
        
        Public Overloads Sub CreateTextGradeItemAsync(ByVal CreateTextGradeItemRequest As CreateTextGradeItemRequest)
            Me.CreateTextGradeItemAsync(CreateTextGradeItemRequest, Nothing)
        End Sub
        
        Public Overloads Sub CreateTextGradeItemAsync(ByVal CreateTextGradeItemRequest As CreateTextGradeItemRequest, ByVal userState As Object)
            If (Me.CreateTextGradeItemOperationCompleted Is Nothing) Then
                Me.CreateTextGradeItemOperationCompleted = AddressOf Me.OnCreateTextGradeItemOperationCompleted
            End If
            ' The operation name string here must equal the synchronous method's name, because the
            ' base protocol takes the SOAP metadata for the asynchronous call from that attributed
            ' method.
            Me.InvokeAsync("CreateTextGradeItem", New Object() {CreateTextGradeItemRequest}, Me.CreateTextGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateTextGradeItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateTextGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateTextGradeItemCompleted(Me, New CreateTextGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/CreateNume"& _
            "ricGradeItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateNumericGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal CreateNumericGradeItemRequest As CreateNumericGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("CreateNumericGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> CreateNumericGradeItemResponse
            ' Trace of the flow: a filled CreateNumericGradeItemRequest becomes the body element
            ' of the same name, RequestHeader is written into the envelope header, and the reply's
            ' CreateNumericGradeItemResponse element is read back into index 0 of results, which
            ' is then cast and returned.
            Dim results() As Object = Me.Invoke("CreateNumericGradeItem", New Object() {CreateNumericGradeItemRequest})
            Return CType(results(0),CreateNumericGradeItemResponse)
        End Function
        
        Public Overloads Sub CreateNumericGradeItemAsync(ByVal CreateNumericGradeItemRequest As CreateNumericGradeItemRequest)
            Me.CreateNumericGradeItemAsync(CreateNumericGradeItemRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is held by the base protocol until completion and handed back as the event's
        ''' UserState, which lets one shared handler match replies to the requests that started
        ''' them.
        ''' </summary>
        Public Overloads Sub CreateNumericGradeItemAsync(ByVal CreateNumericGradeItemRequest As CreateNumericGradeItemRequest, ByVal userState As Object)
            If (Me.CreateNumericGradeItemOperationCompleted Is Nothing) Then
                Me.CreateNumericGradeItemOperationCompleted = AddressOf Me.OnCreateNumericGradeItemOperationCompleted
            End If
            Me.InvokeAsync("CreateNumericGradeItem", New Object() {CreateNumericGradeItemRequest}, Me.CreateNumericGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateNumericGradeItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateNumericGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateNumericGradeItemCompleted(Me, New CreateNumericGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/CreatePassF"& _
            "ailGradeItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreatePassFailGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal CreatePassFailGradeItemRequest As CreatePassFailGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("CreatePassFailGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> CreatePassFailGradeItemResponse
            ' Exceptions from Invoke reach the caller unchanged. Nothing here retries, wraps or
            ' logs them.
            Dim results() As Object = Me.Invoke("CreatePassFailGradeItem", New Object() {CreatePassFailGradeItemRequest})
            Return CType(results(0),CreatePassFailGradeItemResponse)
        End Function
        
        Public Overloads Sub CreatePassFailGradeItemAsync(ByVal CreatePassFailGradeItemRequest As CreatePassFailGradeItemRequest)
            Me.CreatePassFailGradeItemAsync(CreatePassFailGradeItemRequest, Nothing)
        End Sub
        
        Public Overloads Sub CreatePassFailGradeItemAsync(ByVal CreatePassFailGradeItemRequest As CreatePassFailGradeItemRequest, ByVal userState As Object)
            If (Me.CreatePassFailGradeItemOperationCompleted Is Nothing) Then
                Me.CreatePassFailGradeItemOperationCompleted = AddressOf Me.OnCreatePassFailGradeItemOperationCompleted
            End If
            ' Unlike the synchronous form, failures here do not throw at the caller. They arrive
            ' as the Error passed to the CreatePassFailGradeItemCompleted event, or go unseen if
            ' no handler is attached.
            Me.InvokeAsync("CreatePassFailGradeItem", New Object() {CreatePassFailGradeItemRequest}, Me.CreatePassFailGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreatePassFailGradeItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreatePassFailGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is True only when CancelAsync was called with this call's userState
                ' before the call completed.
                RaiseEvent CreatePassFailGradeItemCompleted(Me, New CreatePassFailGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetGradeObje"& _
            "ctsByOrgUnit", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetGradeObjectsByOrgUnit(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetGradeObjectsByOrgUnitRequest As GetGradeObjectsByOrgUnitRequest) As <System.Xml.Serialization.XmlElementAttribute("GetGradeObjectsByOrgUnitResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetGradeObjectsByOrgUnitResponse
            ' The request is placed in a new one-element array whose single slot pairs with the
            ' one Bare parameter declared on the method.
            Dim results() As Object = Me.Invoke("GetGradeObjectsByOrgUnit", New Object() {GetGradeObjectsByOrgUnitRequest})
            Return CType(results(0),GetGradeObjectsByOrgUnitResponse)
        End Function
        
        Public Overloads Sub GetGradeObjectsByOrgUnitAsync(ByVal GetGradeObjectsByOrgUnitRequest As GetGradeObjectsByOrgUnitRequest)
            Me.GetGradeObjectsByOrgUnitAsync(GetGradeObjectsByOrgUnitRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetGradeObjectsByOrgUnitAsync(ByVal GetGradeObjectsByOrgUnitRequest As GetGradeObjectsByOrgUnitRequest, ByVal userState As Object)
            If (Me.GetGradeObjectsByOrgUnitOperationCompleted Is Nothing) Then
                Me.GetGradeObjectsByOrgUnitOperationCompleted = AddressOf Me.OnGetGradeObjectsByOrgUnitOperationCompleted
            End If
            ' Grade-object queries go through the same instance-wide settings as every other call:
            ' the Url, credentials and RequestHeader set on this object apply here too.
            Me.InvokeAsync("GetGradeObjectsByOrgUnit", New Object() {GetGradeObjectsByOrgUnitRequest}, Me.GetGradeObjectsByOrgUnitOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeObjectsByOrgUnitOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeObjectsByOrgUnitCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers to GetGradeObjectsByOrgUnitCompleted receive the response only
                ' through the typed args, since this handler returns nothing to the code that
                ' started the call.
                RaiseEvent GetGradeObjectsByOrgUnitCompleted(Me, New GetGradeObjectsByOrgUnitCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetNumericGr"& _
            "adeItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetNumericGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetNumericGradeItemRequest As GetNumericGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("GetNumericGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetNumericGradeItemResponse
            Dim results() As Object = Me.Invoke("GetNumericGradeItem", New Object() {GetNumericGradeItemRequest})
            ' The result is cast to GetNumericGradeItemResponse, the type declared by the
            ' XmlElement attribute on the return value.
            Return CType(results(0),GetNumericGradeItemResponse)
        End Function
        
        Public Overloads Sub GetNumericGradeItemAsync(ByVal GetNumericGradeItemRequest As GetNumericGradeItemRequest)
            Me.GetNumericGradeItemAsync(GetNumericGradeItemRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetNumericGradeItemAsync(ByVal GetNumericGradeItemRequest As GetNumericGradeItemRequest, ByVal userState As Object)
            ' Only the first asynchronous call of this operation takes this branch. After that the
            ' field stays non-Nothing for the life of the instance.
            If (Me.GetNumericGradeItemOperationCompleted Is Nothing) Then
                Me.GetNumericGradeItemOperationCompleted = AddressOf Me.OnGetNumericGradeItemOperationCompleted
            End If
            Me.InvokeAsync("GetNumericGradeItem", New Object() {GetNumericGradeItemRequest}, Me.GetNumericGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetNumericGradeItemOperationCompleted(ByVal arg As Object)
            ' Testing for subscribers before building the args means no event args are allocated
            ' when nobody listens.
            If (Not (Me.GetNumericGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetNumericGradeItemCompleted(Me, New GetNumericGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetPassFail"& _
            "GradeItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetPassFailGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetPassFailGradeItemRequest As GetPassFailGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("GetPassFailGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetPassFailGradeItemResponse
            ' The pass/fail item query returns GetPassFailGradeItemResponse from index 0 of the
            ' reply values, in the same way as the numeric and text lookups beside it.
            Dim results() As Object = Me.Invoke("GetPassFailGradeItem", New Object() {GetPassFailGradeItemRequest})
            Return CType(results(0),GetPassFailGradeItemResponse)
        End Function
        
        Public Overloads Sub GetPassFailGradeItemAsync(ByVal GetPassFailGradeItemRequest As GetPassFailGradeItemRequest)
            Me.GetPassFailGradeItemAsync(GetPassFailGradeItemRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetPassFailGradeItemAsync(ByVal GetPassFailGradeItemRequest As GetPassFailGradeItemRequest, ByVal userState As Object)
            If (Me.GetPassFailGradeItemOperationCompleted Is Nothing) Then
                Me.GetPassFailGradeItemOperationCompleted = AddressOf Me.OnGetPassFailGradeItemOperationCompleted
            End If
            ' Several GetPassFailGradeItem calls may be pending at once as long as each
            ' non-Nothing userState is distinct.
            Me.InvokeAsync("GetPassFailGradeItem", New Object() {GetPassFailGradeItemRequest}, Me.GetPassFailGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPassFailGradeItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPassFailGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPassFailGradeItemCompleted(Me, New GetPassFailGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetTextGrad"& _
            "eItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetTextGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetTextGradeItemRequest As GetTextGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("GetTextGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetTextGradeItemResponse
            ' The text item lookup uses the reply element GetTextGradeItemResponse. Only that type
            ' is accepted by the cast on the next line.
            Dim results() As Object = Me.Invoke("GetTextGradeItem", New Object() {GetTextGradeItemRequest})
            Return CType(results(0),GetTextGradeItemResponse)
        End Function
        
        Public Overloads Sub GetTextGradeItemAsync(ByVal GetTextGradeItemRequest As GetTextGradeItemRequest)
            Me.GetTextGradeItemAsync(GetTextGradeItemRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetTextGradeItemAsync(ByVal GetTextGradeItemRequest As GetTextGradeItemRequest, ByVal userState As Object)
            If (Me.GetTextGradeItemOperationCompleted Is Nothing) Then
                Me.GetTextGradeItemOperationCompleted = AddressOf Me.OnGetTextGradeItemOperationCompleted
            End If
            ' Settings are shared with every other operation on this instance, so changing Url or
            ' RequestHeader between starting calls affects the calls that start afterwards.
            Me.InvokeAsync("GetTextGradeItem", New Object() {GetTextGradeItemRequest}, Me.GetTextGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTextGradeItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTextGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTextGradeItemCompleted(Me, New GetTextGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetCalculat"& _
            "edFinalGradeItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetCalculatedFinalGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetCalculatedFinalGradeItemRequest As GetCalculatedFinalGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("GetCalculatedFinalGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetCalculatedFinalGradeItemResponse
            ' Returns the calculated final grade item response taken from slot 0 of Invoke's
            ' results. A fault or a network error throws before the cast is reached.
            Dim results() As Object = Me.Invoke("GetCalculatedFinalGradeItem", New Object() {GetCalculatedFinalGradeItemRequest})
            Return CType(results(0),GetCalculatedFinalGradeItemResponse)
        End Function
        
        Public Overloads Sub GetCalculatedFinalGradeItemAsync(ByVal GetCalculatedFinalGradeItemRequest As GetCalculatedFinalGradeItemRequest)
            Me.GetCalculatedFinalGradeItemAsync(GetCalculatedFinalGradeItemRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetCalculatedFinalGradeItemAsync(ByVal GetCalculatedFinalGradeItemRequest As GetCalculatedFinalGradeItemRequest, ByVal userState As Object)
            If (Me.GetCalculatedFinalGradeItemOperationCompleted Is Nothing) Then
                Me.GetCalculatedFinalGradeItemOperationCompleted = AddressOf Me.OnGetCalculatedFinalGradeItemOperationCompleted
            End If
            ' The completion for this call is delivered through
            ' GetCalculatedFinalGradeItemCompleted and not through the return value.
            Me.InvokeAsync("GetCalculatedFinalGradeItem", New Object() {GetCalculatedFinalGradeItemRequest}, Me.GetCalculatedFinalGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCalculatedFinalGradeItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCalculatedFinalGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCalculatedFinalGradeItemCompleted(Me, New GetCalculatedFinalGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetAdjustedF"& _
            "inalGradeItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetAdjustedFinalGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetAdjustedFinalGradeItemRequest As GetAdjustedFinalGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("GetAdjustedFinalGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetAdjustedFinalGradeItemResponse
            ' Same synchronous round trip, returning GetAdjustedFinalGradeItemResponse.
            Dim results() As Object = Me.Invoke("GetAdjustedFinalGradeItem", New Object() {GetAdjustedFinalGradeItemRequest})
            Return CType(results(0),GetAdjustedFinalGradeItemResponse)
        End Function
        
        Public Overloads Sub GetAdjustedFinalGradeItemAsync(ByVal GetAdjustedFinalGradeItemRequest As GetAdjustedFinalGradeItemRequest)
            Me.GetAdjustedFinalGradeItemAsync(GetAdjustedFinalGradeItemRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetAdjustedFinalGradeItemAsync(ByVal GetAdjustedFinalGradeItemRequest As GetAdjustedFinalGradeItemRequest, ByVal userState As Object)
            If (Me.GetAdjustedFinalGradeItemOperationCompleted Is Nothing) Then
                Me.GetAdjustedFinalGradeItemOperationCompleted = AddressOf Me.OnGetAdjustedFinalGradeItemOperationCompleted
            End If
            ' The adjusted final grade lookup starts in the background here. Its reply reaches
            ' only handlers attached to GetAdjustedFinalGradeItemCompleted.
            Me.InvokeAsync("GetAdjustedFinalGradeItem", New Object() {GetAdjustedFinalGradeItemRequest}, Me.GetAdjustedFinalGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAdjustedFinalGradeItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAdjustedFinalGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAdjustedFinalGradeItemCompleted(Me, New GetAdjustedFinalGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/DeleteGrad"& _
            "eItem", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function DeleteGradeItem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal DeleteGradeItemRequest As DeleteGradeItemRequest) As <System.Xml.Serialization.XmlElementAttribute("DeleteGradeItemResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> DeleteGradeItemResponse
            ' Deletion follows the same request-response path as the queries and returns a
            ' DeleteGradeItemResponse, so a success or a reported failure is read from that
            ' object, while SOAP faults arrive as exceptions.
            Dim results() As Object = Me.Invoke("DeleteGradeItem", New Object() {DeleteGradeItemRequest})
            Return CType(results(0),DeleteGradeItemResponse)
        End Function
        
        Public Overloads Sub DeleteGradeItemAsync(ByVal DeleteGradeItemRequest As DeleteGradeItemRequest)
            Me.DeleteGradeItemAsync(DeleteGradeItemRequest, Nothing)
        End Sub
        
        Public Overloads Sub DeleteGradeItemAsync(ByVal DeleteGradeItemRequest As DeleteGradeItemRequest, ByVal userState As Object)
            If (Me.DeleteGradeItemOperationCompleted Is Nothing) Then
                Me.DeleteGradeItemOperationCompleted = AddressOf Me.OnDeleteGradeItemOperationCompleted
            End If
            ' A DeleteGradeItemAsync call can be stopped with CancelAsync only if it was started
            ' with a non-Nothing userState that the caller still holds.
            Me.InvokeAsync("DeleteGradeItem", New Object() {DeleteGradeItemRequest}, Me.DeleteGradeItemOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteGradeItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteGradeItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteGradeItemCompleted(Me, New DeleteGradeItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return element here is SetGradeValueResponse, not one named after the method. The
        ''' numeric, pass/fail and adjusted-final setters below declare the same element and type,
        ''' so one response class serves all four setters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/SetTextGrade"& _
            "Value", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function SetTextGradeValue(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal SetTextGradeValueRequest As SetTextGradeValueRequest) As <System.Xml.Serialization.XmlElementAttribute("SetGradeValueResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> SetGradeValueResponse
            Dim results() As Object = Me.Invoke("SetTextGradeValue", New Object() {SetTextGradeValueRequest})
            ' Casts to the shared SetGradeValueResponse type, as the other three setters also do.
            Return CType(results(0),SetGradeValueResponse)
        End Function
        
        Public Overloads Sub SetTextGradeValueAsync(ByVal SetTextGradeValueRequest As SetTextGradeValueRequest)
            Me.SetTextGradeValueAsync(SetTextGradeValueRequest, Nothing)
        End Sub
        
        Public Overloads Sub SetTextGradeValueAsync(ByVal SetTextGradeValueRequest As SetTextGradeValueRequest, ByVal userState As Object)
            If (Me.SetTextGradeValueOperationCompleted Is Nothing) Then
                Me.SetTextGradeValueOperationCompleted = AddressOf Me.OnSetTextGradeValueOperationCompleted
            End If
            ' Even though the four setters share a response type, each asynchronous setter uses
            ' its own callback field and event, so their completions never cross.
            Me.InvokeAsync("SetTextGradeValue", New Object() {SetTextGradeValueRequest}, Me.SetTextGradeValueOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetTextGradeValueOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetTextGradeValueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetTextGradeValueCompleted(Me, New SetTextGradeValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/SetNumericGra"& _
            "deValue", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function SetNumericGradeValue(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal SetNumericGradeValueRequest As SetNumericGradeValueRequest) As <System.Xml.Serialization.XmlElementAttribute("SetGradeValueResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> SetGradeValueResponse
            Dim results() As Object = Me.Invoke("SetNumericGradeValue", New Object() {SetNumericGradeValueRequest})
            ' The numeric setter returns the shared SetGradeValueResponse from the first result
            ' slot.
            Return CType(results(0),SetGradeValueResponse)
        End Function
        
        Public Overloads Sub SetNumericGradeValueAsync(ByVal SetNumericGradeValueRequest As SetNumericGradeValueRequest)
            Me.SetNumericGradeValueAsync(SetNumericGradeValueRequest, Nothing)
        End Sub
        
        Public Overloads Sub SetNumericGradeValueAsync(ByVal SetNumericGradeValueRequest As SetNumericGradeValueRequest, ByVal userState As Object)
            If (Me.SetNumericGradeValueOperationCompleted Is Nothing) Then
                Me.SetNumericGradeValueOperationCompleted = AddressOf Me.OnSetNumericGradeValueOperationCompleted
            End If
            ' Numeric value updates completing here raise SetNumericGradeValueCompleted only.
            Me.InvokeAsync("SetNumericGradeValue", New Object() {SetNumericGradeValueRequest}, Me.SetNumericGradeValueOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetNumericGradeValueOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetNumericGradeValueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetNumericGradeValueCompleted(Me, New SetNumericGradeValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/SetPassFailG"& _
            "radeValue", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function SetPassFailGradeValue(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal SetPassFailGradeValueRequest As SetPassFailGradeValueRequest) As <System.Xml.Serialization.XmlElementAttribute("SetGradeValueResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> SetGradeValueResponse
            Dim results() As Object = Me.Invoke("SetPassFailGradeValue", New Object() {SetPassFailGradeValueRequest})
            ' The pass/fail setter returns the same SetGradeValueResponse element as the text and
            ' numeric setters.
            Return CType(results(0),SetGradeValueResponse)
        End Function
        
        Public Overloads Sub SetPassFailGradeValueAsync(ByVal SetPassFailGradeValueRequest As SetPassFailGradeValueRequest)
            Me.SetPassFailGradeValueAsync(SetPassFailGradeValueRequest, Nothing)
        End Sub
        
        Public Overloads Sub SetPassFailGradeValueAsync(ByVal SetPassFailGradeValueRequest As SetPassFailGradeValueRequest, ByVal userState As Object)
            If (Me.SetPassFailGradeValueOperationCompleted Is Nothing) Then
                Me.SetPassFailGradeValueOperationCompleted = AddressOf Me.OnSetPassFailGradeValueOperationCompleted
            End If
            ' The completion goes to SetPassFailGradeValueCompleted, with the shared response
            ' carried in the typed args.
            Me.InvokeAsync("SetPassFailGradeValue", New Object() {SetPassFailGradeValueRequest}, Me.SetPassFailGradeValueOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetPassFailGradeValueOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetPassFailGradeValueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetPassFailGradeValueCompleted(Me, New SetPassFailGradeValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/SetAdjusted"& _
            "FinalGradeValue", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function SetAdjustedFinalGradeValue(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal SetAdjustedFinalGradeValueRequest As SetAdjustedFinalGradeValueRequest) As <System.Xml.Serialization.XmlElementAttribute("SetGradeValueResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> SetGradeValueResponse
            Dim results() As Object = Me.Invoke("SetAdjustedFinalGradeValue", New Object() {SetAdjustedFinalGradeValueRequest})
            ' The adjusted final value setter also returns SetGradeValueResponse. A caller that
            ' handles several setter kinds can share code on that one type.
            Return CType(results(0),SetGradeValueResponse)
        End Function
        
        Public Overloads Sub SetAdjustedFinalGradeValueAsync(ByVal SetAdjustedFinalGradeValueRequest As SetAdjustedFinalGradeValueRequest)
            Me.SetAdjustedFinalGradeValueAsync(SetAdjustedFinalGradeValueRequest, Nothing)
        End Sub
        
        Public Overloads Sub SetAdjustedFinalGradeValueAsync(ByVal SetAdjustedFinalGradeValueRequest As SetAdjustedFinalGradeValueRequest, ByVal userState As Object)
            If (Me.SetAdjustedFinalGradeValueOperationCompleted Is Nothing) Then
                Me.SetAdjustedFinalGradeValueOperationCompleted = AddressOf Me.OnSetAdjustedFinalGradeValueOperationCompleted
            End If
            ' Raises SetAdjustedFinalGradeValueCompleted when done. A userState that is still
            ' pending on this instance cannot be reused here.
            Me.InvokeAsync("SetAdjustedFinalGradeValue", New Object() {SetAdjustedFinalGradeValueRequest}, Me.SetAdjustedFinalGradeValueOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetAdjustedFinalGradeValueOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetAdjustedFinalGradeValueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetAdjustedFinalGradeValueCompleted(Me, New SetAdjustedFinalGradeValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetGradeVa"& _
            "lueByGradeObjectUser", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetGradeValueByGradeObjectUser(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetGradeValueByGradeObjectUserRequest As GetGradeValueByGradeObjectUserRequest) As <System.Xml.Serialization.XmlElementAttribute("GetGradeValueByGradeObjectUserResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetGradeValueByGradeObjectUserResponse
            Dim results() As Object = Me.Invoke("GetGradeValueByGradeObjectUser", New Object() {GetGradeValueByGradeObjectUserRequest})
            ' The single-value lookup by grade object and user returns
            ' GetGradeValueByGradeObjectUserResponse from slot 0.
            Return CType(results(0),GetGradeValueByGradeObjectUserResponse)
        End Function
        
        Public Overloads Sub GetGradeValueByGradeObjectUserAsync(ByVal GetGradeValueByGradeObjectUserRequest As GetGradeValueByGradeObjectUserRequest)
            Me.GetGradeValueByGradeObjectUserAsync(GetGradeValueByGradeObjectUserRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetGradeValueByGradeObjectUserAsync(ByVal GetGradeValueByGradeObjectUserRequest As GetGradeValueByGradeObjectUserRequest, ByVal userState As Object)
            If (Me.GetGradeValueByGradeObjectUserOperationCompleted Is Nothing) Then
                Me.GetGradeValueByGradeObjectUserOperationCompleted = AddressOf Me.OnGetGradeValueByGradeObjectUserOperationCompleted
            End If
            ' Like every Async overload, this returns before any network traffic completes, so
            ' code after it cannot rely on the result yet.
            Me.InvokeAsync("GetGradeValueByGradeObjectUser", New Object() {GetGradeValueByGradeObjectUserRequest}, Me.GetGradeValueByGradeObjectUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeValueByGradeObjectUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeValueByGradeObjectUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGradeValueByGradeObjectUserCompleted(Me, New GetGradeValueByGradeObjectUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetGradeVa"& _
            "luesByOrgUnitUser", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetGradeValuesByOrgUnitUser(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetGradeValuesByOrgUnitUserRequest As GetGradeValuesByOrgUnitUserRequest) As <System.Xml.Serialization.XmlElementAttribute("GetGradeValuesByOrgUnitUserResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetGradeValuesByOrgUnitUserResponse
            Dim results() As Object = Me.Invoke("GetGradeValuesByOrgUnitUser", New Object() {GetGradeValuesByOrgUnitUserRequest})
            ' The per-user, per-org-unit values query returns GetGradeValuesByOrgUnitUserResponse.
            Return CType(results(0),GetGradeValuesByOrgUnitUserResponse)
        End Function
        
        Public Overloads Sub GetGradeValuesByOrgUnitUserAsync(ByVal GetGradeValuesByOrgUnitUserRequest As GetGradeValuesByOrgUnitUserRequest)
            Me.GetGradeValuesByOrgUnitUserAsync(GetGradeValuesByOrgUnitUserRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetGradeValuesByOrgUnitUserAsync(ByVal GetGradeValuesByOrgUnitUserRequest As GetGradeValuesByOrgUnitUserRequest, ByVal userState As Object)
            If (Me.GetGradeValuesByOrgUnitUserOperationCompleted Is Nothing) Then
                Me.GetGradeValuesByOrgUnitUserOperationCompleted = AddressOf Me.OnGetGradeValuesByOrgUnitUserOperationCompleted
            End If
            ' The reply is delivered to GetGradeValuesByOrgUnitUserCompleted on the context
            ' captured when the call starts.
            Me.InvokeAsync("GetGradeValuesByOrgUnitUser", New Object() {GetGradeValuesByOrgUnitUserRequest}, Me.GetGradeValuesByOrgUnitUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeValuesByOrgUnitUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeValuesByOrgUnitUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGradeValuesByOrgUnitUserCompleted(Me, New GetGradeValuesByOrgUnitUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetGradeVa"& _
            "lueByGradeObject", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetGradeValuesByGradeObject(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetGradeValuesByGradeObjectRequest As GetGradeValuesByGradeObjectRequest) As <System.Xml.Serialization.XmlElementAttribute("GetGradeValuesByGradeObjectResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetGradeValuesByGradeObjectResponse
            Dim results() As Object = Me.Invoke("GetGradeValuesByGradeObject", New Object() {GetGradeValuesByGradeObjectRequest})
            ' Returns GetGradeValuesByGradeObjectResponse, the element declared on this method's
            ' return value.
            Return CType(results(0),GetGradeValuesByGradeObjectResponse)
        End Function
        
        Public Overloads Sub GetGradeValuesByGradeObjectAsync(ByVal GetGradeValuesByGradeObjectRequest As GetGradeValuesByGradeObjectRequest)
            Me.GetGradeValuesByGradeObjectAsync(GetGradeValuesByGradeObjectRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetGradeValuesByGradeObjectAsync(ByVal GetGradeValuesByGradeObjectRequest As GetGradeValuesByGradeObjectRequest, ByVal userState As Object)
            If (Me.GetGradeValuesByGradeObjectOperationCompleted Is Nothing) Then
                Me.GetGradeValuesByGradeObjectOperationCompleted = AddressOf Me.OnGetGradeValuesByGradeObjectOperationCompleted
            End If
            ' The string passed to InvokeAsync is the method name GetGradeValuesByGradeObject,
            ' which is what the base protocol uses to find the attributed method.
            Me.InvokeAsync("GetGradeValuesByGradeObject", New Object() {GetGradeValuesByGradeObjectRequest}, Me.GetGradeValuesByGradeObjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeValuesByGradeObjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeValuesByGradeObjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGradeValuesByGradeObjectCompleted(Me, New GetGradeValuesByGradeObjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetGradeVa"& _
            "luesByUser", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetGradeValuesByUser(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetGradeValuesByUserRequest As GetGradeValuesByUserRequest) As <System.Xml.Serialization.XmlElementAttribute("GetGradeValuesByUserResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetGradeValuesByUserResponse
            Dim results() As Object = Me.Invoke("GetGradeValuesByUser", New Object() {GetGradeValuesByUserRequest})
            ' The per-user values query blocks until the service replies and returns
            ' GetGradeValuesByUserResponse.
            Return CType(results(0),GetGradeValuesByUserResponse)
        End Function
        
        Public Overloads Sub GetGradeValuesByUserAsync(ByVal GetGradeValuesByUserRequest As GetGradeValuesByUserRequest)
            Me.GetGradeValuesByUserAsync(GetGradeValuesByUserRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetGradeValuesByUserAsync(ByVal GetGradeValuesByUserRequest As GetGradeValuesByUserRequest, ByVal userState As Object)
            If (Me.GetGradeValuesByUserOperationCompleted Is Nothing) Then
                Me.GetGradeValuesByUserOperationCompleted = AddressOf Me.OnGetGradeValuesByUserOperationCompleted
            End If
            ' Handlers on GetGradeValuesByUserCompleted receive this call's userState back for
            ' matching.
            Me.InvokeAsync("GetGradeValuesByUser", New Object() {GetGradeValuesByUserRequest}, Me.GetGradeValuesByUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeValuesByUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeValuesByUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGradeValuesByUserCompleted(Me, New GetGradeValuesByUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1/GetGradeVa"& _
            "luesByOrgUnit", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetGradeValuesByOrgUnit(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> ByVal GetGradeValuesByOrgUnitRequest As GetGradeValuesByOrgUnitRequest) As <System.Xml.Serialization.XmlElementAttribute("GetGradeValuesByOrgUnitResponse", [Namespace]:="http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0")> GetGradeValuesByOrgUnitResponse
            Dim results() As Object = Me.Invoke("GetGradeValuesByOrgUnit", New Object() {GetGradeValuesByOrgUnitRequest})
            ' The org-unit values query returns GetGradeValuesByOrgUnitResponse from slot 0.
            Return CType(results(0),GetGradeValuesByOrgUnitResponse)
        End Function
        
        Public Overloads Sub GetGradeValuesByOrgUnitAsync(ByVal GetGradeValuesByOrgUnitRequest As GetGradeValuesByOrgUnitRequest)
            Me.GetGradeValuesByOrgUnitAsync(GetGradeValuesByOrgUnitRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetGradeValuesByOrgUnitAsync(ByVal GetGradeValuesByOrgUnitRequest As GetGradeValuesByOrgUnitRequest, ByVal userState As Object)
            If (Me.GetGradeValuesByOrgUnitOperationCompleted Is Nothing) Then
                Me.GetGradeValuesByOrgUnitOperationCompleted = AddressOf Me.OnGetGradeValuesByOrgUnitOperationCompleted
            End If
            ' The last operation's asynchronous start, wired to
            ' OnGetGradeValuesByOrgUnitOperationCompleted through the lazily set field.
            Me.InvokeAsync("GetGradeValuesByOrgUnit", New Object() {GetGradeValuesByOrgUnitRequest}, Me.GetGradeValuesByOrgUnitOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGradeValuesByOrgUnitOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGradeValuesByOrgUnitCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGradeValuesByOrgUnitCompleted(Me, New GetGradeValuesByOrgUnitCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Public pass-through to the base class's cancellation. It cancels the pending
        ''' asynchronous call started with this same userState object, and that call's completion
        ''' event is then raised with Cancelled set. Calls started through the overloads without a
        ''' userState carry no token of their own to pass here.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint URL counts as local: the host must be localhost, compared
        ''' without regard to case, and the port must be 1024 or higher. Only the constructor and
        ''' the Url setter call it, to decide whether default credentials are turned on or off.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or a string that is the String.Empty instance itself, counts as not local
            ' and never reaches the Uri constructor. Is compares references here, not contents.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Parsing throws UriFormatException for any other string that is not an absolute URI,
            ' and that exception passes out through the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
