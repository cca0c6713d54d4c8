' Defines the XML-serializable message types for the user management SOAP service, plus the
' event-argument types that hand asynchronous call results back to callers. The response classes
' extend ResponseBase and add at most one payload property. CreateUserRequest carries the fields
' of a new user, and StatusInfo nested inside ResponseHeaderInfo describes the status returned in
' the response header. XmlSerializer creates these objects through their parameterless
' constructors and fills them through public property setters, so the private fields change only
' through those setters. Each CompletedEventArgs class holds the raw result array with the error,
' cancellation flag and user state, and its Result property rethrows any failure before casting
' the first array element to the expected response type.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LUserWS
    
    ''' <summary>
    ''' Adds no payload to ResponseBase, so a caller reads everything from the base members. Child
    ''' elements of this type are read and written in the namespace given in XmlType. XmlSerializer
    ''' skips elements in any other namespace, so a mismatch with the reply leaves the matching
    ''' properties at their defaults instead of raising an error.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>  _
    Public Class ChangePasswordResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create the object while
        ''' reading a reply. Removing this constructor or giving it parameters breaks
        ''' deserialization of this type.
        ''' </summary>
        Public Sub New()
            ' Runs ResponseBase's parameterless constructor first, so any base state is set up
            ' before the serializer fills the properties.
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Adds a single Role payload to ResponseBase. Role stays Nothing when the reply carries no
    ''' matching element in this type's namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>  _
    Public Class GetRoleResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Backing store for Role. It is Nothing until the setter runs, so code reading Role must
        ''' handle Nothing.
        ''' </summary>
        Private roleField As RoleInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Property Role() As RoleInfo
            Get
                Return Me.roleField
            End Get
            Set
                ' Stores the reference as given, without a copy, so later changes to that RoleInfo
                ' object show through this response.
                Me.roleField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds a Roles array to ResponseBase, serialized as a wrapper element that holds one child
    ''' element per RoleInfo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>  _
    Public Class GetRolesResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Nothing and an empty array are different states. A null array is left out of the XML,
        ''' while an empty one is written as an empty wrapper element and reads back as a
        ''' zero-length array.
        ''' </summary>
        Private rolesField() As RoleInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The Roles wrapper uses this class's namespace, but each RoleInfo item uses the separate
        ''' namespace named here. Items in any other namespace are skipped on read, so the array can
        ''' hold fewer entries than the reply listed.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>  _
        Public Property Roles() As RoleInfo()
            Get
                ' Returns the stored array itself, so a caller that changes its elements changes
                ' this response.
                Return Me.rolesField
            End Get
            Set
                Me.rolesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds no payload, like ChangePasswordResponse. The result of an update is read entirely from
    ''' ResponseBase.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>  _
    Public Class UpdateUserResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Public parameterless constructor required by XmlSerializer, as on every class in this
        ''' namespace.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Adds a User payload. The GetUser, GetUserByUserName and GetUserByOrgDefinedId event-argument
    ''' classes all cast to this type, so a change here affects all three.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>  _
    Public Class GetUserResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Holds the deserialized UserInfo. It is Nothing when the reply has no User element.
        ''' </summary>
        Private userField As UserInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Property User() As UserInfo
            Get
                Return Me.userField
            End Get
            Set
                ' Keeps the caller's UserInfo reference unchanged. Two responses given the same
                ' object share it.
                Me.userField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds no payload. Both DeleteUserByUserName and DeleteUserByOrgDefinedId results cast to this
    ''' one type, so one handler shape serves both operations.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>  _
    Public Class DeleteUserResponse
        Inherits ResponseBase
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same User payload shape as GetUserResponse but is a distinct class. A
    ''' CreateUserResponse cannot be cast to GetUserResponse, or the reverse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>  _
    Public Class CreateUserResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Holds the user returned after creation. It stays Nothing if the reply omits it.
        ''' </summary>
        Private userField As UserInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Property User() As UserInfo
            Get
                Return Me.userField
            End Get
            Set
                Me.userField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Unlike the response classes, this has no base class and carries outgoing data. Every string
    ''' and array member starts as Nothing, and XmlSerializer omits Nothing members from the written
    ''' XML instead of writing empty elements. Changing the order of the members can change the
    ''' element order in the serialized request.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>  _
    Public Class CreateUserRequest
        
        ''' <summary>
        ''' UserName value, written as element text in this class's namespace.
        ''' </summary>
        Private userNameField As String
        
        ''' <summary>
        ''' Password held as an ordinary String and serialized as element text, like the other
        ''' string members.
        ''' </summary>
        Private passwordField As String
        
        Private firstNameField As String
        
        Private lastNameField As String
        
        ''' <summary>
        ''' Typed as Identifier rather than String, so the role is written with whatever element
        ''' structure Identifier defines.
        ''' </summary>
        Private roleIdField As Identifier
        
        Private orgDefinedIdField As String
        
        ''' <summary>
        ''' Addresses array. Nothing omits the element, while an empty array writes an empty
        ''' wrapper.
        ''' </summary>
        Private addressesField() As AddressInfo
        
        Private formsOfContactField() As FormOfContactInfo
        
        Private demographicsField As DemographicsInfo
        
        ''' <summary>
        ''' XmlSerializer requires this public parameterless constructor even for a type it only
        ''' writes.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain get and set with no validation; any string, including Nothing or an empty string,
        ''' is accepted and passed on as is.
        ''' </summary>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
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
        
        Public Property RoleId() As Identifier
            Get
                Return Me.roleIdField
            End Get
            Set
                Me.roleIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored and serialized exactly as given. The type does not check its format or
        ''' uniqueness.
        ''' </summary>
        Public Property OrgDefinedId() As String
            Get
                Return Me.orgDefinedIdField
            End Get
            Set
                Me.orgDefinedIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each AddressInfo item is written in the namespace given here, not the request's own
        ''' namespace, and the Addresses wrapper stays in the class namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>  _
        Public Property Addresses() As AddressInfo()
            Get
                Return Me.addressesField
            End Get
            Set
                Me.addressesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same item-namespace rule as Addresses, applied to each FormOfContactInfo element in the
        ''' FormsOfContact wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>  _
        Public Property FormsOfContact() As FormOfContactInfo()
            Get
                Return Me.formsOfContactField
            End Get
            Set
                Me.formsOfContactField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Single object with no array or namespace override, so it serializes as one Demographics
        ''' element in the class namespace.
        ''' </summary>
        Public Property Demographics() As DemographicsInfo
            Get
                Return Me.demographicsField
            End Get
            Set
                Me.demographicsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Uses a common namespace that differs from the response classes' namespace. It is reached
    ''' through ResponseHeaderInfo.Status, not through a response body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>  _
    Public Class StatusInfo
        
        Private codeField As StatusCode
        
        ''' <summary>
        ''' No XmlArrayItem override, so the item elements take the common namespace rather than the
        ''' separate item namespace used by the user arrays. It is Nothing when the element is
        ''' absent and an empty array when an empty wrapper is present, so check both cases.
        ''' </summary>
        Private systemErrorsField() As SystemErrorInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Property Code() As StatusCode
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        Public Property SystemErrors() As SystemErrorInfo()
            Get
                Return Me.systemErrorsField
            End Get
            Set
                Me.systemErrorsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' XmlRoot sets the top-level element name to ResponseHeader in the common namespace, instead
    ''' of the class name, whenever this object is read or written as a root element. That is how a
    ''' header object is matched in the envelope. IsNullable false means a null instance produces no
    ''' nil-marked element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlRootAttribute("ResponseHeader", [Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0", IsNullable:=false)>  _
    Public Class ResponseHeaderInfo
        Inherits SoapHeaderBase
        
        ''' <summary>
        ''' Links the header to StatusInfo. Status itself can be Nothing, so code reaching
        ''' Status.Code or Status.SystemErrors must check it first.
        ''' </summary>
        Private statusField As StatusInfo
        
        ''' <summary>
        ''' Name of the operation as carried in the header text, stored without validation.
        ''' </summary>
        Private operationNameField As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Property Status() As StatusInfo
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property OperationName() As String
            Get
                Return Me.operationNameField
            End Get
            Set
                Me.operationNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the outcome of an asynchronous call that yields GetUserResponse.
    ''' AsyncCompletedEventArgs keeps the error, cancelled flag and user state, and this class keeps
    ''' only the raw results array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Array of returned values, kept by reference as passed in. Result reads only index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create one. Callers outside it receive
        ''' instances through the completion event.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored before any read, because Result indexes this field with no null check.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetUserResponse
            Get
                ' Throws before the cast if the call failed, with a TargetInvocationException
                ' wrapping Error, or if it was cancelled, with an InvalidOperationException. Check
                ' Error and Cancelled first to avoid the throw.
                Me.RaiseExceptionIfNecessary
                ' For results equal to {a GetUserResponse}, Result returns that object, and for
                ' {Nothing} it returns Nothing. An element of another type throws
                ' InvalidCastException, and an empty array throws IndexOutOfRangeException.
                Return CType(Me.results(0),GetUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same completion pattern, with the first result typed as UpdateUserResponse. That response
    ''' carries no payload beyond ResponseBase.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No copy is made, so whoever built the results array still shares it.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateUserResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts to UpdateUserResponse. A Nothing first element yields Nothing rather than
                ' an exception.
                Return CType(Me.results(0),UpdateUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for deleting by user name. The payload type is the shared
    ''' DeleteUserResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteUserByUserNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteUserResponse
            Get
                ' A caller that reads Result after a cancelled call gets an
                ' InvalidOperationException, not a Nothing result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeleteUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for deleting by org-defined id. The result type is identical to the
    ''' by-user-name variant, so handlers can share result processing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteUserByOrgDefinedIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteUserResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads only element 0. Any further elements in results are ignored.
                Return CType(Me.results(0),DeleteUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for lookup by user name, returning the same GetUserResponse as
    ''' GetUserCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUserByUserNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetUserResponse
            Get
                ' The exception check comes before the cast, so a failed call surfaces the
                ' original error instead of a cast or index error on an empty results array.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for lookup by org-defined id, again returning GetUserResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUserByOrgDefinedIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetUserResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Result.User can still be Nothing when the reply had no User element, even after
                ' a clean completion.
                Return CType(Me.results(0),GetUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for fetching roles. Result exposes a GetRolesResponse whose Roles array
    ''' may be Nothing or empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetRolesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetRolesResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Each read repeats the exception check and the cast. Store the result in a local
                ' when reading it more than once.
                Return CType(Me.results(0),GetRolesResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for an enroll call, typed to EnrollUserResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EnrollUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As EnrollUserResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' EnrollUserResponse is declared outside this file, so the cast succeeds only when
                ' the first result is that exact type or a subclass of it.
                Return CType(Me.results(0),EnrollUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for an unenroll call, typed to UnenrollUserResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UnenrollUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UnenrollUserResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the response object itself, not a copy, so changes to it are visible to
                ' other holders of the same results array.
                Return CType(Me.results(0),UnenrollUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetOrgUnitEnrollmentResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetOrgUnitEnrollmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetOrgUnitEnrollmentResponse
            Get
                ' RaiseExceptionIfNecessary throws when Cancelled is True, even if Error is
                ' Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetOrgUnitEnrollmentResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetEnrollmentsByOrgUnitResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetEnrollmentsByOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetEnrollmentsByOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Only results(0) is used, matching a call that returns a single response object.
                Return CType(Me.results(0),GetEnrollmentsByOrgUnitResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetUsersByOrgUnitRoleResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUsersByOrgUnitRoleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetUsersByOrgUnitRoleResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetUsersByOrgUnitRoleResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetActiveCourseOfferingsResponse. The Ex variant below uses a
    ''' different type, so its result cannot be read through this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetActiveCourseOfferingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetActiveCourseOfferingsResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetActiveCourseOfferingsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetActiveCourseOfferingsExResponse. Passing a plain
    ''' GetActiveCourseOfferingsResponse in results(0) would throw InvalidCastException on read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetActiveCourseOfferingsExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetActiveCourseOfferingsExResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetActiveCourseOfferingsExResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to CreateAuditorRelationshipResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateAuditorRelationshipCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CreateAuditorRelationshipResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CreateAuditorRelationshipResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to RemoveAuditorRelationshipResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RemoveAuditorRelationshipCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As RemoveAuditorRelationshipResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),RemoveAuditorRelationshipResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetAuditorsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAuditorsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetAuditorsResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetAuditorsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetAuditeesResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAuditeesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetAuditeesResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetAuditeesResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetUserActivationStatusResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUserActivationStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetUserActivationStatusResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetUserActivationStatusResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetAvailableCourseOfferingsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAvailableCourseOfferingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetAvailableCourseOfferingsResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetAvailableCourseOfferingsResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetProfileByUserResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProfileByUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetProfileByUserResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetProfileByUserResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetProfilePictureResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProfilePictureCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetProfilePictureResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetProfilePictureResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to UpdateProfileResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateProfileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateProfileResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),UpdateProfileResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetUsersByGroupResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUsersByGroupCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetUsersByGroupResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetUsersByGroupResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments typed to GetUsersBySectionResponse, following the same
    ''' store-then-check-then-cast pattern as every class above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUsersBySectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetUsersBySectionResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' A cancelled or failed call throws here, and a clean call with a Nothing first
                ' element returns Nothing.
                Return CType(Me.results(0),GetUsersBySectionResponse)
            End Get
        End Property
    End Class
    
End Namespace
