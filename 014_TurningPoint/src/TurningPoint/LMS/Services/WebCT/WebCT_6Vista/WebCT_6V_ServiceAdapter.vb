Imports TurningPoint.LMS.Common
Imports System.Net
Imports System.Net.Security
Imports System.IO
Imports System.Text

Namespace TurningPoint.LMS.Services.WebCT.WebCT_6Vista

    ''' <summary>
    ''' Adapts TurningPoint's generic LMS operations to the WebCT Vista SOAP services (Context,
    ''' Calendar, GradeBook, Mail). It holds one login session and the current host URL, and every
    ''' public operation shares them. connect must succeed before any operation that calls
    ''' getSession, because those calls send the stored SessionVO.
    ''' </summary>
    Public Class WebCT_6V_ServiceAdapter
        Implements ILMSServiceAdapter

        ''' <summary>
        ''' Stores the SOAP session returned by the Context login in connect. getSession returns it,
        ''' and it is also read directly for loginInsID. It stays Nothing until connect has run, so
        ''' member and gradebook calls made before then pass a null session.
        ''' </summary>
        Dim session As SessionVO
        Private contextService As ContextWebService
        Private calendarService As CalendarWebService
        Private gradebookService As GradeBookWebService
        Private mailService As MailWebService

        ''' <summary>
        ''' Holds the LMS base URL. Every public method assigns it from lmsType.URL before calling a
        ''' service getter, because the getters build each endpoint from it. ValidateAll also uses
        ''' it to decide which server may present an invalid certificate.
        ''' </summary>
        Private host As String
        Private webctHelper As WebCTHelper = New WebCTHelper
        Private reportHelper As New TurningPoint.LMS.Common.ReportHelper

        Private ReadOnly bKey() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}
        Private ReadOnly bIV() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}

        ''' <summary>
        ''' Encrypts the random password that externalDeviceStoreURL sends as the "pword" setting,
        ''' next to its clear Base64 form.
        ''' </summary>
        Private dE As New KPAE(bKey, bIV)

        ''' <summary>Accepts certificates that validate.  When the LMS descriptor allows invalid SSL, "untrusted" certificates
        ''' of the LMS server are accepted too, for use in dev/test environments.</summary>
        Private allowInvalidSSL As Boolean
        ''' <summary>
        ''' Accepts a certificate when .NET reports no policy errors. Otherwise it accepts one only
        ''' if invalid SSL is allowed and LMSUtil.IsRequestTo matches the request to the current
        ''' host, so a bad certificate from any other server is still rejected.
        ''' </summary>
        Private Function ValidateAll(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None OrElse (allowInvalidSSL AndAlso LMSUtil.IsRequestTo(sender, host))
        End Function

        ''' <summary>
        ''' Performs only a reachability check. When the server answers, it returns Nothing, meaning
        ''' no login URL is supplied; when the server is unreachable, it throws an LMSGeneral
        ''' LMSException.
        ''' </summary>
        Public Function getLoginURL(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor) As String Implements ILMSServiceAdapter.getLoginURL
            If (LMSUtil.IsAlive(lmsType.URL) = False) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If

            Return Nothing
        End Function

        Public Function getLogoutURL(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor) As String Implements ILMSServiceAdapter.getLogoutURL
            If (LMSUtil.IsAlive(lmsType.URL) = False) Then
                Throw New LMSException("Unable to connect to server.", LMSException.Type.LMSGeneral)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a TurningPoint participant list for a course section. It first asks the external
        ''' device store for device IDs of all members, looked up by webctID. For members the store
        ''' does not cover, it searches that member's calendar entries instead. A member with no
        ''' device found is still added, with DeviceId left empty. The method needs a prior connect,
        ''' because it reads session.loginInsID.
        ''' </summary>
        Public Function getParticipantList(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal institution As TurningPoint.LMS.API.ILMSInstitution, ByVal course As TurningPoint.LMS.API.ILMSCourse) As TurningPoint.TPSessionLibrary.TPParticipantList Implements ILMSServiceAdapter.getParticipantList
            host = lmsType.URL
            Dim deviceStoreURL As Object
            ' The result is Nothing when the store login fails, and then only the calendar lookup
            ' below is used.
            deviceStoreURL = externalDeviceStoreURL(session.loginInsID)
            Dim deviceSorted As SortedList(Of String, String) = Nothing
            Dim students As List(Of TurningPoint.LMS.API.ILMSStudent) = New List(Of TurningPoint.LMS.API.ILMSStudent)
            Dim ids As Long()
            ids = getGradeBookService.getSectionStudentIDs(getSession(), CLng(course.Id))
            Dim Member As SubjectVO()
            Member = getGradeBookService.getMemberDescriptions(session, ids)
            ' Collects each member's webctID for one bulk POST. downloadDeviceIDs throws an
            ' LMSException on any failure, and nothing here catches it, so a reachable but failing
            ' store aborts the whole list.
            If deviceStoreURL IsNot Nothing Then
                Dim lst As String()
                Dim iIdx As Integer
                ReDim lst(Member.Length - 1)
                For iIdx = 0 To Member.Length - 1
                    lst(iIdx) = Member(iIdx).webctID
                Next
                deviceSorted = webctHelper.downloadDeviceIDs(CStr(deviceStoreURL), lst)
            End If

            Dim elist As CalendarEntryVO()
            Dim e As CalendarEntryVO
            ' These fixed marker times identify a device entry without the "TurningPoint06"
            ' summary. An entry matches when it starts at 1:00 or 2:00 and ends at 2:00 or 3:00 on
            ' that one day.
            Dim eventStart As Date = New Date(1985, 5, 25, 1, 0, 0)
            Dim eventEnd As Date = New Date(1985, 5, 25, 2, 0, 0)
            Dim eventStart2 As Date = New Date(1985, 5, 25, 2, 0, 0)
            Dim eventEnd2 As Date = New Date(1985, 5, 25, 3, 0, 0)

            For Each student As SubjectVO In Member
                Dim lmsStudent As WebCTLMSStudent = New WebCTLMSStudent(CStr(student.personID), student.webctID, student.firstName, student.lastName)

                ' The store result wins. The calendar is queried only when the store gave no list
                ' or has no key for this webctID, which saves one SOAP call per covered student.
                If Not deviceSorted Is Nothing AndAlso deviceSorted.ContainsKey(student.webctID) Then
                    lmsStudent.DeviceId = deviceSorted(student.webctID)
                Else
                    Try
                        elist = getCalendarService.getEntriesForUser(getSession, student.personID)
                    Catch ex As Exception
                        elist = Nothing
                        students.Add(lmsStudent)
                        Continue For
                    End Try

                    If elist Is Nothing Then
                        students.Add(lmsStudent)
                        Continue For
                    End If
                    For Each e In elist
                        ' The first matching entry supplies the device ID from its detail text,
                        ' and Exit For stops the search. For example, an entry whose summary is
                        ' "TurningPoint06…" with detail "1A2B3C" sets DeviceId to "1A2B3C", and
                        ' later entries are ignored.
                        If Not e.summary Is Nothing AndAlso e.summary.StartsWith("TurningPoint06") Then
                            lmsStudent.DeviceId = e.detail
                            Exit For
                        Else
                            If (e.startDateTime = eventStart OrElse e.startDateTime = eventEnd) Then
                                If (e.endDateTime = eventStart2 OrElse e.endDateTime = eventEnd2) Then
                                    lmsStudent.DeviceId = e.detail
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

                students.Add(lmsStudent)
            Next

            Return webctHelper.createParticipantList(students)

        End Function

        ''' <summary>
        ''' Lists learning contexts as institutions without logging in, because
        ''' getLearningContextList takes no session. Any failure is rethrown as
        ''' LMSInstitutionNotFound.
        ''' </summary>
        Public Function getInstitutions(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor) As System.Collections.Generic.List(Of TurningPoint.LMS.API.ILMSInstitution) Implements ILMSServiceAdapter.getInstitutions
            host = lmsType.URL
            Dim ctxtList As LearningCtxtVO() = Nothing
            Try
                ctxtList = getContextService().getLearningContextList()
            Catch ex As Exception
                Throw New LMSException(Messages.getMessage("LMSServices-UnableGetInst", Nothing, Nothing, Nothing), ex, LMSException.Type.LMSInstitutionNotFound)
            End Try
            Dim iLI As List(Of TurningPoint.LMS.API.ILMSInstitution)
            Dim Idx As Integer
            ' A null reply from the service yields Nothing rather than an empty list, so callers
            ' must handle both.
            If ctxtList Is Nothing Then
                Return Nothing
            Else
                iLI = New List(Of TurningPoint.LMS.API.ILMSInstitution)
                For Idx = 0 To ctxtList.Length - 1
                    ' The numeric glcID becomes the institution Id string, which connect later
                    ' passes back to the login call.
                    iLI.Add(New WebCTLMSInstitution(ctxtList(Idx).glcID.ToString, ctxtList(Idx).name))
                Next
                Return iLI
            End If

        End Function

        Public Function getGradebookDescriptors(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal institution As TurningPoint.LMS.API.ILMSInstitution, ByVal course As TurningPoint.LMS.API.ILMSCourse) As System.Collections.Generic.List(Of TurningPoint.LMS.API.ILMSGradebookDescriptor) Implements ILMSServiceAdapter.getGradebookDescriptors
            Throw New LMSException("getGradebookDescriptors is not supported in " & lmsType.Name, LMSException.Type.LMSGeneral)
        End Function

        Public Function updateGrades(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal lmsInstitution As TurningPoint.LMS.API.ILMSInstitution, ByVal lmsCourse As TurningPoint.LMS.API.ILMSCourse, ByVal session As TurningPoint.TPSessionLibrary.TPSession, ByVal gradebookInfo As TurningPoint.LMS.API.ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.updateGrades
            Throw New LMSException("Updating of grades is not supported in " & lmsType.Name, LMSException.Type.LMSGeneral)
        End Function

        ''' <summary>
        ''' Creates a new numeric gradebook column named after gradebookInfo.EntryName on every
        ''' call. It then writes one value per section member whose WebCT ID matches a session
        ''' participant, all in a single setMemberValues call. The session parameter here is the
        ''' TurningPoint session holding scores, while getSession supplies the SOAP session from
        ''' connect.
        ''' </summary>
        Public Function addGrades(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal lmsInstitution As TurningPoint.LMS.API.ILMSInstitution, ByVal lmsCourse As TurningPoint.LMS.API.ILMSCourse, ByVal session As TurningPoint.TPSessionLibrary.TPSession, ByVal gradebookInfo As LMSGradebookDescriptor, ByVal overrideExisting As Boolean, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.addGrades
            host = lmsType.URL
            Dim memberValues As List(Of MemberAttrValueVO)
            Dim columnData As SectionColumnVO = New SectionColumnVO
            ' These settings give a released, editable, numeric grade column shown with two
            ' decimal places.
            columnData.alignment = 1
            columnData.decimalScale = 2
            columnData.editable = True
            columnData.gradeColumn = True
            columnData.histogramReleased = False
            columnData.inherited = True
            columnData.isAllowedForEdit = True
            columnData.label = gradebookInfo.EntryName
            columnData.learningActivityId = 0
            columnData.mandatory = False

            'If the user does not want this to be clipped to the max just comment the line below
            'out and it will export whatever score they got regardless of max.
            columnData.maxValue = CDbl(gradebookInfo.MaximumValue)

            columnData.meanReleased = False
            columnData.[overridable] = False
            columnData.released = True
            columnData.sortAscending = True
            columnData.sourceColumnIdForLetterGrade = 0
            columnData.type = "Num"
            Try
                ' The column returned by the server replaces the local one, so columnData.id below
                ' is the server-assigned column ID used as sectionColumnId.
                columnData = getGradeBookService.createColumn(getSession, CLng(lmsCourse.Id), columnData)
            Catch ex As Exception
                Throw New LMSException(ex.Message, ex, LMSException.Type.LMSGradebookError)
            End Try

            Dim memberIds As Long() = Nothing
            Dim Member As SubjectVO() = Nothing
            Try
                memberIds = getGradeBookService.getSectionStudentIDs(getSession, CLng(lmsCourse.Id))
                Member = getGradeBookService.getMemberDescriptions(getSession, memberIds)
            Catch ex As Exception
                Throw New LMSException(Messages.getMessage("LMSServices-UnableExportGrades", Nothing, Nothing, Nothing), ex, LMSException.Type.LMSGradebookError)
            End Try

            If (Member Is Nothing) Then
                Throw New LMSException(Messages.getMessage("LMSServices-UnableExportGrades", Nothing, Nothing, Nothing), LMSException.Type.LMSGradebookError)
            End If

            memberValues = New List(Of MemberAttrValueVO)

            Dim TPStudent As WebCTLMSStudent
            Dim TPParticipant As TurningPoint.TPSessionLibrary.TPParticipant
            Dim sId As Int32 = 0
            Dim students As List(Of TurningPoint.LMS.API.ILMSStudent)
            students = convertToStudentList(session.ParticipantList, ignoreNonResponders)
            ' memberIds and Member are parallel arrays from the same section, so index sId links a
            ' member's description to its numeric ID. Each member is compared against every
            ' converted student.
            For sId = 0 To Member.Length - 1
                For Each TPStudent In students
                    TPParticipant = session.ParticipantList.Participants(TPStudent.DeviceId)
                    ' This Continue For skips only to the next student in the inner loop, not to
                    ' the next member.
                    If ignoreNonResponders AndAlso (TPParticipant.ResponseCount = 0) Then
                        Continue For
                    End If

                    ' A member is matched through the "WebCT ID" header carried in the participant
                    ' list. A student without that header never gets a value.
                    If (TPStudent.WebCTId IsNot Nothing AndAlso TPStudent.WebCTId = Member(sId).webctID) Then
                        Dim value As New MemberAttrValueVO
                        value.exportStatus = ""
                        value.memberId = memberIds(sId)
                        value.label = gradebookInfo.EntryName
                        value.sectionColumnId = columnData.id
                        value.updateDate = Nothing
                        ' The score string produced by convertToStudentList goes through CDbl and
                        ' back to a string. For example, "7.5" stays "7.5", and a non-numeric
                        ' score throws here, outside any Try.
                        value.value = CStr(CDbl(TPStudent.Score))
                        memberValues.Add(value)
                    End If
                Next
            Next
            Try
                getGradeBookService.setMemberValues(getSession, CLng(lmsCourse.Id), memberValues.ToArray)
            Catch ex As Exception
                Throw New LMSException(Messages.getMessage("LMSServices-UnableExportGrades", Nothing, Nothing, Nothing), ex, LMSException.Type.LMSGradebookError)
            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Sends each course member who has a participating device a plain-text grade report. The
        ''' report is built from the header, the ReportHelper output and the footer. One MailMessage
        ''' object is reused, with its subject and content overwritten per recipient, and each
        ''' message is created and delivered before the next is built.
        ''' </summary>
        Public Function emailGrades(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal lmsInstitution As TurningPoint.LMS.API.ILMSInstitution, ByVal lmsCourse As TurningPoint.LMS.API.ILMSCourse, ByVal session As TurningPoint.TPSessionLibrary.TPSession, ByVal reportInfo As TurningPoint.LMS.API.ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.emailGrades
            host = lmsType.URL
            Dim subject As Object = ""
            Dim includeDate As Date = Now().Date
            Dim reportDate As Date = includeDate
            Dim bodyType As String = "content"

            Dim EmailHeader As String = reportInfo.EmailHeader
            Dim EmailFooter As String = reportInfo.EmailFooter
            Dim message As New MailMessage
            message.format = "PLAIN_TEXT"
            message.learningContextId = CLng(lmsCourse.Id)

            Dim students As List(Of TurningPoint.LMS.API.ILMSStudent)
            students = convertToStudentList(session.ParticipantList, ignoreNonResponders)
            Dim member() As PersonData = Nothing
            Try
                member = getMailService.getMembers(getSession, CLng(lmsCourse.Id))
            Catch ex As Exception
                Throw New LMSException(Messages.getMessage("LMSServices-UnableEmailGrades", Nothing, Nothing, Nothing), ex, LMSException.Type.LMSEmailError)
            End Try

            ' Course members are matched to converted students by person ID: the student's Id
            ' holds the "WCT Person ID" header. Members with no matching student are skipped.
            For Each tmpVO As PersonData In member
                Dim student As WebCTLMSStudent = Nothing
                For Each lmsStudent As TurningPoint.LMS.API.ILMSStudent In students
                    Dim candidate As WebCTLMSStudent = CType(lmsStudent, WebCTLMSStudent)
                    If (Convert.ToString(tmpVO.personId) = candidate.Id) Then
                        student = candidate
                        Exit For
                    End If
                Next

                If (student Is Nothing) Then
                    Continue For
                End If

                ' subject is an empty string, so a subject reads like " Report for Ann Lee in
                ' Biology for " followed by today's short date, with a leading space.
                message.subject = subject & " Report for " & student.FirstName & " " & student.LastName & " in " & lmsCourse.Name & " for " & reportDate.ToShortDateString

                If (student.DeviceId Is Nothing) Then
                    Continue For
                End If

                ' A device with no entry in the session's participant list means no report, so
                ' such a student gets no mail.
                Dim participant As TurningPoint.TPSessionLibrary.TPParticipant = session.ParticipantList.Participants(student.DeviceId)
                If (participant Is Nothing) Then
                    Continue For
                End If

                If (ignoreNonResponders AndAlso (participant.ResponseCount = 0)) Then
                    Continue For
                End If

                Dim target As New MessageTarget
                target.visibility = "TO"
                target.name = tmpVO.userName
                Dim target1(0) As MessageTarget
                target1(0) = target
                message.content = EmailHeader & vbNewLine & reportHelper.createGradeReport(participant, session) & vbNewLine & EmailFooter
                ' Exceptions from create are not wrapped. Only a failed delivery is turned into an
                ' LMSEmailError, and that stops the mail to all remaining students.
                Dim receipt As MessageData = getMailService.create(getSession, message, target1, Nothing)
                Try
                    getMailService.deliverMail(getSession, CLng(lmsCourse.Id), receipt.receipt.receiptId)
                Catch ex As Exception
                    Throw New LMSException(Messages.getMessage("LMSServices-UnableEmailGrades", Nothing, Nothing, Nothing), ex, LMSException.Type.LMSEmailError)
                End Try
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Logs in again through connect, then keeps only contexts labelled "Section" in which the
        ''' user holds the SINS or STEA role. This costs one context lookup and one role lookup per
        ''' context ID.
        ''' </summary>
        Public Function getCourses(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal institution As TurningPoint.LMS.API.ILMSInstitution) As List(Of TurningPoint.LMS.API.ILMSCourse) Implements ILMSServiceAdapter.getCourses
            host = lmsType.URL
            connect(lmsType, institution)
            Dim lcVO As LearningCtxtVO
            Dim ctxtIds As Long() = Nothing
            Try
                ctxtIds = getContextService().getLearningContextIDs(getSession)
            Catch ex As Exception
                Throw New LMSException(Messages.getMessage("LMSServices-UnableGetCourses", Nothing, Nothing, Nothing), ex, LMSException.Type.LMSGeneral)
            End Try
            Dim courses As List(Of TurningPoint.LMS.API.ILMSCourse)
            Dim Idx As Integer
            Dim rlist As String()
            Dim iCourse As TurningPoint.LMS.API.ILMSCourse

            If ctxtIds Is Nothing Then
                Return Nothing
            End If

            courses = New List(Of TurningPoint.LMS.API.ILMSCourse)

            rlist = Nothing
            For Idx = 0 To ctxtIds.Length - 1
                lcVO = getContextService().getLearningContext(getSession, ctxtIds(Idx))

                If (lcVO.label = "Section") Then
                    Try
                        ' A context whose roles cannot be read is skipped instead of failing the
                        ' whole list.
                        rlist = getContextService().getRoleIDs(getSession, ctxtIds(Idx))
                    Catch ex As Exception
                        rlist = Nothing
                    End Try


                    If (rlist Is Nothing) Then
                        Continue For
                    End If

                    ' Only show instructors courses in the tool
                    If (Array.IndexOf(rlist, "SINS") > -1 OrElse Array.IndexOf(rlist, "STEA") > -1) Then

                        ' The context ID becomes the course Id string, which addGrades and the
                        ' other methods convert back with CLng.
                        iCourse = New WebCTLMSCourse(CStr(ctxtIds(Idx)), lcVO.name)
                        courses.Add(iCourse)
                    End If
                End If

            Next

            Return courses

        End Function

        ''' <summary>
        ''' Logs in to the institution with the descriptor's credentials and stores the session. It
        ''' returns False only when the login returns no session; a failing login throws
        ''' LMSLoginError.
        ''' </summary>
        Public Function connect(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal institution As TurningPoint.LMS.API.ILMSInstitution) As Boolean Implements ILMSServiceAdapter.connect
            host = lmsType.URL
            Me.allowInvalidSSL = lmsType.AllowInvalidSSL
            ' ServicePointManager.ServerCertificateValidationCallback applies process-wide, so
            ' this adapter's rule now governs every HTTPS request the process makes.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf Me.ValidateAll

            Try
                session = getContextService().login(lmsType.UserName, lmsType.Password, institution.Id)
            Catch ex As Exception
                Throw New LMSException(Messages.getMessage("LMSServices-UnableLogin", Nothing, Nothing, Nothing), ex, LMSException.Type.LMSLoginError)
            End Try

            If session Is Nothing Then
                Return False
            End If

            ' The calendar, gradebook and mail proxies are disposed and cleared, so their getters
            ' build fresh ones on next use. The context proxy is kept, because it was just used
            ' for the login.
            If calendarService IsNot Nothing Then
                calendarService.Dispose()
                calendarService = Nothing
            End If

            If gradebookService IsNot Nothing Then
                gradebookService.Dispose()
                gradebookService = Nothing
            End If

            If mailService IsNot Nothing Then
                mailService.Dispose()
                mailService = Nothing
            End If

            Return True
        End Function

        Private Function getSession() As SessionVO
            Return session
        End Function

        ''' <summary>
        ''' Creates the proxy on first use and otherwise re-points it at the current host. Callers
        ''' must set host first, or the URL becomes just "/webct/axis/Context". The other three
        ''' getters follow the same pattern.
        ''' </summary>
        Private Function getContextService() As ContextWebService
            If contextService Is Nothing Then
                contextService = New ContextWebService(host + "/webct/axis/Context")
            Else
                contextService.Url = host + "/webct/axis/Context"
            End If

            Return contextService
        End Function

        Private Function getCalendarService() As CalendarWebService
            If (calendarService Is Nothing) Then
                calendarService = New CalendarWebService(host + "/webct/axis/Calendar")
            Else
                calendarService.Url = host + "/webct/axis/Calendar"
            End If

            Return calendarService
        End Function

        Private Function getGradeBookService() As GradeBookWebService
            If (gradebookService Is Nothing) Then
                gradebookService = New GradeBookWebService(host + "/webct/axis/GradeBook")
            Else
                gradebookService.Url = host + "/webct/axis/GradeBook"
            End If

            Return gradebookService
        End Function

        Private Function getMailService() As MailWebService
            If mailService Is Nothing Then
                mailService = New MailWebService(host + "/webct/axis/Mail")
            Else
                mailService.Url = host + "/webct/axis/Mail"
            End If

            Return mailService
        End Function

        ''' <summary>
        ''' Converts session participants into WebCTLMSStudent objects carrying the computed score
        ''' and device ID. Non-responders are optionally dropped. It relies on the "WebCT ID" and
        ''' "WCT Person ID" headers that createParticipantList writes, so participants loaded from
        ''' another source lack both IDs.
        ''' </summary>
        Public Function convertToStudentList(ByVal participantList As TurningPoint.TPSessionLibrary.TPParticipantList, ByVal ignoreNonResponders As Boolean) As List(Of TurningPoint.LMS.API.ILMSStudent) Implements ILMSServiceAdapter.convertToStudentList
            Dim students As New List(Of TurningPoint.LMS.API.ILMSStudent)
            Dim DeviceID As String
            Dim FirstName As String
            Dim LastName As String
            Dim WebCTID As String
            Dim personID As String
            Dim student As TurningPoint.LMS.API.ILMSStudent
            For Each tpstudent As TurningPoint.TPSessionLibrary.TPParticipant In participantList.Participants
                If (ignoreNonResponders AndAlso (tpstudent.ResponseCount = 0)) Then
                    Continue For

                End If
                DeviceID = tpstudent.DeviceID
                FirstName = tpstudent.FirstName
                LastName = tpstudent.LastName
                WebCTID = tpstudent.Header("WebCT ID")
                personID = tpstudent.Header("WCT Person ID")

                student = New WebCTLMSStudent(personID, WebCTID, FirstName, LastName)
                ' CalculatePoints is stored as a string, because the student type carries the
                ' score as text. addGrades later converts it with CDbl.
                student.Score = CStr(tpstudent.CalculatePoints())
                student.DeviceId = DeviceID
                students.Add(student)
            Next

            Return students

        End Function

        ''' <summary>
        ''' Returns the device store URL for an institution, or Nothing on any failure. It generates
        ''' 12 random bytes as a one-time password, then logs in through an authentication module
        ''' with four settings: user, lcid, clear and pword. The URL is read from the returned
        ''' subject's first name joined with its last name.
        ''' </summary>
        Private Function externalDeviceStoreURL(ByVal institution As String) As String
            Dim cryptPWD As String
            Dim bytePWD As Byte()
            Dim storeURL As String
            Dim s As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
            bytePWD = New Byte(11) {}
            Try
                s.GetBytes(bytePWD)

                ' Twelve bytes encode to a 16-character Base64 string, with no padding.
                cryptPWD = Convert.ToBase64String(bytePWD)
                Dim auth As SessionVO
                Dim vo(3) As SettingVO
                Dim wser As SettingVO = New SettingVO
                wser.name = "user"
                wser.value = "sampleaccount01"
                vo(0) = wser
                Dim ser As SettingVO = New SettingVO
                ser.name = "lcid"
                ser.value = institution
                vo(1) = ser
                Dim ser1 As SettingVO = New SettingVO
                ser1.name = "clear"
                ser1.value = cryptPWD
                vo(2) = ser1
                Dim ser2 As SettingVO = New SettingVO
                ser2.name = "pword"
                ser2.value = dE.Encrypt(cryptPWD)
                vo(3) = ser2
                ' The institution string must parse as a Long here. A non-numeric value throws,
                ' which the Catch turns into Nothing.
                auth = getContextService().login("/DeployableComponents/AuthenticationModules_TurningAuth", CLng(institution), vo)
                storeURL = auth.subject.firstName + auth.subject.lastName
            Catch ex As Exception
                ' Swallowing every error makes getParticipantList fall back to the calendar lookup
                ' instead of failing.
                storeURL = Nothing
            End Try


            Return storeURL
        End Function

    End Class

End Namespace
