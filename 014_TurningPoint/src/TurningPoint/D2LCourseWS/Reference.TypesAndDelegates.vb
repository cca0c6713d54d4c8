Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' Pieces of the org unit management clients that the references above use: the v1_0 client, the
' responses and info types, and the completion delegates of the Async calls.
Namespace TurningPoint.D2LCourseWS

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class AddChildOrgUnitResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SystemErrorInfo))>
    Public Class BaseErrorInfo
        Public Property Message As String
    End Class

    Public Delegate Sub ConfigureCourseOfferingAppearanceCompletedEventHandler(ByVal sender As Object, ByVal e As ConfigureCourseOfferingAppearanceCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class ConfigureCourseOfferingAppearanceResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class CreateCourseOfferingResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class CreateCourseTemplateResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class CreateDepartmentResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class CreateGroupResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class CreateGroupTypeResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class CreateSectionResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class CreateSemesterResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>
    Public Class CustomOrgUnitInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>
    Public Class CustomOrgUnitTypeInfo
        Inherits OrgUnitTypeInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class DeleteGroupTypeResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetChildOrgUnitTypeIdsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetChildOrgUnitsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetCourseOfferingResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetCourseOfferingsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetCourseTemplateResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetCourseTemplatesResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetCustomOrgUnitsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetDepartmentResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetDepartmentsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetGroupResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetGroupTypeResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetGroupTypesResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetGroupsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetOrgUnitIdsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetSectionResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetSectionsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetSemesterOrgUnitTypeResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetSemesterResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class GetSemestersResponse
        Inherits ResponseBase
    End Class

    Public Delegate Sub LinkCourseOfferingToHomepageCompletedEventHandler(ByVal sender As Object, ByVal e As LinkCourseOfferingToHomepageCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class LinkCourseOfferingToHomepageResponse
        Inherits ResponseBase
    End Class

    Public Delegate Sub LinkCourseOfferingToNavbarCompletedEventHandler(ByVal sender As Object, ByVal e As LinkCourseOfferingToNavbarCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class LinkCourseOfferingToNavbarResponse
        Inherits ResponseBase
    End Class

    ''' <summary>
    ''' Client for the first version of the org unit management service. The D2L adapter only sets its
    ''' RequestHeader (the authentication token) and Url; none of its operations is called.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="OrgUnitManagementService-v1_0", [Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1")>  _
    Public Class OrgUnitManagementServicev1_0
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_D2LCourseWS_OrgUnitManagementService
        End Sub

        Public Property RequestHeader() As RequestHeaderInfo

        Public Property ResponseHeader() As ResponseHeaderInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CustomOrgUnitTypeInfo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SystemOrgUnitTypeInfo))>
    Public Class OrgUnitTypeInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>
    Public Class OrganizationInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class RemoveChildOrgUnitResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>
    Public MustInherit Class ResponseBase
        Public Property BusinessErrors As BaseErrorInfo()
    End Class

    Public Delegate Sub SetCourseOfferingColorsCompletedEventHandler(ByVal sender As Object, ByVal e As SetCourseOfferingColorsCompletedEventArgs)

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class SetCourseOfferingColorsResponse
        Inherits ResponseBase
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>
    Public Enum StatusCode
        Success
        SystemFailure
        BusinessRuleFailure
        Unsupported
    End Enum

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/common/xsd/common-v1_0")>
    Public Class SystemErrorInfo
        Inherits BaseErrorInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0")>
    Public Class SystemOrgUnitTypeInfo
        Inherits OrgUnitTypeInfo
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.desire2learn.com/services/oums/wsdl/OrgUnitManagementService-v1_0")>
    Public Class UpdateGroupTypeResponse
        Inherits ResponseBase
    End Class

End Namespace
