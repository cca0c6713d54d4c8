' Routes each LMS operation from the application to the adapter object registered for the chosen
' LMS, which it finds through the shared Config registry using the descriptor. Every data call
' follows the same pattern: get the adapter, delegate to it, and turn any exception into an
' LMSException. That exception's text is a localized message followed by the original message in
' parentheses. When no adapter exists, the methods raise a not-found error, except the URL
' getters, which return Nothing. getAvailableTasks is the only method that decides by comparing
' the descriptor's Name with fixed strings, and it uses no adapter. The descriptor list is read
' from the registry once and then kept on the instance.
Imports TurningPoint.TPSessionLibrary
Imports TurningPoint.LMS.API
Imports TurningPoint.LMS.Services
Imports TurningPoint.LMS.Common
Imports TurningPoint.LMS.Extended

Namespace TurningPoint.LMS
    ''' <summary>
    '''     The LMS Service. Can be used to connect to an LMS.
    '''     It uses an adapter per LMS to communicate with the server.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TPLMSService
        Implements ILMSService

        ''' <summary>
        ''' Holds the registry's descriptor list after the first getAvailableTemplates call. It is
        ''' the same List object the registry holds, so any change a caller makes to it shows up in
        ''' later calls and in the registry.
        ''' </summary>
        Private descriptors As List(Of ILMSDescriptor)

        ''' <summary>
        ''' returns an adapter for the LMS
        ''' </summary>
        ''' <param name="lms">current LMS</param>
        ''' <returns>LMS service adapter or Nothing</returns>
        ''' <remarks></remarks>
        Public Function getLMSServiceAdapter(ByVal lms As ILMSDescriptor) As ILMSServiceAdapter
            ' Resolves through the process-wide configuration held by the Config module, so every
            ' TPLMSService instance shares the same adapter objects. The registry returns Nothing
            ' for a Nothing descriptor, for a Nothing Name, or for a Service type it cannot
            ' create.
            Return Config.Registry().getLMSService(lms)
        End Function
        ''' <summary>
        ''' Chooses the task set only by comparing Name with fixed strings; it does not consult the
        ''' registry or any adapter. A descriptor whose adapter cannot be created can therefore
        ''' still report tasks here. A Nothing descriptor and any name not listed both raise
        ''' LMSException of type LMSNotFound; for the second case the name is inserted into the
        ''' message.
        ''' </summary>
        Public Function getAvailableTasks(ByRef lmsType As ILMSDescriptor) As List(Of LMSTask) Implements ILMSService.getAvailableTasks
            If lmsType Is Nothing Then Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", Nothing, Nothing, Nothing), LMSException.Type.LMSNotFound)
            ' WebCT and Blackboard get whatever LMSTask.AllTasks returns. Every other known name
            ' gets a fixed subset that is built as a new list on each call.
            If lmsType.Name = "WebCT" Then Return LMSTask.AllTasks()
            If lmsType.Name = "Blackboard" Then Return LMSTask.AllTasks()
            'adding PM tasks
            If lmsType.Name = "Performance Matters" Then
                ' This name is the only one that adds ValidateInstitutions and LookupTests to
                ' participant import and grade export.
                Dim tasks As New List(Of LMSTask)
                tasks.Add(LMSTask.ImportParticipantList)
                tasks.Add(LMSTask.ExportGrades)
                tasks.Add(LMSTask.ValidateInstitutions)
                tasks.Add(LMSTask.LookupTests)
                Return tasks
            End If
            ' Sakai, Moodle and Desire2Learn each get the same two tasks, ImportParticipantList
            ' then ExportGrades. A new list is built per call, so changing one result does not
            ' affect later calls.
            If lmsType.Name = "Sakai" Then
                Dim tasks As New List(Of LMSTask)
                tasks.Add(LMSTask.ImportParticipantList)
                tasks.Add(LMSTask.ExportGrades)
                Return tasks
            End If
            If lmsType.Name = "Moodle" Then
                Dim tasks As New List(Of LMSTask)
                tasks.Add(LMSTask.ImportParticipantList)
                tasks.Add(LMSTask.ExportGrades)
                Return tasks
            End If
            If lmsType.Name = "Desire2Learn" Then
                Dim tasks As New List(Of LMSTask)
                tasks.Add(LMSTask.ImportParticipantList)
                tasks.Add(LMSTask.ExportGrades)
                Return tasks
            End If
            ' This name gets participant import only, so grade export is never offered for it.
            If lmsType.Name = "AlvaTra Web Registration" Then
                Dim tasks As New List(Of LMSTask)
                tasks.Add(LMSTask.ImportParticipantList)
                Return tasks
            End If
            ' Reached only when the name matched none of the strings above. Example: a Name of
            ' Canvas lands here and the message includes Canvas.
            Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing), LMSException.Type.LMSNotFound)
        End Function
        ''' <summary>
        ''' returns the list of available LMS services for LMS integration
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getAvailableTemplates() As System.Collections.Generic.List(Of API.ILMSDescriptor) Implements API.ILMSService.getAvailableTemplates
            ' Loaded lazily. The registry itself parses the XML once and returns the same list on
            ' every call, so this cache and the registry always hold one object.
            If descriptors Is Nothing Then
                descriptors = Config.Registry().descriptors
            End If
            Return descriptors
        End Function
        ''' <summary>
        '''     login to the selected LMS
        ''' </summary>
        ''' <param name="lmsType">Selected LMS</param>
        ''' <param name="institution">Selected Institution</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function login(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As Boolean Implements ILMSService.login
            ' The adapter's connect result is returned as is. Unlike the data methods below, login
            ' does not wrap exceptions from connect, so they reach the caller unchanged.
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Return adapter.connect(lmsType, institution)
            End If
            ' Reached only when no adapter could be resolved for the descriptor.
            Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing), LMSException.Type.LMSNotFound)
        End Function
        ''' <summary>
        '''     Return the login URL
        ''' </summary>
        ''' <param name="lmsType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getLoginURL(ByVal lmsType As ILMSDescriptor) As String Implements ILMSService.getLoginURL
            ' Returns Nothing instead of throwing when no adapter exists, so callers must be ready
            ' for a missing URL.
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Return adapter.getLoginURL(lmsType)
            End If
            Return Nothing
        End Function
        ''' <summary>
        '''         Returns the logout URL
        ''' </summary>
        ''' <param name="lmsType">Selected LMS</param>
        ''' <returns>Logout URL</returns>
        ''' <remarks></remarks>
        Public Function getLogoutURL(ByVal lmsType As ILMSDescriptor) As String Implements ILMSService.getLogoutURL
            ' Uses the same fallback as getLoginURL: when no adapter exists, the result is
            ' Nothing.
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Return adapter.getLogoutURL(lmsType)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' returns the list of students for the given LMS course
        ''' </summary>
        ''' <param name="lmsType">selected LMS</param>
        ''' <param name="lmsInstitution">Selected institution</param>
        ''' <param name="lmsCourse">Selected Course</param>
        ''' <returns>Participant list</returns>
        ''' <remarks></remarks>
        Public Function getParticipantList(ByRef lmsType As ILMSDescriptor, ByRef lmsInstitution As ILMSInstitution, ByRef lmsCourse As ILMSCourse) As TPParticipantList Implements ILMSService.getParticipantList
            Dim list As TPParticipantList
            ' Any exception from the adapter, including an LMSException it raised itself, is
            ' rethrown as type LMSGeneral. The new text is the localized message, a line break,
            ' then the original message in parentheses, for example "...participant list" on one
            ' line and "(timeout)" on the next. Only the text survives; the original exception
            ' object is not passed on.
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Try : list = adapter.getParticipantList(lmsType, lmsInstitution, lmsCourse)
                Catch ex As System.Exception
                    Dim msg As String = Messages.getMessage("LMSServices-UnableToGetParticipantList", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                    Throw New LMSException(msg, LMSException.Type.LMSGeneral)
                End Try
            Else
                Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing), LMSException.Type.LMSNotFound)
            End If
            ' list is always assigned when this line is reached, because both failure paths throw.
            Return list
        End Function
        ''' <summary>
        '''     add grades
        ''' </summary>
        ''' <param name="lmsType">Current LMS</param>
        ''' <param name="lmsInstitution">Current Institution</param>
        ''' <param name="lmsCourse">Current Course</param>
        ''' <param name="session">Current Session containing grades</param>
        ''' <param name="gradebookInfo">Information about the grades</param>
        ''' <returns>Participant list containing grades</returns>
        ''' <remarks></remarks>
        Public Function addGrades(ByRef lmsType As ILMSDescriptor, ByRef lmsInstitution As ILMSInstitution, ByRef lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSService.addGrades
            Dim result As Object
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                ' A fixed False is passed as the adapter's extra Boolean argument, placed before
                ' ignoreNonResponders. updateGrades calls the adapter's updateGrades, which takes
                ' no such argument.
                Try : result = adapter.addGrades(lmsType, lmsInstitution, lmsCourse, session, gradebookInfo, False, ignoreNonResponders)
                Catch ex As System.Exception
                    Dim msg As String = Messages.getMessage("LMSServices-UnableExportGrades", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                    Throw New LMSException(msg, LMSException.Type.LMSGeneral)
                End Try
            Else
                ' When no adapter exists, this raises a plain Exception carrying the not-found
                ' message, not an LMSException of type LMSNotFound. A handler that catches only
                ' LMSException will therefore not see it; updateGrades behaves the same way.
                Throw New Exception(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing))
            End If
            Return result
        End Function
        ''' <summary>
        '''     update grades
        ''' </summary>
        ''' <param name="lmsType">Current LMS</param>
        ''' <param name="lmsInstitution">Current Institution</param>
        ''' <param name="lmsCourse">Current Course</param>
        ''' <param name="session">Current Session containing grades</param>
        ''' <param name="gradebookInfo">Information about the grades</param>
        ''' <returns>Participant list containing grades</returns>
        ''' <remarks></remarks>
        Public Function updateGrades(ByRef lmsType As ILMSDescriptor, ByRef lmsInstitution As ILMSInstitution, ByRef lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSService.updateGrades
            ' Mirrors addGrades but delegates to the adapter's updateGrades. It uses the same
            ' export-failure message key, so callers cannot tell the two failures apart by their
            ' text.
            Dim result As Object
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Try : result = adapter.updateGrades(lmsType, lmsInstitution, lmsCourse, session, gradebookInfo, ignoreNonResponders)
                Catch ex As System.Exception
                    Dim msg As String = Messages.getMessage("LMSServices-UnableExportGrades", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                    Throw New LMSException(msg, LMSException.Type.LMSGeneral)
                End Try
            Else
                Throw New Exception(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing))
            End If
            Return result
        End Function
        ''' <summary>
        '''     Emails grades to a list of students 
        ''' </summary>
        ''' <param name="lmsType">Current LMS</param>
        ''' <param name="lmsInstitution">Current Institution</param>
        ''' <param name="lmsCourse">Current Course</param>
        ''' <param name="session">Current Session containing grades</param>
        ''' <param name="reportInfo">Information about the grades</param>
        ''' <remarks></remarks>
        Public Function emailGrades(ByRef lmsType As ILMSDescriptor, ByRef lmsInstitution As ILMSInstitution, ByRef lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal reportInfo As ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSService.emailGrades
            ' Resolves the adapter before declaring result and otherwise matches the other
            ' wrappers. It uses the email-failure message key, and raises LMSNotFound when no
            ' adapter exists.
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            Dim result As Object
            If adapter IsNot Nothing Then
                Try : result = adapter.emailGrades(lmsType, lmsInstitution, lmsCourse, session, reportInfo, ignoreNonResponders)
                Catch ex As System.Exception
                    Dim msg As String = Messages.getMessage("LMSServices-UnableEmailGrades", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                    Throw New LMSException(msg, LMSException.Type.LMSGeneral)
                End Try
            Else
                Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing), LMSException.Type.LMSNotFound)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Institutions are fetched for the descriptor alone, and the list comes straight from the
        ''' adapter's getInstitutions.
        ''' </summary>
        Public Function getInstitutionList(ByRef lmsType As ILMSDescriptor) As List(Of ILMSInstitution) Implements ILMSService.getInstitutionList
            Dim list As List(Of ILMSInstitution)
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Try : list = adapter.getInstitutions(lmsType)
                Catch ex As System.Exception
                    Dim msg As String = Messages.getMessage("LMSServices-UnableGetInst", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                    Throw New LMSException(msg, LMSException.Type.LMSGeneral)
                End Try
            Else
                Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing), LMSException.Type.LMSNotFound)
            End If
            Return list
        End Function

        ''' <summary>
        ''' Courses depend on both the descriptor and the chosen institution, and the adapter
        ''' receives both unchanged.
        ''' </summary>
        Public Function getCourseList(ByRef lmsType As ILMSDescriptor, ByRef institution As ILMSInstitution) As List(Of ILMSCourse) Implements ILMSService.getCourseList
            Dim courses As List(Of ILMSCourse)
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Try : courses = adapter.getCourses(lmsType, institution)
                Catch ex As System.Exception
                    Dim msg As String = Messages.getMessage("LMSServices-UnableGetCourses", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                    Throw New LMSException(msg, LMSException.Type.LMSGeneral)
                End Try
            Else
                Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing), LMSException.Type.LMSNotFound)
            End If
            Return courses
        End Function

        ''' <summary>
        ''' The local variable named descriptors hides the class field of the same name, so this
        ''' method never reads or changes the cached LMS descriptor list.
        ''' </summary>
        Public Function getGradeDescriptorList(ByRef lmsType As ILMSDescriptor, ByRef institution As ILMSInstitution, ByVal course As ILMSCourse) As List(Of ILMSGradebookDescriptor) Implements ILMSService.getGradeDescriptorList
            Dim descriptors As List(Of ILMSGradebookDescriptor)
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Try : descriptors = adapter.getGradebookDescriptors(lmsType, institution, course)
                Catch ex As System.Exception
                    Dim msg As String = Messages.getMessage("LMSServices-UnableTGetExistingGradeEntries", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                    Throw New LMSException(msg, LMSException.Type.LMSGeneral)
                End Try
            Else
                Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing), LMSException.Type.LMSNotFound)
            End If
            Return descriptors
        End Function

        ''' <summary>
        ''' Leaves the conversion from session participants to ILMSStudent objects to the adapter,
        ''' which decides which student implementation to return. ignoreNonResponders is passed
        ''' through unchanged for the adapter to apply.
        ''' </summary>
        Public Function convertToStudentList(ByVal lmsType As ILMSDescriptor, ByVal participants As TPSessionLibrary.TPParticipantList, ByVal ignoreNonResponders As Boolean) As System.Collections.Generic.List(Of API.ILMSStudent) Implements ILMSService.convertToStudentList
            Dim students As List(Of ILMSStudent)
            Dim adapter As ILMSServiceAdapter = getLMSServiceAdapter(lmsType)
            If adapter IsNot Nothing Then
                Try : students = adapter.convertToStudentList(participants, ignoreNonResponders)
                Catch ex As System.Exception
                    Dim msg As String = Messages.getMessage("LMSServices-UnableGetRoster", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                    Throw New LMSException(msg, LMSException.Type.LMSGeneral)
                End Try
            Else
                Throw New LMSException(Messages.getMessage("LMSServices-LmsNotFound", lmsType.Name, Nothing, Nothing), LMSException.Type.LMSNotFound)
            End If
            Return students
        End Function
    End Class

End Namespace
