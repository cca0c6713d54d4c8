' Declares the operations an LMS connection offers: listing templates and tasks, logging in,
' browsing institutions, courses and gradebook entries, reading the participant list, and sending
' session results as added, updated or emailed grades. Every member takes an ILMSDescriptor, so
' one implementation can serve several configured back ends. The parameters imply a drill-down
' where an institution is chosen before its courses, and a course before its gradebook entries.
Imports TurningPoint.LMS.API
Imports TurningPoint.TPSessionLibrary

Namespace TurningPoint.LMS.API


    Public Interface ILMSService


        Function getAvailableTemplates() As List(Of ILMSDescriptor)
        ''' <summary>
        ''' The descriptor is passed ByRef, as in several members here, so an implementation may
        ''' replace the caller's object.
        ''' </summary>
        Function getAvailableTasks(ByRef lmsType As ILMSDescriptor) As List(Of LMSTask)

        Function login(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As Boolean

        Function getLoginURL(ByVal lmsType As ILMSDescriptor) As String
        Function getLogoutURL(ByVal lmsType As ILMSDescriptor) As String
        Function getParticipantList(ByRef lmsType As ILMSDescriptor, ByRef lmsInstitution As ILMSInstitution, ByRef lmsCourse As ILMSCourse) As TPParticipantList

        'Returns a enumeration of values depicting status.  Null object is not to be referenced.
        Function addGrades(ByRef lmsType As ILMSDescriptor, ByRef lmsInstitution As ILMSInstitution, ByRef lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean)
        'Returns a enumeration of values depicting status.  Null object is not to be referenced.
        Function updateGrades(ByRef lmsType As ILMSDescriptor, ByRef lmsInstitution As ILMSInstitution, ByRef lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean)
        'Returns a enumeration of values depicting status.  Null object is not to be referenced.
        Function emailGrades(ByRef lmsType As ILMSDescriptor, ByRef lmsInstitution As ILMSInstitution, ByRef lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal reportInfo As ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean)


        Function getInstitutionList(ByRef lmsType As ILMSDescriptor) As List(Of ILMSInstitution)
        Function getCourseList(ByRef lmsType As ILMSDescriptor, ByRef institution As ILMSInstitution) As List(Of ILMSCourse)
        ''' <summary>
        ''' The course is passed by value, while the descriptor and institution are ByRef.
        ''' </summary>
        Function getGradeDescriptorList(ByRef lmsType As ILMSDescriptor, ByRef institution As ILMSInstitution, ByVal course As ILMSCourse) As List(Of ILMSGradebookDescriptor)

        ''' <summary>
        ''' Turns a session participant list into ILMSStudent entries; ignoreNonResponders is the
        ''' same flag the grade methods accept.
        ''' </summary>
        Function convertToStudentList(ByVal lmsType As ILMSDescriptor, ByVal participants As TPParticipantList, ByVal ignoreNonResponders As Boolean) As List(Of ILMSStudent)
    End Interface
End Namespace
