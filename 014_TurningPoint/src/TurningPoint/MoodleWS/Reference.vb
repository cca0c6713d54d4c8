Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' Clients of the three Moodle module SOAP services (functional capabilities, courses, grades) with
' the operations and data types the Moodle adapter calls. Each call takes the encrypted user name and
' password; the adapter sets Url to the module's script before each call.
Namespace TurningPoint.MoodleFunctionalCapabilitiesWS

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FunctionalCapabilityServiceBinding", [Namespace]:="urn:garbeno")>  _
    Public Class FunctionalCapabilityService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_MoodleFunctionalCapabilitiesWS_FunctionalCapabilityService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:garbeno/getFunctionalCapabilities", RequestNamespace:="urn:garbeno", ResponseNamespace:="urn:garbeno")>  _
        Public Function getFunctionalCapabilities(ByVal username As String, ByVal password As String) As functionalCapabilityDto()
            Dim results() As Object = Me.Invoke("getFunctionalCapabilities", New Object() {username, password})
            Return CType(results(0), functionalCapabilityDto())
        End Function
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:garbeno")>
    Public Class functionalCapabilityDto
    End Class

End Namespace

Namespace TurningPoint.MoodleCourseWS

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CoursesServiceBinding", [Namespace]:="urn:garbeno")>  _
    Public Class CoursesService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_MoodleCourseWS_CoursesService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:garbeno/getTaughtCourses", RequestNamespace:="urn:garbeno", ResponseNamespace:="urn:garbeno")>  _
        Public Function getTaughtCourses(ByVal username As String, ByVal password As String) As courseSiteView()
            Dim results() As Object = Me.Invoke("getTaughtCourses", New Object() {username, password})
            Return CType(results(0), courseSiteView())
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:garbeno/getClassRoster", RequestNamespace:="urn:garbeno", ResponseNamespace:="urn:garbeno")>  _
        Public Function getClassRoster(ByVal username As String, ByVal password As String, ByVal courseId As String) As courseParticipantDto()
            Dim results() As Object = Me.Invoke("getClassRoster", New Object() {username, password, courseId})
            Return CType(results(0), courseParticipantDto())
        End Function
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:garbeno")>
    Public Class courseSiteView
        Public Property id As String
        Public Property title As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:garbeno")>
    Public Class courseParticipantDto
        Public Property userId As String
        Public Property loginId As String
        Public Property deviceId As String
        Public Property firstName As String
        Public Property lastName As String
    End Class

End Namespace

Namespace TurningPoint.MoodleGradeWS

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GradesServiceBinding", [Namespace]:="urn:garbeno")>  _
    Public Class GradesService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_MoodleGradeWS_GradesService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:garbeno/listGradebookItems", RequestNamespace:="urn:garbeno", ResponseNamespace:="urn:garbeno")>  _
        Public Function listGradebookItems(ByVal username As String, ByVal password As String, ByVal courseId As String) As gradebookItemView()
            Dim results() As Object = Me.Invoke("listGradebookItems", New Object() {username, password, courseId})
            Return CType(results(0), gradebookItemView())
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:garbeno/createGradebookItem", RequestNamespace:="urn:garbeno", ResponseNamespace:="urn:garbeno")>  _
        Public Function createGradebookItem(ByVal username As String, ByVal password As String, ByVal courseId As String, ByVal itemTitle As String, ByVal points As Double) As gradingErrorDto
            Dim results() As Object = Me.Invoke("createGradebookItem", New Object() {username, password, courseId, itemTitle, points})
            Return CType(results(0), gradingErrorDto)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:garbeno/postScores", RequestNamespace:="urn:garbeno", ResponseNamespace:="urn:garbeno")>  _
        Public Function postScores(ByVal username As String, ByVal password As String, ByVal courseId As String, ByVal scores() As sessionGradeDto) As gradingErrorDto()
            Dim results() As Object = Me.Invoke("postScores", New Object() {username, password, courseId, scores})
            Return CType(results(0), gradingErrorDto())
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:garbeno/postScoresOverrideAll", RequestNamespace:="urn:garbeno", ResponseNamespace:="urn:garbeno")>  _
        Public Function postScoresOverrideAll(ByVal username As String, ByVal password As String, ByVal courseId As String, ByVal scores() As sessionGradeDto) As gradingErrorDto()
            Dim results() As Object = Me.Invoke("postScoresOverrideAll", New Object() {username, password, courseId, scores})
            Return CType(results(0), gradingErrorDto())
        End Function
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:garbeno")>
    Public Class gradebookItemView
        Public Property itemTitle As String
        Public Property points As Double
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:garbeno")>
    Public Class gradingErrorDto
        Public Property deviceId As String
        Public Property errorMessage As String
    End Class

    ''' <summary>
    ''' The *Specified flags say whether the optional points elements are sent.
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:garbeno")>
    Public Class sessionGradeDto
        Public Property deviceId As String
        Public Property itemTitle As String
        Public Property pointsEarned As Double
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property pointsEarnedSpecified As Boolean
        Public Property pointsPossible As Double
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property pointsPossibleSpecified As Boolean
    End Class

End Namespace
