Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' Clients of the three Performance Matters services (login, menu selections, tests) with the
' operations the PM adapter calls. Every answer is a StructMap; the adapter sets Url before each call.

Namespace TurningPoint.PMLoginWS

    ''' <summary>
    ''' Client of login.cfc: signs a user in; the pmdoc holds the session code, user, district and service URL.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="loginService.cfcSoapBinding", [Namespace]:="http://turning.ws")>  _
    Public Class loginService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_PMLoginWS_loginService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetAuthentication", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetAuthentication(ByVal username As String, ByVal password As String, ByVal sourceCode As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetAuthentication", New Object() {username, password, sourceCode, encrypted})
            Return CType(results(0), StructMap)
        End Function
    End Class

    ''' <summary>
    ''' The service's answer: key/value items such as returnValue, message, errorCode and pmdoc (an XML
    ''' document as text).
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://turning.ws")>
    Public Class StructMap
        <System.Xml.Serialization.XmlElementAttribute("item")>
        Public Property item As mapItem()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://turning.ws")>
    Public Class mapItem
        Public Property key As String
        Public Property val As String
    End Class

End Namespace

Namespace TurningPoint.PMCourseWS

    ''' <summary>
    ''' Client of menuSelections.cfc: buildings, classes, class rosters, tests, grade levels and subjects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="menuSelectionsService.cfcSoapBinding", [Namespace]:="http://turning.ws")>  _
    Public Class menuSelectionsService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_PMCourseWS_menuSelectionsService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetBuildings", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetBuildings(ByVal sessionCode As String, ByVal userId As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetBuildings", New Object() {sessionCode, userId, encrypted})
            Return CType(results(0), StructMap)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetBuildingTeacherClasses", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetBuildingTeacherClasses(ByVal sessionCode As String, ByVal userId As String, ByVal buildingId As String, ByVal teacherId As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetBuildingTeacherClasses", New Object() {sessionCode, userId, buildingId, teacherId, encrypted})
            Return CType(results(0), StructMap)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetClassStudents", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetClassStudents(ByVal sessionCode As String, ByVal userId As String, ByVal classId As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetClassStudents", New Object() {sessionCode, userId, classId, encrypted})
            Return CType(results(0), StructMap)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetClassTests", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetClassTests(ByVal sessionCode As String, ByVal userId As String, ByVal classId As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetClassTests", New Object() {sessionCode, userId, classId, encrypted})
            Return CType(results(0), StructMap)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetSubjectGradeTests", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetSubjectGradeTests(ByVal sessionCode As String, ByVal userId As String, ByVal subjectId As String, ByVal gradeLevelIds As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetSubjectGradeTests", New Object() {sessionCode, userId, subjectId, gradeLevelIds, encrypted})
            Return CType(results(0), StructMap)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetGradeLevels", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetGradeLevels(ByVal sessionCode As String, ByVal userId As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetGradeLevels", New Object() {sessionCode, userId, encrypted})
            Return CType(results(0), StructMap)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetCourseSubjects", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetCourseSubjects(ByVal sessionCode As String, ByVal userId As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetCourseSubjects", New Object() {sessionCode, userId, encrypted})
            Return CType(results(0), StructMap)
        End Function
    End Class

    ''' <summary>
    ''' The service's answer: key/value items such as returnValue, message, errorCode and pmdoc (an XML
    ''' document as text).
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://turning.ws")>
    Public Class StructMap
        <System.Xml.Serialization.XmlElementAttribute("item")>
        Public Property item As mapItem()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://turning.ws")>
    Public Class mapItem
        Public Property key As String
        Public Property val As String
    End Class

End Namespace

Namespace TurningPoint.PMGradeWS

    ''' <summary>
    ''' Client of tests.cfc: checks a test name and uploads a session's student test results.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="testsService.cfcSoapBinding", [Namespace]:="http://turning.ws")>  _
    Public Class testsService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.TurningPoint_PMGradeWS_testsService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/GetTestExistance", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function GetTestExistance(ByVal sessionCode As String, ByVal userId As String, ByVal testName As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("GetTestExistance", New Object() {sessionCode, userId, testName, encrypted})
            Return CType(results(0), StructMap)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://turning.ws/AddStudentTestResults", RequestNamespace:="http://turning.ws", ResponseNamespace:="http://turning.ws")>  _
        Public Function AddStudentTestResults(ByVal sessionCode As String, ByVal userId As String, ByVal testResults As String, ByVal encrypted As Boolean) As StructMap
            Dim results() As Object = Me.Invoke("AddStudentTestResults", New Object() {sessionCode, userId, testResults, encrypted})
            Return CType(results(0), StructMap)
        End Function
    End Class

    ''' <summary>
    ''' The service's answer: key/value items such as returnValue, message, errorCode and pmdoc (an XML
    ''' document as text).
    ''' </summary>
    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://turning.ws")>
    Public Class StructMap
        <System.Xml.Serialization.XmlElementAttribute("item")>
        Public Property item As mapItem()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://turning.ws")>
    Public Class mapItem
        Public Property key As String
        Public Property val As String
    End Class

End Namespace
