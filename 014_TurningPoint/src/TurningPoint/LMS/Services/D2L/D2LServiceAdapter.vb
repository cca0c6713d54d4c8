' Adapts a learning management system, reached through SOAP web-service proxies, to the
' ILMSServiceAdapter interface. It logs in, lists courses and numeric gradebook items, builds a
' participant list from a separate device-registration service, and writes numeric grades. Each
' public operation that talks to the LMS calls connect first, which points the proxies at the
' shared host, authenticates, copies the returned token into every user, course and grade proxy
' header, and records the caller's identifier in currentId. The proxies are created lazily and
' kept for the adapter's lifetime, but their Url is rebuilt from host on every access. The
' registration service address is read at run time from the HomePage profile field of a fixed
' service account.
Imports System.Collections.Generic
Imports TurningPoint.LMS.API
Imports TurningPoint.TPSessionLibrary
#Region "Imports"
Imports TurningPoint.D2LGradeWS
Imports TurningPoint.LMS.Common
Imports TurningPoint.D2LCourseWS
Imports TurningPoint.D2LLoginWS
Imports TurningPoint.LMS.Common.LMSUtil

Imports TurningPoint.D2LUserWS
Imports TurningPoint.D2LDeviceWS
Imports System.Security.Cryptography
#End Region


Namespace TurningPoint.LMS.Services.D2L
Public Class D2LServiceAdapter
    Implements ILMSServiceAdapter


#Region "Class Level Attributes"
    ''' <summary>
    ''' Helper that turns student lists into a participant list and encrypts strings; it keeps no
    ''' link to the proxies below.
    ''' </summary>
    Private d2lHelper As D2LHelper = New D2LHelper()

    ''' <summary>
    ''' Each proxy field is filled on first use by its get method and then reused, so the
    ''' authentication token written into its RequestHeader by connect stays in place for later
    ''' calls.
    ''' </summary>
    Private gradeService As GradesManagementServicev1_0

    Private courseService As OrgUnitManagementServicev1_0

    Private authenticationService As AuthenticationTokenService

    ''' <summary>
    ''' The versioned user proxies all share one endpoint path; they are separate objects, so
    ''' connect must set the token on each of them.
    ''' </summary>
    Private userService As UserManagementServicev1_0
    Private userService1_1 As UserManagementServicev1_1
    Private userService1_2 As UserManagementServicev1_2
    Private userService1_3 As UserManagementServicev1_3
    Private userService1_6 As UserManagementServicev1_6

    ''' <summary>
    ''' Created by getDeviceService with a URL taken from a profile field rather than from host, and
    ''' it receives no authentication token.
    ''' </summary>
    Private deviceService As RegistrationServiceService

    ''' <summary>
    ''' Base URL of the LMS, set by connect and addGrades; every get method except getDeviceService
    ''' appends its service path to this value.
    ''' </summary>
    Private host As String

    ''' <summary>
    ''' Identifier of the logged-in user, filled by connect and used as the UserId of the
    ''' course-offering requests in getCourses.
    ''' </summary>
    Private currentId As D2LUserWS.Identifier

    ''' <summary>
    ''' OrgDefinedId value of the logged-in user, filled by connect.
    ''' </summary>
    Private currentOrgId As String
#End Region

#Region "Interface Methods"
    ''' <summary>
    ''' Only checks that the LMS answers; when it does, the result is Nothing, and when it does not,
    ''' a general LMSException carries the "unable to connect" display text.
    ''' </summary>
    Public Function getLoginURL(ByVal lmsType As API.ILMSDescriptor) As String Implements Services.ILMSServiceAdapter.getLoginURL
        ' attempt to connect to the LMS
        If (Not IsAlive(lmsType.URL)) Then
            Throw New LMSException(ControlModule.DISPLAYTEXT("LMSServices-UnableConnect"), LMSException.Type.LMSGeneral)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same reachability check as getLoginURL: Nothing when reachable, a general LMSException
    ''' otherwise.
    ''' </summary>
    Public Function getLogoutURL(ByVal lmsType As API.ILMSDescriptor) As String Implements Services.ILMSServiceAdapter.getLogoutURL
        ' attempt to connect to the LMS
        If (Not IsAlive(lmsType.URL)) Then
            Throw New LMSException(ControlModule.DISPLAYTEXT("LMSServices-UnableConnect"), LMSException.Type.LMSGeneral)
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Always a single institution named "Default"; connect ignores the institution argument, so
    ''' this value only satisfies the interface.
    ''' </summary>
    Public Function getInstitutions(ByVal lmsType As API.ILMSDescriptor) As System.Collections.Generic.List(Of API.ILMSInstitution) Implements Services.ILMSServiceAdapter.getInstitutions
        Dim institutions As New List(Of API.ILMSInstitution)
        institutions.Add(New D2LLMSInstitution("Default", "Default"))
        Return institutions
    End Function

    ''' <summary>
    ''' host is assigned before anything else because getAuthenticationService builds its URL from
    ''' it. Every failure path (transport exception, non-success status, exception or missing user
    ''' in the lookup) throws an LMSLoginError with the same message, so the function either returns
    ''' True or throws. Each call authenticates again and overwrites the tokens and currentId.
    ''' </summary>
    Public Function connect(ByVal lmsType As API.ILMSDescriptor, ByVal institution As API.ILMSInstitution) As Boolean Implements Services.ILMSServiceAdapter.connect
        'Authenticate yourself
        host = lmsType.URL

        ' The purpose string is sent with the user name and password in the authentication
        ' request.
        Dim authRequest As New AuthenticateRequest()
        authRequest.username = lmsType.UserName
        authRequest.password = lmsType.Password
        authRequest.purpose = "Web Service"
        Dim authResponse As AuthenticateResponse
        Try
            authResponse = getAuthenticationService().Authenticate(authRequest)
        Catch ex As Exception
            Dim text = Messages.getMessage("LMSServices-UnableLogin", Nothing, Nothing, Nothing)
            Throw New LMSException(text, LMSException.Type.LMSLoginError)
        End Try

        ' A reply that arrives without an exception still has to report Success before its token
        ' is used.
        If authResponse.status <> AuthenticationStatus.Success Then
            Dim text = Messages.getMessage("LMSServices-UnableLogin", Nothing, Nothing, Nothing)
            Throw New LMSException(text, LMSException.Type.LMSLoginError)
        End If

        'Setting Authentication Tokens
        getUserService().RequestHeader.AuthenticationToken = authResponse.token
        ' The same token goes into every versioned user proxy, the course proxy and the grade
        ' proxy; the authentication and device proxies are not given one.
        getUserService1_1().RequestHeader.AuthenticationToken = authResponse.token
        getUserService1_2().RequestHeader.AuthenticationToken = authResponse.token
        getUserService1_3().RequestHeader.AuthenticationToken = authResponse.token
        getUserService1_6().RequestHeader.AuthenticationToken = authResponse.token
        getCourseService().RequestHeader.AuthenticationToken = authResponse.token
        getGradeService().RequestHeader.AuthenticationToken = authResponse.token

        ' Looks up the account that just logged in so its UserId and OrgDefinedId can be stored
        ' for later requests.
        Dim request As New GetUserByUserNameRequest()
        request.UserName = lmsType.UserName
        Dim response As GetUserResponse
        Try
            response = getUserService().GetUserByUserName(request)
        Catch ex As Exception
            Dim text = Messages.getMessage("LMSServices-UnableLogin", Nothing, Nothing, Nothing)
            Throw New LMSException(text, LMSException.Type.LMSLoginError)
        End Try
        If response.User Is Nothing Then
            Dim text = Messages.getMessage("LMSServices-UnableLogin", Nothing, Nothing, Nothing)
            Throw New LMSException(text, LMSException.Type.LMSLoginError)
        End If
        currentId = response.User.UserId
        currentOrgId = response.User.OrgDefinedId.Value

        Return True
    End Function

    ''' <summary>
    ''' Lists all roles in a message box as a table with a header row. Names are right-aligned to 25
    ''' characters, and the id and code columns are padded to 40.
    ''' </summary>
    Private Sub getRolesTest()
        Dim request As New GetRolesRequest()
        Dim response As GetRolesResponse

        response = getUserService().GetRoles(request)

        Dim message As String = ""
        Dim name As String = "Name:"
        Dim idText As String = "Role ID:"
        Dim codeText As String = "Role Code:"
        Dim spacing As Integer = 40

        message = message & name.PadLeft(25) & vbTab & vbTab & idText.PadRight(spacing) & vbTab & codeText.PadRight(spacing) & vbCrLf

        For Each role In response.Roles
            message = message & role.Name.PadLeft(25) & vbTab & role.RoleId.Id.PadRight(spacing) & vbTab & role.Code.PadRight(spacing) & vbCrLf
        Next

        MessageBox.Show(message)
    End Sub
    ''' <summary>
    ''' Each entry is a three-slot string array: index 0 holds the role id, index 1 the role name,
    ''' and index 2 stays Nothing. Filled by setAllD2LRoles and read by getRoleName.
    ''' </summary>
    Dim oAllD2LRoles As New System.Collections.ArrayList
    ''' <summary>
    ''' Appends one entry per role to oAllD2LRoles. Repeated calls add duplicates, because the list
    ''' is never cleared here.
    ''' </summary>
    Private Sub setAllD2LRoles()
        Dim request As New GetRolesRequest()
        Dim response As GetRolesResponse
        response = getUserService().GetRoles(request)

        ' When the role call returns Nothing, the list is left unchanged.
        If Not response Is Nothing Then
            For Each role In response.Roles
                Dim arrRoles(2) As String
                arrRoles(0) = ""
                arrRoles(1) = ""
                arrRoles(0) = role.RoleId.Id
                arrRoles(1) = role.Name
                oAllD2LRoles.Add(arrRoles)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Linear search of oAllD2LRoles by role id. The result is an empty string when nothing
    ''' matches, and also when the list has not been filled by setAllD2LRoles.
    ''' </summary>
    Public Function getRoleName(ByRef RoleId As String) As String
        For Each xArr As Array In oAllD2LRoles
            If RoleId = xArr(0) Then Return xArr(1)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Fetches one role by id through the user service; the id is wrapped in an Identifier tagged
    ''' with SOURCE_D2L like every other request here.
    ''' </summary>
    Private Function getD2LRoleNameById(ByRef RoleId As String) As String
        Dim request As New GetRoleRequest
        Dim response As GetRoleResponse
        Dim identity As New D2LUserWS.Identifier
        identity.Id = RoleId
        identity.Source = SOURCE_D2L
        request.RoleId = identity

        response = getUserService().GetRole(request)
        Return response.Role.Name
    End Function
    ''' <summary>
    ''' Fetches the profile of the fixed user id "482" and shows profile fields at indexes 0 through
    ''' 29, skipping Nothing entries, each as index, display name and value.
    ''' </summary>
    Private Sub testGetProfileByUser()
        Dim request As New GetProfileByUserRequest

        Dim identifier As New D2LUserWS.Identifier
        identifier.Id = "482"
        identifier.Source = SOURCE_D2L

        request.UserId = identifier

        Dim response As GetProfileByUserResponse = getUserService1_6().GetProfileByUser(request)
        Dim message As String = ""
        message = message & response.ToString
        message = message & vbCrLf & vbCrLf
        Dim i As Integer = 0
        Do
            If response.UserProfile.Fields(i) Is Nothing = False Then
                message = message & "i:" & CStr(i) & " - " & response.UserProfile.Fields(i).DisplayName & ":" & vbTab & response.UserProfile.Fields(i).Item & vbCrLf
            End If

            i = i + 1
        Loop Until i > 29


        MessageBox.Show(message)
    End Sub

    ''' <summary>
    ''' Returns the offerings reported by the extended call minus any whose OrgUnitId also appears
    ''' in the plain active-offerings call. For example, if the extended call returns ids 10, 11 and
    ''' 12 and the plain call returns 11, the list holds courses 10 and 12.
    ''' </summary>
    Public Function getCourses(ByVal lmsType As API.ILMSDescriptor, ByVal institution As API.ILMSInstitution) As System.Collections.Generic.List(Of API.ILMSCourse) Implements Services.ILMSServiceAdapter.getCourses
        'connect to the LMS
        If Not connect(lmsType, Nothing) Then
            Return Nothing
        End If

        Dim courses As List(Of API.ILMSCourse) = New List(Of API.ILMSCourse)

        Dim request As New GetActiveCourseOfferingsRequest
        Dim requestEX As New GetActiveCourseOfferingsExRequest

        request.UserId = currentId
        requestEX.UserId = currentId

        ' Both calls use the same currentId set by connect just above, so they describe the same
        ' user.
        Dim response As GetActiveCourseOfferingsResponse = getUserService1_2().GetActiveCourseOfferings(request)
        Dim responseEX As GetActiveCourseOfferingsExResponse = getUserService1_3().GetActiveCourseOfferingsEx(requestEX)

        ' Returns an empty list when the Ex call returns no offerings.
        If responseEX.CourseOfferings Is Nothing Then
            ' An empty list, not Nothing, is returned when the extended call has no offerings.
            Return courses
        End If

        Dim append As Boolean = True

        For Each item In responseEX.CourseOfferings
            'exclude the A open course from this list
            append = True
            ' When the plain call returns no offerings, nothing is excluded and every extended
            ' offering is added.
            If response.CourseOfferings IsNot Nothing Then
                For Each item2 In response.CourseOfferings
                    If item.OrgUnitId.Id = item2.OrgUnitId.Id Then
                        append = False
                        Exit For
                    End If
                Next
            End If
            If append Then
                courses.Add(New D2LLMSCourse(item.OrgUnitId.Id, item.Name))
            End If
        Next

        Return courses
    End Function

    ''' <summary>
    ''' Only grade objects of type Numeric become descriptors; other types are skipped. Each numeric
    ''' item costs a second call to read its MaxPoints, so the number of calls is one plus the
    ''' number of numeric items.
    ''' </summary>
    Public Function getGradebookDescriptors(ByVal lmsType As API.ILMSDescriptor, ByVal institution As API.ILMSInstitution, ByVal course As API.ILMSCourse) As System.Collections.Generic.List(Of API.ILMSGradebookDescriptor) Implements Services.ILMSServiceAdapter.getGradebookDescriptors
        'connect to the LMS
        If Not connect(lmsType, Nothing) Then
            Return Nothing
        End If
        Dim descriptors As List(Of API.ILMSGradebookDescriptor) = New List(Of API.ILMSGradebookDescriptor)


        Dim orgId As New D2LGradeWS.Identifier()
        ' course.Id is used directly as the org unit id, so courses passed in must carry the
        ' OrgUnitId value produced by getCourses.
        orgId.Id = course.Id
        orgId.Source = SOURCE_D2L
        Dim request As GetGradeObjectsByOrgUnitRequest = New GetGradeObjectsByOrgUnitRequest()
        request.OrgUnitId = orgId


        Dim response As GetGradeObjectsByOrgUnitResponse
        response = getGradeService().GetGradeObjectsByOrgUnit(request)

        For Each item In response.GradeObjects
            If item.GradeObjectType = GradeObjectType.Numeric Then
                Dim requestItem As New GetNumericGradeItemRequest()
                Dim gradeObjectId As New D2LGradeWS.Identifier()
                gradeObjectId.Id = item.GradeObjectId.Id
                gradeObjectId.Source = SOURCE_D2L
                requestItem.OrgUnitId = orgId
                requestItem.GradeObjectId = gradeObjectId

                Dim responseItem As GetNumericGradeItemResponse
                responseItem = getGradeService().GetNumericGradeItem(requestItem)
                ' The descriptor is built from the item name, the maximum points as text, and the
                ' grade object id. addGrades later reads these back as EntryName, MaximumValue and
                ' EntryID.
                descriptors.Add(New LMSGradebookDescriptor(item.Name, responseItem.NumericGradeItem.MaxPoints.ToString, item.GradeObjectId.Id.ToString))
            End If
        Next
        Return descriptors
    End Function


    ''' <summary>
    ''' Matches on Id only. Each element is cast to D2LLMSStudent by the For Each, so a list holding
    ''' another ILMSStudent type throws InvalidCastException.
    ''' </summary>
    Public Function studentInList(ByRef students As System.Collections.Generic.List(Of API.ILMSStudent), ByRef UserId As String) As Boolean
        For Each student As D2LLMSStudent In students
            If student.Id = UserId Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Finds the registration service address stored in the HomePage profile field of the
    ''' "tt.registration" account. The result is Nothing when the account is missing, the profile
    ''' call returns Nothing or reports BusinessErrors, or no field qualifies.
    ''' </summary>
    Private Function getHomePageURLFromD2L() As TurningPoint.D2LDeviceWS.RegistrationServiceService


        Dim request As New GetUserByUserNameRequest()
        request.UserName = "tt.registration"
        Dim response As GetUserResponse
        Dim registrationService As TurningPoint.D2LDeviceWS.RegistrationServiceService = Nothing
        response = getUserService().GetUserByUserName(request)

        If response.User IsNot Nothing Then
            Dim request1_6 As New GetProfileByUserRequest()
            request1_6.UserId = response.User.UserId
            Dim response1_6 As GetProfileByUserResponse = getUserService1_6().GetProfileByUser(request1_6)
            If response1_6 IsNot Nothing Then
                If response1_6.BusinessErrors Is Nothing Then
                    For Each profileField As UserProfileFieldType In response1_6.UserProfile.Fields
                        ' Several qualifying HomePage fields would each replace
                        ' registrationService, so the last one wins.
                        If profileField.Name = "HomePage" AndAlso profileField.Item IsNot Nothing Then
                            Try
                                If profileField.Item.ToString.StartsWith("http") AndAlso profileField.Item.ToString.Length > 9 Then
                                    registrationService = getDeviceService(profileField.Item.ToString)
                                End If
                            Catch ex As Exception
                                registrationService = Nothing
                                ' Any failure while building the proxy is reported as the
                                ' registration-service error rather than the raw exception.
                                Throw New LMSException(LMSForm.TPLMSLanguage.DISPLAYTEXT("RegistrationServiceError", D2LServiceAdapter.SOURCE_D2L), LMSException.Type.LMSGeneral)
                            End Try
                        End If
                    Next
                End If
            End If
        End If
        Return registrationService
    End Function
    ''' <summary>
    ''' Participants come only from the registration service's device list for the course, not from
    ''' the LMS enrollments. When no registration service is found or it returns nothing, the result
    ''' is an empty participant list rather than Nothing.
    ''' </summary>
    Public Function getParticipantList(ByVal lmsType As TurningPoint.LMS.API.ILMSDescriptor, ByVal lmsInstitution As API.ILMSInstitution, ByVal lmsCourse As TurningPoint.LMS.API.ILMSCourse) As TurningPoint.TPSessionLibrary.TPParticipantList Implements TurningPoint.LMS.Services.ILMSServiceAdapter.getParticipantList


        'connect to the LMS
        If Not connect(lmsType, Nothing) Then
            Return Nothing
        End If

        Dim listId As New D2LUserWS.Identifier()

        Dim registeredIdentifier As D2LUserWS.Identifier = New D2LUserWS.Identifier()
        Dim request As New GetUsersByOrgUnitRoleRequest()

        Dim requestEnroll As GetEnrollmentsByOrgUnitRequest = New GetEnrollmentsByOrgUnitRequest()

        Dim items As D2LDeviceWS.stringArray()

        Dim username As String
        Dim ttuid As String
        Dim utid As String

        Dim students As List(Of D2LLMSStudent) = New List(Of D2LLMSStudent)
        Dim registeredStudents As New ArrayList
        Dim unregStudents As New ArrayList


        listId.Id = lmsCourse.Id
        listId.Source = SOURCE_D2L
        registeredIdentifier.Source = SOURCE_D2L

        requestEnroll.OrgUnitId = listId
        'Adding service reference here as the deviceservice is created only in this method.

        Dim ds As TurningPoint.D2LDeviceWS.RegistrationServiceService = getHomePageURLFromD2L()
        Dim lastName As String
        Dim departmentName As String

        Try
            If ds IsNot Nothing Then
                ' The callback is assigned on the process-wide ServicePointManager, so it stays in
                ' effect for every later HTTPS request in the process, not just this one.
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateAll
                HasValidSSLCert(ds.Url)

                ' CLng requires a numeric course id; a non-numeric id throws inside the Try and is
                ' reported as the registration-service error.
                items = ds.getRegisteredDevicesForCourse(CLng(lmsCourse.Id))

            End If
        Catch ex As Exception
            Throw New LMSException(LMSForm.TPLMSLanguage.DISPLAYTEXT("RegistrationServiceError", D2LServiceAdapter.SOURCE_D2L), LMSException.Type.LMSGeneral)
        End Try

        If items Is Nothing Then
            Return d2lHelper.createParticipantList(students)
        End If


        '4 - Department Name
        For Each item As stringArray In items
            username = item.item(0)
            lastName = item.item(1)
            ttuid = item.item(2)
            utid = item.item(3)
            departmentName = item.item(4)

            students.Add(New D2LLMSStudent(username, lastName, ttuid, utid, departmentName))

        Next

        Return d2lHelper.createParticipantList(students)
    End Function
    ''' <summary>
    ''' Accepts a server certificate only when SslPolicyErrors is None, so any chain, name or
    ''' availability error rejects the connection.
    ''' </summary>
    Private Function ValidateAll(ByVal sender As Object, ByVal certificate As Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function
    ''' <summary>
    ''' Compares names case-insensitively after trimming, so " Quiz 1 " matches "QUIZ 1". It
    ''' authenticates once here and again inside getGradebookDescriptors.
    ''' </summary>
    Private Function checkGradeNameExists(ByRef sGradeName As String, ByVal lmsCourse As ILMSCourse, ByVal lmsType As API.ILMSDescriptor, ByVal institution As API.ILMSInstitution) As Boolean
        'connect to the LMS
        If Not connect(lmsType, Nothing) Then
            Return False
        End If
        Dim descriptors As List(Of API.ILMSGradebookDescriptor) = getGradebookDescriptors(lmsType, institution, lmsCourse)
        For Each ilms As ILMSGradebookDescriptor In descriptors
            If ilms.EntryName.ToUpper.Trim = sGradeName.ToUpper.Trim Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Writes each participant's Points into one numeric grade item: a newly created item when
    ''' overrideExisting is False, or the item named by gradebookInfo.EntryID when it is True.
    ''' Per-student failures are collected and shown at the end instead of stopping the export, and
    ''' the result is always Nothing.
    ''' </summary>
    Public Function addGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As LMSGradebookDescriptor, ByVal overrideExisting As Boolean, ByVal ignoreNonResponders As Boolean) As Object Implements TurningPoint.LMS.Services.ILMSServiceAdapter.addGrades


        'make sure that you can access this via LMS services selected for this session. 
        Dim foundOne As Boolean = False
        ' At least one participant must carry a student ID header. Otherwise the session list did
        ' not come from this LMS, and the method throws before connecting.
        For Each part As TurningPoint.TPSessionLibrary.TPParticipant In session.ParticipantList.Participants
            If hasD2LStudentID(part) Then
                foundOne = True
                Exit For
            End If
        Next

        If foundOne = False Then
            Throw New LMSException(LMSForm.TPLMSLanguage.DISPLAYTEXT("LMSGUI-NotLMSList", D2LServiceAdapter.SOURCE_D2L), LMSException.Type.LMSGeneral)
        End If

        If Not connect(lmsType, Nothing) Then
            Return Nothing
        End If


        ' The encrypted credentials are computed here but not passed to any later call in this
        ' method.
        Dim username As Object = d2lHelper.encrypt(lmsType.UserName)
        Dim password As Object = d2lHelper.encrypt(lmsType.Password)
        Dim createResponse As CreateNumericGradeItemResponse

        Dim gradeObjectId As String = Nothing
        Dim orgId As New D2LGradeWS.Identifier()
        orgId.Id = lmsCourse.Id
        orgId.Source = SOURCE_D2L
        ' host is assigned again after connect has already set it from the same lmsType.URL.
        host = lmsType.URL

        'Create new item in D2L gradebook
        If Not overrideExisting Then
            'make sure that you are not overwriting an existing grade name. 
            If checkGradeNameExists(gradebookInfo.EntryName, lmsCourse, lmsType, lmsInstitution) Then
                Throw New LMSException(LMSForm.TPLMSLanguage.DISPLAYTEXT("LMSGUI-D2LDuplicateGradeName", gradebookInfo.EntryName), LMSException.Type.LMSGradebookError)

            End If
            ' Creation happens only after the duplicate-name check, so a name that matches an
            ' existing item throws LMSGradebookError and nothing is created.
            Dim gradeitem As New CreateNumericGradeItemRequest()

            gradeitem.OrgUnitId = orgId
            gradeitem.Name = gradebookInfo.EntryName
            ' Decimal.Parse sits outside the Try, so a non-numeric MaximumValue throws a
            ' FormatException rather than an LMSException.
            gradeitem.MaxPoints = Decimal.Parse(gradebookInfo.MaximumValue)
            gradeitem.IsBonus = False
            gradeitem.CanExceedMaxPoints = False
            Try
                createResponse = getGradeService().CreateNumericGradeItem(gradeitem)
            Catch ex As Exception
                Throw New LMSException(LMSForm.TPLMSLanguage.DISPLAYTEXT("LMSGUI-D2LGradeNameError", gradebookInfo.EntryName), LMSException.Type.LMSGradebookError)
            End Try

            ' This id, or EntryID in the override branch, becomes grdId, which every grade request
            ' below shares.
            gradeObjectId = createResponse.NumericItem.GradeObjectId.Id

        Else
            'Update an existing item in D2L gradebook 
            gradeObjectId = gradebookInfo.EntryID
        End If

        'Adding the grades

        Dim failedNames As String
        ' userId and grdId are single objects reused by every request; userId.Id is replaced per
        ' participant before its request is sent.
        Dim userId As New D2LGradeWS.Identifier()
        Dim grdId As New D2LGradeWS.Identifier()

        failedNames = ""
        userId.Source = SOURCE_D2L
        grdId.Id = gradeObjectId
        grdId.Source = SOURCE_D2L
        Dim request As SetNumericGradeValueRequest
        Dim response As SetGradeValueResponse

        For Each part As TurningPoint.TPSessionLibrary.TPParticipant In session.ParticipantList.Participants
            ' With ignoreNonResponders set, participants with ResponseCount 0 get no grade;
            ' otherwise every participant with a student ID is sent.
            If ignoreNonResponders = False OrElse part.ResponseCount <> 0 Then
                If hasD2LStudentID(part) Then

                    'Continues down here if valid student
                    userId.Id = part.Header("Desire2Learn Student ID")
                    request = New SetNumericGradeValueRequest()
                    request.OrgUnitId = orgId
                    request.GradeObjectId = grdId
                    request.UserId = userId
                    request.PointsNumerator = New Decimal(part.Points)
                    ' A fresh response is set before each call so a failed call never leaves the
                    ' previous participant's result to be inspected below.
                    response = New SetGradeValueResponse()

                    Try
                        response = getGradeService().SetNumericGradeValue(request)
                    Catch ex As Exception
                        failedNames &= part.FirstName & " " & part.LastName & vbCrLf
                    End Try

                    ' Only participants whose call fails or whose result carries BusinessErrors are named.
                    ' Participants without a Student ID are skipped without being reported.
                    If response.BusinessErrors Is Nothing = False Then
                        failedNames &= part.FirstName & " " & part.LastName & vbCrLf
                    End If
                End If
            End If
        Next

        ' After the loop, any names collected are shown to the user in an informational message
        ' box; no exception is raised for individual grade failures.
        If failedNames IsNot String.Empty Then
            ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("LMSServices-UnableExportGrades") & vbCrLf & vbCrLf & failedNames, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' True only when the student ID header is neither Nothing nor String.Empty; addGrades uses it
    ''' both to validate the session and to pick which participants get a grade.
    ''' </summary>
    Private Function hasD2LStudentID(ByVal participant As TPSessionLibrary.TPParticipant) As Boolean
        If participant.Header("Desire2Learn Student ID") Is Nothing Then Return False
        If participant.Header("Desire2Learn Student ID") Is String.Empty Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Same test as hasD2LStudentID, applied to the participant's UserInfo value.
    ''' </summary>
    Private Function hasD2LUsername(ByVal participant As TPSessionLibrary.TPParticipant) As Boolean
        If participant.UserInfo Is Nothing Then
            Return False
        End If
        If participant.UserInfo Is String.Empty Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Authenticates again, then looks the user up by name. The result is Nothing if the lookup
    ''' call throws.
    ''' </summary>
    Private Function getD2LStudentIdByUsername(ByVal lmsType As ILMSDescriptor, ByVal Username As String) As String
        If Not connect(lmsType, Nothing) Then
            Return Nothing
        End If

        Dim request As New GetUserByUserNameRequest()
        Dim response As New GetUserResponse()

        request.UserName = Username

        Try
            response = getUserService().GetUserByUserName(request)
        Catch ex As Exception
            Return Nothing
        End Try

        Return response.User.UserId.Id
    End Function


    ''' <summary>
    ''' Not supported by this adapter: every call throws a general LMSException naming lmsType.
    ''' </summary>
    Public Function emailGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal reportInfo As ILMSReportDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.emailGrades
        Throw New LMSException("Emailing of grades is not supported in " & lmsType.Name, LMSException.Type.LMSGeneral)
    End Function

    ''' <summary>
    ''' Delegates to addGrades with overrideExisting set to True, so grades go into the existing
    ''' item named by gradebookInfo.EntryID and no item is created.
    ''' </summary>
    Public Function updateGrades(ByVal lmsType As ILMSDescriptor, ByVal lmsInstitution As ILMSInstitution, ByVal lmsCourse As ILMSCourse, ByVal session As TPSession, ByVal gradebookInfo As ILMSGradebookDescriptor, ByVal ignoreNonResponders As Boolean) As Object Implements ILMSServiceAdapter.updateGrades
        Return addGrades(lmsType, lmsInstitution, lmsCourse, session, gradebookInfo, True, ignoreNonResponders)
    End Function

    ''' <summary>
    ''' Builds one student per participant, skipping participants with ResponseCount 0 when
    ''' ignoreNonResponders is set. It makes no service calls and needs no connection.
    ''' </summary>
    Public Function convertToStudentList(ByVal participantList As TPParticipantList, ByVal ignoreNonResponders As Boolean) As List(Of ILMSStudent) Implements ILMSServiceAdapter.convertToStudentList
        Dim students As List(Of ILMSStudent) = New List(Of ILMSStudent)
        Dim d2lStudent As D2LLMSStudent
        Dim deviceID As String
        Dim firstName As String
        Dim lastName As String
        Dim ttuid As String
        Dim userinfo As String

        For Each part As TurningPoint.TPSessionLibrary.TPParticipant In participantList.Participants
            If Not ignoreNonResponders OrElse part.ResponseCount <> 0 Then
                firstName = part.FirstName
                lastName = part.LastName
                deviceID = part.FormatedDeviceID
                ttuid = part.Header("User Id")
                userinfo = part.UserInfo

                ' Arguments are the formatted device id, last name, first name, the "User Id"
                ' header and UserInfo, in that order.
                d2lStudent = New D2LLMSStudent(deviceID, lastName, firstName, ttuid, userinfo)
                d2lStudent.Score = CStr(part.Points)

                students.Add(d2lStudent)
            End If
        Next

        Return students
    End Function

#End Region

#Region "Service Properties"

    ''' <summary>
    ''' The grade proxy is built once with its request header, but its Url is reassigned from host
    ''' on every call, so a changed host takes effect without a new proxy.
    ''' </summary>
    Private Function getGradeService() As GradesManagementServicev1_0
        If gradeService Is Nothing Then
            gradeService = New GradesManagementServicev1_0()
            gradeService.RequestHeader = New D2LGradeWS.RequestHeaderInfo()
            gradeService.RequestHeader.CorellationId = "12345"
            gradeService.RequestHeader.Version = "1.0"
        End If

        gradeService.Url = host & "/d2lws/GradesManagementService-v1.asmx"
        Return gradeService
    End Function

    ''' <summary>
    ''' Unlike the other proxies, the course proxy's header gets no correlation id or version.
    ''' </summary>
    Private Function getCourseService() As OrgUnitManagementServicev1_0
        If courseService Is Nothing Then
            courseService = New OrgUnitManagementServicev1_0()
            courseService.RequestHeader = New D2LCourseWS.RequestHeaderInfo()

        End If

        courseService.Url = host & "/d2lws/OrgUnitManagementService-v1.asmx"
        Return courseService
    End Function

    ''' <summary>
    ''' The user proxy getters follow one pattern: create once with a header holding a correlation
    ''' id and version "1.0", then rebuild the Url from host on every call.
    ''' </summary>
    Private Function getUserService() As UserManagementServicev1_0
        If userService Is Nothing Then
            userService = New UserManagementServicev1_0()
            userService.RequestHeader = New D2LUserWS.RequestHeaderInfo()
            userService.RequestHeader.CorellationId = "12345"
            userService.RequestHeader.Version = "1.0"
        End If

        userService.Url = host & "/d2lws/UserManagementService-v1.asmx"
        Return userService
    End Function

    Private Function getUserService1_1() As UserManagementServicev1_1
        If userService1_1 Is Nothing Then
            userService1_1 = New UserManagementServicev1_1()
            userService1_1.RequestHeader = New D2LUserWS.RequestHeaderInfo()
            userService1_1.RequestHeader.CorellationId = "12345"
            userService1_1.RequestHeader.Version = "1.0"
        End If

        userService1_1.Url = host & "/d2lws/UserManagementService-v1.asmx"
        Return userService1_1
    End Function

    Private Function getUserService1_2() As UserManagementServicev1_2
        If userService1_2 Is Nothing Then
            userService1_2 = New UserManagementServicev1_2()
            userService1_2.RequestHeader = New D2LUserWS.RequestHeaderInfo()
            userService1_2.RequestHeader.CorellationId = "12345"
            userService1_2.RequestHeader.Version = "1.0"
        End If

        userService1_2.Url = host & "/d2lws/UserManagementService-v1.asmx"
        Return userService1_2
    End Function

    Private Function getUserService1_3() As UserManagementServicev1_3
        If userService1_3 Is Nothing Then
            userService1_3 = New UserManagementServicev1_3()
            userService1_3.RequestHeader = New D2LUserWS.RequestHeaderInfo()
            userService1_3.RequestHeader.CorellationId = "12345"
            userService1_3.RequestHeader.Version = "1.0"
        End If

        userService1_3.Url = host & "/d2lws/UserManagementService-v1.asmx"
        Return userService1_3
    End Function

    Private Function getUserService1_6() As UserManagementServicev1_6
        If userService1_6 Is Nothing Then
            userService1_6 = New UserManagementServicev1_6()
            userService1_6.RequestHeader = New D2LUserWS.RequestHeaderInfo()
            userService1_6.RequestHeader.CorellationId = "12345"
            userService1_6.RequestHeader.Version = "1.0"
        End If

        userService1_6.Url = host & "/d2lws/UserManagementService-v1.asmx"
        Return userService1_6
    End Function

    ''' <summary>
    ''' Uses the "/d2l/" path rather than the "/d2lws/" path shared by the other LMS proxies, and
    ''' gets no request header.
    ''' </summary>
    Private Function getAuthenticationService() As AuthenticationTokenService
        If authenticationService Is Nothing Then
            authenticationService = New AuthenticationTokenService()
        End If

        authenticationService.Url = host & "/d2l/AuthenticationTokenService.asmx"
        Return authenticationService
    End Function

    ''' <summary>
    ''' One device proxy is reused across calls; only its Url changes, taken from the argument
    ''' instead of host.
    ''' </summary>
    Private Function getDeviceService(ByVal url As String) As RegistrationServiceService
        If deviceService Is Nothing Then
            deviceService = New RegistrationServiceService()
        End If

        deviceService.Url = url

        Return deviceService
    End Function

#End Region


    ''' <summary>
    ''' Source tag set on every Identifier sent to the services; it is also passed as an argument to
    ''' the registration-service error display text.
    ''' </summary>
    Const SOURCE_D2L As String = "Desire2Learn"
End Class
End Namespace
