' Defines the client side of two SOAP services: XmlSerializer data types, typed wrappers for the
' results of asynchronous calls, and the WebStatus proxy for three status operations. A blocking
' call goes through Invoke and returns element 0 of the results array, cast to the operation's
' type. An asynchronous call goes through InvokeAsync with a cached SendOrPostCallback. That
' callback's private handler wraps the raw results, error, cancel flag and userState in a typed
' CompletedEventArgs and raises the public event. Each Result getter rethrows a failure or
' cancellation before it casts element 0. WebStatus also records whether the caller chose
' UseDefaultCredentials, so that moving Url off a localhost high-port endpoint drops default
' credentials only when the caller made no choice.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.WebPadService
    
    ''' <summary>
    ''' Payload carried by both the GetData and EndPolling results below: a result string,
    ''' encryption settings, response and feedback arrays, and device add, update and remove lists.
    ''' XmlSerializer reads and writes it only through the public properties, in their declaration
    ''' order, and relies on the implicit parameterless constructor. Renaming or reordering a
    ''' property therefore changes the XML. The Serializable attribute also allows binary or
    ''' remoting serialization, which works on the private fields instead.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://alvatra.com/webservices/")>  _
    Public Class WebPadData
        
        ''' <summary>
        ''' Backs Result; a Nothing string is left out of the serialized output, and an absent
        ''' element leaves it Nothing after reading.
        ''' </summary>
        Private resultField As String
        
        ''' <summary>
        ''' Boolean and Integer members default to False and 0 when the incoming XML lacks their
        ''' element, so a missing value cannot be told apart from a sent False or 0.
        ''' </summary>
        Private encryptedField As Boolean
        
        Private encryptionIndexField As Integer
        
        ''' <summary>
        ''' Arrays, not lists; an absent wrapper element leaves the property Nothing, so callers
        ''' check for Nothing before looping.
        ''' </summary>
        Private responsesField() As ResponseStruct
        
        Private feedbackField() As ResponseStruct
        
        Private newDevicesField() As DeviceData
        
        Private updateDevicesField() As DeviceData
        
        ''' <summary>
        ''' Removed devices are plain ID strings rather than DeviceData objects, so no EncryptedData
        ''' comes with them.
        ''' </summary>
        Private removedDevicesField() As String
        
        Private webBasedCapacityField As Integer
        
        Public Property Result() As String
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        Public Property Encrypted() As Boolean
            Get
                Return Me.encryptedField
            End Get
            Set
                Me.encryptedField = value
            End Set
        End Property
        
        Public Property EncryptionIndex() As Integer
            Get
                Return Me.encryptionIndexField
            End Get
            Set
                Me.encryptionIndexField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable false makes each item a non-nillable element; a Nothing entry in the array is
        ''' skipped on output instead of being written as a nil element, so the receiver can see
        ''' fewer items than the array length.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property Responses() As ResponseStruct()
            Get
                Return Me.responsesField
            End Get
            Set
                Me.responsesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property Feedback() As ResponseStruct()
            Get
                Return Me.feedbackField
            End Get
            Set
                Me.feedbackField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property NewDevices() As DeviceData()
            Get
                Return Me.newDevicesField
            End Get
            Set
                Me.newDevicesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same element type as NewDevices; the two arrays differ only by their wrapper element
        ''' name, so moving items between them changes their meaning to the receiver.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property UpdateDevices() As DeviceData()
            Get
                Return Me.updateDevicesField
            End Get
            Set
                Me.updateDevicesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No XmlArrayItem attribute here, so this string array uses the serializer's default item
        ''' settings, unlike the object arrays above.
        ''' </summary>
        Public Property RemovedDevices() As String()
            Get
                Return Me.removedDevicesField
            End Get
            Set
                Me.removedDevicesField = value
            End Set
        End Property
        
        Public Property WebBasedCapacity() As Integer
            Get
                Return Me.webBasedCapacityField
            End Get
            Set
                Me.webBasedCapacityField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One entry of the Responses or Feedback arrays in WebPadData: a device ID, the response text
    ''' and an Integer time value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://alvatra.com/webservices/")>  _
    Public Class ResponseStruct
        
        Private deviceIDField As String
        
        Private responseField As String
        
        ''' <summary>
        ''' Sent as a 32-bit Integer; an incoming value outside the Integer range makes
        ''' deserialization of the whole WebPadData fail.
        ''' </summary>
        Private timeField As Integer
        
        Public Property DeviceID() As String
            Get
                Return Me.deviceIDField
            End Get
            Set
                Me.deviceIDField = value
            End Set
        End Property
        
        Public Property Response() As String
            Get
                Return Me.responseField
            End Get
            Set
                Me.responseField = value
            End Set
        End Property
        
        Public Property Time() As Integer
            Get
                Return Me.timeField
            End Get
            Set
                Me.timeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs a device ID with a first and last name. Its XML type name follows the class name as
    ''' spelled, so renaming the class changes the contract unless an explicit XmlType name is
    ''' supplied.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://alvatra.com/webservices/")>  _
    Public Class PartStruc
        
        Private deviceIDField As String
        
        Private firstNameField As String
        
        Private lastNameField As String
        
        Public Property DeviceID() As String
            Get
                Return Me.deviceIDField
            End Get
            Set
                Me.deviceIDField = value
            End Set
        End Property
        
        Public Property FirstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                Me.firstNameField = value
            End Set
        End Property
        
        Public Property LastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                Me.lastNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Returned by the ConnectSession and GenerateSession results below: a failure string together
    ''' with the session ID, ticket, flags and URL, all in one object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://alvatra.com/webservices/")>  _
    Public Class SessionStruct
        
        Private failureField As String
        
        Private sessionIDField As String
        
        Private sessionTicketField As String
        
        ''' <summary>
        ''' SessionFlags is 64 bits wide; under Option Strict Off, assigning it to an Integer
        ''' compiles but throws OverflowException at run time for values beyond the Integer range.
        ''' </summary>
        Private sessionFlagsField As Long
        
        ''' <summary>
        ''' Serialized under the property name URL; the field's own name plays no part in the XML.
        ''' </summary>
        Private uRLField As String
        
        Public Property Failure() As String
            Get
                Return Me.failureField
            End Get
            Set
                Me.failureField = value
            End Set
        End Property
        
        Public Property SessionID() As String
            Get
                Return Me.sessionIDField
            End Get
            Set
                Me.sessionIDField = value
            End Set
        End Property
        
        Public Property SessionTicket() As String
            Get
                Return Me.sessionTicketField
            End Get
            Set
                Me.sessionTicketField = value
            End Set
        End Property
        
        Public Property SessionFlags() As Long
            Get
                Return Me.sessionFlagsField
            End Get
            Set
                Me.sessionFlagsField = value
            End Set
        End Property
        
        Public Property URL() As String
            Get
                Return Me.uRLField
            End Get
            Set
                Me.uRLField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Returned by the Login result: the user's names, four Boolean switches, a user ticket and
    ''' session ID, and three separate failure strings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://alvatra.com/webservices/")>  _
    Public Class LoginInfo
        
        Private firstNameField As String
        
        Private lastNameField As String
        
        ''' <summary>
        ''' Like every Boolean here, False when its element is absent, so an older or partial
        ''' response reads as every switch off.
        ''' </summary>
        Private labEnabledField As Boolean
        
        Private allowOveragesField As Boolean
        
        Private onlyBasicModeField As Boolean
        
        Private userTicketField As String
        
        Private sessionIDField As String
        
        Private eventAccountField As Boolean
        
        ''' <summary>
        ''' Failure, Failure2 and FailureDetail are independent elements, and each is Nothing when
        ''' its element is missing.
        ''' </summary>
        Private failureField As String
        
        Private failure2Field As String
        
        Private failureDetailField As String
        
        Public Property FirstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                Me.firstNameField = value
            End Set
        End Property
        
        Public Property LastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                Me.lastNameField = value
            End Set
        End Property
        
        Public Property LabEnabled() As Boolean
            Get
                Return Me.labEnabledField
            End Get
            Set
                Me.labEnabledField = value
            End Set
        End Property
        
        Public Property AllowOverages() As Boolean
            Get
                Return Me.allowOveragesField
            End Get
            Set
                Me.allowOveragesField = value
            End Set
        End Property
        
        Public Property OnlyBasicMode() As Boolean
            Get
                Return Me.onlyBasicModeField
            End Get
            Set
                Me.onlyBasicModeField = value
            End Set
        End Property
        
        Public Property UserTicket() As String
            Get
                Return Me.userTicketField
            End Get
            Set
                Me.userTicketField = value
            End Set
        End Property
        
        Public Property SessionID() As String
            Get
                Return Me.sessionIDField
            End Get
            Set
                Me.sessionIDField = value
            End Set
        End Property
        
        Public Property EventAccount() As Boolean
            Get
                Return Me.eventAccountField
            End Get
            Set
                Me.eventAccountField = value
            End Set
        End Property
        
        Public Property Failure() As String
            Get
                Return Me.failureField
            End Get
            Set
                Me.failureField = value
            End Set
        End Property
        
        Public Property Failure2() As String
            Get
                Return Me.failure2Field
            End Get
            Set
                Me.failure2Field = value
            End Set
        End Property
        
        Public Property FailureDetail() As String
            Get
                Return Me.failureDetailField
            End Get
            Set
                Me.failureDetailField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Device entry in the NewDevices and UpdateDevices arrays: an ID plus a string of encrypted
    ''' data, which this type stores and passes through unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://alvatra.com/webservices/")>  _
    Public Class DeviceData
        
        Private deviceIDField As String
        
        Private encryptedDataField As String
        
        Public Property DeviceID() As String
            Get
                Return Me.deviceIDField
            End Get
            Set
                Me.deviceIDField = value
            End Set
        End Property
        
        Public Property EncryptedData() As String
            Get
                Return Me.encryptedDataField
            End Get
            Set
                Me.encryptedDataField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of an asynchronous RejectDevice call. The base class holds the error, the cancel
    ''' flag and the caller's userState, and this class keeps the raw results array, whose element 0
    ''' is the String return value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RejectDeviceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw return values of the SOAP call, stored as the reference passed in.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds these args, normally a completion handler
        ''' passing InvokeCompletedEventArgs data.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed, and an
                ' InvalidOperationException when it was cancelled, so only a successful call
                ' reaches the cast below.
                Me.RaiseExceptionIfNecessary
                ' A Nothing in element 0 passes through as Nothing, so an empty answer does not
                ' throw here.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as the RejectDevice args, for AcceptDevice; Result is the String in element 0
    ''' once no error or cancellation is pending.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AcceptDeviceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps GetData, whose result is a whole WebPadData object rather than a status string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WebPadData
            Get
                Me.RaiseExceptionIfNecessary
                ' The object was built by XmlSerializer from the response; its array properties
                ' can each be Nothing, so handlers check before reading them.
                Return CType(Me.results(0),WebPadData)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' EndSession outcome; reading Result in a handler whose call failed rethrows, so check Error
    ''' or Cancelled first when a throw is unwanted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EndSessionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ResetSession outcome; same String-in-element-0 layout as the other string results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResetSessionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps Login, whose result is a LoginInfo with user names, switches and failure strings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LoginInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Cast to LoginInfo; its Boolean switches read False both when sent that way and
                ' when missing.
                Return CType(Me.results(0),LoginInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ConnectSession and GenerateSession both return SessionStruct, so one handler can read the
    ''' session fields from either.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConnectSessionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SessionStruct
            Get
                Me.RaiseExceptionIfNecessary
                ' Result is Nothing if the response carried no SessionStruct element.
                Return CType(Me.results(0),SessionStruct)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GenerateSession outcome, typed like the ConnectSession args above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GenerateSessionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SessionStruct
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),SessionStruct)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ShowMessage outcome, with the String return in element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ShowMessageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ShowClosed outcome; same String layout.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ShowClosedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ShowResults outcome; same String layout.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ShowResultsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' SetQuestionData outcome; same String layout.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SetQuestionDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' StartPolling returns only a String, while EndPolling below returns a full WebPadData.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class StartPollingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' EndPolling outcome, carrying the same WebPadData type as GetData.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EndPollingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WebPadData
            Get
                Me.RaiseExceptionIfNecessary
                ' Same cast as in the GetData args, so code that handles a WebPadData result can
                ' serve both.
                Return CType(Me.results(0),WebPadData)
            End Get
        End Property
    End Class
End Namespace

Namespace TurningPoint.WSRPMonitor
    
    ''' <summary>
    ''' SOAP proxy for three status operations. SoapHttpClientProtocol does the HTTP transport and
    ''' XML serialization, and the binding attribute names the WSDL binding it speaks. Each
    ''' operation has a blocking method, two Async overloads and a private handler that turns the
    ''' raw completion into a typed event. Url and UseDefaultCredentials are shadowed so that
    ''' default credentials given to a local endpoint are undone when moving to a remote one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebStatusSoap", [Namespace]:="http://alvatra.com/webservices/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class WebStatus
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks are created on the first Async call of each operation and reused
        ''' for every later call.
        ''' </summary>
        Private SubmitStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRemotePollStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRemotePollStatusBlindOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller assigns UseDefaultCredentials, or when the starting URL is not a
        ''' local high-port address. While it is False, the Url setter may switch default
        ''' credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The starting URL comes from application settings and passes through the shadowed
            ' setter below.
            Me.Url = My.MySettings.Default.TurningPoint_WSRPMonitor_WebStatus
            ' A localhost endpoint on a port of 1024 or above gets default credentials, but the
            ' flag stays False, so a later move to a remote URL can undo that. For any other
            ' address the choice counts as made and is left to the caller.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows rather than Overrides: code holding this object through a SoapHttpClientProtocol
        ''' reference sets the base property directly and skips this credential logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold. Example: base URL on localhost port 8080, flag False,
                ' new URL on a remote host port 80; default credentials are turned off before the
                ' switch. Had the caller set UseDefaultCredentials, the flag would be True and
                ' their choice kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly so the flag stays False; going through
                    ' Me.UseDefaultCredentials would mark the choice as explicit.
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
                ' Any assignment, even of the current value, marks the choice as explicit and
                ' stops the Url setter from changing it later.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by the completion handlers on the synchronization context captured when the Async
        ''' call began, such as the UI thread in a forms application.
        ''' </summary>
        Public Event SubmitStatusCompleted As SubmitStatusCompletedEventHandler
        
        Public Event GetRemotePollStatusCompleted As GetRemotePollStatusCompletedEventHandler
        
        Public Event GetRemotePollStatusBlindCompleted As GetRemotePollStatusBlindCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/SubmitStatus", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SubmitStatus(ByVal AuthTicket As String, ByVal ID As String, ByVal Name As String, ByVal SignalStrength As Double, ByVal ResponseCount As Integer) As String
            ' Invoke sends the five arguments in this order as request elements named after the
            ' parameters and blocks until the response arrives. Element 0 of the returned array is
            ' the String result. Faults surface as SoapException and transport failures as
            ' WebException.
            Dim results() As Object = Me.Invoke("SubmitStatus", New Object() {AuthTicket, ID, Name, SignalStrength, ResponseCount})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState; to cancel a particular call later, use the overload below
        ''' with a distinct state object, since the base class keys pending calls by it.
        ''' </summary>
        Public Overloads Sub SubmitStatusAsync(ByVal AuthTicket As String, ByVal ID As String, ByVal Name As String, ByVal SignalStrength As Double, ByVal ResponseCount As Integer)
            Me.SubmitStatusAsync(AuthTicket, ID, Name, SignalStrength, ResponseCount, Nothing)
        End Sub
        
        Public Overloads Sub SubmitStatusAsync(ByVal AuthTicket As String, ByVal ID As String, ByVal Name As String, ByVal SignalStrength As Double, ByVal ResponseCount As Integer, ByVal userState As Object)
            ' The delegate is built once and then reused; the check keeps later calls from
            ' replacing it.
            If (Me.SubmitStatusOperationCompleted Is Nothing) Then
                Me.SubmitStatusOperationCompleted = AddressOf Me.OnSubmitStatusOperationCompleted
            End If
            ' Returns at once; the completion arrives later in OnSubmitStatusOperationCompleted as
            ' an InvokeCompletedEventArgs holding results, error, cancel flag and userState.
            Me.InvokeAsync("SubmitStatus", New Object() {AuthTicket, ID, Name, SignalStrength, ResponseCount}, Me.SubmitStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnSubmitStatusOperationCompleted(ByVal arg As Object)
            ' SubmitStatusCompletedEvent is the hidden delegate field VB creates for the event.
            ' With no subscriber, the args are never built and the result or error of the call is
            ' dropped.
            If (Not (Me.SubmitStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel with the args, so a handler that reads Result after a
                ' failed call gets an exception rather than a value.
                RaiseEvent SubmitStatusCompleted(Me, New SubmitStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/GetRemotePollStatus", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRemotePollStatus(ByVal SessionID As String, ByVal SessionTicket As String) As RemotePollStatus()
            ' Element 0 holds the deserialized RemotePollStatus array, which is Nothing when the
            ' response has no array element.
            Dim results() As Object = Me.Invoke("GetRemotePollStatus", New Object() {SessionID, SessionTicket})
            Return CType(results(0),RemotePollStatus())
        End Function
        
        Public Overloads Sub GetRemotePollStatusAsync(ByVal SessionID As String, ByVal SessionTicket As String)
            ' Overload without userState, forwarding Nothing, as with SubmitStatusAsync.
            Me.GetRemotePollStatusAsync(SessionID, SessionTicket, Nothing)
        End Sub
        
        Public Overloads Sub GetRemotePollStatusAsync(ByVal SessionID As String, ByVal SessionTicket As String, ByVal userState As Object)
            ' Lazily created like the SubmitStatus callback.
            If (Me.GetRemotePollStatusOperationCompleted Is Nothing) Then
                Me.GetRemotePollStatusOperationCompleted = AddressOf Me.OnGetRemotePollStatusOperationCompleted
            End If
            ' Sends the session ID and ticket as request elements, in that order.
            Me.InvokeAsync("GetRemotePollStatus", New Object() {SessionID, SessionTicket}, Me.GetRemotePollStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRemotePollStatusOperationCompleted(ByVal arg As Object)
            ' Skips building args when no handler is attached.
            If (Not (Me.GetRemotePollStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetRemotePollStatusCompleted(Me, New GetRemotePollStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alvatra.com/webservices/GetRemotePollStatusBlind", RequestNamespace:="http://alvatra.com/webservices/", ResponseNamespace:="http://alvatra.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRemotePollStatusBlind(ByVal SessionID As String) As RemotePollStatus()
            ' Differs from GetRemotePollStatus only in sending the session ID without a ticket;
            ' the result type is the same.
            Dim results() As Object = Me.Invoke("GetRemotePollStatusBlind", New Object() {SessionID})
            Return CType(results(0),RemotePollStatus())
        End Function
        
        Public Overloads Sub GetRemotePollStatusBlindAsync(ByVal SessionID As String)
            Me.GetRemotePollStatusBlindAsync(SessionID, Nothing)
        End Sub
        
        Public Overloads Sub GetRemotePollStatusBlindAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.GetRemotePollStatusBlindOperationCompleted Is Nothing) Then
                ' Lazily created like the other callbacks.
                Me.GetRemotePollStatusBlindOperationCompleted = AddressOf Me.OnGetRemotePollStatusBlindOperationCompleted
            End If
            Me.InvokeAsync("GetRemotePollStatusBlind", New Object() {SessionID}, Me.GetRemotePollStatusBlindOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRemotePollStatusBlindOperationCompleted(ByVal arg As Object)
            ' Same no-subscriber check as the other handlers.
            If (Not (Me.GetRemotePollStatusBlindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetRemotePollStatusBlindCompleted(Me, New GetRemotePollStatusBlindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base class. A call cancelled this way completes with Cancelled set,
            ' so reading Result in its handler throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL returns False before the Uri constructor, which throws on Nothing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string throws UriFormatException here, which surfaces from
            ' the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: host localhost on port 8080 gives True. The same host on the default HTTP
            ' port 80 gives False, and so does any other host name on any port. The host
            ' comparison ignores case.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' One row of the remote poll status arrays. Name, ID, SignalStrength and Responses match the
    ''' parameters SubmitStatus sends, and LastUpdate and IPAddress are extra fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://alvatra.com/webservices/")>  _
    Public Class RemotePollStatus
        
        Private nameField As String
        
        Private idField As String
        
        ''' <summary>
        ''' Serialized as xs:dateTime; an absent element leaves it at Date.MinValue.
        ''' </summary>
        Private lastUpdateField As Date
        
        Private iPAddressField As String
        
        Private responsesField As Integer
        
        ''' <summary>
        ''' Double on the wire, matching the Double SignalStrength parameter of SubmitStatus.
        ''' </summary>
        Private signalStrengthField As Double
        
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property ID() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property LastUpdate() As Date
            Get
                Return Me.lastUpdateField
            End Get
            Set
                Me.lastUpdateField = value
            End Set
        End Property
        
        Public Property IPAddress() As String
            Get
                Return Me.iPAddressField
            End Get
            Set
                Me.iPAddressField = value
            End Set
        End Property
        
        Public Property Responses() As Integer
            Get
                Return Me.responsesField
            End Get
            Set
                Me.responsesField = value
            End Set
        End Property
        
        Public Property SignalStrength() As Double
            Get
                Return Me.signalStrengthField
            End Get
            Set
                Me.signalStrengthField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' SubmitStatus outcome: the String return sits in element 0 and is reached through Result
    ''' after the error and cancel checks.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SubmitStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GetRemotePollStatus outcome; its Result is the array of RemotePollStatus rows.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetRemotePollStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As RemotePollStatus()
            Get
                ' Rethrows a failed or cancelled call before the cast, as in the other result
                ' wrappers.
                Me.RaiseExceptionIfNecessary
                ' The array can be Nothing when the response carried no rows element, so callers
                ' test it before looping.
                Return CType(Me.results(0),RemotePollStatus())
            End Get
        End Property
    End Class
    
End Namespace
