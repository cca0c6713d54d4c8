Imports System.Xml
Imports System.Net

Namespace TurningPoint.LMS.Services.Blackboard
    ''' <summary>
    ''' Adapts the generic LMS service interface to a Blackboard web service. Each server call first
    ''' records the descriptor's URL in host, then gets the proxy through getBlackboardService and
    ''' exchanges XML strings rooted at TurningPoint_BB. Gradebook lookup and update are refused.
    ''' Grade export and emailed reports both go through the same exportGrades call.
    ''' </summary>
    Public Class BlackboardServiceAdapter
        Implements TurningPoint.LMS.Services.ILMSServiceAdapter

        ''' <summary>
        ''' Created on first use by getBlackboardService and reused afterwards. Its Url is rewritten
        ''' from host on every access, so host must be set before any service call.
        ''' </summary>
        Private bbService As BlackboardWebService
        Private reportHelper As New TurningPoint.LMS.Common.ReportHelper
        Private bbHelper As New BlackboardHelper
        ''' <summary>
        ''' Server URL from the most recent descriptor. Each public method that contacts the server
        ''' overwrites it first, and ValidateAll reads it during TLS handshakes to match the request
        ''' target.
        ''' </summary>
        Private host As String = ""

        ''' <summary>
        ''' Value the server sends in Device_Id for a user with no device; getParticipantList
        ''' replaces it with EMPTY.
        ''' </summary>
        Private Const N_A As String = "N/A"
        Private Const EMPTY As String = ""
        ''' <summary>
        ''' Copied from the descriptor in connect and getInstitutions just before the certificate
        ''' callback is installed. ValidateAll reads it on each handshake, so the most recent copy
        ''' wins.
        ''' </summary>
        Private allowInvalidSSL As Boolean

        ''' <summary>
        ''' Returns Nothing once the server answers, so callers get no login URL. An unreachable
        ''' server raises LMSException instead.
        ''' </summary>
        Public Function getLoginURL(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor) As String Implements TurningPoint.LMS.Services.ILMSServiceAdapter.getLoginURL
            If Not LMS.Common.LMSUtil.IsAlive(lmsType.URL) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Same reachability check as getLoginURL; returns Nothing on success.
        ''' </summary>
        Public Function getLogoutURL(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor) As String Implements TurningPoint.LMS.Services.ILMSServiceAdapter.getLogoutURL
            If Not LMS.Common.LMSUtil.IsAlive(lmsType.URL) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Fetches the roster for one course as XML and turns each user into a BbLMSStudent. Users
        ''' whose BB_Course role is INSTRUCTOR or TEACHING_ASSISTANT are dropped, and the remaining
        ''' students are passed to bbHelper to build the session participant list.
        ''' </summary>
        Public Function getParticipantList(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal institution As TurningPoint.LMS.API.ILMSInstitution, ByVal course As TurningPoint.LMS.API.ILMSCourse) As TurningPoint.TPSessionLibrary.TPParticipantList Implements TurningPoint.LMS.Services.ILMSServiceAdapter.getParticipantList
            host = lmsType.URL


            Dim studentList As New List(Of API.ILMSStudent)


            'try to retrieve the user list
            Dim courseList(0) As String
            ' The service takes an array of courses; a single element holding the course name, not
            ' its Id, is sent.
            courseList(0) = course.Name
            Dim userList As String


            Try
                ' Any failure here, such as a connection error or a server fault, is rethrown as
                ' an LMSException with the import message, keeping the original as the inner
                ' exception.
                userList = getBlackboardService.importParticipantList(host, institution.Id, lmsType.UserName, courseList)
            Catch e As Exception
                Throw New LMSException(TurningPoint.LMS.Common.Messages.getMessage("LMSServices-UnableToImport"), _
                    e, LMSException.Type.LMSGeneral)
            End Try

            Dim doc As XmlDocument = New XmlDocument()
            ' LoadXml sits outside the Try, so a reply that is not well-formed surfaces as an
            ' XmlException rather than an LMSException.
            doc.LoadXml(userList)


            Dim user As XmlElement
            Dim firstName, lastName, deviceId, bbUserId As String

            Dim section As XmlNode

            ' Each BB_User is expected to have First_Name, Last_Name, Device_Id and BB_User_Id
            ' children. If one is missing, SelectSingleNode returns Nothing and reading InnerText
            ' throws.
            Dim userNodes As XmlNodeList = doc.SelectNodes("/TurningPoint_BB/BB_Users/BB_User")
            For Each user In userNodes
                firstName = user.SelectSingleNode("First_Name").InnerText
                lastName = user.SelectSingleNode("Last_Name").InnerText
                deviceId = user.SelectSingleNode("Device_Id").InnerText
                bbUserId = user.SelectSingleNode("BB_User_Id").InnerText
                ' Example: a Device_Id of "N/A" becomes "", so the student carries no device
                ' association.
                If deviceId = N_A Then deviceId = EMPTY
                Dim bbStudent As New BbLMSStudent(bbUserId, deviceId, firstName, lastName)
                section = user.SelectSingleNode("BB_Course")
                ' Role is copied only when the user has a BB_Course child carrying a role
                ' attribute; otherwise it keeps whatever value BbLMSStudent starts with.
                If Not section Is Nothing AndAlso section.Attributes.GetNamedItem("role") IsNot Nothing Then
                    bbStudent.Role = section.Attributes("role").Value
                End If
                'only add students to the list, not instructors or TAs
                If bbStudent.Role <> "INSTRUCTOR" AndAlso bbStudent.Role <> "TEACHING_ASSISTANT" Then
                    ' This role test is an exact, case-sensitive match, whereas getCourses
                    ' upper-cases roles before comparing. A lowercase "instructor" would therefore
                    ' be kept here as a student.
                    studentList.Add(bbStudent)
                End If

            Next
            ' bbHelper turns the filtered students into the TPParticipantList returned to the
            ' caller.
            Return bbHelper.createParticipantList(studentList)
        End Function

        ''' <summary>
        ''' Always throws for this adapter, naming the LMS in the message.
        ''' </summary>
        Public Function getGradebookDescriptors(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, _
            ByVal institution As TurningPoint.LMS.API.ILMSInstitution, _
            ByVal course As TurningPoint.LMS.API.ILMSCourse) As System.Collections.Generic.List(Of TurningPoint.LMS.API.ILMSGradebookDescriptor) Implements TurningPoint.LMS.Services.ILMSServiceAdapter.getGradebookDescriptors

            Throw New LMSException("getGradebookDescriptors is not supported in " + lmsType.Name, LMSException.Type.LMSGeneral)
        End Function

        ''' <summary>
        ''' Always throws; grade changes for this LMS go through addGrades instead.
        ''' </summary>
        Public Function updateGrades(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal lmsInstitution As TurningPoint.LMS.API.ILMSInstitution, ByVal lmsCourse As TurningPoint.LMS.API.ILMSCourse, ByVal session As TurningPoint.TPSessionLibrary.TPSession, ByVal gradebookInfo As TurningPoint.LMS.API.ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements TurningPoint.LMS.Services.ILMSServiceAdapter.updateGrades
            Throw New LMSException("updateGrades is not supported in " + lmsType.Name, LMSException.Type.LMSGeneral)
        End Function

        ''' <summary>
        ''' Builds one TurningPoint_BB document holding a BB_User entry per student, with score,
        ''' column header and maximum value, and sends it through exportGrades. A reply containing
        ''' exactly one BB_Error element becomes an LMSGradebookError. Returns Nothing on success.
        ''' </summary>
        Public Function addGrades(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal lmsInstitution As TurningPoint.LMS.API.ILMSInstitution, ByVal lmsCourse As TurningPoint.LMS.API.ILMSCourse, ByVal session As TurningPoint.TPSessionLibrary.TPSession, ByVal gradebookInfo As LMSGradebookDescriptor, ByVal overrideExisting As Boolean, ByVal ignoreNonResponders As Boolean) As Object Implements TurningPoint.LMS.Services.ILMSServiceAdapter.addGrades
            host = lmsType.URL



            'added for b.bb; maybe change values eventually
            Dim result As Object = ""

            Dim override As Boolean = False

            'call service to retrieve grade info
            'process
            Dim entryPoints As String = gradebookInfo.MaximumValue
            ' MaximumValue and EntryName are repeated in every user entry, as Max_Value and
            ' Gradebook_Header.
            Dim columnName As String = gradebookInfo.EntryName
            'call service to add grades

            Dim grLine As String = "<TurningPoint_BB>" + vbCrLf + "<BB_Server>" + escapeXml(host) + "</BB_Server>" + vbCrLf + _
            "<BB_Institution>" + escapeXml(lmsInstitution.Name) + "</BB_Institution>" + vbCrLf + _
            "<BB_Course batch_uid=""" + escapeXml(lmsCourse.Id) + """>" + escapeXml(lmsCourse.Name) + "</BB_Course>" + vbCrLf + _
            "<BB_Users>" + vbCrLf
            ' convertToStudentList throws if the list lacks the "Blackboard User ID" column. It
            ' also drops non-responders when ignoreNonResponders is True, so the check inside the
            ' loop repeats that filter.
            Dim studentList As List(Of Api.ILMSStudent) = convertToStudentList(session.ParticipantList, ignoreNonResponders)

            Dim deviceId As String
            Dim student As BbLMSStudent
            Dim participant As TPSessionLibrary.TPParticipant
            For Each student In studentList

                ' A student with no device is preset to "0"; the session lookup below then sets
                ' the score again.
                If student.DeviceId Is Nothing Then
                    student.Score = "0"
                End If
                participant = session.ParticipantList.Participants(student.DeviceId)

                ' A participant found in the session scores CalculatePoints; one that is not found
                ' scores "0".
                If participant Is Nothing Then
                    student.Score = "0"
                Else
                    student.Score = participant.CalculatePoints
                End If

                ' When ignoreNonResponders is False, every student gets an entry, whatever their
                ' response count.
                If ignoreNonResponders = False OrElse participant.ResponseCount <> 0 Then
                    grLine = grLine + "<BB_User>" + vbCrLf + _
                "<BB_User_Id>" + escapeXml(student.Id) + "</BB_User_Id>" + vbCrLf

                    ' A score of "-" is sent as an empty Score element. Any other score is written
                    ' as-is without escaping, for example 7.5 becomes <Score>7.5</Score>.
                    If student.Score = "-" Then
                        grLine = grLine + "<Score></Score>" + vbCrLf
                    Else
                        grLine = grLine + "<Score>" + student.Score + "</Score>" + vbCrLf
                    End If

                    grLine = grLine + "<Gradebook_Header>" + escapeXml(columnName) + "</Gradebook_Header>" + vbCrLf
                    grLine = grLine + "<Max_Value>" + escapeXml(entryPoints) + "</Max_Value>" + vbCrLf

                    ' Grade entries carry an empty Email block. emailGrades fills this same block
                    ' and leaves out Score, so both requests share one document layout.
                    grLine = grLine + "<Email>" + vbCrLf + _
                            "<Subject></Subject>" + vbCrLf + _
                            "<From></From>" + vbCrLf + _
                            "<Content></Content>" + vbCrLf + _
                            "</Email>" + vbCrLf
                    grLine = grLine + "</BB_User>" + vbCrLf
                End If

            Next
            grLine = grLine + "</BB_Users>" + vbCrLf + "</TurningPoint_BB>"

            Dim addGradesResult As String
            Try
                ' Transport or service failures are wrapped as LMSGradebookError with the original
                ' as the inner exception.
                addGradesResult = getBlackboardService.exportGrades(grLine)
            Catch e As Exception
                Throw New LMSException(TurningPoint.LMS.Common.Messages.getMessage("LMSServices-UnableExportGrades"), _
                                            e, LMSException.Type.LMSGradebookError)
            End Try

            Dim factory As XmlDocument = New XmlDocument()
            factory.LoadXml(addGradesResult)
            ' The reply counts as a failure only when it holds exactly one BB_Error element; that
            ' element's text becomes the exception message.
            If factory.GetElementsByTagName("BB_Error").Count = 1 Then
                Dim message As String = factory.GetElementsByTagName("BB_Error").Item(0).InnerText
                Throw New LMSException(message, LMSException.Type.LMSGradebookError)
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Sends each student a generated grade report as an Email element through the same
        ''' exportGrades endpoint used by addGrades. Failures, and a single BB_Error in the reply,
        ''' become LMSEmailError. Returns Nothing on success.
        ''' </summary>
        Public Function emailGrades(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal lmsInstitution As TurningPoint.LMS.API.ILMSInstitution, ByVal lmsCourse As TurningPoint.LMS.API.ILMSCourse, ByVal session As TurningPoint.TPSessionLibrary.TPSession, ByVal reportInfo As TurningPoint.LMS.API.ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements TurningPoint.LMS.Services.ILMSServiceAdapter.emailGrades
            host = lmsType.URL
            Dim result As Object = ""

            'get user grades
            'format add grades string and submit
            Dim emailfrom As String = reportInfo.EmailFrom()
            Dim ptsN As String = "1"
            ' Captured once, so every subject line shows the same date, formatted by the current
            ' culture's short date pattern.
            Dim dateN As Date = Now()
            ' Replaced with the participant's report before any use.
            Dim quizContent As String = "test"
            Dim emailHeader As String = reportInfo.EmailHeader
            Dim emailFooter As String = reportInfo.EmailFooter
            ' Same escaped header as addGrades: server, institution name, course Id as the
            ' batch_uid attribute, and course name.
            Dim grLine As String = "<TurningPoint_BB>" + vbCrLf + "<BB_Server>" + escapeXml(host) + "</BB_Server>" + vbCrLf + _
            "<BB_Institution>" + escapeXml(lmsInstitution.Name) + "</BB_Institution>" + vbCrLf + _
            "<BB_Course batch_uid=""" + escapeXml(lmsCourse.Id) + """>" + escapeXml(lmsCourse.Name) + "</BB_Course>" + vbCrLf + _
            "<BB_Users>" + vbCrLf
            Dim studentList As List(Of Api.ILMSStudent) = convertToStudentList(session.ParticipantList, ignoreNonResponders)

            Dim bbStudent As BbLMSStudent
            Dim part As TPSessionLibrary.TPParticipant
            For Each bbStudent In studentList
                ' Unlike addGrades, which scores such students "0", a student with no device or
                ' not found in the session is skipped entirely and receives no email.
                If bbStudent.DeviceId Is Nothing Then
                    Continue For
                End If
                part = session.ParticipantList.Participants(bbStudent.DeviceId)
                If part Is Nothing Then
                    Continue For
                End If

                If ignoreNonResponders = False OrElse part.ResponseCount <> 0 Then
                    ' reportHelper builds the plain-text report for this participant from the
                    ' whole session.
                    quizContent = reportHelper.createGradeReport(part, session)

                    grLine = grLine + "<BB_User>" + vbCrLf + _
                    "<BB_User_Id>" + escapeXml(bbStudent.Id) + "</BB_User_Id>" + vbCrLf

                    ' The subject starts with result, which is "" here, giving " Report for First
                    ' Last in Course for <short date>". Content is the header, a blank line, the
                    ' report and the footer, each escaped separately.
                    grLine = grLine + "<Email>" + vbCrLf + _
                            "<Subject>" + result + " Report for " + escapeXml(bbStudent.FirstName) + " " + escapeXml(bbStudent.LastName) + " in " + escapeXml(lmsCourse.Name) + " for " + escapeXml(dateN.ToShortDateString) + "</Subject>" + vbCrLf + _
                            "<From>" + escapeXml(emailfrom) + "</From>" + vbCrLf + _
                            "<Content>" + escapeXml(emailHeader) + vbCrLf + vbCrLf + escapeXml(quizContent) + vbCrLf + escapeXml(emailFooter) + "</Content>" + vbCrLf + _
                            "</Email>" + vbCrLf
                    grLine = grLine + "</BB_User>" + vbCrLf
                End If
            Next
            grLine = grLine + "</BB_Users>" + vbCrLf + "</TurningPoint_BB>"

            Dim emailGradesResult As String
            Try
                ' The email document goes to exportGrades, the same service call used for grade
                ' upload.
                emailGradesResult = getBlackboardService.exportGrades(grLine)
            Catch e As Exception
                Throw New LMSException(TurningPoint.LMS.Common.Messages.getMessage("LMSServices-UnableEmailGrades"), _
                                            e, LMSException.Type.LMSEmailError)
            End Try

            Dim factory As XmlDocument = New XmlDocument()
            factory.LoadXml(emailGradesResult)
            ' Same exactly-one BB_Error rule as addGrades, reported as LMSEmailError.
            If factory.GetElementsByTagName("BB_Error").Count = 1 Then
                Dim message As String = factory.GetElementsByTagName("BB_Error").Item(0).InnerText
                Throw New LMSException(message, LMSException.Type.LMSEmailError)
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Installs the certificate callback, then fetches the institution list. Each Institution
        ''' element's text is used as both Id and Name, so the Id later sent by getCourses,
        ''' getParticipantList and connect is that text.
        ''' </summary>
        Public Function getInstitutions(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor) As System.Collections.Generic.List(Of TurningPoint.LMS.API.ILMSInstitution) Implements TurningPoint.LMS.Services.ILMSServiceAdapter.getInstitutions
            Dim institutionList As New List(Of API.ILMSInstitution)
            host = lmsType.URL

            Dim returnXML As [String] = ""
            Dim factory As XmlDocument = New XmlDocument()
            Try
                allowInvalidSSL = lmsType.AllowInvalidSSL
                ' ServicePointManager holds one callback for the whole process, so this affects
                ' every HTTPS request made afterwards. ValidateAll limits the relaxed check to
                ' requests aimed at host.
                System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateAll)

                returnXML = getBlackboardService.getInstitutionsList(host)
                factory.LoadXml(returnXML)

                Dim listNodes As XmlNodeList = factory.SelectNodes("/TurningPoint_BB/BB_Institutions/Institution")

                Dim node As XmlElement
                For Each node In listNodes
                    Dim name As String = node.InnerText
                    ' Example: <Institution>Main</Institution> becomes an institution whose Id and
                    ' Name are both "Main".
                    institutionList.Add(New BbLMSInstitution(name, name))
                Next

            Catch ex As System.Net.WebException
                ' A WebException is reported with the connection message; any other failure falls
                ' through to the next handler.
                Throw New LMSException(TurningPoint.LMS.Common.Messages.getMessage("LMSServices-UnableConnect"), _
                                       ex, LMSException.Type.LMSGeneral)
            Catch ex As Exception
                Dim message As String = TurningPoint.LMS.Common.Messages.getMessage("LMSServices-UnableGetInst")
                ' The server's error text is checked for two known phrases so a more specific
                ' message can be shown; otherwise the generic institutions message is used.
                If ex.Message.Contains("Property file could not be loaded") Then
                    message = TurningPoint.LMS.Common.Messages.getMessage("LMSServices-BBPropertiesNotSet")
                ElseIf ex.Message.Contains("loader constraints violated when linking") Then
                    message = TurningPoint.LMS.Common.Messages.getMessage("LMSServices-BBLoaderConstraints")
                End If

                Throw New LMSException(message, ex, LMSException.Type.LMSGeneral)
            End Try

            Return institutionList
        End Function

        ''' <summary>
        ''' Lists only the courses where the user's role is INSTRUCTOR or TEACHING_ASSISTANT, in any
        ''' letter case. Errors are shown in a message box rather than thrown, so the caller
        ''' receives whatever courses were collected before the failure, possibly none.
        ''' </summary>
        Public Function getCourses(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal institution As TurningPoint.LMS.API.ILMSInstitution) As System.Collections.Generic.List(Of TurningPoint.LMS.API.ILMSCourse) Implements TurningPoint.LMS.Services.ILMSServiceAdapter.getCourses
            host = lmsType.URL
            Dim courseList As New List(Of API.ILMSCourse)
            Dim returnXML As [String] = ""
            Dim factory As XmlDocument = New XmlDocument()

            Try

                returnXML = getBlackboardService.getCourseList(host, institution.Id, lmsType.UserName)
                factory.LoadXml(returnXML)

                Dim listNodes As XmlNodeList = factory.SelectNodes("/TurningPoint_BB/BB_Courses/Course")

                Dim node As XmlElement
                For Each node In listNodes
                    ' GetAttribute returns "" when batch_uid is absent, so such a course gets an
                    ' empty Id.
                    Dim courseId As String = node.GetAttribute("batch_uid")

                    Dim courseName As String = node.InnerText
                    'dont add any student only courses
                    If node.HasAttribute("role") AndAlso (UCase(node.GetAttribute("role")) = "INSTRUCTOR" Or UCase(node.GetAttribute("role")) = "TEACHING_ASSISTANT") Then

                        ' Example: role="instructor" upper-cases to INSTRUCTOR and is kept;
                        ' role="STUDENT" or a missing role is skipped.
                        courseList.Add(New BbLMSCourse(courseId, courseName))

                    End If

                Next

            Catch ex As System.Net.WebException
                ' The error is not rethrown, so execution continues to the Return.
                MsgBox(TurningPoint.LMS.Common.Messages.getMessage("LMSServices-UnableConnect"), MsgBoxStyle.Critical, "TurningPoint")
            Catch ex As Exception
                MsgBox(TurningPoint.LMS.Common.Messages.getMessage("LMSServices-UnableGetCourses"), MsgBoxStyle.Critical, "TurningPoint")
            End Try

            Return courseList
        End Function


        ''' <summary>
        ''' Installs the certificate callback and sets proxy credentials for domain-style or "@"
        ''' user names. It then asks the service to validate the user. Returns True only for a
        ''' ValidUser element whose text is exactly "true".
        ''' </summary>
        Public Function connect(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal institution As TurningPoint.LMS.API.ILMSInstitution) As Boolean Implements TurningPoint.LMS.Services.ILMSServiceAdapter.connect
            Dim unencodedInfo As String
            host = lmsType.URL
            Dim userName = lmsType.UserName
            Dim password = lmsType.Password

            'set ssl cert validation 
            allowInvalidSSL = lmsType.AllowInvalidSSL
            ' Must happen before the first HTTPS request made through the proxy.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateAll)

            Dim windowsLogin As Boolean = False

            'get credentials if necessary

            If userName.Contains("\") Then
                ' Example: "DOMAIN\name" gives NetworkCredential("name", password, "DOMAIN"), and
                ' only "name" is passed to validateUser below.
                getBlackboardService.Credentials = New NetworkCredential(userName.Substring(userName.IndexOf("\") + 1), password, userName.Substring(0, userName.IndexOf("\")))
                userName = userName.Substring(userName.IndexOf("\") + 1)
                windowsLogin = True
            Else
                If userName.Contains("@") Then
                    'get credentials if necessary
                    getBlackboardService.Credentials = New NetworkCredential(userName, password)
                    ' For a name containing "@", the full name is used both for the credential and
                    ' for validateUser.
                    windowsLogin = True
                End If
            End If

            'return false depending on valid user response


            unencodedInfo = Nothing

            Try
                ' The credentials are stored on the shared proxy, so later calls through
                ' getBlackboardService keep using them.
                unencodedInfo = getBlackboardService.validateUser(host, institution.Id, userName, password)

            Catch e As Exception
                ' Uses the same two-phrase mapping as getInstitutions, but the resulting exception
                ' type is LMSLoginError.
                Dim errormsg As String = TurningPoint.LMS.Common.Messages.getMessage("LMSServices-UnableLogin")

                If e.Message.Contains("Property file could not be loaded") Then
                    errormsg = TurningPoint.LMS.Common.Messages.getMessage("LMSServices-BBPropertiesNotSet")
                ElseIf e.Message.Contains("loader constraints violated when linking") Then
                    errormsg = TurningPoint.LMS.Common.Messages.getMessage("LMSServices-BBLoaderConstraints")
                End If

                Throw New LMSException(errormsg, e, LMSException.Type.LMSLoginError)
            End Try

            ' A Nothing reply is treated as a failed login, not an error.
            If unencodedInfo Is Nothing Then
                Return False
            End If

            Dim doc As XmlDocument = New XmlDocument()
            doc.LoadXml(unencodedInfo)
            ' A reply without a ValidUser element returns False.
            Dim valid As XmlElement = doc.SelectSingleNode("/TurningPoint_BB/ValidUser")

            If valid Is Nothing Then
                Return False
            End If

            ' The match is case-sensitive; "True" or "TRUE" falls into the Else branch.
            If valid.InnerText = "true" Then
                Return True
            Else
                'check if REST api call returns 1.2 or earlier
                Dim top_bb As XmlElement = doc.GetElementsByTagName("TurningPoint_BB").Item(0)
                ' The version attribute string is compared numerically with 2.0. Example: version
                ' "2.1" raises LMSRequiresSSOLogin, while "1.2" or a missing attribute returns
                ' False.
                If (Not top_bb.Attributes("version") Is Nothing AndAlso top_bb.Attributes("version").Value >= 2.0) Then
                    Throw New LMSException(LMSException.Type.LMSRequiresSSOLogin)
                Else
                    Return False
                End If
            End If

        End Function

        ''' <summary>
        ''' Turns a session participant list into BbLMSStudent objects. The list must have a
        ''' "Blackboard User ID" column, otherwise an LMSException with a localized "not an LMS
        ''' list" text is thrown. With ignoreNonResponders True, participants with zero responses
        ''' are left out.
        ''' </summary>
        Public Function convertToStudentList(ByVal participantList As TPSessionLibrary.TPParticipantList, ByVal ignoreNonResponders As Boolean) As List(Of API.ILMSStudent) Implements TurningPoint.LMS.Services.ILMSServiceAdapter.convertToStudentList
            Dim lines As New List(Of API.ILMSStudent)
            If Not participantList.HeaderExists("Blackboard User ID") Then
                Throw New LMSException(TurningPoint.LMSForm.TPLMSLanguage.DISPLAYTEXT("LMSGUI-NotLMSList", "Blackboard"), LMSException.Type.LMSGeneral)
            End If


            Dim bbUserId As String
            Dim fname As String
            Dim lname As String
            Dim deviceId As String

            For Each participant As TPSessionLibrary.TPParticipant In participantList.Participants

                If ignoreNonResponders = False OrElse participant.ResponseCount <> 0 Then
                    fname = participant.FirstName
                    lname = participant.LastName
                    deviceId = participant.DeviceID
                    bbUserId = participant.Header("Blackboard User ID")
                    Dim bbStudent As New BbLMSStudent(bbUserId, deviceId, fname, lname)

                    ' Role comes from the "Course Role" column and Score from CalculatePoints, so
                    ' both are filled before addGrades replaces Score.
                    bbStudent.Role = participant.Header("Course Role")
                    bbStudent.Score = participant.CalculatePoints
                    lines.Add(bbStudent)
                End If
            Next
            Return lines

        End Function



        'called by SSL validator to allow self-signed SSL certificates
        Private Function ValidateAll(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            ' Accepts a certificate with no policy errors. Otherwise it accepts only when
            ' allowInvalidSSL is set and LMSUtil.IsRequestTo reports that the sender targets the
            ' current host. Both fields are read at handshake time, not when the callback was
            ' installed.
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None OrElse (allowInvalidSSL AndAlso Common.LMSUtil.IsRequestTo(sender, host))
        End Function

        Private Function escapeXml(ByVal value As String) As String
            ' SecurityElement.Escape replaces <, >, &, " and ' with entities, for example "A&B"
            ' becomes "A&amp;B". This makes the value fit both element text and the quoted
            ' batch_uid attribute.
            Return System.Security.SecurityElement.Escape(value)
        End Function

        ''' <summary>
        ''' Returns the shared proxy pointed at host plus the plugin service path. If host already
        ''' ends with "services/bbtp", it is used unchanged, so the path is not appended twice.
        ''' </summary>
        Private Function getBlackboardService() As BlackboardWebService

            Dim extension As String = "/webapps/trat-Blackboard-TurningPoint-bb_bb60/services/bbtp"

            'check if string ends with 'services/bbtp' and if so, do not append extension.
            If Not (host Is Nothing) AndAlso host.EndsWith("services/bbtp") Then
                extension = ""
            End If

            ' The existing proxy is reused so that Credentials set in connect carry over to later
            ' calls; only its Url is refreshed.
            If bbService Is Nothing Then
                bbService = New BlackboardWebService(host & extension)
            Else
                bbService.Url = host & extension
            End If
            Return bbService
        End Function
    End Class


End Namespace
