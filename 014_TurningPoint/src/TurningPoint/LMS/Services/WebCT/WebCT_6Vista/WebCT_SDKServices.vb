Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' Clients of the WebCT Vista SDK services (Context, Calendar, GradeBook, Mail) with the operations
' and value objects the Vista adapter calls. The adapter builds each with the service's URL.
Namespace TurningPoint.LMS.Services.WebCT.WebCT_6Vista

    ''' <summary>
    ''' Signs in (by user and password, or through an authentication module with settings) and lists the institutions, learning contexts and the user's roles in them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ContextSoapBinding", [Namespace]:="http://www.webct.com/vista/sdk/contextv1p0")>  _
    Public Class ContextWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New(ByVal url As String)
            MyBase.New()
            Me.Url = url
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/contextv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/contextv1p0")>  _
        Public Function login(ByVal user As String, ByVal password As String, ByVal institutionId As String) As <System.Xml.Serialization.SoapElementAttribute("loginReturn")> SessionVO
            Dim results() As Object = Me.Invoke("login", New Object() {user, password, institutionId})
            Return CType(results(0), SessionVO)
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/contextv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/contextv1p0", RequestElementName:="login", ResponseElementName:="loginResponse"),  _
         System.Web.Services.WebMethodAttribute(MessageName:="loginWithSettings")>  _
        Public Function login(ByVal authenticationModule As String, ByVal learningContextId As Long, ByVal settings As SettingVO()) As <System.Xml.Serialization.SoapElementAttribute("loginReturn")> SessionVO
            Dim results() As Object = Me.Invoke("loginWithSettings", New Object() {authenticationModule, learningContextId, settings})
            Return CType(results(0), SessionVO)
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/contextv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/contextv1p0")>  _
        Public Function getLearningContextList() As <System.Xml.Serialization.SoapElementAttribute("getLearningContextListReturn")> LearningCtxtVO()
            Dim results() As Object = Me.Invoke("getLearningContextList", New Object() {})
            Return CType(results(0), LearningCtxtVO())
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/contextv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/contextv1p0")>  _
        Public Function getLearningContextIDs(ByVal session As SessionVO) As <System.Xml.Serialization.SoapElementAttribute("getLearningContextIDsReturn")> Long()
            Dim results() As Object = Me.Invoke("getLearningContextIDs", New Object() {session})
            Return CType(results(0), Long())
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/contextv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/contextv1p0")>  _
        Public Function getLearningContext(ByVal session As SessionVO, ByVal learningContextId As Long) As <System.Xml.Serialization.SoapElementAttribute("getLearningContextReturn")> LearningCtxtVO
            Dim results() As Object = Me.Invoke("getLearningContext", New Object() {session, learningContextId})
            Return CType(results(0), LearningCtxtVO)
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/contextv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/contextv1p0")>  _
        Public Function getRoleIDs(ByVal session As SessionVO, ByVal learningContextId As Long) As <System.Xml.Serialization.SoapElementAttribute("getRoleIDsReturn")> String()
            Dim results() As Object = Me.Invoke("getRoleIDs", New Object() {session, learningContextId})
            Return CType(results(0), String())
        End Function
    End Class

    ''' <summary>
    ''' Reads a user's calendar entries.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CalendarSoapBinding", [Namespace]:="http://www.webct.com/vista/sdk/calendarv1p0")>  _
    Public Class CalendarWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New(ByVal url As String)
            MyBase.New()
            Me.Url = url
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/calendarv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/calendarv1p0")>  _
        Public Function getEntriesForUser(ByVal session As SessionVO, ByVal personId As Long) As <System.Xml.Serialization.SoapElementAttribute("getEntriesForUserReturn")> CalendarEntryVO()
            Dim results() As Object = Me.Invoke("getEntriesForUser", New Object() {session, personId})
            Return CType(results(0), CalendarEntryVO())
        End Function
    End Class

    ''' <summary>
    ''' Reads a section's students, adds a grade column and writes the members' values into it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GradeBookSoapBinding", [Namespace]:="http://www.webct.com/vista/sdk/gradebookv1p0")>  _
    Public Class GradeBookWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New(ByVal url As String)
            MyBase.New()
            Me.Url = url
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/gradebookv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/gradebookv1p0")>  _
        Public Function getSectionStudentIDs(ByVal session As SessionVO, ByVal sectionId As Long) As <System.Xml.Serialization.SoapElementAttribute("getSectionStudentIDsReturn")> Long()
            Dim results() As Object = Me.Invoke("getSectionStudentIDs", New Object() {session, sectionId})
            Return CType(results(0), Long())
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/gradebookv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/gradebookv1p0")>  _
        Public Function getMemberDescriptions(ByVal session As SessionVO, ByVal memberIds As Long()) As <System.Xml.Serialization.SoapElementAttribute("getMemberDescriptionsReturn")> SubjectVO()
            Dim results() As Object = Me.Invoke("getMemberDescriptions", New Object() {session, memberIds})
            Return CType(results(0), SubjectVO())
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/gradebookv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/gradebookv1p0")>  _
        Public Function createColumn(ByVal session As SessionVO, ByVal sectionId As Long, ByVal column As SectionColumnVO) As <System.Xml.Serialization.SoapElementAttribute("createColumnReturn")> SectionColumnVO
            Dim results() As Object = Me.Invoke("createColumn", New Object() {session, sectionId, column})
            Return CType(results(0), SectionColumnVO)
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/gradebookv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/gradebookv1p0")>  _
        Public Sub setMemberValues(ByVal session As SessionVO, ByVal sectionId As Long, ByVal values As MemberAttrValueVO())
            Me.Invoke("setMemberValues", New Object() {session, sectionId, values})
        End Sub
    End Class

    ''' <summary>
    ''' Lists a course's members, creates a mail message and delivers it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MailSoapBinding", [Namespace]:="http://www.webct.com/vista/sdk/mailv1p0")>  _
    Public Class MailWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New(ByVal url As String)
            MyBase.New()
            Me.Url = url
        End Sub

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/mailv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/mailv1p0")>  _
        Public Function getMembers(ByVal session As SessionVO, ByVal learningContextId As Long) As <System.Xml.Serialization.SoapElementAttribute("getMembersReturn")> PersonData()
            Dim results() As Object = Me.Invoke("getMembers", New Object() {session, learningContextId})
            Return CType(results(0), PersonData())
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/mailv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/mailv1p0")>  _
        Public Function create(ByVal session As SessionVO, ByVal message As MailMessage, ByVal targets As MessageTarget(), ByVal attachmentIds As Long()) As <System.Xml.Serialization.SoapElementAttribute("createReturn")> MessageData
            Dim results() As Object = Me.Invoke("create", New Object() {session, message, targets, attachmentIds})
            Return CType(results(0), MessageData)
        End Function

        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://www.webct.com/vista/sdk/mailv1p0", ResponseNamespace:="http://www.webct.com/vista/sdk/mailv1p0")>  _
        Public Sub deliverMail(ByVal session As SessionVO, ByVal learningContextId As Long, ByVal receiptId As Long)
            Me.Invoke("deliverMail", New Object() {session, learningContextId, receiptId})
        End Sub
    End Class

    ''' <summary>
    ''' The signed-in session every call carries; subject is the signed-in person.
    ''' </summary>
    <System.Xml.Serialization.SoapTypeAttribute("SessionVO", "http://www.webct.com/vista/sdk/contextv1p0")>  _
    Public Class SessionVO
        Public loginInsID As String
        Public subject As SubjectVO
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("SubjectVO", "http://www.webct.com/vista/sdk/contextv1p0")>  _
    Public Class SubjectVO
        Public personID As Long
        Public webctID As String
        Public firstName As String
        Public lastName As String
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("SettingVO", "http://www.webct.com/vista/sdk/contextv1p0")>  _
    Public Class SettingVO
        Public name As String
        Public value As String
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("LearningCtxtVO", "http://www.webct.com/vista/sdk/contextv1p0")>  _
    Public Class LearningCtxtVO
        Public glcID As Long
        Public name As String
        Public label As String
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("CalendarEntryVO", "http://www.webct.com/vista/sdk/calendarv1p0")>  _
    Public Class CalendarEntryVO
        Public summary As String
        Public detail As String
        Public startDateTime As Date
        Public endDateTime As Date
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("PersonData", "http://www.webct.com/vista/sdk/mailv1p0")>  _
    Public Class PersonData
        Public personId As Long
        Public userName As String
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("MailMessage", "http://www.webct.com/vista/sdk/mailv1p0")>  _
    Public Class MailMessage
        Public format As String
        Public learningContextId As Long
        Public subject As String
        Public content As String
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("MessageTarget", "http://www.webct.com/vista/sdk/mailv1p0")>  _
    Public Class MessageTarget
        Public visibility As String
        Public name As String
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("MessageData", "http://www.webct.com/vista/sdk/mailv1p0")>  _
    Public Class MessageData
        Public receipt As MessageReceipt
    End Class

    <System.Xml.Serialization.SoapTypeAttribute("MessageReceipt", "http://www.webct.com/vista/sdk/mailv1p0")>  _
    Public Class MessageReceipt
        Public receiptId As Long
    End Class

End Namespace
