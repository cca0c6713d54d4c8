Imports TurningPoint.TPSessionLibrary
Imports TurningPoint.LMS.API
Imports System.Xml
Imports TurningPoint.LMS.Services.PerformanceMatters
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Namespace TurningPoint.LMS.Services.PerformanceMatters

    ''' <summary>
    ''' Adapter behind ILMSServiceAdapter that talks to three remote web services (login, course
    ''' menus, tests) rooted at host. connect must run first: it stores the session code, user id,
    ''' district id and returned service URL that every later call reads. Each service reply is a
    ''' key/value struct read through getValue. Its XML payload under the "pmdoc" key is parsed by
    ''' getPMDoc and walked with XPath to build courses, tests, students or grade levels. addGrades
    ''' goes the other way, building an XML document with addValue and posting it as a string.
    ''' </summary>
    Public Class PMServiceAdapter
        Implements ILMSServiceAdapter

        ''' <summary>
        ''' Shared helper, used here to encrypt credentials and to turn the built student list into
        ''' a participant list.
        ''' </summary>
        Private pmHelper As New PMHelper

        ''' <summary>
        ''' Service proxies are created lazily by the getters at the end of the class, which also
        ''' reset their Url from host on every call.
        ''' </summary>
        Private loginService As TurningPoint.PMLoginWS.loginService
        Private gradeService As TurningPoint.PMGradeWS.testsService
        Private courseService As TurningPoint.PMCourseWS.menuSelectionsService
        ''' <summary>
        ''' Starts as the descriptor URL so the login call can be addressed. connect then replaces
        ''' it with the serviceURL returned at login. It is the base for every service URL, for the
        ''' DTD path in addGrades and for the certificate host check.
        ''' </summary>
        Private host As String
        ''' <summary>
        ''' Keys looked up in service reply maps by getValue; PM_DOC holds the XML payload and
        ''' PM_ERROR is read only by the name-existence check in addGrades.
        ''' </summary>
        Private Const PM_MESSAGE = "message"
        Private Const PM_RETURN_VALUE = "returnValue"
        Private Const PM_ERROR = "errorCode"
        Private Const PM_DOC = "pmdoc"
        ''' <summary>
        ''' Source code sent with the login request and written to user/sourceCode in every results
        ''' document.
        ''' </summary>
        Private Const PM_SOURCE = "Turning"

        ''' <summary>
        ''' Filled by connect from the login payload; session and userid are passed as the first two
        ''' arguments of every service call.
        ''' </summary>
        Private session As String
        Private userid As String
        Private districtId As String

        ''' <summary>
        ''' Copied from the descriptor in connect and read by ValidateAll when a certificate fails
        ''' validation.
        ''' </summary>
        Private allowInvalidSSL As Boolean
        ''' <summary>
        ''' Accepts any certificate with no policy errors; otherwise accepts only when invalid
        ''' certificates are allowed and the request is aimed at the service host. connect installs
        ''' this on ServicePointManager, so it is consulted for HTTPS requests made anywhere in the
        ''' process, not only by this adapter.
        ''' </summary>
        Private Function ValidateAll(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None OrElse (allowInvalidSSL AndAlso IsServiceRequest(sender))
        End Function

        ''' <summary>
        ''' True only when the sender is an HttpWebRequest and host parses as an absolute URI after
        ''' trimming. Host names are compared ignoring case, so a request to the same host in
        ''' different letter case matches while the port and path are ignored.
        ''' </summary>
        Private Function IsServiceRequest(ByVal sender As Object) As Boolean
            Dim request As System.Net.HttpWebRequest = TryCast(sender, System.Net.HttpWebRequest)
            Dim serviceUri As Uri = Nothing
            If request Is Nothing OrElse Me.host Is Nothing OrElse Not Uri.TryCreate(Me.host.Trim, UriKind.Absolute, serviceUri) Then Return False
            Return String.Equals(request.RequestUri.Host, serviceUri.Host, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Returns Nothing when the server answers; throws a general LMSException when IsAlive
        ''' reports the URL unreachable.
        ''' </summary>
        Public Function getLoginURL(ByVal lmsType As ILMSDescriptor) As String Implements ILMSServiceAdapter.getLoginURL
            If (LMS.Common.LMSUtil.IsAlive(lmsType.URL) = False) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Same reachability check as getLoginURL; no logout URL is produced.
        ''' </summary>
        Public Function getLogoutURL(ByVal lmsType As ILMSDescriptor) As String Implements ILMSServiceAdapter.getLogoutURL
            If (LMS.Common.LMSUtil.IsAlive(lmsType.URL) = False) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Logs in, then asks for the user's buildings and maps each building node to a
        ''' PMLMSInstitution holding id, name and type. A missing or zero return value raises the
        ''' service message as an institution-not-found error. A building node lacking one of the
        ''' three child elements makes InnerText throw on Nothing.
        ''' </summary>
        Public Function getInstitutions(ByVal lmsType As ILMSDescriptor) As System.Collections.Generic.List(Of ILMSInstitution) Implements ILMSServiceAdapter.getInstitutions
            Dim returnList As New List(Of ILMSInstitution)
            Dim buildingId As String
            Dim buildingName As String
            Dim buildingType As String
            Dim domDoc As XmlDocument
            Dim list As XmlNodeList
            Dim buildingInfo As XmlNode

            ' Or evaluates both operands, so a Nothing in either field stops the call before any
            ' network traffic.
            If (lmsType.UserName Is Nothing Or lmsType.Password Is Nothing) Then
                Throw New LMSException("Please enter your username and password before selecting a building.", LMSException.Type.LMSGeneral)
            End If

            ' Populates session and userid for GetBuildings. Its Boolean result is not checked,
            ' but a failed login still surfaces because connect throws when the login return value
            ' is missing or zero.
            Me.connect(lmsType, Nothing)
            Dim response As TurningPoint.PMCourseWS.StructMap = getCourseService.GetBuildings(Me.session, Me.userid, False)
            Dim returnValue = Me.getValue(response, PM_RETURN_VALUE)
            Dim message = Me.getValue(response, PM_MESSAGE)

            ' returnValue is a String compared to 0, so VB converts it to a number: "0" fails, "1"
            ' passes, and non-numeric text would raise an InvalidCastException.
            If (returnValue Is Nothing OrElse returnValue = 0) Then
                Throw New LMSException(message, LMSException.Type.LMSInstitutionNotFound)
            End If

            domDoc = Me.getPMDoc(response)

            list = domDoc.SelectNodes("/pmDoc/buildings/building")

            For Each buildingInfo In list
                buildingId = buildingInfo.SelectSingleNode("buildingId").InnerText
                buildingName = buildingInfo.SelectSingleNode("buildingName").InnerText
                buildingType = buildingInfo.SelectSingleNode("buildingType").InnerText

                returnList.Add(New PMLMSInstitution(buildingId, buildingName, buildingType))

            Next

            Return returnList
        End Function

        ''' <summary>
        ''' Logs in with the descriptor's credentials and caches session, user id, district id and
        ''' the service host for later calls. Returns False only when the payload's validLogin text
        ''' is exactly "false", and True otherwise. Any exception inside the Try, including the
        ''' LMSException thrown for a zero return value, is rewrapped as an LMSLoginError. That
        ''' error carries the localized message followed by the original text in parentheses.
        ''' </summary>
        Public Function connect(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As Boolean Implements ILMSServiceAdapter.connect

            ' Must be set before getLoginService, which builds the login URL from host.
            Me.host = lmsType.URL
            Dim username = lmsType.UserName
            Dim password = lmsType.Password
            ' Read later by ValidateAll, so it has to be set before the login request below.
            Me.allowInvalidSSL = lmsType.AllowInvalidSSL

            ' Replaces any callback already installed process-wide; each connect points it at this
            ' instance's ValidateAll.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateAll)

            Try
                Dim authentication = getLoginService.GetAuthentication(username, password, PM_SOURCE, False)
                Dim pmDoc As XmlDocument
                Dim returnValue = Me.getValue(authentication, PM_RETURN_VALUE)
                Dim message = Me.getValue(authentication, PM_MESSAGE)

                If (returnValue Is Nothing OrElse returnValue = 0) Then
                    Throw New LMSException(message, LMSException.Type.LMSLoginError)
                End If

                pmDoc = Me.getPMDoc(authentication)
                ' These three paths are absolute; the serviceURL and validLogin paths below are
                ' relative to the document node and select the same pmDoc child element.
                Me.session = pmDoc.SelectSingleNode("/pmDoc/sessionCode").InnerText ' session ID
                Me.userid = pmDoc.SelectSingleNode("/pmDoc/PMUserId").InnerText
                Me.districtId = pmDoc.SelectSingleNode("/pmDoc/PMDistrictId").InnerText
                ' From here on, every service getter builds its URL from this returned host rather
                ' than the descriptor URL.
                Me.host = pmDoc.SelectSingleNode("pmDoc/serviceURL").InnerText

                ' Clean the returned host
                If (Not (Me.host Is Nothing)) Then
                    ' Trimming keeps appended service paths such as "/ws/turning/tests.cfc" from
                    ' inheriting stray whitespace.
                    Me.host = host.Trim
                End If
                Dim validLogin = pmDoc.SelectSingleNode("pmDoc/validLogin").InnerText

                ' The comparison is case-sensitive, so "False" or "0" are treated as a valid
                ' login.
                If ((validLogin Is Nothing) OrElse (validLogin = "false")) Then
                    Return False
                End If

            Catch ex As Exception
                ' Localized prefix for the login failure, with the underlying exception text
                ' appended on a new line.
                Dim errorMessage As String = LMS.Common.Messages.getMessage("LMSServices-UnableLogin", Nothing, Nothing, Nothing) + vbCrLf + "(" + ex.Message + ")"
                Throw New LMSException(errorMessage, LMSException.Type.LMSLoginError)
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Lists the teacher's classes in one building, relying on session and userid from an
        ''' earlier connect. Each class node becomes a PMLMSCourse carrying id, name, building id
        ''' and student count as text. A missing or zero return value raises the service message as
        ''' a general LMSException.
        ''' </summary>
        Public Function getCourses(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution) As System.Collections.Generic.List(Of ILMSCourse) Implements ILMSServiceAdapter.getCourses
            Dim encryptUsername = pmHelper.encrypt(lmsType.UserName)
            Dim encryptPassword = pmHelper.encrypt(lmsType.Password)
            Dim classes As New List(Of ILMSCourse)
            Dim courseId As String
            Dim buildingId As String
            Dim ClassName As String
            Dim domDoc As XmlDocument
            Dim list As XmlNodeList
            Dim courseInfo As XmlNode

            Dim studentCount As String
            ' institution.Id is sent as the building id, and userid is passed twice, once as the
            ' caller and once as the teacher whose classes are listed.
            Dim myResponse = getCourseService().GetBuildingTeacherClasses(Me.session, Me.userid, institution.Id, Me.userid, False)
            Dim returnVal = Me.getValue(myResponse, PM_RETURN_VALUE)
            Dim message = Me.getValue(myResponse, PM_MESSAGE)

            If (returnVal Is Nothing OrElse returnVal = 0) Then
                Throw New LMSException(message, LMSException.Type.LMSGeneral)
            End If

            domDoc = Me.getPMDoc(myResponse)
            list = domDoc.SelectNodes("/pmDoc/classes/class")

            For Each courseInfo In list
                courseId = courseInfo.SelectSingleNode("classId").InnerText
                buildingId = courseInfo.SelectSingleNode("buildingId").InnerText
                ClassName = courseInfo.SelectSingleNode("className").InnerText

                studentCount = courseInfo.SelectSingleNode("studentCount").InnerText
                classes.Add(New PMLMSCourse(courseId, ClassName, buildingId, studentCount))
            Next

            Return classes
        End Function

        ''' <summary>
        ''' Always takes the unfiltered path because no grades or subject are passed, so tests are
        ''' listed by course id, or an empty list is returned when course is Nothing.
        ''' </summary>
        Public Function getGradebookDescriptors(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution, ByVal course As ILMSCourse) As List(Of ILMSGradebookDescriptor) Implements ILMSServiceAdapter.getGradebookDescriptors
            Return Me.getFilteredGradebookDescriptors(lmsType, institution, course)
        End Function

        ''' <summary>Returns test descriptors that either match the the given grades (gradeIds) and subject (subjectId)
        ''' or are assigned to the given course.  If gradeIds or subjectId are missing (null or empty) the filter
        ''' will not be applied and the function will return gradebook descriptors that match the given course.  
        ''' If all three parameters are set, the narrowed list of gradebook descriptors are returned.</summary>
        ''' <param name="lmsType">Class from which the basic login information can be extracted.</param>
        ''' <param name="institution">Class from which the information to communicate with the given institution can be extracted.</param>
        ''' <param name="course">Class from which the information about the given course can be extracted.</param>
        ''' <param name="gradeIds">Optional list of Performance Matters grade levels identifiers,  Filtering is enacted
        ''' if this list contains at least one grade level id AND if subjectId is also set.</param>
        ''' <param name="subjectId">Optional Performance Matters id describing the subject,  Filtering is enacted
        ''' if this parameter is set and if the gradeIds list contains at least one id.</param>
        ''' <returns>List of gradebook descriptors matching the given parameters.</returns>
        Public Function getFilteredGradebookDescriptors(ByVal lmsType As ILMSDescriptor, ByVal institution As ILMSInstitution, ByVal course As ILMSCourse, Optional ByVal gradeIds As List(Of String) = Nothing, Optional ByVal subjectId As String = Nothing) As List(Of ILMSGradebookDescriptor)
            ' Filtering needs at least one grade id and a non-Nothing subjectId. An empty
            ' subjectId string still counts as set. For example, gradeIds {"3","4"} with subjectId
            ' "12" filters, while an empty gradeIds list falls back to the course. When filtering,
            ' course is not used at all; the result comes only from GetSubjectGradeTests.
            Dim doFilter As Boolean = True
            ' determine whether filtering should be enacted.
            If (gradeIds Is Nothing OrElse gradeIds.Count < 1 OrElse subjectId Is Nothing) Then
                doFilter = False
                ' Without filters the course id is the only key, so a Nothing course yields an
                ' empty list and no service call.
                If (course Is Nothing) Then
                    Return New List(Of ILMSGradebookDescriptor)
                End If
            End If

            Dim encryptUsername = pmHelper.encrypt(lmsType.UserName)
            Dim encryptPassword = pmHelper.encrypt(lmsType.Password)
            Dim tests As New List(Of ILMSGradebookDescriptor)
            Dim testEventId As String
            Dim testId As String
            Dim testName As String

            Dim domDoc As XmlDocument
            Dim list As XmlNodeList
            Dim testInfo As XmlNode

            Dim testSubject As String

            Dim returnedMapped As Object = Nothing

            ' If neither the grades nor subject are contained by this call,
            ' generate the classic result list based on the course id.
            If (Not doFilter) Then
                returnedMapped = getCourseService().GetClassTests(Me.session, Me.userid, course.Id, False)
                ' Otherwise, generate a list based on the grades and subject.
            Else

                ' Joins the ids with commas. {"3","4"} builds "3,4," and the trim below leaves
                ' "3,4"; a single id "7" becomes "7". Concatenating onto Nothing behaves as an
                ' empty string in VB.
                Dim gradeIdModifiedList As String = Nothing
                For Each gradeId As String In gradeIds
                    gradeIdModifiedList &= gradeId & ","
                Next

                ' Trim the trailing character.
                If Not gradeIdModifiedList Is Nothing Then
                    gradeIdModifiedList = gradeIdModifiedList.Substring(0, gradeIdModifiedList.Length - 1)
                End If

                returnedMapped = getCourseService().GetSubjectGradeTests(Me.session, Me.userid, subjectId, gradeIdModifiedList, False)
            End If

            ' Both branches return the same reply shape, so one check covers either service call.
            Dim returnValue = Me.getValue(returnedMapped, PM_RETURN_VALUE)
            Dim message = Me.getValue(returnedMapped, PM_MESSAGE)

            If (returnValue Is Nothing OrElse returnValue = 0) Then
                Throw New LMSException(message, LMSException.Type.LMSGeneral)
            End If

            domDoc = Me.getPMDoc(returnedMapped)
            list = domDoc.SelectNodes("/pmDoc/tests/test")

            ' Each test node becomes a descriptor of test id, test event id, name and subject; a
            ' node missing any of these elements makes InnerText throw.
            For Each testInfo In list
                testId = testInfo.SelectSingleNode("testId").InnerText
                testEventId = testInfo.SelectSingleNode("testEventId").InnerText
                testName = testInfo.SelectSingleNode("testName").InnerText

                testSubject = testInfo.SelectSingleNode("testSubject").InnerText
                tests.Add(New PMLMSGradebookDescriptor(testId, testEventId, testName, testSubject, Nothing))
            Next

            Return tests
        End Function

        ''' <summary>
        ''' Downloads the class roster and converts it into a participant list. When at least one
        ''' student has a non-blank device_id, ids are kept as given and students without one keep
        ''' an empty id. When none has one, students are numbered 1, 2, 3 in roster order. A missing
        ''' or zero return value raises the service message.
        ''' </summary>
        Public Function getParticipantList(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse) As TurningPoint.TPSessionLibrary.TPParticipantList Implements ILMSServiceAdapter.getParticipantList
            Dim encryptUsername = pmHelper.encrypt(lmsType.UserName)
            Dim encryptPassword = pmHelper.encrypt(lmsType.Password)
            Dim users As New List(Of ILMSStudent)
            Dim firstName As String
            Dim lastName As String
            Dim studentId As String
            Dim studentSISId As String
            Dim deviceId As String

            Dim domDoc As XmlDocument
            Dim list As XmlNodeList
            Dim studentInfo As XmlNode
            Dim returndMap = getCourseService.GetClassStudents(Me.session, Me.userid, lmsCourse.Id, False)
            Dim returnValue = Me.getValue(returndMap, PM_RETURN_VALUE)
            Dim message = Me.getValue(returndMap, PM_MESSAGE)
            Dim assignNumeralDevice As Boolean

            If (returnValue Is Nothing OrElse returnValue = 0) Then
                Throw New LMSException(message, LMSException.Type.LMSGeneral)
            End If

            domDoc = Me.getPMDoc(returndMap)
            list = domDoc.SelectNodes("/pmDoc/students/student")

            deviceId = ""
            Dim cpt As Integer = 1
            assignNumeralDevice = False
            For Each studentInfo In list
                studentId = studentInfo.SelectSingleNode("PMStudentId").InnerText
                studentSISId = studentInfo.SelectSingleNode("SISStudentId").InnerText
                lastName = studentInfo.SelectSingleNode("lastName").InnerText
                firstName = studentInfo.SelectSingleNode("firstName").InnerText

                ' device_id is optional in the payload; a missing element is treated as an empty
                ' id rather than an error.
                If Not (studentInfo.SelectSingleNode("device_id") Is Nothing) Then
                    deviceId = studentInfo.SelectSingleNode("device_id").InnerText
                Else
                    deviceId = ""
                End If

                ' One non-blank id anywhere in the roster is enough to keep the service's device
                ' ids for every student.
                If Not (deviceId Is Nothing) AndAlso deviceId.Trim.Length > 0 Then
                    assignNumeralDevice = True
                End If

                users.Add(New PMLMSStudent(studentId, studentSISId, deviceId, firstName, lastName))
                cpt += 1
            Next

            ' assign numeral device
            If Not (assignNumeralDevice) Then
                ' Sequential numbering restarts at 1, so a roster of three students without device
                ' ids gets 1, 2 and 3 in the order they were listed.
                cpt = 1
                ' Every entry in users was created as a PMLMSStudent above, so the cast in this
                ' loop holds.
                For Each lmsStud As PMLMSStudent In users
                    lmsStud.DeviceId = cpt
                    cpt = cpt + 1
                Next
            End If

            Return pmHelper.createParticipantList(users)
        End Function

        ''' <summary>
        ''' Validates the session, builds the results XML with user, test, questions, students and
        ''' responses sections, then posts it with AddStudentTestResults. overrideExisting is not
        ''' consulted. The duplicate-name check runs only when the descriptor has no EntryID,
        ''' meaning a new test. Returns Nothing on success and throws the service message when the
        ''' post's return value is missing or zero.
        ''' </summary>
        Public Function addGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As LMSGradebookDescriptor, ByVal overrideExisting As Boolean, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.addGrades

            Dim encryptUsername = pmHelper.encrypt(lmsType.UserName)
            Dim encryptPassword = pmHelper.encrypt(lmsType.Password)

            ' ignore override for PM
            If (gradebookInfo.EntryID Is Nothing) Then

                ' test for preexisting test with same name
                Dim myResponse = getGradeService().GetTestExistance(Me.session, Me.userid, gradebookInfo.EntryName, False)
                ' This check reads the errorCode key instead of returnValue: an errorCode of "0"
                ' is taken as a name clash, and any other or missing code falls through to the
                ' testCount check.
                Dim returnVal = Me.getValue(myResponse, PM_ERROR)
                Dim message = Me.getValue(myResponse, PM_MESSAGE)

                If (returnVal IsNot Nothing AndAlso returnVal = 0) Then
                    Throw New LMSException("A test with that name already exists.", LMSException.Type.LMSGradebookError)
                End If

                Dim domDoc As XmlDocument = getPMDoc(myResponse)
                Dim testCount = domDoc.SelectSingleNode("/pmDoc/testCount")
                ' A testCount other than "0" after trimming means a test with this name exists.
                ' When the payload or the element is missing, SelectSingleNode returns Nothing and
                ' the check passes.
                If Not (testCount Is Nothing) AndAlso testCount.InnerText.trim <> "0" Then
                    Throw New LMSException("A test with that name already exists.", LMSException.Type.LMSGradebookError)
                End If
            End If

            ' Gotta have a valid session
            If (session.QuestionCount < 1) Then
                Throw New LMSException("Session does not contain any questions.", LMSException.Type.LMSGradebookError)
            End If

            ' Gotta have at least one participant
            If (session.ParticipantList.Count < 1) Then
                Throw New LMSException("Session does not contain any participants.", LMSException.Type.LMSGradebookError)
            End If

            ' Create XML document
            ' <pmDoc>
            Dim doc As New XmlDocument()
            ' Names the root pmDoc and points at the DTD under the current host. The pmDoc element
            ' itself is created by the first addValue call below.
            Dim rootnode = doc.CreateDocumentType("pmDoc", "SYSTEM", host + "/ws/turning/studentTestResults.dtd", Nothing)
            doc.AppendChild(rootnode)

            ' Save Grade info
            ' <user>
            '  <sourceCode>
            '  <userId>
            addValue(doc, "/pmDoc/user/sourceCode", PM_SOURCE)
            addValue(doc, "/pmDoc/user/PMDistrictId", Me.districtId)
            addValue(doc, "/pmDoc/user/userId", Me.userid)

            ' * Get the test ID, or create a new test
            '  <test>
            '  <testName>...
            '  <PMTestId>...
            If (TypeOf gradebookInfo Is PMLMSGradebookDescriptor) Then
                Dim pmGradebookDescriptor As PMLMSGradebookDescriptor = DirectCast(gradebookInfo, PMLMSGradebookDescriptor)
                addValue(doc, "/pmDoc/test/testName", pmGradebookDescriptor.EntryName)
                addValue(doc, "/pmDoc/test/PMTestId", pmGradebookDescriptor.EntryID)
            Else
                addValue(doc, "/pmDoc/test/testName", gradebookInfo.EntryName)
                addValue(doc, "/pmDoc/test/PMTestId", "")
            End If

            ' Find the test parameters
            '  <test>
            '   <questions>
            addValue(doc, "/pmDoc/test/questions", "")
            ' The element is created empty first so it can be fetched and individual question
            ' elements appended to it.
            Dim questions As XmlElement = doc.SelectSingleNode("/pmDoc/test/questions")

            ' * only save valid questions
            Dim questionCount = session.QuestionCount
            For i As Integer = 0 To questionCount - 1
                Dim question As TPQuestion = session.Questions(i)

                ' A question is sent only when its PMInvalid property exists and converts to
                ' False; questions with no such property are skipped like invalid ones.
                If (question("PMInvalid") IsNot Nothing) Then
                    If Not CBool(question("PMInvalid")) Then
                        '*** Save question info
                        '   <questions>
                        '   <question>
                        question.Order = i + 1
                        ' Created directly rather than through addValue because addValue would
                        ' reuse an existing question element instead of adding a sibling.
                        Dim question1 As XmlElement = doc.CreateElement("question")
                        questions.AppendChild(question1)

                        ' Temporary variables to store question data
                        Dim standards As SortedList(Of Guid, TPStandard) = question.Standards

                        '      <questionNumber>
                        '      <sectionNumber>
                        '      <pointsPossible>
                        addValue(question1, "questionNumber", CType((i + 1), String))

                        ' Every question is placed in section 1.
                        addValue(question1, "sectionNumber", "1")

                        addValue(question1, "pointsPossible", question.MaxPoints)

                        '      <standards>
                        '      <standard>
                        '        <standardType>
                        '        <standardCode>
                        '       <standardGUID>
                        '        <standardDescription>
                        Dim standard1 As XmlElement = doc.CreateElement("standards")

                        ' Only the first standard in the SortedList, ordered by its Guid key, is
                        ' sent. An empty standards element is still appended when the question has
                        ' none.
                        If Not (standards Is Nothing OrElse standards.Count = 0) Then
                            Dim standardElement As XmlElement
                            If (standards.Count > 0) Then
                                ' Just show the first standard if there is one
                                Dim singleStandard As TPStandard = standards.Values(0)
                                ' Split on the whole " - " delimiter. "MA.1 - Counting" gives code
                                ' "MA.1" and description "Counting". Text with no delimiter or
                                ' with two of them gives three or one parts, so both values stay
                                ' "N/A".
                                Dim splitStandard() = Split(singleStandard.Text, " - ")
                                Dim standardCode As String = "N/A"
                                Dim standardDesc As String = "N/A"
                                If (splitStandard.Length = 2) Then
                                    standardCode = splitStandard(0)
                                    standardDesc = splitStandard(1)
                                End If
                                standardElement = doc.CreateElement("standard")
                                addValue(standardElement, "standardType", "ACADBM")
                                addValue(standardElement, "standardCode", standardCode)
                                addValue(standardElement, "standardGUID", singleStandard.GUID.ToString)
                                addValue(standardElement, "standardDescription", standardDesc.Trim)
                            End If
                            standard1.AppendChild(standardElement)
                        End If
                        question1.AppendChild(standard1)


                        '   <answers>
                        '     <answer>
                        '       <answerNumber>
                        '       <correctValue>
                        Dim answer1 As XmlElement = doc.CreateElement("answers")
                        question1.AppendChild(answer1)
                        Dim answers = question.Answers

                        ' Only correct answers are listed, each with its 1-based position. With
                        ' four answers where the third is correct, a single answer with
                        ' answerNumber 3 and that answer's points is written.
                        Dim num As Integer = question.AnswerCount
                        For ansNum As Integer = 0 To num - 1

                            Dim singleAnswer As TPAnswer = answers(ansNum)

                            ' Save all correct answers
                            If singleAnswer.IsCorrect Then
                                Dim singleAnswer1 As XmlElement = doc.CreateElement("answer")
                                answer1.AppendChild(singleAnswer1)
                                addValue(singleAnswer1, "answerNumber", (CType((ansNum + 1), String)))
                                addValue(singleAnswer1, "correctValue", (CType(singleAnswer.Points, String)))
                            End If
                        Next
                    End If
                End If
            Next

            ' * Save students in response file
            ' <students>
            addValue(doc, "/pmDoc/students", "")
            ' students and responses are sibling sections; each student element has a matching
            ' group of response elements linked by the student code.
            Dim students As XmlElement = doc.SelectSingleNode("/pmDoc/students")

            ' <responses>
            '   <response>
            addValue(doc, "/pmDoc/responses", "")
            Dim responses As XmlElement = doc.SelectSingleNode("/pmDoc/responses")

            Dim pmStudent As XmlElement
            Dim pmresponse As XmlElement

            ' At this point we know that we have at least 1 question, so we can 
            ' make sure that we send the Student info only once.
            Dim participant As TPSessionLibrary.TPParticipant
            Dim participants = session.ParticipantList.Participants
            For Each participant In participants
                ' A participant is skipped when this SIS ID header is Nothing or empty; only
                ' participants with a code produce student and response elements.
                Dim studentCode As String = participant.Header("Performance Matters SIS ID")
                If Not (studentCode Is Nothing) Then
                    If studentCode = "" Then
                        ' Skip this participant if we did not find a PM SIS Id
                        Continue For
                    End If

                    ' With ignoreNonResponders set, participants with zero responses are left out
                    ' entirely. Otherwise they appear as students with no response elements.
                    If Not (ignoreNonResponders AndAlso participant.ResponseCount = 0) Then
                        ' If we get here we have a valid PM SIS ID and we either are not ignoring non-responder
                        ' or we are but this participant had at least 1 response.  
                        ' Write the header 
                        '   <student>
                        '     <PMStudentId>
                        '     <studentCode>
                        '     <firstName>
                        '     <lastName>
                        pmStudent = doc.CreateElement("student")
                        students.AppendChild(pmStudent)

                        ' Output the studen information here
                        addValue(pmStudent, "PMStudentId", participant.Header("Performance Matters ID"))
                        addValue(pmStudent, "studentCode", studentCode)
                        addValue(pmStudent, "firstName", participant.FirstName)
                        addValue(pmStudent, "lastName", participant.LastName)

                        ' * Save responses from each student
                        '   </students>
                        '   <responses>
                        '   <response>
                        '     <responseStudentCode>
                        '     <responseQuestionNumber>
                        '     <pointsEarned>
                        '     <responseValue>
                        '   </response>
                        Dim responses2 = participant.Responses
                        Dim avResponse As TPSessionLibrary.TPResponse
                        For Each avResponse In responses2
                            ' Only save valid responses
                            If (Not avResponse.Question("PMInvalid") Is Nothing) Then
                                If Not (CBool(avResponse.Question("PMInvalid"))) Then
                                    pmresponse = doc.CreateElement("response")
                                    responses.AppendChild(pmresponse)

                                    addValue(pmresponse, "responseStudentCode", studentCode)
                                    addValue(pmresponse, "responseQuestionNumber", avResponse.Question.Order)
                                    ' Points come from the first answer attached to the response;
                                    ' the raw response text goes in responseValue.
                                    addValue(pmresponse, "pointsEarned", avResponse.Answers(0).Points)
                                    addValue(pmresponse, "responseValue", avResponse.Response)
                                End If
                            End If

                        Next
                    End If
                End If
            Next

            ' InnerXml serializes the whole document, including the DOCTYPE, and the service
            ' receives it as one string.
            Dim myResponse1 = getGradeService.AddStudentTestResults(Me.session, Me.userid, doc.InnerXml, False)
            Dim returnedValue = getValue(myResponse1, PM_RETURN_VALUE)
            Dim message1 = getValue(myResponse1, PM_MESSAGE)

            If (returnedValue Is Nothing OrElse returnedValue = 0) Then
                Throw New LMSException(message1, LMSException.Type.LMSGeneral)
            End If
            Return Nothing
        End Function

        Public Function emailGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal reportInfo As ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.emailGrades
            ' Always throws a general LMSException naming the descriptor; no grades are sent.
            Throw New LMSException("Emailing of grades is not supported in " & lmsType.Name, LMSException.Type.LMSGeneral)
        End Function

        Public Function updateGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.updateGrades
            ' Forwards with overrideExisting True. Because addGrades ignores that flag, an update
            ' behaves like an add: the duplicate-name check is skipped only when the descriptor
            ' already has an EntryID.
            Return Me.addGrades(lmsType, lmsInstitution, lmsCourse, session, gradebookInfo, True, ignoreNonResponders)
        End Function

        ''' <summary>
        ''' Maps each participant to a PMLMSStudent using the two id headers, the formatted device
        ''' id and names. Score is set to the participant's calculated points as text. With
        ''' ignoreNonResponders set, participants without responses are omitted.
        ''' </summary>
        Public Function convertToStudentList(ByVal participantList As TPSessionLibrary.TPParticipantList, ByVal ignoreNonResponders As Boolean) As System.Collections.Generic.List(Of ILMSStudent) Implements ILMSServiceAdapter.convertToStudentList
            Dim LMSStudents As New List(Of ILMSStudent)
            Dim LMSStudent As PMLMSStudent
            For Each participant As TPParticipant In participantList.Participants
                If Not (ignoreNonResponders AndAlso participant.ResponseCount = 0) Then

                    ' convert the participant to a LMSStudent
                    Dim strDeviceID As String = participant.FormatedDeviceID
                    Dim strFirstName As String = participant.FirstName
                    Dim strLastName As String = participant.LastName
                    Dim sLMSid As String = participant.Header("Performance Matters ID")
                    Dim sLMSSISid As String = participant.Header("Performance Matters SIS ID")
                    'Create a new LMSStudent
                    LMSStudent = New PMLMSStudent(sLMSid, sLMSSISid, strDeviceID, strFirstName, strLastName)
                    LMSStudent.Score = CStr(participant.CalculatePoints)
                    LMSStudents.Add(LMSStudent)
                End If

            Next

            Return LMSStudents

        End Function

        ''' <summary>
        ''' Fetches the grade levels and returns them sorted ascending by gradeSequence through
        ''' Grade.CompareTo. For example, sequences 3, 1, 2 come back as 1, 2, 3. CInt throws on
        ''' non-numeric sequence text, and a missing or zero return value raises the service
        ''' message.
        ''' </summary>
        Public Function getGradeLevels() As List(Of Grade)
            Dim gradeList As New List(Of Grade)
            Dim id As String
            Dim moniker As String
            Dim index As String

            Dim domDoc As XmlDocument
            Dim list As XmlNodeList
            Dim responseNode As XmlNode
            Dim myResponse = getCourseService.GetGradeLevels(Me.session, Me.userid, False)
            Dim returnValue = Me.getValue(myResponse, PM_RETURN_VALUE)
            Dim message = Me.getValue(myResponse, PM_MESSAGE)

            If (returnValue Is Nothing OrElse returnValue = 0) Then
                Throw New LMSException(message, LMSException.Type.LMSGeneral)
            End If
            domDoc = Me.getPMDoc(myResponse)

            list = domDoc.SelectNodes("/pmDoc/grades/grade")
            For Each responseNode In list
                id = responseNode.SelectSingleNode("gradeLevelId").InnerText
                moniker = responseNode.SelectSingleNode("gradeMoniker").InnerText
                index = responseNode.SelectSingleNode("gradeSequence").InnerText
                Dim intOrdinalPosition As Integer = CInt(index)
                Dim newGradeLevel As New Grade(id, moniker)
                newGradeLevel.OrdinalPosition = intOrdinalPosition
                gradeList.Add(newGradeLevel)
            Next
            gradeList.Sort()

            Return gradeList
        End Function

        ''' <summary>
        ''' Returns a Hashtable from subject id to subject name; a repeated subjectId in the payload
        ''' makes Hashtable.Add throw an ArgumentException.
        ''' </summary>
        Public Function getSubjects() As Hashtable
            Dim subjectsList As New Hashtable
            Dim id As String
            Dim subject As String

            Dim domDoc As XmlDocument
            Dim list As XmlNodeList
            Dim responseNode As XmlNode
            Dim myResponse = getCourseService.GetCourseSubjects(Me.session, Me.userid, False)
            Dim returnValue = Me.getValue(myResponse, PM_RETURN_VALUE)
            Dim message = Me.getValue(myResponse, PM_MESSAGE)

            If (returnValue Is Nothing OrElse returnValue = 0) Then
                Throw New LMSException(message, LMSException.Type.LMSGeneral)
            End If
            domDoc = Me.getPMDoc(myResponse)

            list = domDoc.SelectNodes("/pmDoc/subjects/subject")
            For Each responseNode In list
                id = responseNode.SelectSingleNode("subjectId").InnerText
                subject = responseNode.SelectSingleNode("subjectName").InnerText
                subjectsList.Add(id, subject)
            Next

            Return subjectsList
        End Function

        ''' <summary>
        ''' The proxy is created once but its Url is rebuilt from host on every call, so a host
        ''' change made by connect applies to the next request.
        ''' </summary>
        Private Function getGradeService() As TurningPoint.PMGradeWS.testsService
            If (Me.gradeService Is Nothing) Then Me.gradeService = New TurningPoint.PMGradeWS.testsService

            Me.gradeService.Url = Me.host + "/ws/turning/tests.cfc"
            Return Me.gradeService
        End Function

        ''' <summary>
        ''' Same lazy creation and per-call Url rebuild as getGradeService, pointing at the menu
        ''' selections endpoint.
        ''' </summary>
        Private Function getCourseService() As TurningPoint.PMCourseWS.menuSelectionsService
            If (Me.courseService Is Nothing) Then Me.courseService = New TurningPoint.PMCourseWS.menuSelectionsService

            Me.courseService.Url = Me.host + "/ws/turning/menuSelections.cfc"
            Return Me.courseService
        End Function

        ''' <summary>
        ''' Same pattern for the login endpoint; before connect replaces host, this URL comes from
        ''' the descriptor.
        ''' </summary>
        Private Function getLoginService() As TurningPoint.PMLoginWS.loginService
            If (Me.loginService Is Nothing) Then Me.loginService = New TurningPoint.PMLoginWS.loginService

            Me.loginService.Url = Me.host + "/ws/turning/login.cfc"
            Return Me.loginService
        End Function

        ''' <summary>
        ''' Late-bound: calls item() on the reply to get an array of entries and returns the val of
        ''' the first entry whose key equals dataType. Returns Nothing when no key matches, which
        ''' callers treat as failure.
        ''' </summary>
        Private Function getValue(ByVal stuctMap As Object, ByVal dataType As Object) As String
            Dim myStruct As Object
            Dim mapOfStruts As Object() = stuctMap.item()

            For Each myStruct In mapOfStruts
                If (myStruct.key = dataType) Then
                    Return myStruct.val
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns an empty XmlDocument when the reply has no pmdoc entry. Callers then get empty
        ''' node lists and Nothing from SelectSingleNode. Setting XmlResolver to Nothing keeps
        ''' LoadXml from resolving external resources referenced by the payload.
        ''' </summary>
        Private Function getPMDoc(ByVal stuctMap As Object) As XmlDocument
            Dim pmDocString As String
            Dim domDoc As New XmlDocument
            domDoc.XmlResolver = Nothing

            pmDocString = Me.getValue(stuctMap, PM_DOC)
            If Not (pmDocString Is Nothing) Then
                domDoc.LoadXml(pmDocString)
            End If

            Return domDoc
        End Function

        ''' <summary>
        ''' Sets the text of an existing node found by key and throws if no node matches.
        ''' </summary>
        Private Sub setValue(ByRef parent As XmlNode, ByVal key As String, ByVal value As String)
            Dim domElement As XmlNode
            domElement = parent.SelectSingleNode(key)
            domElement.InnerText = value

        End Sub

        ''' <summary>
        ''' Walks key segment by segment, creating each missing child through the owner document,
        ''' then sets the final node's text. "/pmDoc/test/testName" on a document yields "",
        ''' "pmDoc", "test", "testName", with the empty leading segment skipped. Existing nodes are
        ''' reused, so a second call with the same path overwrites the text instead of adding a
        ''' sibling.
        ''' </summary>
        Private Sub addValue(ByRef parent As XmlNode, ByVal key As String, ByVal value As String)
            Dim domElement As XmlNode
            Dim profilenodes As Object = key.Split("/")
            Dim myNode As XmlNode = parent
            For Each str As Object In profilenodes
                If (str = "") Then
                    Continue For
                End If

                ' Looks only for a child of the current node matching this single segment, and
                ' takes the first one if several exist.
                domElement = myNode.SelectSingleNode(str)
                If (domElement Is Nothing) Then
                    ' An XmlDocument has no OwnerDocument, so elements for a document parent must
                    ' be created from the document itself.
                    If (TypeOf parent Is XmlDocument) Then
                        Dim doc As XmlDocument = CType(parent, XmlDocument)
                        domElement = doc.CreateElement(str)
                    Else
                        domElement = parent.OwnerDocument.CreateElement(str)
                    End If
                    myNode.AppendChild(domElement)
                End If
                myNode = domElement

            Next
            ' Re-selects the full key from the original parent; for a document the leading "/"
            ' makes it absolute, and for elements the relative path reaches the node just created
            ' or found.
            domElement = parent.SelectSingleNode(key)
            domElement.InnerText = value

        End Sub

        ''' <summary>
        ''' Grade level returned by getGradeLevels, holding id, display name and a sort position.
        ''' CompareTo orders by that position so List.Sort lists levels in sequence.
        ''' </summary>
        Public Class Grade
            Implements IComparable
            Public ReadOnly id As String
            Public ReadOnly name As String
            ''' <summary>
            ''' Holds the ordinal as a String; the property converts it to and from Integer.
            ''' </summary>
            Private index As String
            Public Sub New(ByVal id As String, ByVal name As String)
                Me.id = id
                Me.name = name
            End Sub
            Public Property OrdinalPosition() As Integer
                Get
                    Return index
                End Get
                Set(ByVal value As Integer)
                    index = value
                End Set
            End Property
            ''' <summary>
            ''' Compares the stored position numerically with the other grade's, so "10" sorts after
            ''' 9. A Nothing argument sorts first because this returns 1. Any non-Grade argument
            ''' fails the cast.
            ''' </summary>
            Public Overloads Function CompareTo(ByVal x As Object) As Integer Implements System.IComparable.CompareTo
                If Not (x Is Nothing) Then
                    Dim other As Grade = CType(x, Grade)
                    If (Me.index > other.OrdinalPosition()) Then
                        Return 1
                    ElseIf (Me.index < other.OrdinalPosition()) Then
                        Return -1
                    Else
                        Return 0
                    End If
                Else
                    Return 1
                End If
            End Function
            ''' <summary>
            ''' Returns the name, so a list control bound to grades shows grade names.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return name
            End Function
        End Class

        ''' <summary>
        ''' Same id, name and ordinal shape as Grade, without any ordering.
        ''' </summary>
        Public Class Subject
            Public ReadOnly id As String
            Public ReadOnly name As String
            Private index As String
            Public Sub New(ByVal id As String, ByVal name As String)
                Me.id = id
                Me.name = name
            End Sub
            Public Property OrdinalPosition() As Integer
                Get
                    Return index
                End Get
                Set(ByVal value As Integer)
                    index = value
                End Set
            End Property
            Public Overrides Function ToString() As String
                Return name
            End Function
        End Class

        ''' <summary>
        ''' Orders Nothing before any value and two Nothing values as equal; otherwise defers to
        ''' x.CompareTo(y) through late binding.
        ''' </summary>
        Private Class NumericComparer
            Implements IComparer
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                If (x Is Nothing) Then
                    If (y Is Nothing) Then
                        Return 0
                    Else
                        Return -1
                    End If
                End If
                If (y Is Nothing) Then Return 1
                Return x.CompareTo(y)
            End Function
        End Class

    End Class


End Namespace
