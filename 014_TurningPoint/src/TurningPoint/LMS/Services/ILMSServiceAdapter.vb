Imports TurningPoint.TPSessionLibrary
Imports TurningPoint.LMS.API


Namespace TurningPoint.LMS.Services
    ''' <summary>
    ''' Parameters here are ByVal, unlike ILMSService, so an adapter cannot replace the caller's
    ''' descriptor, institution or course objects.
    ''' </summary>
    Public Interface ILMSServiceAdapter
        'Mimic the web service interface

        Function connect(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As Boolean

        Function getLoginURL(ByVal lmsType As ILMSDescriptor) As String
        Function getLogoutURL(ByVal lmsType As ILMSDescriptor) As String
        ''' <summary>
        ''' Returns the session library's participant list rather than ILMSStudent values;
        ''' convertToStudentList does that conversion.
        ''' </summary>
        Function getParticipantList(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse) As TPParticipantList
        'Returns a enumeration of values depicting status.  Null object is not to be referenced.
        Function addGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As LMSGradebookDescriptor, ByVal overrideExisting As Boolean, ByVal ignoreNonResponders As Boolean)
        'Returns a enumeration of values depicting status.  Null object is not to be referenced.

        Function updateGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean)
        'Returns a enumeration of values depicting status.  Null object is not to be referenced.

        Function emailGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal reportInfo As ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean)

        ''' <summary>
        ''' Returns the ILMSInstitution values that connect, getCourses and getParticipantList take
        ''' as arguments.
        ''' </summary>
        Function getInstitutions(ByVal lmsType As ILMSDescriptor) As List(Of ILMSInstitution)
        Function getCourses(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As List(Of ILMSCourse)
        Function getGradebookDescriptors(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution, ByVal course As ILMSCourse) As List(Of ILMSGradebookDescriptor)

        ''' <summary>
        ''' No descriptor is passed, so unlike ILMSService.convertToStudentList this conversion
        ''' cannot vary by LMS type through its arguments.
        ''' </summary>
        Function convertToStudentList(ByVal participants As TPParticipantList, ByVal ignoreNonResponders As Boolean) As List(Of ILMSStudent)
    End Interface
End Namespace
