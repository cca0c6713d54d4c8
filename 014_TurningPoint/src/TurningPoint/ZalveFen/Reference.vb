' Client proxy for a SOAP web service that covers an authentication key, login, term, content-area
' and assessment lookups, and session and test-data uploads. Each operation comes in a blocking
' form, which calls Invoke and casts the first returned element, and an asynchronous form, which
' starts InvokeAsync with a cached callback. That callback raises the matching Completed event
' with an args object whose Result rethrows any failure. The address is read from application
' settings at construction, and Url and UseDefaultCredentials share a flag so that Windows
' credentials enabled automatically for a localhost endpoint are dropped when the address moves
' elsewhere.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.ZalveFen
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="VPServiceSoap", [Namespace]:="http://alvatra.com/webservieces/VPService/")>  _
    Partial Public Class VPService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One callback per operation, created on the first asynchronous call and reused
        ''' afterwards; the seven fields below follow the same pattern.
        ''' </summary>
        Private GetAuthenticationKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoginOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadSessionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetContentAreaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAssessmentsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAssessmentsTestUploadOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTermOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadTestDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has set UseDefaultCredentials, or when the endpoint was not local
        ''' at construction; while it is False, the Url setter may switch default credentials off
        ''' again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The assignment goes through the shadowed Url setter below rather than straight to
            ' the base property.
            Me.Url = My.MySettings.Default.TurningPoint_WebReference_VPService
            ' A localhost endpoint on port 1024 or above gets the current user's default
            ' credentials without the caller asking for them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the previous line: the shadowed UseDefaultCredentials setter has
                ' just set the flag to True, and clearing it marks the credentials as automatic so
                ' that a later move to a non-local Url can turn them off.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as an explicit choice, so later Url changes never
                ' touch the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that a change of address can undo credentials that were enabled
        ''' automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the old address is local, the caller never set
                ' the credentials, and the new address is not local. For example, moving from
                ' localhost on port 8080 to a remote host turns default credentials off, while
                ' moving from localhost:8080 to localhost:9090 leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so that the explicit flag stays False;
                    ' going through the shadowed setter would record this as the caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that the caller decided, which stops the Url
        ''' setter from overriding that decision.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Set after every assignment, even when the value does not change.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetAuthenticationKeyCompleted As GetAuthenticationKeyCompletedEventHandler
        
        '''<remarks/>
        Public Event LoginCompleted As LoginCompletedEventHandler
        
        '''<remarks/>
        Public Event UploadSessionCompleted As UploadSessionCompletedEventHandler
        
        '''<remarks/>
        Public Event GetContentAreaCompleted As GetContentAreaCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAssessmentsCompleted As GetAssessmentsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAssessmentsTestUploadCompleted As GetAssessmentsTestUploadCompletedEventHandler
        
        '''<remarks/>
        Public Event GetTermCompleted As GetTermCompletedEventHandler
        
        '''<remarks/>
        Public Event UploadTestDataCompleted As UploadTestDataCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservieces/VPService/GetAuthenticationKey", RequestNamespace:="http://alvatra.com/webservieces/VPService/", ResponseNamespace:="http://alvatra.com/webservieces/VPService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAuthenticationKey() As Long
            ' New Object(-1) {} is a zero-length array, because the bound given is the upper
            ' index, so no parameters are sent. The name string must match this method's name,
            ' since Invoke finds the calling method's SOAP metadata by that name.
            Dim results() As Object = Me.Invoke("GetAuthenticationKey", New Object(-1) {})
            ' Invoke returns the response values with the return value first, so element zero
            ' holds the key. A SOAP fault is raised as an exception by Invoke before this cast.
            Return CType(results(0),Long)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAuthenticationKeyAsync()
            ' Passes Nothing as userState, so the call carries no token of its own.
            Me.GetAuthenticationKeyAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAuthenticationKeyAsync(ByVal userState As Object)
            ' Creates the delegate lazily and keeps it, so every asynchronous call of this
            ' operation shares one callback instance.
            If (Me.GetAuthenticationKeyOperationCompleted Is Nothing) Then
                Me.GetAuthenticationKeyOperationCompleted = AddressOf Me.OnGetAuthenticationKeyOperationCompleted
            End If
            ' Returns at once. The base class later calls the callback with the outcome, and
            ' userState travels with it so that concurrent calls can be told apart.
            Me.InvokeAsync("GetAuthenticationKey", New Object(-1) {}, Me.GetAuthenticationKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAuthenticationKeyOperationCompleted(ByVal arg As Object)
            ' GetAuthenticationKeyCompletedEvent is the hidden delegate field behind the event.
            ' When no handler is attached, the outcome is dropped without building event args.
            If (Not (Me.GetAuthenticationKeyCompletedEvent) Is Nothing) Then
                ' The argument is the InvokeCompletedEventArgs that the base class supplies for
                ' this call, carrying results, error, cancellation flag and the caller's state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results may be unusable when Error is set or the call was cancelled; the args
                ' defer that check to their Result property.
                RaiseEvent GetAuthenticationKeyCompleted(Me, New GetAuthenticationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservieces/VPService/Login", RequestNamespace:="http://alvatra.com/webservieces/VPService/", ResponseNamespace:="http://alvatra.com/webservieces/VPService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(ByVal Username As String, ByVal Password As String) As String
            ' Username and Password go into the array in their declared order, because Invoke maps
            ' the values to the operation's parameters by position.
            Dim results() As Object = Me.Invoke("Login", New Object() {Username, Password})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LoginAsync(ByVal Username As String, ByVal Password As String)
            Me.LoginAsync(Username, Password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LoginAsync(ByVal Username As String, ByVal Password As String, ByVal userState As Object)
            If (Me.LoginOperationCompleted Is Nothing) Then
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            ' Same asynchronous pattern as GetAuthenticationKeyAsync, with both credentials packed
            ' in the same order as the blocking Login.
            Me.InvokeAsync("Login", New Object() {Username, Password}, Me.LoginOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            ' Raises LoginCompleted only when a handler is subscribed.
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the raw results to LoginCompletedEventArgs, whose Result casts element
                ' zero to a string after checking for failure.
                RaiseEvent LoginCompleted(Me, New LoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservieces/VPService/UploadSession", RequestNamespace:="http://alvatra.com/webservieces/VPService/", ResponseNamespace:="http://alvatra.com/webservieces/VPService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadSession(ByVal sAuthBlock As String, ByVal sData As String, ByVal iAssessmentID As Integer, ByVal iTermId As Integer) As String
            ' Array order must match the declared parameters: auth block, data, assessment id,
            ' then term id. Swapping the two integers would still serialize, but would send each
            ' value under the other parameter.
            Dim results() As Object = Me.Invoke("UploadSession", New Object() {sAuthBlock, sData, iAssessmentID, iTermId})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UploadSessionAsync(ByVal sAuthBlock As String, ByVal sData As String, ByVal iAssessmentID As Integer, ByVal iTermId As Integer)
            Me.UploadSessionAsync(sAuthBlock, sData, iAssessmentID, iTermId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UploadSessionAsync(ByVal sAuthBlock As String, ByVal sData As String, ByVal iAssessmentID As Integer, ByVal iTermId As Integer, ByVal userState As Object)
            If (Me.UploadSessionOperationCompleted Is Nothing) Then
                Me.UploadSessionOperationCompleted = AddressOf Me.OnUploadSessionOperationCompleted
            End If
            ' The parameter array mirrors the blocking UploadSession; changing one without the
            ' other would send mismatched values.
            Me.InvokeAsync("UploadSession", New Object() {sAuthBlock, sData, iAssessmentID, iTermId}, Me.UploadSessionOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadSessionOperationCompleted(ByVal arg As Object)
            ' Skips building args when nothing listens for UploadSessionCompleted.
            If (Not (Me.UploadSessionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadSessionCompleted(Me, New UploadSessionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservieces/VPService/GetContentArea", RequestNamespace:="http://alvatra.com/webservieces/VPService/", ResponseNamespace:="http://alvatra.com/webservieces/VPService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContentArea(ByVal sAuthBlock As String) As String
            ' Sends only the auth block and returns the service's reply string unchanged.
            Dim results() As Object = Me.Invoke("GetContentArea", New Object() {sAuthBlock})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetContentAreaAsync(ByVal sAuthBlock As String)
            Me.GetContentAreaAsync(sAuthBlock, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetContentAreaAsync(ByVal sAuthBlock As String, ByVal userState As Object)
            If (Me.GetContentAreaOperationCompleted Is Nothing) Then
                Me.GetContentAreaOperationCompleted = AddressOf Me.OnGetContentAreaOperationCompleted
            End If
            ' userState is passed to the base class separately and is not part of the message sent
            ' to the service.
            Me.InvokeAsync("GetContentArea", New Object() {sAuthBlock}, Me.GetContentAreaOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContentAreaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContentAreaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContentAreaCompleted(Me, New GetContentAreaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservieces/VPService/GetAssessments", RequestNamespace:="http://alvatra.com/webservieces/VPService/", ResponseNamespace:="http://alvatra.com/webservieces/VPService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssessments(ByVal sAuthBlock As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer) As String
            ' GetAssessments and GetAssessmentsTestUpload take the same three arguments in the
            ' same order and differ only in the operation name.
            Dim results() As Object = Me.Invoke("GetAssessments", New Object() {sAuthBlock, iTermID, iContentAreaID})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAssessmentsAsync(ByVal sAuthBlock As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer)
            Me.GetAssessmentsAsync(sAuthBlock, iTermID, iContentAreaID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAssessmentsAsync(ByVal sAuthBlock As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer, ByVal userState As Object)
            ' Lazy creation here means the first asynchronous GetAssessments call allocates the
            ' callback and later calls reuse it.
            If (Me.GetAssessmentsOperationCompleted Is Nothing) Then
                Me.GetAssessmentsOperationCompleted = AddressOf Me.OnGetAssessmentsOperationCompleted
            End If
            Me.InvokeAsync("GetAssessments", New Object() {sAuthBlock, iTermID, iContentAreaID}, Me.GetAssessmentsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAssessmentsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAssessmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Completion reaches handlers as GetAssessmentsCompletedEventArgs, whose Result
                ' returns element zero as a string.
                RaiseEvent GetAssessmentsCompleted(Me, New GetAssessmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservieces/VPService/GetAssessmentsTestUpload", RequestNamespace:="http://alvatra.com/webservieces/VPService/", ResponseNamespace:="http://alvatra.com/webservieces/VPService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAssessmentsTestUpload(ByVal sAuthBlock As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer) As String
            ' Identical in shape to GetAssessments; only the name string, and with it the SOAP
            ' action, selects a different service operation.
            Dim results() As Object = Me.Invoke("GetAssessmentsTestUpload", New Object() {sAuthBlock, iTermID, iContentAreaID})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAssessmentsTestUploadAsync(ByVal sAuthBlock As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer)
            Me.GetAssessmentsTestUploadAsync(sAuthBlock, iTermID, iContentAreaID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAssessmentsTestUploadAsync(ByVal sAuthBlock As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer, ByVal userState As Object)
            If (Me.GetAssessmentsTestUploadOperationCompleted Is Nothing) Then
                Me.GetAssessmentsTestUploadOperationCompleted = AddressOf Me.OnGetAssessmentsTestUploadOperationCompleted
            End If
            ' Same three arguments as the blocking form, plus the caller's state token.
            Me.InvokeAsync("GetAssessmentsTestUpload", New Object() {sAuthBlock, iTermID, iContentAreaID}, Me.GetAssessmentsTestUploadOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAssessmentsTestUploadOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAssessmentsTestUploadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAssessmentsTestUploadCompleted(Me, New GetAssessmentsTestUploadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservieces/VPService/GetTerm", RequestNamespace:="http://alvatra.com/webservieces/VPService/", ResponseNamespace:="http://alvatra.com/webservieces/VPService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTerm(ByVal sAuthBlock As String) As String
            ' Single-argument call shaped like GetContentArea.
            Dim results() As Object = Me.Invoke("GetTerm", New Object() {sAuthBlock})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTermAsync(ByVal sAuthBlock As String)
            Me.GetTermAsync(sAuthBlock, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTermAsync(ByVal sAuthBlock As String, ByVal userState As Object)
            If (Me.GetTermOperationCompleted Is Nothing) Then
                Me.GetTermOperationCompleted = AddressOf Me.OnGetTermOperationCompleted
            End If
            ' userState identifies this call to CancelAsync and comes back in the completion args.
            Me.InvokeAsync("GetTerm", New Object() {sAuthBlock}, Me.GetTermOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTermOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTermCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTermCompleted(Me, New GetTermCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservieces/VPService/UploadTestData", RequestNamespace:="http://alvatra.com/webservieces/VPService/", ResponseNamespace:="http://alvatra.com/webservieces/VPService/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadTestData(ByVal sAuthBlock As String, ByVal AssessmentName As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer, ByVal iAssessmentID As Integer, ByVal sFileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal bytFileByteArr() As Byte) As String
            ' The byte array is placed in the message as base64 text, as the XmlElement attribute
            ' on its parameter declares. The remaining six values are sent in declared order.
            Dim results() As Object = Me.Invoke("UploadTestData", New Object() {sAuthBlock, AssessmentName, iTermID, iContentAreaID, iAssessmentID, sFileName, bytFileByteArr})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UploadTestDataAsync(ByVal sAuthBlock As String, ByVal AssessmentName As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer, ByVal iAssessmentID As Integer, ByVal sFileName As String, ByVal bytFileByteArr() As Byte)
            Me.UploadTestDataAsync(sAuthBlock, AssessmentName, iTermID, iContentAreaID, iAssessmentID, sFileName, bytFileByteArr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UploadTestDataAsync(ByVal sAuthBlock As String, ByVal AssessmentName As String, ByVal iTermID As Integer, ByVal iContentAreaID As Integer, ByVal iAssessmentID As Integer, ByVal sFileName As String, ByVal bytFileByteArr() As Byte, ByVal userState As Object)
            If (Me.UploadTestDataOperationCompleted Is Nothing) Then
                Me.UploadTestDataOperationCompleted = AddressOf Me.OnUploadTestDataOperationCompleted
            End If
            ' Seven arguments in the same order as the blocking UploadTestData. The attribute that
            ' sets base64 encoding sits only on the blocking method, whose metadata both forms
            ' share.
            Me.InvokeAsync("UploadTestData", New Object() {sAuthBlock, AssessmentName, iTermID, iContentAreaID, iAssessmentID, sFileName, bytFileByteArr}, Me.UploadTestDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadTestDataOperationCompleted(ByVal arg As Object)
            ' Handlers receive nothing unless UploadTestDataCompleted has a subscriber when the
            ' call finishes.
            If (Not (Me.UploadTestDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadTestDataCompleted(Me, New UploadTestDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call that was started with this same userState
            ' object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats an address as local only when its host is localhost, compared without regard to
        ''' case, and its port is 1024 or higher. For example, a localhost URL on port 80 is not
        ''' local, while one on port 8080 is.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing address counts as not local and skips parsing.
                Return false
            End If
            ' A relative or malformed address makes the Uri constructor throw, and the exception
            ' escapes to the Url setter or constructor that called this method.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' A URL without an explicit port gets its scheme's default port, so plain http on
            ' localhost reports port 80 and fails this test.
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
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetAuthenticationKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response array from the proxy; element zero is the operation's return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the proxy's completion callback, creates
        ''' these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Long
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed, or an
                ' InvalidOperationException when it was cancelled, before any cast is tried.
                Me.RaiseExceptionIfNecessary
                ' Unboxes the key as a Long, the same cast the blocking GetAuthenticationKey
                ' makes.
                Return CType(Me.results(0),Long)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UploadSessionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the other args classes: the whole result array is kept, and only its
        ''' first element is exposed.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Exception, cancellation and state go to the base class, which provides Error, Cancelled
        ''' and UserState to handlers.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result on a failed or cancelled upload throws here rather than returning
                ' a partial reply.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element yields Nothing rather than an error.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetContentAreaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the reply to a GetContentArea call made through GetContentAreaAsync.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same failure and cancellation guard as the other args classes.
                Me.RaiseExceptionIfNecessary
                ' Returns the service's string unchanged; any parsing is left to the handler.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetAssessmentsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the reply to GetAssessmentsAsync; the array is stored as received, without
        ''' inspection.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' A faulted GetAssessments call surfaces here as an exception wrapping the
                ' original error.
                Me.RaiseExceptionIfNecessary
                ' Element zero is the only value read; any further elements in the array are
                ' ignored.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetAssessmentsTestUploadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same shape as GetAssessmentsCompletedEventArgs, kept as a separate type so each
        ''' operation's handler has its own args class.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Cancellation through CancelAsync with this call's userState makes this guard
                ' throw.
                Me.RaiseExceptionIfNecessary
                ' Returns the string reply of the test-upload assessment query as the service sent
                ' it.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
