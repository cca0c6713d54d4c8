Imports TurningPoint.LMS.API
Imports TurningPoint.LMS.Common
Imports TurningPoint.TPSessionLibrary
Imports TurningPoint.LMS.Services.WebCT.WebCT_41

Namespace TurningPoint.LMS.Services.SolvaLin

    Public Class SolvaLinServiceAdapter
        Implements ILMSServiceAdapter

        ''' <summary>
        ''' Lazily created by getRosterService on first use and then reused by every later request;
        ''' its Url is rewritten from host each time it is retrieved.
        ''' </summary>
        Private rosterService As SolvaLinWS.Download = Nothing
        ''' <summary>
        ''' Turns the parsed students into a TPParticipantList at the end of getParticipantList.
        ''' </summary>
        Private rosterHelper As SolvaLinHelper = New SolvaLinHelper
        ''' <summary>
        ''' Base address of the roster server, copied from the descriptor at the start of connect,
        ''' getCourses and getParticipantList; getRosterService appends the endpoint path to it, and
        ''' ValidateAll parses it to compare host and port.
        ''' </summary>
        Private host As String = ""
        ''' <summary>
        ''' Joins user name and password in the authentication block and splits each roster line
        ''' into its fields.
        ''' </summary>
        Private Const SEPARATOR As String = "|"
        Private Const SUCCESS As String = "SUCCESS"
        Private Const FAILURE As String = "FAILURE"
        ''' <summary>
        ''' Copied from the descriptor in connect and read by ValidateAll to decide whether a
        ''' certificate with policy errors can still be accepted.
        ''' </summary>
        Private allowInvalidSSL As Boolean

        ''' <summary>
        ''' Registered by connect as the certificate callback on ServicePointManager, which is
        ''' shared by the whole process, so it also sees other HTTPS requests the process makes. A
        ''' certificate with no policy errors always passes. One with errors passes only when
        ''' invalid SSL is allowed and the request targets the configured roster host (compared
        ''' case-insensitively) on the same port.
        ''' </summary>
        Private Function ValidateAll(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            If sslPolicyErrors = System.Net.Security.SslPolicyErrors.None Then
                Return True
            End If
            If Not allowInvalidSSL Then
                Return False
            End If
            ' The sender is expected to be the outgoing HttpWebRequest; anything else, or a
            ' request without a URI, is refused.
            Dim request As System.Net.HttpWebRequest = TryCast(sender, System.Net.HttpWebRequest)
            If request Is Nothing OrElse request.RequestUri Is Nothing Then
                Return False
            End If
            Dim rosterUri As Uri = Nothing
            ' An empty or relative host cannot be parsed into an absolute URI, so a certificate
            ' with errors is refused in that case.
            If Not Uri.TryCreate(Me.host, UriKind.Absolute, rosterUri) Then
                Return False
            End If
            ' When the host is an https address given without a port, the parsed port is 443, so a
            ' request to the same host on port 8443 is rejected.
            Return String.Equals(request.RequestUri.Host, rosterUri.Host, StringComparison.OrdinalIgnoreCase) AndAlso request.RequestUri.Port = rosterUri.Port
        End Function

        ''' <summary>
        ''' Get the url that will be used to contact LMS login page.
        ''' </summary>
        ''' <remarks>This URL will be used for display purpose only by LMS UI components. It
        ''' is not used to make any request to LMS server.</remarks>
        Public Function getLoginURL(ByVal lmsType As ILMSDescriptor) As String Implements ILMSServiceAdapter.getLoginURL

            ' Only probes reachability: an unreachable server raises an LMSException, and a
            ' reachable one still returns Nothing.
            If Not (LMSUtil.IsAlive(lmsType.URL)) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Get the url that will be used to contact LMS logout page.
        ''' </summary>
        ''' <remarks>This URL will be used for display purpose only by LMS UI components. It
        ''' is not used to make any request to LMS server.</remarks>
        Public Function getLogoutURL(ByVal lmsType As ILMSDescriptor) As String Implements ILMSServiceAdapter.getLogoutURL

            ' Same reachability check as getLoginURL; a reachable server still yields Nothing.
            If Not (LMSUtil.IsAlive(lmsType.URL)) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If

            Return Nothing

        End Function '/getLogoutURL

        ''' <summary>
        ''' This method returns the available roster institutions.
        ''' </summary>
        ''' <param name="lmsType">defines LMS Server connection information.</param>
        ''' <returns>List containing the default institution</returns>
        ''' <remarks> List contains only one ILMSInstitution because the roster service supports
        '''  only one institution</remarks>
        Public Function getInstitutions(ByVal lmsType As ILMSDescriptor) As System.Collections.Generic.List(Of ILMSInstitution) Implements ILMSServiceAdapter.getInstitutions
            ' Always returns one fixed institution with id "1" and ignores the descriptor; none of
            ' the adapter's roster calls read the institution they are later given.
            Dim institutions As New List(Of ILMSInstitution)
            Dim institution As New SolvaLinInstitution("1", "Default")
            institutions.Add(institution)
            Return institutions
        End Function '/getInstitutions

        ''' <summary>
        ''' Verify the connection with the roster server.
        ''' </summary>
        ''' <param name="lmsType">LMS Server information</param>
        ''' <returns>false if the connection fail.</returns>
        ''' <remarks> Connect to the roster server and Login.</remarks>
        Public Function connect(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As Boolean Implements ILMSServiceAdapter.connect
            ' host and the SSL flag must be set before the callback is registered and the login
            ' request is sent, because ValidateAll reads both during the HTTPS handshake.
            Me.host = lmsType.URL
            allowInvalidSSL = lmsType.AllowInvalidSSL
            ' Assigning the shared property replaces any callback that other code in the process
            ' installed earlier.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateAll
            Dim authenticationBlock As String = getAuthenticationBlock(lmsType)
            Dim logReturned As String
            Try
                ' Any transport or SOAP failure, including the LMSException that getRosterService
                ' raises for a bad URL, is reported as the same login error, and the original
                ' exception is not kept.
                logReturned = getRosterService().Login(authenticationBlock)
            Catch e As Exception
                Throw New LMSException(DISPLAYTEXT("LMSServices-UnableLogin"), LMSException.Type.LMSGeneral)
            End Try

            If (Not logReturned Is Nothing) Then
                ' The reply is upper-cased first, so "success" or "Success" also counts as a
                ' successful login; any other non-null text raises the login error.
                If (logReturned.ToUpper() = SUCCESS) Then
                    Return True
                Else
                    Throw New LMSException(DISPLAYTEXT("LMSServices-UnableLogin"), LMSException.Type.LMSGeneral)
                End If
            End If
            'this should never happen
            Return False
        End Function '/connect

        ''' <summary>
        ''' Get list of available roster Courses for specify Institution.
        ''' </summary>
        ''' <param name="institution">Institution where we get list of courses.</param>
        ''' <returns>A list of available Courses.</returns>
        Public Function getCourses(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As System.Collections.Generic.List(Of ILMSCourse) Implements ILMSServiceAdapter.getCourses
            ' Each call sends the credentials again in the authentication block instead of relying
            ' on anything kept from connect.
            Me.host = lmsType.URL
            Dim authenticationBlock As String = getAuthenticationBlock(lmsType)
            Dim courseList As String
            Dim listOfCourses() As String
            Dim response As New List(Of ILMSCourse)
            courseList = getRosterService().RosterList(authenticationBlock)
            If (courseList Is Nothing) Then
                Return response
            End If
            ' The reply is a status line followed by course lines. A limit of 2 keeps everything
            ' after the first line feed in one piece, so "SUCCESS", LF, "C1|Math", LF, "C2|Art"
            ' gives two parts: "SUCCESS" and the two course lines still joined.
            listOfCourses = Split(courseList, vbLf, 2)
            ' Unlike connect, this status check is case-sensitive. A status other than exactly
            ' SUCCESS, or a status with no following lines, returns an empty list.
            If (listOfCourses(0) = SUCCESS AndAlso listOfCourses.Length > 1) Then
                listOfCourses = Split(listOfCourses(1), vbLf)
                Dim course As SolvaLinCourse
                For Each courseLine As String In listOfCourses
                    ' Lines with fewer than two fields yield Nothing and are skipped, such as the
                    ' empty string left by a trailing line feed.
                    course = createCourseFromRosterData(courseLine)
                    If (Not course Is Nothing) Then
                        response.Add(course)
                    End If
                Next
            End If
            Return response
        End Function '/getCourses

        ''' <summary>
        ''' Get the participant list for specific LMSCourse.
        ''' </summary>
        ''' <param name="lmsInstitution">Institution.</param>
        ''' <param name="lmsCourse">Course.</param>
        ''' <returns>The participant list, or Nothing if the roster could not be read.</returns>
        Public Function getParticipantList(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse) As TPSessionLibrary.TPParticipantList Implements ILMSServiceAdapter.getParticipantList
            Me.host = lmsType.URL
            Dim authenticationBlock As String = getAuthenticationBlock(lmsType)
            Dim participantList As TPParticipantList = Nothing
            Dim courseStudentList As String
            Dim listOfStudents() As String
            Dim students As New List(Of ILMSStudent)
            ' Fetches the given course's roster by its Id. The reply has the same
            ' status-then-lines format as RosterList.
            courseStudentList = getRosterService().Roster(authenticationBlock, lmsCourse.Id)
            ' A null reply yields Nothing. A non-SUCCESS status still produces a participant list,
            ' built from an empty student list.
            If (courseStudentList Is Nothing) Then Return Nothing
            listOfStudents = Split(courseStudentList, vbLf, 2)
            If (listOfStudents(0) = SUCCESS AndAlso listOfStudents.Length > 1) Then
                listOfStudents = Split(listOfStudents(1), vbLf)
                Dim student As SolvaLinStudent
                For Each line As String In listOfStudents
                    ' Lines with fewer than four separator-delimited fields are dropped.
                    student = createStudentFromRosterData(line)
                    If Not student Is Nothing Then students.Add(student)
                Next
            End If
            participantList = rosterHelper.createParticipantList(students)
            Return participantList
        End Function

        ''' <summary>
        ''' The grade operations here, like the other methods below, throw an LMSException at once
        ''' without contacting the server.
        ''' </summary>
        Public Function getGradebookDescriptors(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution, ByVal course As ILMSCourse) As System.Collections.Generic.List(Of ILMSGradebookDescriptor) Implements ILMSServiceAdapter.getGradebookDescriptors
            Throw New LMSException("getGradebookDescriptors is not supported", LMSException.Type.LMSGeneral)
        End Function

        Public Function addGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As LMSGradebookDescriptor, ByVal overrideExisting As Boolean, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.addGrades
            Throw New LMSException("addGrades is not supported", LMSException.Type.LMSGeneral)
        End Function '/addGrades

        Public Function emailGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal reportInfo As ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.emailGrades
            Throw New LMSException("emailGrades is not supported in " & lmsType.Name, LMSException.Type.LMSGeneral)
        End Function '/emailGrades


        Public Function updateGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TurningPoint.TPSessionLibrary.TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.updateGrades
            Throw New LMSException("updateGrades is not supported", LMSException.Type.LMSGeneral)
        End Function '/updateGrades

        ''' <summary>
        ''' Throws regardless of its arguments.
        ''' </summary>
        Public Function convertToStudentList(ByVal participantList As TPSessionLibrary.TPParticipantList, ByVal ignoreNonResponders As Boolean) As System.Collections.Generic.List(Of ILMSStudent) Implements ILMSServiceAdapter.convertToStudentList
            Throw New LMSException("convertToMoodleStudenList is not supported", LMSException.Type.LMSGeneral)
        End Function
        '/convertToStudentList

        '##########################
        '#Private methods
        '##########################

        Private Function createStudentFromRosterData(ByVal studentData As String) As SolvaLinStudent
            If studentData Is Nothing Then
                Return Nothing
            End If
            ' Fields arrive as device id, first name, last name, student id. For example,
            ' "D1|Ann|Lee|S7" builds a student with Id S7 and DeviceId D1; fields after the fourth
            ' are ignored.
            Dim data() As String = Split(studentData, SEPARATOR)
            If data.Length < 4 Then Return Nothing
            Return New SolvaLinStudent(data(3), data(0), data(1), data(2))
        End Function
        Private Function createCourseFromRosterData(ByVal courseData As String) As SolvaLinCourse
            If courseData Is Nothing Then
                Return Nothing
            End If
            ' Only the first two fields are passed on, so "C1|Math|x" gives SolvaLinCourse("C1",
            ' "Math") and any further fields are ignored.
            Dim data() As String = Split(courseData, SEPARATOR)
            If data.Length < 2 Then Return Nothing
            Return New SolvaLinCourse(data(0), data(1))
        End Function

        ''' <summary>
        ''' Get Authentication Block for roster requests
        ''' </summary>
        ''' <remarks>Authentication block contains login and password</remarks>
        Private Function getAuthenticationBlock(ByVal lmsType As ILMSDescriptor) As String
            ' For user name u and password p, the block is "u|p".
            Return lmsType.UserName & SEPARATOR & lmsType.Password

        End Function '/getAuthenticationBlock

        ''' <summary>
        ''' Return the client used to communicate with the roster server
        ''' </summary>
        ''' <remarks>Creates a SOAP Client to call the roster web service.</remarks>
        Private Function getRosterService() As SolvaLinWS.Download
            ' Created once and cached; later calls only update the endpoint address.
            If rosterService Is Nothing Then
                ' create and configure the service client
                rosterService = New SolvaLinWS.Download
            End If

            Try
                ' The endpoint is rebuilt from host on every call, so the host stored by the most
                ' recent public method decides where the request goes. For example, host H becomes
                ' H followed by "/download.asmx".
                rosterService.Url = Me.host & "/download.asmx"
            Catch e As Exception
                Throw New LMSException(DISPLAYTEXT("LMSServices-UnableConnect"), LMSException.Type.LMSGeneral)
            End Try

            Return rosterService
        End Function

    End Class
    ''' <summary>
    ''' Plain holder for one roster entry built by createStudentFromRosterData; every property is
    ''' read-write with no validation.
    ''' </summary>
    Public Class SolvaLinStudent
        Implements ILMSStudent
        Private sId As String
        Private dId As String
        Private fName As String
        Private lName As String
        Private sScore As String
        ''' <summary>
        ''' Argument order is id, device id, first name, last name, which differs from the field
        ''' order of a roster line.
        ''' </summary>
        Public Sub New(ByVal newId As String, ByVal newDeviceId As String, ByVal newFirstName As String, ByVal newLastName As String)
            Me.sId = newId
            Me.dId = newDeviceId
            Me.fName = newFirstName
            Me.lName = newLastName
        End Sub
        Public Property FirstName() As String Implements ILMSStudent.FirstName
            Get
                Return Me.fName
            End Get
            Set(ByVal value As String)
                Me.fName = value
            End Set
        End Property
        Public Property LastName() As String Implements ILMSStudent.LastName
            Get
                Return Me.lName
            End Get
            Set(ByVal value As String)
                Me.lName = value
            End Set
        End Property
        Public Property DeviceId() As String Implements ILMSStudent.DeviceId
            Get
                Return Me.dId
            End Get
            Set(ByVal value As String)
                Me.dId = value
            End Set
        End Property
        Public Property Id() As String Implements ILMSStudent.Id
            Get
                Return Me.sId
            End Get
            Set(ByVal value As String)
                Me.sId = value
            End Set
        End Property
        ''' <summary>
        ''' Not set by the constructor, so it stays Nothing until it is assigned.
        ''' </summary>
        Public Property Score() As String Implements ILMSStudent.Score
            Get
                Return sScore
            End Get
            Set(ByVal value As String)
                sScore = value
            End Set
        End Property
    End Class

End Namespace
