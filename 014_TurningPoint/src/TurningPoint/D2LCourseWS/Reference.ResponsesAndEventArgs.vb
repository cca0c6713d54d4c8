' Defines the XML-serializable reply classes for an organization-unit management SOAP service,
' plus the event-argument classes that hand those replies to callers of asynchronous operations.
' Each response class derives from ResponseBase and exposes its payload through plain get/set
' properties over private fields, which XmlSerializer reads and writes as child elements in the
' service's WSDL namespace. StatusInfo and ResponseHeaderInfo describe a reply header carrying a
' status code, a list of system errors and an operation name. Each CompletedEventArgs class wraps
' an object array whose first element is the reply. Its Result property rethrows any stored error
' or cancellation before casting that element to the expected response type.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TurningPoint.D2LCourseWS
    
    ''' <summary>
    ''' The same attribute block sits on every response class. Serializable lets runtime
    ''' serialization copy the private fields, and DebuggerStepThrough makes the debugger step over
    ''' these accessors. XmlTypeAttribute puts the type in the service's WSDL namespace, so
    ''' XmlSerializer matches element names against that namespace rather than the empty one. If the
    ''' namespace string is edited, incoming elements stop matching and the properties are left at
    ''' Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetDepartmentOrgUnitTypeResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Holds the department org unit type from the reply. XmlSerializer leaves it at its
        ''' default when the reply has no matching element, so callers must allow for an unset
        ''' value.
        ''' </summary>
        Private orgUnitTypeField As OrgUnitTypeInfo
        
        '''<remarks/>
        Public Property OrgUnitType() As OrgUnitTypeInfo
            Get
                ' XmlSerializer calls this getter when writing the element. For a reference value
                ' that is Nothing, the element is left out of the output.
                Return Me.orgUnitTypeField
            End Get
            Set
                ' XmlSerializer calls this setter while reading a reply. No checks are made, so
                ' whatever was parsed, including Nothing, is stored as is.
                Me.orgUnitTypeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class DeleteOrgUnitResponse
        Inherits ResponseBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class UpdateOrgUnitResponse
        Inherits ResponseBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetCustomOrgUnitResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Both GetCustomOrgUnitCompletedEventArgs and GetCustomOrgUnitByCodeCompletedEventArgs
        ''' cast their result to this class, so lookup by id and lookup by code share one reply
        ''' shape.
        ''' </summary>
        Private orgUnitField As CustomOrgUnitInfo
        
        '''<remarks/>
        Public Property OrgUnit() As CustomOrgUnitInfo
            Get
                ' Returns the stored unit, or its default when the reply had no OrgUnit element.
                Return Me.orgUnitField
            End Get
            Set
                ' Filled by XmlSerializer during deserialization; assigning it by hand changes
                ' only this object, not the service.
                Me.orgUnitField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class CreateCustomOrgUnitResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Uses the same property name, OrgUnit, and the same CustomOrgUnitInfo type as
        ''' GetCustomOrgUnitResponse. Code that reads the unit from either reply can therefore treat
        ''' the two alike.
        ''' </summary>
        Private orgUnitField As CustomOrgUnitInfo
        
        '''<remarks/>
        Public Property OrgUnit() As CustomOrgUnitInfo
            Get
                ' The getter and setter pair must both stay public, because XmlSerializer only
                ' maps public read/write properties.
                Return Me.orgUnitField
            End Get
            Set
                ' No validation happens here; any checks on the created unit have to happen in the
                ' calling code.
                Me.orgUnitField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class DeleteCustomOrgUnitTypeResponse
        Inherits ResponseBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class UpdateCustomOrgUnitTypeResponse
        Inherits ResponseBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetCustomOrgUnitTypeResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' The property is named OrgUnitType here but OrgUnitTypeInfo in
        ''' CreateCustomOrgUnitTypeResponse. XmlSerializer takes element names from property names,
        ''' so the two replies use different element names for the same CustomOrgUnitTypeInfo type.
        ''' </summary>
        Private orgUnitTypeField As CustomOrgUnitTypeInfo
        
        '''<remarks/>
        Public Property OrgUnitType() As CustomOrgUnitTypeInfo
            Get
                ' Returns the parsed type description, or its default when the element was absent.
                Return Me.orgUnitTypeField
            End Get
            Set
                ' Stores whatever XmlSerializer or a caller assigns.
                Me.orgUnitTypeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class CreateCustomOrgUnitTypeResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Renaming this property would change the element name XmlSerializer expects. Replies from
        ''' the service would then deserialize with this value left unset.
        ''' </summary>
        Private orgUnitTypeInfoField As CustomOrgUnitTypeInfo
        
        '''<remarks/>
        Public Property OrgUnitTypeInfo() As CustomOrgUnitTypeInfo
            Get
                ' Returns the created type description as parsed from the reply.
                Return Me.orgUnitTypeInfoField
            End Get
            Set
                ' Plain assignment with no checks.
                Me.orgUnitTypeInfoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetCustomOrgUnitTypesResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' XmlArrayItemAttribute puts each item element in the separate orgunits schema namespace.
        ''' The wrapper element stays in the WSDL namespace given on the class.
        ''' </summary>
        Private orgUnitTypesField() As CustomOrgUnitTypeInfo
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(Namespace:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>  _
        Public Property OrgUnitTypes() As CustomOrgUnitTypeInfo()
            Get
                ' Callers should test for Nothing before looping. XmlSerializer leaves this
                ' property unset when the wrapper element is missing from the reply.
                Return Me.orgUnitTypesField
            End Get
            Set
                ' Stores the array reference itself, so later changes to that array by the
                ' assigner show through this property.
                Me.orgUnitTypesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetSystemOrgUnitTypesResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Same layout as GetCustomOrgUnitTypesResponse, but the items are SystemOrgUnitTypeInfo.
        ''' Their elements are likewise qualified with the orgunits schema namespace.
        ''' </summary>
        Private orgUnitTypesField() As SystemOrgUnitTypeInfo
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(Namespace:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>  _
        Public Property OrgUnitTypes() As SystemOrgUnitTypeInfo()
            Get
                ' Returns Nothing if the reply had no wrapper element for the types.
                Return Me.orgUnitTypesField
            End Get
            Set
                ' Stores the reference as given, without copying.
                Me.orgUnitTypesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetOrganizationResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Holds the organization description returned by GetOrganization. It is the only payload
        ''' this reply carries beyond what ResponseBase defines.
        ''' </summary>
        Private orgField As OrganizationInfo
        
        '''<remarks/>
        Public Property Org() As OrganizationInfo
            Get
                ' Returns the parsed organization, or its default when the element was absent.
                Return Me.orgField
            End Get
            Set
                ' Plain assignment used by XmlSerializer while reading a reply.
                Me.orgField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>  _
    Public Class GetOrganizationRequest
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>  _
    Public Class StatusInfo
        
        ''' <summary>
        ''' Status code of the operation, written as the Code element in the common schema namespace
        ''' rather than the WSDL namespace.
        ''' </summary>
        Private codeField As StatusCode
        
        ''' <summary>
        ''' Unlike the OrgUnitTypes arrays, this array has no XmlArrayItemAttribute. Its item
        ''' elements therefore take XmlSerializer's default naming and the enclosing common
        ''' namespace.
        ''' </summary>
        Private systemErrorsField() As SystemErrorInfo
        
        '''<remarks/>
        Public Property Code() As StatusCode
            Get
                ' Returns the stored code unchanged.
                Return Me.codeField
            End Get
            Set
                ' Plain assignment; the code and the error list are not checked against each
                ' other.
                Me.codeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SystemErrors() As SystemErrorInfo()
            Get
                ' Callers should check for Nothing before reading errors, since an absent element
                ' leaves this unset.
                Return Me.systemErrorsField
            End Get
            Set
                ' Stores the array reference as given.
                Me.systemErrorsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlRootAttribute("ResponseHeader", Namespace:="http://www.desire2learn.com/services/common/xsd/common-v1_0", IsNullable:=false)>  _
    Public Class ResponseHeaderInfo
        Inherits SoapHeaderBase
        
        ''' <summary>
        ''' XmlRootAttribute makes this class serialize as a top-level ResponseHeader element.
        ''' Because IsNullable is false, a Nothing instance is not written with a nil marker.
        ''' </summary>
        Private statusField As StatusInfo
        
        ''' <summary>
        ''' Name of the operation the header reports on, carried as plain text with no format
        ''' checks.
        ''' </summary>
        Private operationNameField As String
        
        '''<remarks/>
        Public Property Status() As StatusInfo
            Get
                ' Returns the status block, or Nothing when the header had no Status element.
                Return Me.statusField
            End Get
            Set
                ' Plain assignment used during deserialization.
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property OperationName() As String
            Get
                ' Returns Nothing if the header lacked an OperationName element.
                Return Me.operationNameField
            End Get
            Set
                ' Stores the string as given.
                Me.operationNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetOrganizationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Array produced by the asynchronous call. Result reads only element 0, so any further
        ''' elements are ignored.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend means only code in this assembly can create these arguments. The base constructor
        ''' records the error, cancelled flag and user state that AsyncCompletedEventArgs exposes as
        ''' Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passing the exception to the base class is what later makes Result throw instead of
            ' returning a value.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array reference without copying. Changes to that array after
            ' construction are visible through Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetOrganizationResponse
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' an error was recorded, or an InvalidOperationException when the call was
                ' cancelled. Handlers that check e.Error and e.Cancelled first avoid these throws.
                Me.RaiseExceptionIfNecessary
                ' Works through the possible inputs: results = {reply} returns reply; results =
                ' {Nothing} returns Nothing; an empty array throws IndexOutOfRangeException; an
                ' element of another type throws InvalidCastException.
                Return CType(Me.results(0),GetOrganizationResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSystemOrgUnitTypesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw results; element 0 is expected to be a GetSystemOrgUnitTypesResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor contract as the other CompletedEventArgs classes: results plus the base
        ''' error, cancellation and state values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetSystemOrgUnitTypesResponse
            Get
                ' Example: if the call ended with a timeout exception, Error is that exception.
                ' Reading Result then throws TargetInvocationException with the timeout as its
                ' InnerException.
                Me.RaiseExceptionIfNecessary
                ' The returned reply may still hold Nothing in OrgUnitTypes, so the array needs
                ' its own check.
                Return CType(Me.results(0),GetSystemOrgUnitTypesResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCustomOrgUnitTypesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetCustomOrgUnitTypesResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps userState, so a caller can tell apart several overlapping calls
            ' by reading UserState in the handler.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetCustomOrgUnitTypesResponse
            Get
                ' Throws before the cast when the operation failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' Casts to GetCustomOrgUnitTypesResponse. The item array inside may still be
                ' Nothing.
                Return CType(Me.results(0),GetCustomOrgUnitTypesResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateCustomOrgUnitTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a CreateCustomOrgUnitTypeResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CreateCustomOrgUnitTypeResponse
            Get
                ' Reading Result on a cancelled call throws InvalidOperationException, even when
                ' results holds a value.
                Me.RaiseExceptionIfNecessary
                ' The created type is then read from the reply's OrgUnitTypeInfo property, not
                ' OrgUnitType.
                Return CType(Me.results(0),CreateCustomOrgUnitTypeResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCustomOrgUnitTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetCustomOrgUnitTypeResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetCustomOrgUnitTypeResponse
            Get
                ' Error takes precedence: when both an error and cancellation are recorded, the
                ' error is what gets thrown.
                Me.RaiseExceptionIfNecessary
                ' Cast to GetCustomOrgUnitTypeResponse, whose payload property is OrgUnitType.
                Return CType(Me.results(0),GetCustomOrgUnitTypeResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateCustomOrgUnitTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be an UpdateCustomOrgUnitTypeResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As UpdateCustomOrgUnitTypeResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Unlike the unit, department and semester updates, this one casts to its own
                ' UpdateCustomOrgUnitTypeResponse rather than the shared UpdateOrgUnitResponse.
                Return CType(Me.results(0),UpdateCustomOrgUnitTypeResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteCustomOrgUnitTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a DeleteCustomOrgUnitTypeResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As DeleteCustomOrgUnitTypeResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts to DeleteCustomOrgUnitTypeResponse, which adds nothing to ResponseBase.
                Return CType(Me.results(0),DeleteCustomOrgUnitTypeResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateCustomOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a CreateCustomOrgUnitResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CreateCustomOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The created unit is then found in the reply's OrgUnit property.
                Return CType(Me.results(0),CreateCustomOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCustomOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetCustomOrgUnitResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetCustomOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The same reply type is returned by GetCustomOrgUnitByCodeCompletedEventArgs, so
                ' one handler body can serve both lookups.
                Return CType(Me.results(0),GetCustomOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCustomOrgUnitByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetCustomOrgUnitResponse, as for the lookup by id.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetCustomOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Identical cast to GetCustomOrgUnitCompletedEventArgs. Only the event-argument
                ' type tells which lookup ran.
                Return CType(Me.results(0),GetCustomOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateCustomOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be the shared UpdateOrgUnitResponse, not a custom-unit-specific
        ''' type.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As UpdateOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Casts to UpdateOrgUnitResponse, the same type used for department and semester
                ' updates. Changing that class affects all three.
                Return CType(Me.results(0),UpdateOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteCustomOrgUnitCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be the shared DeleteOrgUnitResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As DeleteOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Cast to DeleteOrgUnitResponse, also used by the department and semester deletes.
                Return CType(Me.results(0),DeleteOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDepartmentOrgUnitTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetDepartmentOrgUnitTypeResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetDepartmentOrgUnitTypeResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The department type is then read from the reply's OrgUnitType property.
                Return CType(Me.results(0),GetDepartmentOrgUnitTypeResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateDepartmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a CreateDepartmentResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CreateDepartmentResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Cast to CreateDepartmentResponse; a wrongly typed element throws
                ' InvalidCastException here.
                Return CType(Me.results(0),CreateDepartmentResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDepartmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetDepartmentResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetDepartmentResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Shared with GetDepartmentByCodeCompletedEventArgs, which casts to the same type.
                Return CType(Me.results(0),GetDepartmentResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDepartmentByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetDepartmentResponse, as for the lookup by id.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetDepartmentResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Same cast as GetDepartmentCompletedEventArgs.
                Return CType(Me.results(0),GetDepartmentResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateDepartmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be the shared UpdateOrgUnitResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As UpdateOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Uses UpdateOrgUnitResponse rather than a department-specific reply type.
                Return CType(Me.results(0),UpdateOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteDepartmentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be the shared DeleteOrgUnitResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As DeleteOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Uses DeleteOrgUnitResponse, as do the custom unit and semester deletes.
                Return CType(Me.results(0),DeleteOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSemesterOrgUnitTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetSemesterOrgUnitTypeResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetSemesterOrgUnitTypeResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Cast to GetSemesterOrgUnitTypeResponse after the error and cancellation checks.
                Return CType(Me.results(0),GetSemesterOrgUnitTypeResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateSemesterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a CreateSemesterResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CreateSemesterResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Cast to CreateSemesterResponse; Nothing in element 0 passes through as Nothing.
                Return CType(Me.results(0),CreateSemesterResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSemesterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetSemesterResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetSemesterResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Shared with GetSemesterByCodeCompletedEventArgs, which casts to the same type.
                Return CType(Me.results(0),GetSemesterResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSemesterByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetSemesterResponse, as for the lookup by id.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetSemesterResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Same cast as GetSemesterCompletedEventArgs.
                Return CType(Me.results(0),GetSemesterResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateSemesterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be the shared UpdateOrgUnitResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As UpdateOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Uses UpdateOrgUnitResponse, like the custom unit and department updates.
                Return CType(Me.results(0),UpdateOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteSemesterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be the shared DeleteOrgUnitResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As DeleteOrgUnitResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Uses DeleteOrgUnitResponse, like the other unit deletes.
                Return CType(Me.results(0),DeleteOrgUnitResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateCourseTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a CreateCourseTemplateResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CreateCourseTemplateResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Cast to CreateCourseTemplateResponse once the error and cancellation checks
                ' pass.
                Return CType(Me.results(0),CreateCourseTemplateResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCourseTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetCourseTemplateResponse.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetCourseTemplateResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Shared with GetCourseTemplateByCodeCompletedEventArgs, which casts to the same
                ' type.
                Return CType(Me.results(0),GetCourseTemplateResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCourseTemplateByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a GetCourseTemplateResponse, as for the lookup by id.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GetCourseTemplateResponse
            Get
                ' Throws before the cast when the lookup failed or was cancelled, so a failed
                ' lookup never returns a default reply.
                Me.RaiseExceptionIfNecessary
                ' Same cast as GetCourseTemplateCompletedEventArgs.
                Return CType(Me.results(0),GetCourseTemplateResponse)
            End Get
        End Property
    End Class
    
End Namespace
