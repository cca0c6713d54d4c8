Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' Pieces of the user management service clients that the references above use: the v1_0 client, its
' requests and responses, the info types, and the completion delegates of the Async calls.
Namespace TurningPoint.D2LUserWS

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>
    Public Class AddressInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SystemErrorInfo))>
    Public Class BaseErrorInfo
        Public Property Message As String
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>
    Public Class CourseOfferingInfo
        Inherits OrgUnitInfo
    End Class

    Public Delegate Sub CreateAuditorRelationshipCompletedEventHandler(ByVal sender As Object, ByVal e As CreateAuditorRelationshipCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class CreateAuditorRelationshipRequest
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class CreateAuditorRelationshipResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>
    Public Class DemographicsInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class EnrollUserResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>
    Public Class FormOfContactInfo
    End Class

    Public Delegate Sub GetActiveCourseOfferingsCompletedEventHandler(ByVal sender As Object, ByVal e As GetActiveCourseOfferingsCompletedEventArgs)

    Public Delegate Sub GetActiveCourseOfferingsExCompletedEventHandler(ByVal sender As Object, ByVal e As GetActiveCourseOfferingsExCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_3")>
    Public Class GetActiveCourseOfferingsExRequest
        Public Property UserId As Identifier
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_3")>
    Public Class GetActiveCourseOfferingsExResponse
        Inherits ResponseBase
        Public Property CourseOfferings As CourseOfferingInfo()
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_2")>
    Public Class GetActiveCourseOfferingsRequest
        Public Property UserId As Identifier
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_2")>
    Public Class GetActiveCourseOfferingsResponse
        Inherits ResponseBase
        Public Property CourseOfferings As CourseOfferingInfo()
    End Class

    Public Delegate Sub GetAuditeesCompletedEventHandler(ByVal sender As Object, ByVal e As GetAuditeesCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetAuditeesRequest
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetAuditeesResponse
        Inherits ResponseBase
    End Class

    Public Delegate Sub GetAuditorsCompletedEventHandler(ByVal sender As Object, ByVal e As GetAuditorsCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetAuditorsRequest
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetAuditorsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetAvailableCourseOfferingsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetEnrollmentsByOrgUnitRequest
        Public Property OrgUnitId As Identifier
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetEnrollmentsByOrgUnitResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetOrgUnitEnrollmentResponse
        Inherits ResponseBase
    End Class

    Public Delegate Sub GetProfileByUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetProfileByUserCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>
    Public Class GetProfileByUserRequest
        Public Property UserId As Identifier
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6")>
    Public Class GetProfileByUserResponse
        Inherits ResponseBase
        Public Property UserProfile As UserProfileType
    End Class

    Public Delegate Sub GetProfilePictureCompletedEventHandler(ByVal sender As Object, ByVal e As GetProfilePictureCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetProfilePictureRequest
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetProfilePictureResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetRoleRequest
        Public Property RoleId As Identifier
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetRolesRequest
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetUserActivationStatusResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetUserByUserNameRequest
        Public Property UserName As String
    End Class

    Public Class GetUsersByCourseOfferingsIndexCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As GetUsersByCourseOfferingsIndexResponse
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetUsersByCourseOfferingsIndexResponse)
            End Get
        End Property
    End Class

    Public Delegate Sub GetUsersByCourseOfferingsIndexCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsersByCourseOfferingsIndexCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetUsersByCourseOfferingsIndexResponse
        Inherits ResponseBase
    End Class

    Public Delegate Sub GetUsersByGroupCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsersByGroupCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetUsersByGroupResponse
        Inherits ResponseBase
    End Class

    Public Delegate Sub GetUsersByOrgUnitRoleCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsersByOrgUnitRoleCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetUsersByOrgUnitRoleRequest
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetUsersByOrgUnitRoleResponse
        Inherits ResponseBase
    End Class

    Public Delegate Sub GetUsersBySectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsersBySectionCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class GetUsersBySectionResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CourseOfferingInfo))>
    Public MustInherit Class OrgUnitInfo
        Public Property OrgUnitId As Identifier
        Public Property Name As String
    End Class

    Public Delegate Sub RemoveAuditorRelationshipCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveAuditorRelationshipCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class RemoveAuditorRelationshipRequest
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class RemoveAuditorRelationshipResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>
    Public MustInherit Class ResponseBase
        Public Property BusinessErrors As BaseErrorInfo()
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>
    Public Class RoleInfo
        Public Property RoleId As Identifier
        Public Property Name As String
        Public Property Code As String
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>
    Public Class SystemErrorInfo
        Inherits BaseErrorInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class UnenrollUserResponse
        Inherits ResponseBase
    End Class

    Public Delegate Sub UpdateProfileCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateProfileCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")>
    Public Class UpdateProfileResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>
    Public Class UserInfo
        Public Property UserId As Identifier
        Public Property OrgDefinedId As UserInfoPrivacy50Type
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_0")>
    Public Class UserInfoPrivacy50Type
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value As String
    End Class

    ''' <summary>
    ''' Client for the first version of the user management service: looks users and roles up. The D2L adapter sets RequestHeader (the authentication token) and Url before each call.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="UserManagementService-v1_0", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SoapHeaderBase))>  _
    Public Class UserManagementServicev1_0
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_D2LUserWS_UserManagementService
        End Sub

        Public Property RequestHeader() As RequestHeaderInfo

        Public Property ResponseHeader() As ResponseHeaderInfo

        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1/GetUserByUserName", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetUserByUserName(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")> ByVal GetUserByUserNameRequest As GetUserByUserNameRequest) As <System.Xml.Serialization.XmlElementAttribute("GetUserResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")> GetUserResponse
            Dim results() As Object = Me.Invoke("GetUserByUserName", New Object() {GetUserByUserNameRequest})
            Return CType(results(0), GetUserResponse)
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1/GetRoles", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetRoles(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")> ByVal GetRolesRequest As GetRolesRequest) As <System.Xml.Serialization.XmlElementAttribute("GetRolesResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")> GetRolesResponse
            Dim results() As Object = Me.Invoke("GetRoles", New Object() {GetRolesRequest})
            Return CType(results(0), GetRolesResponse)
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("RequestHeader"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeader", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.Out),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1/GetRole", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetRole(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")> ByVal GetRoleRequest As GetRoleRequest) As <System.Xml.Serialization.XmlElementAttribute("GetRoleResponse", [Namespace]:="http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0")> GetRoleResponse
            Dim results() As Object = Me.Invoke("GetRole", New Object() {GetRoleRequest})
            Return CType(results(0), GetRoleResponse)
        End Function
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/ums/xsd/users-v1_1")>
    Public Class UserProfileFieldType
        Public Property Name As String
        Public Property DisplayName As String
        Public Property Item As String
    End Class

End Namespace
