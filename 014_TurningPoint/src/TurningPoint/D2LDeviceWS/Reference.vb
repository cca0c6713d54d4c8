' Wraps one SOAP operation of a remote registration service that takes a numeric course id and
' returns arrays of device strings. Callers can call getRegisteredDevicesForCourse, which blocks
' and casts the first response part. They can also call an Async overload, whose completion passes
' through a cached callback into the getRegisteredDevicesForCourseCompleted event with typed
' arguments. The endpoint URL comes from application settings. The Url and UseDefaultCredentials
' overrides share a flag, so default credentials that were switched on automatically for a
' localhost endpoint are switched off again when the URL moves elsewhere, unless a caller set them
' explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LDeviceWS
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="RegistrationServiceServiceSoapBinding", [Namespace]:="http://registration.devicevendor.example/")>  _
    Public Class RegistrationServiceService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private getRegisteredDevicesForCourseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has assigned UseDefaultCredentials, or when the constructor's URL was
        ''' not local; while it is false, the Url setter may clear default credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.TurningPoint_D2LDeviceWS_RegistrationServiceService
            ' A localhost endpoint on port 1024 or above gets default credentials switched on, but
            ' the flag stays false so that a later non-local Url can undo this.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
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
                ' This check must run before MyBase.Url is assigned, because it inspects the old
                ' value. Credentials are cleared only when moving from an implicitly credentialed
                ' local URL to a non-local one: for example, changing from localhost on port 8080
                ' to a remote host drops them, while a change between two local URLs keeps them.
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
                ' Recording the explicit choice stops the Url setter from overriding it later.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event getRegisteredDevicesForCourseCompleted As getRegisteredDevicesForCourseCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://registration.devicevendor.example/", ResponseNamespace:="http://registration.devicevendor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getRegisteredDevicesForCourse(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal courseId As Long) As <System.Xml.Serialization.XmlElementAttribute("getRegisteredDevicesForCourseResult", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> stringArray()
            ' Invoke serializes courseId as the wrapped request element and returns the
            ' deserialized response parts, of which the result element is the first entry.
            Dim results() As Object = Me.Invoke("getRegisteredDevicesForCourse", New Object() {courseId})
            Return CType(results(0),stringArray())
        End Function
        
        '''<remarks/>
        Public Overloads Sub getRegisteredDevicesForCourseAsync(ByVal courseId As Long)
            Me.getRegisteredDevicesForCourseAsync(courseId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getRegisteredDevicesForCourseAsync(ByVal courseId As Long, ByVal userState As Object)
            ' The callback delegate is created once and reused for every asynchronous call on this
            ' instance.
            If (Me.getRegisteredDevicesForCourseOperationCompleted Is Nothing) Then
                Me.getRegisteredDevicesForCourseOperationCompleted = AddressOf Me.OngetRegisteredDevicesForCourseOperationCompleted
            End If
            Me.InvokeAsync("getRegisteredDevicesForCourse", New Object() {courseId}, Me.getRegisteredDevicesForCourseOperationCompleted, userState)
        End Sub
        
        Private Sub OngetRegisteredDevicesForCourseOperationCompleted(ByVal arg As Object)
            ' With no handlers attached, the completion is dropped; otherwise the results, error,
            ' cancellation state and userState are copied into the event arguments.
            If (Not (Me.getRegisteredDevicesForCourseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getRegisteredDevicesForCourseCompleted(Me, New getRegisteredDevicesForCourseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local only when its host is localhost in any letter case and its port is
        ''' at least 1024, so a localhost URL on port 80 counts as non-local. A null URL returns
        ''' false before parsing; a malformed URL makes the Uri constructor throw.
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
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://jaxb.dev.java.net/array"),  _
     System.SerializableAttribute()>  _
    Public Class stringArray
        
        ''' <summary>
        ''' Holds the repeated item elements of the response; because IsNullable is true, individual
        ''' entries may be nil.
        ''' </summary>
        Private itemField() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property item() As String()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getRegisteredDevicesForCourseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Keeps the raw response parts so that Result can cast the first one when it is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As stringArray()
            Get
                ' Throws when the call failed or was cancelled, so Result yields a value only
                ' after a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),stringArray())
            End Get
        End Property
    End Class
    
End Namespace
