Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.LMS.Services.Blackboard
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="bbtpSoapBinding", [Namespace]:="urn:bbtp")> _
Public Class BlackboardWebService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Holds the completion callback for getInstitutionsListAsync. It stays Nothing until the first
    ''' async call, which binds it to OngetInstitutionsListOperationCompleted. Later async calls of
    ''' this operation reuse that same delegate. The four fields below follow the same pattern for
    ''' their own operations.
    ''' </summary>
    Private getInstitutionsListOperationCompleted As System.Threading.SendOrPostCallback

    Private validateUserOperationCompleted As System.Threading.SendOrPostCallback

    Private getCourseListOperationCompleted As System.Threading.SendOrPostCallback

    Private importParticipantListOperationCompleted As System.Threading.SendOrPostCallback

    Private exportGradesOperationCompleted As System.Threading.SendOrPostCallback

    '''<remarks/>
    Public Sub New()
        MyBase.New()
        ' Every Invoke, BeginInvoke and InvokeAsync call in this class posts to whatever Url holds
        ' when the call starts. This constructor fixes a built-in endpoint. Callers that need
        ' another server use the overload below or assign Url afterwards.
        Me.Url = "http://203.0.113.8/webapps/axis/services/bbtp"
    End Sub

    Public Sub New(ByVal url As String)
        MyBase.New()
        ' The caller's url is stored unchanged. Nothing is checked here, so a malformed address
        ' only fails when the first request is sent.
        Me.Url = url
    End Sub

    '''<remarks/>
    Public Event getInstitutionsListCompleted As getInstitutionsListCompletedEventHandler

    '''<remarks/>
    Public Event validateUserCompleted As validateUserCompletedEventHandler

    '''<remarks/>
    Public Event getCourseListCompleted As getCourseListCompletedEventHandler

    '''<remarks/>
    Public Event importParticipantListCompleted As importParticipantListCompletedEventHandler

    '''<remarks/>
    Public Event exportGradesCompleted As exportGradesCompletedEventHandler

    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")> _
    Public Function getInstitutionsList(ByVal in0 As String) As <System.Xml.Serialization.SoapElementAttribute("getInstitutionsListReturn")> String
        ' Invoke serializes the arguments as positional RPC parameters under urn:bbtp, blocks
        ' until the reply arrives, and returns the response parts as an array. A SOAP fault or
        ' transport error is thrown from here rather than returned.
        Dim results() As Object = Me.Invoke("getInstitutionsList", New Object() {in0})
        ' The reply carries one part, getInstitutionsListReturn, so results(0) is the whole
        ' answer. CType of a missing or nil value gives Nothing, not an empty string.
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Function BegingetInstitutionsList(ByVal in0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' This only starts the request. The returned IAsyncResult must be passed to
        ' EndgetInstitutionsList to get the string and any error. The callback runs on a worker
        ' thread, not the caller's context.
        Return Me.BeginInvoke("getInstitutionsList", New Object() {in0}, callback, asyncState)
    End Function

    '''<remarks/>
    Public Function EndgetInstitutionsList(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke blocks if the call is still running. Any exception from the call is rethrown
        ' here, so the error surfaces in the code that calls End, not in the callback.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Overloads Sub getInstitutionsListAsync(ByVal in0 As String)
        ' Passes Nothing as userState, so this call cannot be picked out later by CancelAsync with
        ' a distinct token.
        Me.getInstitutionsListAsync(in0, Nothing)
    End Sub

    '''<remarks/>
    Public Overloads Sub getInstitutionsListAsync(ByVal in0 As String, ByVal userState As Object)
        ' The delegate is created once per client instance and cached in the field, so repeated
        ' calls reuse it.
        If (Me.getInstitutionsListOperationCompleted Is Nothing) Then
            Me.getInstitutionsListOperationCompleted = AddressOf Me.OngetInstitutionsListOperationCompleted
        End If
        ' InvokeAsync captures the current synchronization context and reports completion through
        ' OngetInstitutionsListOperationCompleted on that context, for example the UI thread. A
        ' userState that is still in use by another pending call on this client is rejected.
        Me.InvokeAsync("getInstitutionsList", New Object() {in0}, Me.getInstitutionsListOperationCompleted, userState)
    End Sub

    Private Sub OngetInstitutionsListOperationCompleted(ByVal arg As Object)
        ' This tests the compiler-made backing field of the event. When no handler is attached,
        ' the result, including any error, is silently dropped.
        If (Not (Me.getInstitutionsListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are copied into the typed args. A handler
            ' reading Result gets the string, or an exception when the call failed or was
            ' cancelled.
            RaiseEvent getInstitutionsListCompleted(Me, New getInstitutionsListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")> _
    Public Function validateUser(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String) As <System.Xml.Serialization.SoapElementAttribute("validateUserReturn")> String
        ' The four strings travel in the order in0 to in3 as positional SOAP parameters. Swapping
        ' arguments at a call site is not caught, because every argument is typed String.
        Dim results() As Object = Me.Invoke("validateUser", New Object() {in0, in1, in2, in3})
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Function BeginvalidateUser(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The argument array must match the one built in validateUser, or the Begin and
        ' synchronous forms would send different requests.
        Return Me.BeginInvoke("validateUser", New Object() {in0, in1, in2, in3}, callback, asyncState)
    End Function

    '''<remarks/>
    Public Function EndvalidateUser(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Rethrows any fault from the server. The string returned is validateUserReturn from the
        ' reply.
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Overloads Sub validateUserAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String)
        Me.validateUserAsync(in0, in1, in2, in3, Nothing)
    End Sub

    '''<remarks/>
    Public Overloads Sub validateUserAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3 As String, ByVal userState As Object)
        If (Me.validateUserOperationCompleted Is Nothing) Then
            Me.validateUserOperationCompleted = AddressOf Me.OnvalidateUserOperationCompleted
        End If
        ' Completion is routed through OnvalidateUserOperationCompleted on the caller's captured
        ' context. The same userState uniqueness rule as the other async calls applies.
        Me.InvokeAsync("validateUser", New Object() {in0, in1, in2, in3}, Me.validateUserOperationCompleted, userState)
    End Sub

    Private Sub OnvalidateUserOperationCompleted(ByVal arg As Object)
        ' Without a subscriber to validateUserCompleted, the outcome of the async call is lost.
        If (Not (Me.validateUserCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent validateUserCompleted(Me, New validateUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")> _
    Public Function getCourseList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String) As <System.Xml.Serialization.SoapElementAttribute("getCourseListReturn")> String
        ' Three positional strings, in0 to in2, and one string reply named getCourseListReturn.
        Dim results() As Object = Me.Invoke("getCourseList", New Object() {in0, in1, in2})
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Function BegingetCourseList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getCourseList", New Object() {in0, in1, in2}, callback, asyncState)
    End Function

    '''<remarks/>
    Public Function EndgetCourseList(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Overloads Sub getCourseListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String)
        Me.getCourseListAsync(in0, in1, in2, Nothing)
    End Sub

    '''<remarks/>
    Public Overloads Sub getCourseListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal userState As Object)
        If (Me.getCourseListOperationCompleted Is Nothing) Then
            Me.getCourseListOperationCompleted = AddressOf Me.OngetCourseListOperationCompleted
        End If
        ' Same lazy-callback and InvokeAsync flow as getInstitutionsListAsync, with three
        ' parameters.
        Me.InvokeAsync("getCourseList", New Object() {in0, in1, in2}, Me.getCourseListOperationCompleted, userState)
    End Sub

    Private Sub OngetCourseListOperationCompleted(ByVal arg As Object)
        If (Not (Me.getCourseListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The handler receives getCourseListCompletedEventArgs. Its Result throws when the
            ' call failed or was cancelled.
            RaiseEvent getCourseListCompleted(Me, New getCourseListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")> _
    Public Function importParticipantList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String) As <System.Xml.Serialization.SoapElementAttribute("importParticipantListReturn")> String
        ' in3 is a String array. It is sent as a SOAP-encoded array in fourth position after the
        ' three scalar strings. An empty array is sent as an empty array.
        Dim results() As Object = Me.Invoke("importParticipantList", New Object() {in0, in1, in2, in3})
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Function BeginimportParticipantList(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The asynchronous counterpart must send the identical four-element argument array.
        Return Me.BeginInvoke("importParticipantList", New Object() {in0, in1, in2, in3}, callback, asyncState)
    End Function

    '''<remarks/>
    Public Function EndimportParticipantList(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Overloads Sub importParticipantListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String)
        Me.importParticipantListAsync(in0, in1, in2, in3, Nothing)
    End Sub

    '''<remarks/>
    Public Overloads Sub importParticipantListAsync(ByVal in0 As String, ByVal in1 As String, ByVal in2 As String, ByVal in3() As String, ByVal userState As Object)
        If (Me.importParticipantListOperationCompleted Is Nothing) Then
            Me.importParticipantListOperationCompleted = AddressOf Me.OnimportParticipantListOperationCompleted
        End If
        ' in3 is placed in the request array as given, so changes made to that array before
        ' sending starts may affect what is sent.
        Me.InvokeAsync("importParticipantList", New Object() {in0, in1, in2, in3}, Me.importParticipantListOperationCompleted, userState)
    End Sub

    Private Sub OnimportParticipantListOperationCompleted(ByVal arg As Object)
        If (Not (Me.importParticipantListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Forwards the outcome to importParticipantListCompleted subscribers only.
            RaiseEvent importParticipantListCompleted(Me, New importParticipantListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:bbtp", ResponseNamespace:="urn:bbtp")> _
    Public Function exportGrades(ByVal in0 As String) As <System.Xml.Serialization.SoapElementAttribute("exportGradesReturn")> String
        ' One string parameter in and one string exportGradesReturn out, carried the same way as
        ' getInstitutionsList.
        Dim results() As Object = Me.Invoke("exportGrades", New Object() {in0})
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Function BeginexportGrades(ByVal in0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("exportGrades", New Object() {in0}, callback, asyncState)
    End Function

    '''<remarks/>
    Public Function EndexportGrades(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), String)
    End Function

    '''<remarks/>
    Public Overloads Sub exportGradesAsync(ByVal in0 As String)
        Me.exportGradesAsync(in0, Nothing)
    End Sub

    '''<remarks/>
    Public Overloads Sub exportGradesAsync(ByVal in0 As String, ByVal userState As Object)
        If (Me.exportGradesOperationCompleted Is Nothing) Then
            Me.exportGradesOperationCompleted = AddressOf Me.OnexportGradesOperationCompleted
        End If
        ' Uses the cached exportGradesOperationCompleted delegate, created on the first async
        ' call.
        Me.InvokeAsync("exportGrades", New Object() {in0}, Me.exportGradesOperationCompleted, userState)
    End Sub

    Private Sub OnexportGradesOperationCompleted(ByVal arg As Object)
        If (Not (Me.exportGradesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The handler reads Result, which rethrows a stored failure through
            ' RaiseExceptionIfNecessary.
            RaiseEvent exportGradesCompleted(Me, New exportGradesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels the pending InvokeAsync call started with this same userState. Its Completed
        ' event then reports Cancelled as True, and reading Result throws. The Begin/End and
        ' synchronous forms are not affected by this.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class getInstitutionsListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' The raw response parts from InvokeCompletedEventArgs. It holds one element on success and
    ''' may be Nothing on failure.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' Friend, so only code in this assembly, such as the client's completion handlers, can build
    ''' these args.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws InvalidOperationException if the call was cancelled, or
            ' TargetInvocationException wrapping Error if it failed. Handlers should test
            ' Cancelled and Error before reading Result.
            Me.RaiseExceptionIfNecessary()
            ' Reached only after a successful call, when results(0) holds the reply string.
            Return CType(Me.results(0), String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class validateUserCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Same guard as the other args classes: a cancelled or failed validateUser call throws
            ' here instead of returning.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class getCourseListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Guards against reading a result that never arrived.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class importParticipantListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' The reply string is only exposed after the success check passes.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class exportGradesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws for a cancelled or failed exportGrades call. Otherwise it returns the single
            ' reply part.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property
End Class

End Namespace
