Imports Microsoft.VisualBasic
Imports TurningPoint.Core
Imports System
Imports TurningPoint.LMS.API
Imports TurningPoint.LMS.Common
Imports TurningPoint.TPDeviceLibrary
Imports TurningPoint.TPSessionLibrary
Imports TurningPoint.XmlUtils
Imports System.Collections.Generic
Imports TurningPoint.MoodleCourseWS
Imports System.Net
Imports System.Net.Security
Imports TurningPoint.MoodleFunctionalCapabilitiesWS

Namespace TurningPoint.LMS.Services.Moodle

    ''' <summary>
    ''' ILMSServiceAdapter for Moodle built on three SOAP service proxies. Each operation stores the
    ''' descriptor's URL in host, encrypts the user name and password with the shared MoodleHelper,
    ''' and calls a proxy whose Url is rebuilt from host on every fetch.
    ''' </summary>
    Public Class MoodleServiceAdapter
        Implements ILMSServiceAdapter

        ''' <summary>
        ''' One helper per adapter, created in New before any operation runs.
        ''' </summary>
        Private moodleHelper As MoodleHelper
        ''' <summary>
        ''' The proxies are created lazily by the get...Service functions and then reused; only
        ''' their Url is refreshed on each call.
        ''' </summary>
        Private gradeService As MoodleGradeWS.GradesService
        Private courseService As MoodleCourseWS.CoursesService
        Private capabilitiesService As MoodleFunctionalCapabilitiesWS.FunctionalCapabilityService
        ''' <summary>
        ''' Set by connect and by every course, roster and grade method before a proxy is fetched.
        ''' ValidateAll also reads it whenever the certificate callback runs.
        ''' </summary>
        Dim host As String
        ''' <summary>
        ''' Copied from the descriptor only in connect, so later calls keep the value from the last
        ''' connect.
        ''' </summary>
        Dim allowInvalidSSL As Boolean


        Public Sub New()
            moodleHelper = New MoodleHelper()
        End Sub

        ''' <summary>
        ''' Certificate callback. It accepts when there are no SSL policy errors; otherwise it
        ''' accepts only when allowInvalidSSL is set and LMSUtil.IsRequestTo reports that the sender
        ''' targets host. Both fields are read when the callback runs, not when it is registered.
        ''' </summary>
        Private Function ValidateAll(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None OrElse (allowInvalidSSL AndAlso LMSUtil.IsRequestTo(sender, host))
        End Function

        ''' <summary>
        ''' Returns login URL.
        ''' </summary>
        ''' <param name="lmsType">LMS type identifier.</param>
        ''' <returns></returns>
        Function getLoginURL(ByVal lmsType As ILMSDescriptor) As String Implements ILMSServiceAdapter.getLoginURL
            ' Only checks that the URL is reachable. A live server gives Nothing; otherwise a
            ' general LMSException is thrown.
            If Not Common.LMSUtil.IsAlive(lmsType.URL) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns logout URL.
        ''' </summary>
        ''' <param name="lmsType">LMS type identifier.</param>
        ''' <returns></returns>
        Function getLogoutURL(ByVal lmsType As ILMSDescriptor) As String Implements ILMSServiceAdapter.getLogoutURL
            ' Same check as getLoginURL; a reachable server gives Nothing.
            If Not Common.LMSUtil.IsAlive(lmsType.URL) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns a list of LMS institutions.
        ''' </summary>
        ''' <param name="lmsType">LMS type identifier.</param>
        ''' <returns>The list of school group objects.</returns>
        Function getInstitutions(ByVal lmsType As ILMSDescriptor) As List(Of ILMSInstitution) Implements ILMSServiceAdapter.getInstitutions
            ' A single institution with ID and name "Default" is returned whatever lmsType holds.
            Dim moodledefaultInstitution As New List(Of ILMSInstitution)
            moodledefaultInstitution.Add(New MoodleLMSInstitution("Default", "Default"))
            Return moodledefaultInstitution
        End Function

        ''' <summary>
        ''' Checks the credentials by calling getFunctionalCapabilities and discards the returned
        ''' array. It returns True on success and throws a login LMSException on any failure, so it
        ''' never returns False.
        ''' </summary>
        Function connect(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As Boolean Implements ILMSServiceAdapter.connect
            host = lmsType.URL
            allowInvalidSSL = lmsType.AllowInvalidSSL
            ' ServicePointManager holds this callback for the whole process, so it applies to
            ' HTTPS requests made after this point.
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf Me.ValidateAll)

            Dim uname, pwd As Object
            ' Both credentials are encrypted by MoodleHelper before they are passed to the
            ' service.
            uname = moodleHelper.encrypt(lmsType.UserName)
            pwd = moodleHelper.encrypt(lmsType.Password)

            'Check credentials
            Try
                ' Must come after the host assignment above, because getCapabilitiesService builds
                ' the endpoint from host.
                Dim capabilitiesDto As MoodleFunctionalCapabilitiesWS.functionalCapabilityDto() = getCapabilitiesService().getFunctionalCapabilities(uname, pwd)
            Catch ex As Exception
                ' Any exception, including network or SOAP faults, becomes the same
                ' unable-to-login message. The original exception is not attached.
                Dim message As String = Messages.getMessage("LMSServices-UnableLogin", Nothing, Nothing, Nothing)
                Throw New LMSException(message, LMSException.Type.LMSLoginError)
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Returns a list of LMS courses.
        ''' </summary>
        ''' <param name="lmsType">LMS type identifier.</param>
        ''' <param name="institution">Institution type identifier.</param>
        ''' <returns>The list of school course objects.</returns>
        Function getCourses(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As List(Of ILMSCourse) Implements ILMSServiceAdapter.getCourses
            ' host must be set before getCourseService runs, because that function builds its Url
            ' from it.
            host = lmsType.URL
            'initialize
            Dim uname, pwd As Object
            uname = moodleHelper.encrypt(lmsType.UserName)
            pwd = moodleHelper.encrypt(lmsType.Password)
            Dim result As New List(Of ILMSCourse)

            'call up the course
            Dim courses() As MoodleCourseWS.courseSiteView = getCourseService().getTaughtCourses(uname, pwd)
            ' A null reply from getTaughtCourses gives an empty list instead of an exception.
            If courses Is Nothing Then
                Return result
            End If
            'start looping through
            Dim currCSV As MoodleCourseWS.courseSiteView

            'convert to data structure
            For Each currCSV In courses
                ' The course ID and title become the MoodleLMSCourse ID and name.
                result.Add(New MoodleLMSCourse(currCSV.id, currCSV.title))
            Next


            Return result
        End Function

        Function getGradebookDescriptors(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution, ByVal course As ILMSCourse) As List(Of ILMSGradebookDescriptor) Implements ILMSServiceAdapter.getGradebookDescriptors
            host = lmsType.URL
            'initialize
            Dim uname, pwd As Object
            uname = moodleHelper.encrypt(lmsType.UserName)
            pwd = moodleHelper.encrypt(lmsType.Password)
            Dim gradebookDescriptors As New List(Of ILMSGradebookDescriptor)

            'call up the course
            Dim gradebookItems() As MoodleGradeWS.gradebookItemView = getGradeService().listGradebookItems(uname, pwd, course.Id)

            'start looping through
            Dim currGIV As MoodleGradeWS.gradebookItemView

            'convert to data structure
            If gradebookItems IsNot Nothing Then
                ' Each item becomes a descriptor with its title as the name, its points as the
                ' maximum value and Nothing as the third argument. A null reply gives an empty
                ' list.
                For Each currGIV In gradebookItems
                    gradebookDescriptors.Add(New LMSGradebookDescriptor(currGIV.itemTitle, currGIV.points, Nothing))
                Next
            End If

            Return gradebookDescriptors
        End Function

        ''' <summary>
        ''' Fetches the class roster for the course and turns it into a TPParticipantList through
        ''' MoodleHelper.createParticipantList. That keeps the custom header names in step with what
        ''' convertToStudentList reads.
        ''' </summary>
        Function getParticipantList(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse) As TPSessionLibrary.TPParticipantList Implements ILMSServiceAdapter.getParticipantList
            host = lmsType.URL
            'initialize
            Dim uname, pwd As Object
            uname = moodleHelper.encrypt(lmsType.UserName)
            pwd = moodleHelper.encrypt(lmsType.Password)
            Dim studentDescriptors As New List(Of ILMSStudent)


            'call up the course
            Dim students() As MoodleCourseWS.courseParticipantDto = getCourseService().getClassRoster(uname, pwd, lmsCourse.Id)

            'start looping through
            Dim currS As MoodleCourseWS.courseParticipantDto

            'convert to data structure
            If students IsNot Nothing Then
                For Each currS In students
                    ' The DTO's loginId becomes the student's Username, which MoodleHelper writes
                    ' as "Moodle Login Id".
                    studentDescriptors.Add(New MoodleLMSStudent(currS.userId, currS.deviceId, currS.firstName, currS.lastName, currS.loginId))
                Next
            End If


            ' A null roster still produces a participant list, with zero participants.
            Return moodleHelper.createParticipantList(studentDescriptors)
        End Function


        ''' <summary>
        ''' Uploads session scores for a course. Without overrideExisting it first creates a
        ''' gradebook item named gradebookInfo.EntryName with the maximum value and posts with
        ''' postScores; with overrideExisting it skips creation and uses postScoresOverrideAll. It
        ''' returns Nothing on success.
        ''' </summary>
        Function addGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSessionLibrary.TPSession, ByVal gradebookInfo As LMSGradebookDescriptor, ByVal overrideExisting As Boolean, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.addGrades
            host = lmsType.URL

            'initialize
            Dim uname, pwd As Object
            uname = moodleHelper.encrypt(lmsType.UserName)
            pwd = moodleHelper.encrypt(lmsType.Password)

            Dim gradebookError As MoodleGradeWS.gradingErrorDto
            Dim gradingErrors() As MoodleGradeWS.gradingErrorDto
            If Not overrideExisting Then
                ' MaximumValue is converted with CDbl because the service takes a Double.
                gradebookError = getGradeService().createGradebookItem(uname, pwd, lmsCourse.Id, gradebookInfo.EntryName, CDbl(gradebookInfo.MaximumValue))
                ' A returned error DTO stops the upload before any score is posted, and its
                ' message becomes the exception text.
                If gradebookError IsNot Nothing Then
                    Throw New LMSException(gradebookError.errorMessage, LMSException.Type.LMSGradebookError)
                End If
            End If

            Dim arrSG As New List(Of MoodleGradeWS.sessionGradeDto)
            Dim sg As MoodleGradeWS.sessionGradeDto
            Dim gradingError As MoodleGradeWS.gradingErrorDto
            Dim unregisteredDevice As Boolean
            Dim errorMessage
            For Each participant In session.ParticipantList.Participants
                Dim tpparticipant As TPParticipant = participant
                ' Participants whose device ID is null or empty are skipped, since scores are
                ' matched by device.
                If tpparticipant.DeviceID Is Nothing Then
                    Continue For
                End If
                If tpparticipant.DeviceID = "" Then
                    Continue For
                End If
                ' With ignoreNonResponders set, a participant with zero responses gets no score
                ' entry at all, not a zero.
                If ignoreNonResponders AndAlso tpparticipant.ResponseCount = 0 Then
                    Continue For
                End If
                sg = New MoodleGradeWS.sessionGradeDto()
                ' FormatedDeviceID is sent rather than DeviceID; convertToStudentList uses the
                ' same property.
                sg.deviceId = tpparticipant.FormatedDeviceID
                sg.itemTitle = gradebookInfo.EntryName
                sg.pointsEarned = tpparticipant.CalculatePoints()
                sg.pointsPossible = CDbl(gradebookInfo.MaximumValue)
                ' The Specified flags make the proxy's XML serializer include the two Double
                ' values; if left False, those values are left out of the request.
                sg.pointsPossibleSpecified = True
                sg.pointsEarnedSpecified = True
                If tpparticipant.DeviceID <> "" Then arrSG.Add(sg)
            Next

            ' updateGrades always passes True, so it always takes this branch.
            If overrideExisting Then
                gradingErrors = getGradeService().postScoresOverrideAll(uname, pwd, lmsCourse.Id, arrSG.ToArray())
            Else
                gradingErrors = getGradeService().postScores(uname, pwd, lmsCourse.Id, arrSG.ToArray())
            End If

            ' Any non-null error array ends in an LMSException, even an empty one, which gives an
            ' empty message. Each error adds one line containing its device ID.
            If gradingErrors IsNot Nothing Then
                errorMessage = ""
                unregisteredDevice = False
                For Each gradingError In gradingErrors
                    ' Errors containing this text are reported as unregistered devices and set the
                    ' flag for the closing notice. For example, if device A has this text and
                    ' device B has another error, the result is two lines, A's with the
                    ' not-registered text, then a blank line and the unregistered-grades notice.
                    If gradingError.errorMessage.Contains("not find existing gradebook item") Then
                        unregisteredDevice = True
                        errorMessage &= DISPLAYTEXT("LMSServices-Device") & " " & gradingError.deviceId & ": " & DISPLAYTEXT("LMSServices-DeviceNotRegistered") & vbCrLf
                    Else
                        errorMessage &= DISPLAYTEXT("LMSServices-Device") & " " & gradingError.deviceId & ": " & gradingError.errorMessage & vbCrLf
                    End If
                Next
                If unregisteredDevice Then errorMessage &= vbCrLf & DISPLAYTEXT("LMSServices-UnregisteredGradesNotUploaded")
                Throw New LMSException(CStr(errorMessage), LMSException.Type.LMSGradebookError)
            End If

            Return Nothing
        End Function

        Function emailGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSessionLibrary.TPSession, ByVal reportInfo As ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.emailGrades
            ' Always throws, with a message that names the LMS from lmsType.Name.
            Throw New LMSException("Emailing of grades is not supported in " & lmsType.Name, LMSException.Type.LMSGeneral)
        End Function

        Function updateGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSessionLibrary.TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.updateGrades
            ' Runs in override mode, so no gradebook item is created and scores go through
            ' postScoresOverrideAll.
            Return addGrades(lmsType, lmsInstitution, lmsCourse, session, gradebookInfo, True, ignoreNonResponders)
        End Function

        ''' <summary>
        ''' Turns session participants into MoodleLMSStudent objects with their calculated points as
        ''' Score. It applies the same device-ID and non-responder filters as addGrades.
        ''' </summary>
        Public Function convertToStudentList(ByVal participantList As TPSessionLibrary.TPParticipantList, ByVal ignoreNonResponders As Boolean) As System.Collections.Generic.List(Of API.ILMSStudent) Implements ILMSServiceAdapter.convertToStudentList
            Dim students As New List(Of API.ILMSStudent)
            Dim deviceId, firstName, lastName, userId, loginId As String
            For Each participant In participantList.Participants
                Dim tpparticipant As TPParticipant = participant
                If tpparticipant.DeviceID Is Nothing Then
                    Continue For
                End If
                If tpparticipant.DeviceID = "" Then
                    Continue For
                End If
                If ignoreNonResponders AndAlso tpparticipant.ResponseCount = 0 Then
                    Continue For
                End If
                firstName = tpparticipant.FirstName
                lastName = tpparticipant.LastName
                deviceId = tpparticipant.FormatedDeviceID
                ' Reads the custom values that MoodleHelper.createParticipantList writes under
                ' exactly these names.
                userId = tpparticipant.Header("Moodle User Id")
                loginId = tpparticipant.Header("Moodle Login Id")

                Dim moodleStudent As MoodleLMSStudent = New MoodleLMSStudent(userId, deviceId, firstName, lastName, loginId)
                moodleStudent.Score = tpparticipant.CalculatePoints()

                students.Add(moodleStudent)
            Next
            Return students
        End Function

        ''' <summary>
        ''' Creates the proxy once, then on every call points it at the garbeno grades endpoint
        ''' under the current host, so a changed host takes effect without recreating the proxy.
        ''' </summary>
        Private Function getGradeService() As MoodleGradeWS.GradesService
            If gradeService Is Nothing Then
                gradeService = New MoodleGradeWS.GradesService()
            End If

            gradeService.Url = host + "/mod/garbeno/soap/gradesService.php"
            Return gradeService
        End Function

        ''' <summary>
        ''' Same lazy creation and per-call Url as getGradeService, for the courses endpoint.
        ''' </summary>
        Private Function getCourseService() As MoodleCourseWS.CoursesService
            If courseService Is Nothing Then
                courseService = New MoodleCourseWS.CoursesService()
            End If
            courseService.Url = host + "/mod/garbeno/soap/coursesService.php"
            Return courseService
        End Function

        ''' <summary>
        ''' Same pattern, for the functional capability endpoint used by connect.
        ''' </summary>
        Private Function getCapabilitiesService() As MoodleFunctionalCapabilitiesWS.FunctionalCapabilityService
            If capabilitiesService Is Nothing Then
                capabilitiesService = New MoodleFunctionalCapabilitiesWS.FunctionalCapabilityService
            End If
            capabilitiesService.Url = host + "/mod/garbeno/soap/functionalCapabilityService.php"
            Return capabilitiesService
        End Function

    End Class

End Namespace
