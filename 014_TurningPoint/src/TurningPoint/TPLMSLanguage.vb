' Registers the default English text for each LMS screen and message key, with an optional note
' for translators, and looks those texts up again. DISPLAYTEXT reads the shared
' ControlModule.DISPLAYTEXT table and returns Nothing for keys it lacks. DISPLAYTEXTWRAPPER first
' tries the key prefixed with the active LMS's LanguageID, then falls back to the plain key; this
' is how prefixed entries such as PM-LMSGUI-Header override the shared wording.
Namespace TurningPoint
Namespace LMSForm
Module TPLMSLanguage
    Public Sub AddEntries()
        'New Keys 
        AddLanguageEntry("LMSGUI-Login", "{1} Login", "{1} is the name of a Learning Management System")
        AddLanguageEntry("LMSGUI-Wizard", "{1} Wizard", "{1} is the name of a Learning Management System")
        AddLanguageEntry("LMSGUI-LikeToDo", "What would you like to do?", "Groupbox")
        AddLanguageEntry("LMSGUI-ImportPList", "Import Participant List", "Radio Button")
        AddLanguageEntry("LMSGUI-ExportData", "Export Grades/E-mail Student Grades", "Radio Button")
        ' A PM- entry is picked only when LanguageID is "PM": DISPLAYTEXTWRAPPER turns
        ' LMSGUI-ExportData into PM-LMSGUI-ExportData and yields "Export Test Data" instead of the
        ' line above.
        AddLanguageEntry("PM-LMSGUI-ExportData", "Export Test Data", "Radio Button")
        AddLanguageEntry("LMSGUI-Header", "Learning Management System", "Label")
        AddLanguageEntry("PM-LMSGUI-Header", "Performance Matters", "Entry does not need translated.")
        AddLanguageEntry("LMSGUI-LMS", "Management System", "Label")
        AddLanguageEntry("LMSGUI-Institution", "Institution", "Label")
        AddLanguageEntry("PM-LMSGUI-Institution", "Building", "Label - Building that classes are taught in")
        AddLanguageEntry("LMSGUI-SelectCourse", "{1} - Select Course", "{1} is the name of a Learning Management System")
        AddLanguageEntry("LMSGUI-ExportOpts", "Export Options", "Groupbox")
        AddLanguageEntry("LMSGUI-ExportPreview", "{1} - Export/Preview Options", "{1} is the name of a Learning Management System")
        AddLanguageEntry("LMSGUI-SelectCourseExport", "Please select the course you wish to export to", "Label")
        AddLanguageEntry("LMSGUI-SelectCourseImport", "Please select the course(s) you wish to import from", "Label")
        AddLanguageEntry("LMSGUI-ID", "{1} ID", "{1} is the name of a Learning Management System")
        ' The SK- and MO- variants replace the {1} ID heading with a fixed Device ID label, so no
        ' LMS name is substituted for those systems.
        AddLanguageEntry("SK-LMSGUI-ID", "Device ID", "Sakai IDs are never exposed.")
        AddLanguageEntry("MO-LMSGUI-ID", "Device ID", "Moodle IDs are never exposed.")
        AddLanguageEntry("LMSGUI-AddToGradebook", "Add grades shown above to {1} gradebook", "{1} is the name of a Learning Management System")
        AddLanguageEntry("PM-LMSGUI-AddToGradebook", "Export Test Data to {1}", "{1} is the name of a Learning Management System")
        AddLanguageEntry("LMSGUI-ColHeader", "Column Header", "Label")
        AddLanguageEntry("PM-LMSGUI-ColHeader", "Test Name", "Label")
        AddLanguageEntry("LMSGUI-NewColHeader", "New Item", "Label")
        AddLanguageEntry("PM-LMSGUI-NewColHeader", "New Test", "Label")
        AddLanguageEntry("LMSGUI-ExistingColHeader", "Existing Item", "Label")
        AddLanguageEntry("PM-LMSGUI-ExistingColHeader", "Existing Test", "Label")
        AddLanguageEntry("LMSGUI-MaxVal", "Maximum Value", "Label")
        AddLanguageEntry("LMSGUI-EmailResults", "Email individual results to students through {1}", "{1} is the name of a Learning Management System")
        AddLanguageEntry("LMSGUI-InvalidEmail", "Please enter a valid e-mail address.")
        AddLanguageEntry("LMSGUI-YourEmail", "Your Email Address", "Label")
        AddLanguageEntry("LMSGUI-IncludeMsg", "Include Common Message", "Checkbox")
        AddLanguageEntry("LMSGUI-ReportTop", "Top of Report", "Radiobutton")
        AddLanguageEntry("LMSGUI-ReportBottom", "Bottom of Report", "Radiobutton")

        'New Messages
        AddLanguageEntry("LMSGUI-InvalidUsername", "Invalid username and/or password")
        AddLanguageEntry("LMSGUI-ValidateServerMsg", "There was an error trying to validate the selected Management System.  Please select another Management System or reload the existing one.")
        AddLanguageEntry("LMSGUI-ValidateInstitutionMsg", "There was an error trying to validate the selected Institution.")
        AddLanguageEntry("LMSGUI-SuccessfulImportMsg", "{1} has successfully imported your class participant list.", "{1} is a product name")
        AddLanguageEntry("LMSGUI-SuccessfulExportMsg", "Data exported successfully.")
        AddLanguageEntry("LMSGUI-InvalidHeader", "Invalid Column Header Name.  Please enter a different name.")
        ' PM sits after LMSGUI- here, so the prefix lookup in DISPLAYTEXTWRAPPER cannot reach this
        ' entry from LMSGUI-InvalidHeader; only a request for this full key finds it.
        AddLanguageEntry("LMSGUI-PM-InvalidHeader", "Invalid Test Name.  Please enter a different name.")
        AddLanguageEntry("LMSGUI-InvalidMaxValue", "Invalid Maximum Value.  Please enter a different value.")
        AddLanguageEntry("LMSGUI-AnonSessionExp", "Anonymous sessions cannot be exported.  Please select a session that contains participant data.")
        AddLanguageEntry("LMSGUI-MustEnterUsername", "You must enter a Username")
        AddLanguageEntry("LMSGUI-MustEnterPassword", "You must enter a Password")
        AddLanguageEntry("LMSGUI-MissingID", "One or more students are missing a {1} ID", "{1} is the name of a Learning Management System")
        AddLanguageEntry("LMSGUI-MissingDeviceID", "One or more students are missing a Device ID", "")
        AddLanguageEntry("LMSGUI-NotLMSList", "Session was not created with a {1} participant list.", "{1} is the name of a Learning Management System")
        ' Uses the singular LMSService- prefix, distinct from LMSServices-UnableCreateGradeEntry
        ' below; PM-LMSService-UnableCreateGradeEntry overrides this key, not the plural one.
        AddLanguageEntry("LMSService-UnableCreateGradeEntry", "Unable to create Grade column.")
        AddLanguageEntry("LMSGUI-ErrorWebCTRegistraionServer", "Could not access registration server.")
        AddLanguageEntry("LMSGUI-Loading", "Loading...", "Displayed while Learning Management System data is loading")
        AddLanguageEntry("LMSGUI-UnableSSOLogin", "Please login before proceeding.", "Shown if SSO login is invalid.")
        AddLanguageEntry("LMSGUI-ChooseInstitution", "Please select an Institution.")
        AddLanguageEntry("PM-LMSGUI-ChooseInstitution", "Please select a Building.")
        AddLanguageEntry("LMSGUI-NoInstitution", "No Institutions were found for your account. You are unable to login.")
        AddLanguageEntry("PM-LMSGUI-NoInstitution", "No Buildings were found for your account. You are unable to login.")
        ' These entries pass False instead of a translator note as the third argument.
        AddLanguageEntry("LMSGUI-IgnoreNonResponders", "Ignore Non Responders", False)
        AddLanguageEntry("LMSServices-DeviceNotRegistered", "is not registered for this course")
        AddLanguageEntry("LMSServices-UnregisteredGradesNotUploaded", "Grades for unregistered devices will not be uploaded for this item.")
        AddLanguageEntry("LMSServices-Device", "Device")
        AddLanguageEntry("LMSServices-ChooseExisting", "Please select the existing item instead of creating a new item.")
        AddLanguageEntry("BB-BrowserLoginButton", "Click Here After Logging In to Return to the Northwind Response {1} Wizard")
        AddLanguageEntry("BB-BrowserLoginMsg", "Please Login to your {1} site and then " & vbCrLf & "click the Button at the bottom of the page.")

        'LMS Service Language
        AddLanguageEntry("LMSServices-LmsNotFound", "Configuration for {1} not found", "{1} is the name of a Learning Management System")
        ' ReportHelper.createGradeReport reads the report keys below through Messages.getMessage,
        ' which fills {1}, {2} and {3} from its three optional parameters.
        AddLanguageEntry("LMSServices-ReportCorrectAnswers", "The correct answer(s):")
        AddLanguageEntry("LMSServices-ReportUsersAnswers", "Your response(s): ")
        ' Receives PercentCorrect * 100 as {1}, so a participant at 0.75 reads "Your grade was
        ' 75%. ".
        AddLanguageEntry("LMSServices-ReportUserGrade", "Your grade was {1}%. ")
        ' {2} is filled only through Messages.getMessage; DISPLAYTEXT in this module replaces {1}
        ' alone, so {2} would stay literal there. With 7 points of 10 it reads "Your score is 7
        ' out of 10."
        AddLanguageEntry("LMSServices-ReportUserPoints", "Your score is {1} out of {2}.", "{1} is the participant score, {2} is the total score")
        AddLanguageEntry("LMSServices-ReportUserCorrect", "You got {1} question(s) out of {2} correct.")
        AddLanguageEntry("LMSServices-UnableConnect", "Unable to connect to server.")
        AddLanguageEntry("LMSServices-UnableGetInst", "Unable to get institutions.")
        AddLanguageEntry("LMSServices-UnableGetCourses", "Unable to get courses.")
        AddLanguageEntry("LMSServices-UnableLogin", "Unable to login. Please verify the server name and username/password.")
        AddLanguageEntry("LMSServices-UncableToImport", "Unable to upload grades.")
        AddLanguageEntry("LMSServices-UnableTGetExistingGradeEntries", "Unable to get existing grade entries.")
        AddLanguageEntry("LMSServices-UnableToGetParticipantList", "Unable to import participant list.")
        AddLanguageEntry("LMSServices-UnableCreateGradeEntry", "Unable to create gradebook column.")
        AddLanguageEntry("PM-LMSService-UnableCreateGradeEntry", "Unable to create Test entry.")
        AddLanguageEntry("LMSServices-UnableGetRoster", "Unable to get course roster.")
        AddLanguageEntry("LMSServices-UnableExportGrades", "There was a problem uploading grades for some students.")
        AddLanguageEntry("LMSServices-UnableEmailGrades", "Unable to email grades.")

        'Blackboard strings
        AddLanguageEntry("LMSServices-BBPropertiesNotSet", "It appears that the Properties have not been set for the Blackboard-Northwind Building Block")
        AddLanguageEntry("LMSServices-BBLoaderConstraints", "Received 'Loader Constraints Violated' message, indicating a conflict between the Building Block and the Active Java Environment.")
        ' Doubled quotes are VB's escape, so the text shows the field name in plain double quotes;
        ' the name matches the custom field BlackboardHelper writes, "Blackboard User ID".
        AddLanguageEntry("NoBBIDHeader", "The selected session's participant list did not contain the ""Blackboard User ID"" field. The session will not be imported.")

        AddLanguageEntry("URL", "Server URL")
        AddLanguageEntry("Username", "Username", "Label")
        AddLanguageEntry("Password", "Password", "Label")
        AddLanguageEntry("SaveInfo", "Save this information for future use")
        ' Key Connect displays "Refresh", and its note says it reaches the server before login;
        ' the "Connect" caption comes from LMSGUI-btnConnect.
        AddLanguageEntry("Connect", "Refresh", "Connect to Server BEFORE login")
        AddLanguageEntry("Login", "Login", "Label")
        AddLanguageEntry("Browse", "Browse...")
        AddLanguageEntry("SelectSession", "Select a session")
        AddLanguageEntry("CurrentSession", "Current Session")
        AddLanguageEntry("OtherSession", "Other Session")
        AddLanguageEntry("UnknownError", "Unknown Error", "Error Message")
        AddLanguageEntry("NoSessionData", "Please load a valid session.")

        'Part of the now standard LMS GUI (large preview screen instead of wizard)
        AddLanguageEntry("LMSGUI-btnConnect", "Connect", "Ping the LMS to see if its available")

        'D2L strings
        AddLanguageEntry("LMSGUI-D2LDuplicateGradeName", "A grade with the name '{1}' already exists." & vbCrLf & "Please enter a new grade name.", False)
        ' The + and _ continuations build one message; the vbCr pairs leave blank lines around the
        ' quoted grade name {1}.
        AddLanguageEntry("LMSGUI-D2LGradeNameError", "An  error occurred while trying to create the following grade on the" + _
                                                      " Desire2Learn server:" + vbCr + vbCr + "'{1}'" + vbCr + vbCr + "Please ensure that your grade name only contains" + _
                                                      " alpha-numeric values, spaces, hyphens, or periods.", False)
    End Sub

    ''' <summary>
    ''' Returns the LMS-specific text when oLMS has a LanguageID and the prefixed key exists, else
    ''' the shared text, else Nothing. With LanguageID PM, key LMSGUI-Institution finds
    ''' PM-LMSGUI-Institution, "Building"; key LMSGUI-LikeToDo has no PM- entry, so the plain key is
    ''' used.
    ''' </summary>
    Public Function DISPLAYTEXTWRAPPER(oLMS As TurningPoint.LMS.API.ILMSDescriptor, key As String, Optional ByVal key2 As String = Nothing) As String
        Dim retval As String = Nothing
        ' AndAlso stops before LanguageID is read when oLMS is Nothing.
        If (oLMS IsNot Nothing AndAlso oLMS.LanguageID IsNot Nothing) Then
            retval = DISPLAYTEXT(oLMS.LanguageID & "-" & key, key2)
        End If
        ' A missing prefixed key comes back as Nothing, which triggers this fallback; key2 goes to
        ' both lookups.
        If (retval Is Nothing) Then
            retval = DISPLAYTEXT(key, key2)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Unlike Messages.getMessage, a missing key gives Nothing rather than the key itself, so
    ''' callers must handle Nothing. When Param1 is Nothing, String.Replace removes the {1} marker
    ''' instead of inserting text. The return type is Object, but the value is a String or Nothing.
    ''' </summary>
    Public Function DISPLAYTEXT(ByVal key As String, ByVal Param1 As String) As Object
        If ControlModule.DISPLAYTEXT.ContainsKey(key) Then
            Return ControlModule.DISPLAYTEXT(key).Replace("{1}", Param1)
        Else
            Return Nothing
        End If
    End Function
End Module
End Namespace
End Namespace
