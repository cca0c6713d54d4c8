' Builds gradebook export text from a finished polling session, names sessions for saving, prunes
' old backup session files, and fills a team MVP table on the current slide show slide.
' GetCSVFormat picks one layout from the CSVFormat setting, writes a CSV string row by row, and
' returns "" to signal that nothing should be saved, after showing a message box. The A2Z layout
' checks each participant row with ValidateA2ZFields. FillTeamMVPs reads and advances the module
' field m_iMVPIndex, so repeated calls page through the groups ten at a time.
Namespace TurningPoint
Partial Module ControlModule

    ''' <summary>
    ''' Returns CSV text for oSession, or for the Custom format the export path left in the session
    ''' management form. index is used only by the Custom case, where it must be a valid row of that
    ''' form's session list.
    ''' </summary>
    Private Function GetCSVFormat(ByVal SessionName As String, ByVal oSession As TPSessionLibrary.TPSession, Optional ByVal index As Integer = -1) As String
        Dim sb As New System.Text.StringBuilder
        ' bMissingLMSID and bAddedToList are shared by all cases: the first records that at least
        ' one participant was skipped for lacking an ID, the second that at least one row was
        ' written.
        Dim bMissingLMSID = False
        Dim oParticipant As TPSessionLibrary.TPParticipant
        If oSession IsNot Nothing AndAlso oSession.QuestionCount > 0 Then
            ' Commas in the session name would split the header cell into extra columns, so they
            ' become dashes, e.g. "Quiz 1, Part A" becomes "Quiz 1- Part A".
            SessionName = SessionName.Replace(",", "-")
            Dim bAddedToList As Boolean = False
            Select Case m_oSettings.PresentationSettings.CSVFormat
                ' Header and rows are fully double-quoted here; each row pairs the "Blackboard
                ' User ID" header value with the participant's Score.
                Case TPPresentationSettings.CSVSaveFormat.Blackboard
                    sb.AppendLine("""Username"",""" & SessionName + """")
                    For Each oParticipant In oSession.ParticipantList.Participants
                        ' Participants with an empty ID are left out; they only raise the missing
                        ' ID warning after the loop.
                        If oParticipant.Header("Blackboard User ID") <> "" Then
                            sb.AppendLine("""" & oParticipant.Header("Blackboard User ID") & """,""" & oParticipant.Score & """")
                            bAddedToList = True
                        Else
                            bMissingLMSID = True
                        End If
                    Next oParticipant
                    ' If nobody had an ID the export is abandoned with "", so an export holding
                    ' only a header line is never returned.
                    If bAddedToList = False Then
                        TPMessageBox(DISPLAYTEXT("CSVNoIDField"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Return ""
                    End If
                    If bMissingLMSID Then
                        TPMessageBox(DISPLAYTEXT("MissingLMSID"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    End If
                ' Same rules as the case above, but unquoted and keyed by the "WebCT ID" header.
                Case TPPresentationSettings.CSVSaveFormat.WebCT
                    sb.AppendLine("User ID," & SessionName)
                    For Each oParticipant In oSession.ParticipantList.Participants
                        If oParticipant.Header("WebCT ID") <> "" Then
                            sb.AppendLine(oParticipant.Header("WebCT ID") & "," & oParticipant.Score)
                            bAddedToList = True
                        Else
                            bMissingLMSID = True
                        End If
                    Next oParticipant
                    If bAddedToList = False Then
                        TPMessageBox(DISPLAYTEXT("CSVNoIDField"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Return ""
                    End If
                    If bMissingLMSID = True Then
                        TPMessageBox(DISPLAYTEXT("MissingLMSID"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    End If
                ' No header row. Each row is ID, Score, then the session's possible total,
                ' repeated on every line.
                Case TPPresentationSettings.CSVSaveFormat.Sakai
                    ' The total sums MaxPoints over non-anonymous questions only, e.g. questions
                    ' worth 2, 3 and an anonymous 5 give 5.
                    Dim dTotalPoints As Double = 0
                    For Each oQuestion As TPSessionLibrary.TPQuestion In oSession.oQuestions
                        If oQuestion.Anonymous = False Then
                            dTotalPoints += oQuestion.MaxPoints
                        End If
                    Next
                    Dim sSakaiID As String = ""
                    For Each oParticipant In oSession.ParticipantList.Participants
                        If oParticipant.DeviceID <> "" Then
                            ' The ID is left-padded with zeros to six characters, so "123" becomes
                            ' "000123"; longer values are kept whole.
                            sSakaiID = oParticipant.Header("Device ID").PadLeft(6, "0"c)
                            sb.AppendLine(sSakaiID & "," & oParticipant.Score & "," & dTotalPoints)
                        Else
                            bMissingLMSID = True
                        End If
                    Next
                    ' This case never sets bAddedToList, so when every participant is skipped the
                    ' warning appears and an empty string is returned through sb.
                    If bMissingLMSID = True Then
                        TPMessageBox(DISPLAYTEXT("MissingLMSID"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    End If
                ' Builds the same rows as the case above, with the same padding and total.
                Case TPPresentationSettings.CSVSaveFormat.Moodle
                    'Moodle:  ID Number,Score,MaxPoints
                    Dim dTotalPoints As Double = 0
                    For Each oQuestion As TPSessionLibrary.TPQuestion In oSession.oQuestions
                        If oQuestion.Anonymous = False Then
                            dTotalPoints += oQuestion.MaxPoints
                        End If
                    Next
                    Dim sSakaiID As String = ""
                    For Each oParticipant In oSession.ParticipantList.Participants
                        If oParticipant.DeviceID <> "" Then
                            sSakaiID = oParticipant.Header("Device ID").PadLeft(6, "0"c)
                            sb.AppendLine(sSakaiID & "," & oParticipant.Score & "," & dTotalPoints)
                        Else
                            bMissingLMSID = True
                        End If
                    Next
                    If bMissingLMSID = True Then
                        TPMessageBox(DISPLAYTEXT("MissingLMSID"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    End If
                ' The trailing "#" column fills the end-of-line indicator column named in the
                ' header.
                Case TPPresentationSettings.CSVSaveFormat.D2L
                    sb.AppendLine("Username,Last Name,First Name," & SessionName & " Points Grade,End-of-Line Indicator")
                    For Each oParticipant In oSession.ParticipantList.Participants
                        ' Userinfo is the key here; names and CalculatePoints fill the remaining
                        ' columns.
                        If oParticipant.Userinfo <> "" Then
                            sb.AppendLine(oParticipant.Userinfo & "," & oParticipant.LastName & "," & oParticipant.FirstName & "," & oParticipant.CalculatePoints() & ",#")
                            bAddedToList = True
                        Else
                            bMissingLMSID = True
                        End If
                    Next
                    If bAddedToList = False Then
                        TPMessageBox(DISPLAYTEXT("CSVNoIDField"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Return ""
                    End If
                    If bMissingLMSID = True Then
                        ' The message lists the three required fields, username, first name and
                        ' last name, and says skipped students are not included.
                        TPMessageBox(DISPLAYTEXT("MissingLMSMultiple") & DISPLAYTEXT("Settings-Username") & ", " & DISPLAYTEXT("FieldFName") & ", " & DISPLAYTEXT("FieldLName") & "." & vbCrLf & DISPLAYTEXT("StudentsNotIncluded"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    End If

                Case TPPresentationSettings.CSVSaveFormat.GradeSpeed 'Export to the GradeSpeed gradebook (there are many fields but only two used)
                    For Each oParticipant In oSession.ParticipantList.Participants
                        If oParticipant.Userinfo <> "" Then
                            ' Userinfo is passed through LTrimZeros before writing, and the value
                            ' written is Points rather than Score.
                            sb.AppendLine(LTrimZeros(oParticipant.Userinfo) & "," & oParticipant.Points)
                            bAddedToList = True
                        Else
                            bMissingLMSID = True
                        End If
                    Next
                    If bAddedToList = False Then
                        TPMessageBox(DISPLAYTEXT("CSVNoIDField"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Return ""
                    End If
                    If bMissingLMSID = True Then
                        TPMessageBox(DISPLAYTEXT("MissingLMSID"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    End If

                ' Two quoted columns, Userinfo and Points, with no header row.
                Case TPPresentationSettings.CSVSaveFormat.Progressbook
                    For Each oParticipant In oSession.ParticipantList.Participants
                        If oParticipant.Userinfo <> "" Then
                            sb.AppendLine("""" & oParticipant.Userinfo & """,""" & oParticipant.Points & """")
                            bAddedToList = True
                        Else
                            bMissingLMSID = True
                        End If
                    Next
                    If bAddedToList = False Then
                        TPMessageBox(DISPLAYTEXT("CSVNoIDField"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Return ""
                    End If
                    If bMissingLMSID = True Then
                        TPMessageBox(DISPLAYTEXT("MissingLMSID"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    End If

                ' The maximum is summed from oSession.Questions in the same way as the totals
                ' above, counting only non-anonymous questions.
                Case TPPresentationSettings.CSVSaveFormat.A2Z
                    Dim dMaxTotal As Double = 0
                    For Each oQuestion As TPSessionLibrary.TPQuestion In oSession.Questions
                        If oQuestion.Anonymous = False Then
                            dMaxTotal += oQuestion.MaxPoints
                        End If
                    Next

                    Dim alParticipants As New List(Of TPSessionLibrary.TPParticipant) 'a list of all participants who responded
                    For Each oQuestion As TPSessionLibrary.TPQuestion In oSession.Questions
                        If oQuestion.Anonymous = False Then
                            For Each oResponse As TPSessionLibrary.TPResponse In oQuestion.Responses
                                ' Participants are gathered in the order they first answered a
                                ' non-anonymous question, so Contains keeps each one listed once.
                                If Not alParticipants.Contains(oResponse.Participant) Then
                                    alParticipants.Add(oResponse.Participant)
                                End If
                            Next
                        End If
                    Next
                    'Add participants not in responses array
                    For Each oParticipant In oSession.ParticipantList.Participants
                        ' Participants not yet listed are added here, including those with no
                        ' responses and those who answered only anonymous questions.
                        If Not alParticipants.Contains(oParticipant) Then
                            alParticipants.Add(oParticipant)
                        End If
                    Next

                    ' Four metadata lines precede the student rows; the blank middle cell gives
                    ' each of them three columns.
                    sb.AppendLine("Asn Name,," & SessionName)
                    sb.AppendLine("Max Points,," & dMaxTotal.ToString())
                    ' The date is written month-day-year with no zero padding, taken from the
                    ' clock at export time.
                    sb.AppendLine("Asn Date,," & Now.Month.ToString() & "-" & Now.Day.ToString() & "-" & Now.Year.ToString())
                    sb.AppendLine("Begin Students")

                    For Each oParticipant In alParticipants
                        ' A row needs a first name, a last name and a "Student ID" header; anyone
                        ' missing one is skipped and flagged.
                        If ValidateA2ZFields(oParticipant) Then
                            sb.AppendLine(oParticipant.LastName & " - " & oParticipant.FirstName & "," & oParticipant.Header("Student ID") & "," & oParticipant.CalculatePoints().ToString)
                            bAddedToList = True
                        Else
                            bMissingLMSID = True
                        End If
                    Next
                    ' With no valid student the buffer is cleared, so the final return yields ""
                    ' while the other branch keeps the partial export.
                    If bAddedToList = False Then
                        System.Windows.Forms.MessageBox.Show(DISPLAYTEXT("NoStudentMatches"), "TurningPoint")
                        sb.Remove(0, sb.Length)
                    ElseIf bMissingLMSID = True Then
                        System.Windows.Forms.MessageBox.Show(DISPLAYTEXT("MissingLMSMult"), "TurningPoint")
                    End If
                Case TPPresentationSettings.CSVSaveFormat.Custom
                    'SL-507
                    Dim oShowSessionManagement As New frmSessionMgmt(1, "", False)
                    ' The form is shrunk to 1 by 1 at the origin, borderless and absent from the
                    ' taskbar, so it can be driven through its steps almost unseen.
                    oShowSessionManagement.Size = New Point(1, 1)
                    oShowSessionManagement.Location = New Point(0, 0)
                    oShowSessionManagement.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                    oShowSessionManagement.ShowInTaskbar = False
                    oShowSessionManagement.Show()

                    ' The session row must be selected before ChangeStep moves the form past its
                    ' first step.
                    oShowSessionManagement.SessionView.Items(index).Selected = True
                    oShowSessionManagement.ChangeStep(True)

                    ' Turning on schemes makes the scheme list the source for the next step.
                    oShowSessionManagement.ChkUseSchemes.Checked = True

                    Dim bSchemeFound As Boolean = False
                    Dim i As Integer
                    ' The saved scheme name is matched against list item text with ".tpx"
                    ' appended, e.g. setting "Grades" matches item "Grades.tpx".
                    For i = 0 To oShowSessionManagement.SchemeView.Items.Count - 1
                        If oShowSessionManagement.SchemeView.Items(i).Text = m_oSettings.PresentationSettings.CSVCustomScheme + ".tpx" Then
                            bSchemeFound = True
                            Exit For
                        End If
                    Next
                    ' After Exit For, i still points at the matching item; the loop is left only
                    ' on a match, so i is used only when bSchemeFound is set.
                    If bSchemeFound Then
                        oShowSessionManagement.SchemeView.Items(i).Selected = True
                        ' Three more steps take the form from scheme selection to its export step,
                        ' where txtExport holds the destination.
                        oShowSessionManagement.ChangeStep(True)
                        oShowSessionManagement.ChangeStep(True)
                        oShowSessionManagement.ChangeStep(True)
                        ' The path is read before the form is closed; callers receive this path,
                        ' not CSV text, in this case.
                        Dim strLocAndName As String = oShowSessionManagement.txtExport.Text
                        oShowSessionManagement.m_bExportSaved = True
                        oShowSessionManagement.ExitSessionManagement()
                        oShowSessionManagement.Close()
                        Return strLocAndName
                    Else
                        oShowSessionManagement.Close()
                        Return ""
                    End If
                ' Any other setting value produces no export.
                Case Else
                    Return ""
            End Select
            ' Every case that did not return early reaches here; an empty buffer also gives "".
            Return sb.ToString
        End If
        ' Reached when the session is Nothing or has no questions, so an empty session always
        ' shows this message and exports nothing.
        TPMessageBox(DISPLAYTEXT("NoQuesData"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        Return ""
    End Function


    ''' <summary>
    ''' True only when FirstName, LastName and the "Student ID" header are all non-empty; the
    ''' participant is only read, not changed.
    ''' </summary>
    Private Function ValidateA2ZFields(ByRef participant As TPSessionLibrary.TPParticipant) As Boolean
        If participant.FirstName = "" OrElse participant.LastName = "" OrElse participant.Header("Student ID") = "" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creates a default name for the session based on the name of the presentation and the current date and time.
    ''' </summary>
    ''' <returns>A string to appear as the default name in the save dialog.</returns>
    ''' <remarks></remarks>
    Public Function CreateSessionName() As String
        ' Slashes, backslashes and colons from the local date and time formats become dots, so a
        ' time such as "10:45" turns into "10.45" and the name can serve as a file name.
        Try
            Return PPApp.ActivePresentation.Name & " " & Now.ToShortDateString().Replace("\", ".").Replace("/", ".") & " " & Now.ToShortTimeString().Replace(":", ".")
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' If the presentation name cannot be read, for example when no presentation is active
            ' and the access throws, the name falls back to the date and time alone.
            Return Now.ToShortDateString().Replace("\", ".").Replace("/", ".") & " " & Now.ToShortTimeString().Replace(":", ".")
        End Try
    End Function

    ''' <summary>
    ''' Deletes backup session files every week after that file is saved
    ''' Files are saved in the backup directory when questions are asked and they are saved with filename of date, time, presentation, and questionindex
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CleanBackupFolder()
        Dim Filename As String
        ' GetFiles is outside any Try, so an exception from a missing backup folder reaches the
        ' caller.
        Dim myFiles() As String = System.IO.Directory.GetFiles(m_oSettings.GetPath(Settings.TurningPointPaths.BackupSessions))
        For Each Filename In myFiles
            ' DateDiff by day counts calendar-day boundaries, not elapsed 24-hour spans; with
            ' BackupMaintenance set to 7, a file created seven calendar days ago is removed, and a
            ' setting of 0 removes every file.
            If (DateDiff(DateInterval.Day, System.IO.File.GetCreationTime(Filename), Now()) >= m_oSettings.PresentationSettings.BackupMaintenance) Then
                Try
                    ' Recycle is tried first; if it throws, the file is deleted outright, and a
                    ' failing delete is ignored so one locked file does not stop the loop.
                    Recycle(Filename)
                Catch ex As Exception
                    Try
                        System.IO.File.Delete(Filename)
                    Catch ex2 As Exception

                    End Try
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the slide's scores table with up to ten team MVP rows, starting from the group at
    ''' m_iMVPIndex.
    ''' </summary>
    Public Sub FillTeamMVPs()
        Dim iRow As Integer
        Dim aMVPData() As String
        Dim iTGIndex, iMVPRow, iMVPCount As Integer
        Dim tblTeamScores As Microsoft.Office.Interop.PowerPoint.Table = Nothing
        ' The table is the first shape tagged IsScores; after Exit For, iTGIndex keeps that
        ' shape's index for the nudges below.
        For iTGIndex = 1 To m_oCurrentShowSlide.Shapes.Count
            If m_oCurrentShowSlide.Shapes(iTGIndex).Tags("IsScores") = "True" Then
                tblTeamScores = m_oCurrentShowSlide.Shapes(iTGIndex).Table
                Exit For
            End If
        Next iTGIndex
        ' Slides without a tagged table are left untouched.
        If tblTeamScores Is Nothing Then Exit Sub
        ' Rows 1 to 11 of the first three columns are cleared, and row 1 gets the header labels,
        ' so rows from an earlier page do not linger when fewer MVPs follow.
        For iRow = 1 To 11
            tblTeamScores.Cell(iRow, 1).Shape.TextFrame.TextRange.Text = IIf(iRow = 1, DISPLAYTEXT("frmPartMergeOptPts"), "")
            tblTeamScores.Cell(iRow, 2).Shape.TextFrame.TextRange.Text = IIf(iRow = 1, DISPLAYTEXT("Slides-Team"), "")
            tblTeamScores.Cell(iRow, 3).Shape.TextFrame.TextRange.Text = IIf(iRow = 1, DISPLAYTEXT("Slides-Participant"), "")
        Next iRow
        ' When the version number parses above 11, the shape is moved down and back up by 0.01,
        ' leaving its position unchanged, and DoEvents lets pending window messages run before
        ' continuing.
        If Val(PPApp.Version) > 11 Then
            m_oCurrentShowSlide.Shapes(iTGIndex).IncrementTop(0.01)
            m_oCurrentShowSlide.Shapes(iTGIndex).IncrementTop(-0.01)
            System.Windows.Forms.Application.DoEvents()
        End If
        ' The Length test holds for any existing array, so this block runs whenever GroupIndex is
        ' set.
        If Not m_oData.m_oGroupInfo.GroupIndex Is Nothing AndAlso m_oData.m_oGroupInfo.GroupIndex.Length >= 0 Then
            ' An index past the last group wraps to the first, which restarts paging after the
            ' final page was shown.
            If m_iMVPIndex > m_oData.m_oGroupInfo.GroupIndex.Length - 1 Then
                m_iMVPIndex = 0
            End If
            iMVPRow = 2
            iMVPCount = 0
            ' Table rows 2 to 11 receive at most ten entries; groups for which ReturnTeamMVP
            ' returns Nothing are skipped without using a row.
            For iRow = m_iMVPIndex To m_oData.m_oGroupInfo.GroupIndex.Length - 1
                If iMVPRow > 11 Then Exit For
                aMVPData = ReturnTeamMVP(iRow)
                If Not aMVPData Is Nothing Then
                    iMVPCount = iMVPCount + 1
                    tblTeamScores.Cell(iMVPRow, 1).Shape.TextFrame.TextRange.Text = aMVPData(0)
                    tblTeamScores.Cell(iMVPRow, 2).Shape.TextFrame.TextRange.Text = aMVPData(1)
                    ' When ParticipantsIndex is 1, the participant column shows a numbered label,
                    ' e.g. the third shown MVP gets the label text followed by " 3", instead of
                    ' aMVPData(2).
                    If m_oToolBarMenus.ParticipantsIndex = 1 Then
                        tblTeamScores.Cell(iMVPRow, 3).Shape.TextFrame.TextRange.Text = DISPLAYTEXT("CtlMod-Part") & " " & iMVPCount
                    Else
                        tblTeamScores.Cell(iMVPRow, 3).Shape.TextFrame.TextRange.Text = aMVPData(2)
                    End If

                    If Val(PPApp.Version) > 11 Then
                        m_oCurrentShowSlide.Shapes(iTGIndex).IncrementTop(0.01)
                        m_oCurrentShowSlide.Shapes(iTGIndex).IncrementTop(-0.01)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    iMVPRow = iMVPRow + 1
                End If
            Next iRow
            tblTeamScores = Nothing
            ' The next call starts at iRow. With 15 groups that all have MVPs, the first call
            ' shows groups 0 to 9 and stores 10; the second shows 10 to 14 and stores 15, which
            ' the wrap check resets to 0.
            m_iMVPIndex = iRow
        End If
    End Sub
End Module
End Namespace
