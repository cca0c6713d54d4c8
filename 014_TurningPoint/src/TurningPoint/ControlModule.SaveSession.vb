' Handles the end of a polling session: checking numeric answers, unzipping archives, and packing
' the current-session folder into a .tpz zip archive. CheckForSaveSession decides whether to save,
' either by asking the user or silently. It calls SavePresentationCopies to write tagged
' presentations into the current-session folder, then SaveSession to zip that folder. After an
' accepted save or a declined prompt, it empties the folder and starts a fresh session document.
' All steps share state through m_oData, m_oSettings, m_oToolBarMenus and PPApp, and the copies
' must exist before zipping because the zip picks up whatever the folder holds.
#Region " Imports "

Imports Excel = Microsoft.Office.Interop.Excel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Data.OleDb
Imports System.IO
Imports System.Reflection
Imports System.Management
Imports System.Math
Imports TurningPoint.TPSessionLibrary

#End Region ' Imports

#Region " ControlModule "

Namespace TurningPoint
Partial Module ControlModule

    ' STRUCTURE for Slicing lists

    Public Function CheckNumericResponse(ByVal Resp As String, ByVal Max As String, ByVal Min As String, ByVal CorrectAnswer As String) As Boolean
        ' Three modes: a non-empty Max means an inclusive range check, a non-empty CorrectAnswer
        ' means an exact match, and with neither set any response passes; the result stays False
        ' unless a branch sets it.
        Dim Max1, Min1 As Double

        ' Only Max switches range mode on, and Min is converted without a check, so an empty or
        ' non-numeric Min with a non-empty Max makes CDbl throw.
        If Max <> "" Then
            Max1 = CDbl(Max)
            Min1 = CDbl(Min)

            If IsNumeric(Resp) Then
                ' Bounds are inclusive: with Min "5" and Max "10", "5" and "10" pass while "10.01"
                ' and "abc" fail.
                If CDbl(Resp) >= Min1 AndAlso CDbl(Resp) <= Max1 Then
                    CheckNumericResponse = True
                End If
            End If
        Else
            If CorrectAnswer <> "" Then
                If (IsNumeric(Resp)) Then
                    ' The comparison is numeric, not textual, so "2.0" matches a correct answer of
                    ' "2".
                    If CDbl(Resp) = CDbl(CorrectAnswer) Then
                        CheckNumericResponse = True
                    End If
                End If
            Else
                ' With no range and no correct answer, even a non-numeric response counts as
                ' correct.
                CheckNumericResponse = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns False if the archive cannot be opened, if extraction reports failure, or if any
    ''' exception is thrown, so callers never see an exception from here.
    ''' </summary>
    Public Function UnZipFile(ByVal ZipPath As String, ByVal ExtractPath As String, Optional ByVal bSetPassword As Boolean = False) As Boolean
        Dim objZip As New Chilkat.Zip()

        Try
            objZip.UnlockComponent("ZIP_UNLOCK_CODE_PLACEHOLDER")

            If Not objZip.OpenZip(ZipPath) Then Return False
            ' Chilkat's Unzip returns the number of files extracted, or a negative value on
            ' failure.
            If objZip.Unzip(ExtractPath) < 0 Then
                objZip.CloseZip()
                Return False
            End If
            objZip.CloseZip()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "SaveSession"

    ''' <summary>
    ''' Returns False only when the user cancels the prompted save dialog or the session archive
    ''' cannot be written. The current session folder is then kept so nothing is lost.
    ''' </summary>
    Public Function CheckForSaveSession(Optional ByVal Shutdown As Boolean = False) As Boolean
        ' Runs the save only when there is session data that has not just been saved; in every
        ' path that returns True, the current-session folder is then emptied.
        Dim SessionSaved As Boolean = False, fi() As IO.FileInfo, dice As IO.DirectoryInfo, Resp As Integer, Rslt As System.Windows.Forms.DialogResult, cancel As Boolean

        If m_oData.HasSessionData Then
            If Not m_oData.JustSaved Then
                ' OrElse short-circuits, so silent save skips the prompt entirely; answering No
                ' still writes a backup archive when BackupSessions is on.
                If m_oSettings.PresentationSettings.SilentSave OrElse TPMessageBox(DISPLAYTEXT("CtlMod-SaveSessionMsg"), "TurningPoint", MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                    'Adding a save presentation call to save PPT files in Session
                    SavePresentationCopies()

                    ' Runs after SavePresentationCopies so that the presentation copies are
                    ' already in the folder that SaveSession zips.
                    Rslt = SaveSession()

                    ' In silent mode SaveSession returns Cancel even when it saves, because no dialog
                    ' runs, so the SilentSave test keeps that from counting as a user cancel.
                    If Rslt = DialogResult.Abort OrElse (Rslt = DialogResult.Cancel AndAlso Not m_oSettings.PresentationSettings.SilentSave) Then
                        'The user clicked cancel or the archive was not written, do not clean temp files
                        Return False
                    End If
                ElseIf m_oSettings.PresentationSettings.BackupSessions Then
                    SaveSession(True)
                End If
            End If

            ' Reached after a successful save or a declined prompt; if the prompt was declined and
            ' backups are off, the session data is discarded here.
            Call DeleteFiles(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession), True, True)
            If Shutdown = False Then
                'create new empty session document
                m_oData.CreateSessionDocument(False)
                ' Index 1 leaves the new session without a participant list; otherwise the
                ' selected .tpl file is reloaded, and any failure while doing so also falls back
                ' to no list.
                If m_oToolBarMenus.ParticipantsIndex = 1 Then
                    m_oData.RemoveParticipantList()
                Else
                    Try
                        m_oData.WriteExistingParticipantList(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & m_oToolBarMenus.ParticipantList + ".tpl")
                    Catch exc As Exception
                        m_oData.RemoveParticipantList()
                    End Try
                End If

                m_oDataSlicing.Clear()
            End If
        Else
            ' With no session data, nothing is saved, but leftover files are still removed.
            Call DeleteFiles(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession), True, True)
        End If

        Return True
    End Function

    ''' <summary>
    ''' For each open presentation tagged IncludeSession = "True", writes a copy into the
    ''' current-session folder named after the presentation. For example, with PowerPoint version
    ''' above 11, "Quiz.pptm" becomes Quiz.pptm and an extensionless "Presentation1" becomes
    ''' Presentation1.pptx; older versions always produce .ppt.
    ''' </summary>
    Public Sub SavePresentationCopies(Optional ByVal ClearTags As Boolean = True)
        Dim PresCnt As Integer, pres As PowerPoint.Presentation, PresNme As String
        Dim PresPath As String

        For Each pres In PPApp.Presentations
            If pres.Tags("IncludeSession") = "True" Then
                If Val(PPApp.Version) > 11 Then
                    ' The length test keeps Substring(Length - 5) from throwing on names shorter
                    ' than five characters.
                    If pres.Name.Length > 4 AndAlso pres.Name.Substring(pres.Name.Length - 5).ToLower = ".pptx" Then
                        PresNme = pres.Name.Substring(0, pres.Name.Length - 5)
                        PresPath = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) + "\" & PresNme & ".pptx"
                    Else
                        If pres.Name.Length > 4 AndAlso pres.Name.Substring(pres.Name.Length - 5).ToLower = ".pptm" Then
                            PresNme = pres.Name.Substring(0, pres.Name.Length - 5)
                            PresPath = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) + "\" & PresNme & ".pptm"
                        Else
                            PresNme = pres.Name
                            PresPath = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) + "\" & PresNme & ".pptx"
                        End If
                    End If

                    ' An old copy is removed first; if deletion fails, for example because the
                    ' file is locked, the later branch saves the presentation in place instead of
                    ' copying.
                    If File.Exists(PresPath) Then
                        Try
                            File.Delete(PresPath)
                        Catch ex As Exception
                        End Try
                    End If

                    If Not File.Exists(PresPath) Then
                        SetTaskPane(pres)
                        pres.SaveCopyAs(PresPath, PowerPoint.PpSaveAsFileType.ppSaveAsDefault, )
                    Else
                        SetTaskPane(pres)
                        pres.Save()
                    End If
                Else
                    If pres.Name.Length > 3 AndAlso pres.Name.Substring(pres.Name.Length - 4).ToLower = ".ppt" Then
                        PresNme = pres.Name.Substring(0, pres.Name.Length - 4)
                    Else
                        PresNme = pres.Name
                    End If
                    PresPath = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) + "\" & PresNme & ".ppt"

                    If File.Exists(PresPath) Then
                        Try
                            File.Delete(PresPath)
                        Catch ex As Exception
                        End Try
                    End If

                    If Not File.Exists(PresPath) Then
                        ' Versions above 9 use SaveCopyAs; older ones save in place and copy the
                        ' file from the presentation's own folder, only if it exists there under
                        ' that name.
                        If Val(PPApp.Version) > 9 Then
                            pres.SaveCopyAs(PresPath)
                        Else
                            pres.Save()
                            If File.Exists(pres.Path + "\" + PresNme + ".ppt") Then
                                File.Copy(pres.Path + "\" + PresNme + ".ppt", PresPath)
                            End If
                        End If
                    Else
                        pres.Save()
                    End If
                End If
                ' Removing the tag means a presentation is carried into the next session only if
                ' it is tagged again; pass ClearTags False to keep it.
                If ClearTags Then pres.Tags.Delete("IncludeSession")
            End If
        Next

        If PPApp IsNot Nothing Then
            If PPApp.Presentations.Count > 0 AndAlso PPApp.ActivePresentation IsNot Nothing Then
                SetTaskPane(PPApp.ActivePresentation)
            End If
        End If

        ReleaseCOMObjects(pres)
    End Sub

    ''' <summary>
    ''' Zips the current-session folder only if it contains TPSession.xml. Otherwise nothing is
    ''' written and Cancel is returned. Abort means the archive write failed. Cancel is also
    ''' returned for silent and backup saves, and when the dialog was cancelled, even though an
    ''' archive was written in each of those cases.
    ''' </summary>
    Public Function SaveSession(Optional ByVal Backup As Boolean = False, Optional ByVal Recovered As Boolean = False, Optional ByRef fileName As String = Nothing) As DialogResult
        Dim fVal As Double, fio As FileInfo, FlNo As Integer, FlAr() As String, RespVal As Integer, ExcludeList As Chilkat.StringArray
        Dim NewZip As Chilkat.Zip = New Chilkat.Zip
        Dim dr As Integer, s As String
        Dim strFileName As String
        Dim SaveStatus As DialogResult = Windows.Forms.DialogResult.Cancel
        Dim SaveFDlg As SaveFileDialog

        FlAr = Directory.GetFiles(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession))
        ExcludeList = New Chilkat.StringArray

        NewZip.UnlockComponent("ZIP_UNLOCK_CODE_PLACEHOLDER")

        'Always clean up Download Participants (2) and Participants at location (1)
        If m_oToolBarMenus.ParticipantsIndex = 2 OrElse m_oToolBarMenus.ParticipantsIndex > 2 OrElse m_oToolBarMenus.InputSourceIndex <> 1 And m_oToolBarMenus.ParticipantsIndex > 1 Then
            If Not Backup Then
                m_oData.UpdateParticipantList()
            End If
        End If

        For FlNo = 0 To UBound(FlAr)
            If Path.GetFileName(FlAr(FlNo)) = "TPSession.xml" Then
                ' The name starts with "Recovered" or "New Session" and ends with the current date
                ' and time, with slashes and colons turned into hyphens because Windows file names
                ' cannot contain them; the format follows the machine's culture.
                strFileName = (IIf(Recovered, "Recovered ", "New Session ") & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-"))
                'SESSION *.tpz file
                'Do not prompt if Backup or silent save
                If Not Backup Then
                    SaveFDlg = New SaveFileDialog
                    SaveFDlg.Title = "TurningPoint - " & DISPLAYTEXT("CtlMod-SaveSessionTitle")
                    SaveFDlg.DefaultExt = ".tpz"
                    SaveFDlg.OverwritePrompt = True
                    SaveFDlg.ValidateNames = True
                    SaveFDlg.CheckPathExists = True
                    SaveFDlg.Filter = DISPLAYTEXT("BtnSvEdSessFilter") & " (*.tpz) |*.tpz"
                    SaveFDlg.FilterIndex = 0
                    SaveFDlg.InitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Sessions)
                    SaveFDlg.FileName = strFileName
                    'Do not show the save dialog if silent save is ON.
                    If Not m_oSettings.PresentationSettings.SilentSave Then
                        SaveStatus = SaveFDlg.ShowDialog()
                        ' A cancelled dialog does not abandon the save; the archive goes to the
                        ' backup folder under the generated name.
                        If SaveStatus = Windows.Forms.DialogResult.Cancel Then
                            'Hit cancel so save session under Backup Sessions folder.
                            NewZip.NewZip(m_oSettings.GetPath(Settings.TurningPointPaths.BackupSessions) & "\" & strFileName & ".tpz")
                        Else
                            NewZip.NewZip(SaveFDlg.FileName)
                        End If
                    Else
                        ' In silent mode, the archive goes straight into the Sessions folder and
                        ' SaveStatus stays Cancel because no dialog ran.
                        NewZip.NewZip(SaveFDlg.InitialDirectory & "\" & strFileName & ".tpz")
                    End If
                    ' Without a dialog shown, this returns the generated name with no folder or
                    ' extension; backup saves leave fileName untouched.
                    fileName = SaveFDlg.FileName
                Else
                    NewZip.NewZip(m_oSettings.GetPath(Settings.TurningPointPaths.BackupSessions) & "\" & strFileName & ".tpz")
                End If

                'PowerPoint files are only added to the session when the Include PowerPoint
                'in Session setting is on. Otherwise they are excluded.
                If Not m_oSettings.PresentationSettings.IncludePPT Then
                    'Exclude ppt file from session
                    ExcludeList.Clear()
                    ' These patterns cover PowerPoint presentation, template, show and add-in
                    ' extensions, so no presentation file enters the archive.
                    ExcludeList.Append("*.pptx")
                    ExcludeList.Append("*.ppt")
                    ExcludeList.Append("*.pptm")
                    ExcludeList.Append("*.potx")
                    ExcludeList.Append("*.pot")
                    ExcludeList.Append("*.potm")
                    ExcludeList.Append("*.ppsx")
                    ExcludeList.Append("*.ppsm")
                    ExcludeList.Append("*.pps")
                    ExcludeList.Append("*.ppam")
                    ExcludeList.Append("*.ppa")
                    NewZip.SetExclusions(ExcludeList)
                End If

                NewZip.AppendFromDir = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession)
                ' True makes the append recursive, so subfolders of the current-session folder are
                ' archived as well.
                NewZip.AppendFiles("*", True)
                If Not NewZip.WriteZipAndClose() Then Return Windows.Forms.DialogResult.Abort

                Return SaveStatus
            End If
        Next

        ' Reached only when the folder holds no TPSession.xml, so no archive is created.
        NewZip = Nothing
        Return SaveStatus
    End Function

    ''' <summary>
    ''' Takes the file name from the path and strips the last dot plus three characters, so
    ''' "C:\Out\Results.csv" gives "Results". A path with no dot, or with fewer than three
    ''' characters after the last dot, makes Remove throw.
    ''' </summary>
    Public Function SaveCSVFile(ByVal SessionFileName As String, ByVal oSession As TPSession, Optional ByVal index As Integer = -1) As Boolean
        Dim oStr As String = SessionFileName
        Dim s As String = ""

        oStr = SessionFileName.Substring(SessionFileName.LastIndexOf("\") + 1)
        oStr = oStr.Remove(oStr.LastIndexOf("."), 4)

        s = GetCSVFormat(oStr, oSession, index)

        ' Empty CSV text writes no file and returns False.
        If Not (s = "") Then
            IO.File.WriteAllText(SessionFileName, s)
            Return True
        End If
        Return False
    End Function

#End Region

End Module
End Namespace
#End Region
