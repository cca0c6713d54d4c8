' Runs the toolbar commands for participant lists, slide add-ons, help and several dialogs, and
' keeps the participant list display in step with the Participants folder. The import and delete
' commands copy or remove list files there. StartFileWatcher sets up a FileSystemWatcher on that
' folder, and its Changed, Deleted and Renamed events refill the lists. The import and delete
' commands turn the watcher's events off while they work and back on afterwards, so
' StartFileWatcher must have run before either is clicked. Lists are refreshed one of two ways:
' above PowerPoint version 11 through the participant task pane, otherwise by refilling the
' toolbar combo and reselecting the earlier name with SelectListFromName.
Option Strict Off
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Management
Imports System.IO


Namespace TurningPoint
Partial Public Class ToolBarMenus

    ''' <summary>
    ''' Copies each chosen .tpl or .tpp file into the Participants folder, then refreshes the lists.
    ''' If a copy fails, its error is shown and the loop goes on with the next file, so a multi-file
    ''' import can finish partly done.
    ''' </summary>
    Public Sub btnIPList_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ' Watcher events stay off for the whole import so the copies below don't fire
        ' PartDirChange once per file; the refresh is done once, further down.
        m_oFWatcher.EnableRaisingEvents = False

        CheckSlideEdit(True)

        Dim oDlg As New System.Windows.Forms.OpenFileDialog
        oDlg.Title = "TurningPoint - " & DISPLAYTEXT("TBar-ImpPlistDlgTitle")
        oDlg.DefaultExt = ".tpl"
        oDlg.InitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Participants)
        oDlg.Filter = DISPLAYTEXT("TBar-PListFilter") & " (*.tpl, *.tpp)|*.tpl;*.tpp"
        oDlg.RestoreDirectory = True
        oDlg.CheckFileExists = True
        oDlg.Multiselect = True

        If Not oDlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then

            Dim sOldList As String
            Dim sNewList As String
            ' The old selection is captured before any copy so the combo path below can reselect
            ' it after the refill.
            If Val(PPApp.Version) > 11 Then
                sOldList = m_sSelectedPList
            Else
                sOldList = cboPList.Text
            End If

            For Each sFile As String In oDlg.FileNames
                ' The file's name is appended to the Participants folder: "C:\Lists\class.tpl" gives
                ' "<Participants>\class.tpl".
                sNewList = m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & Path.GetFileName(sFile)
                ' A name not yet in the folder is copied straight away; copying without the
                ' overwrite flag means a file appearing in between raises an error, which is shown
                ' as a warning.
                If Not File.Exists(sNewList) Then
                    Try
                        File.Copy(sFile, sNewList)
                    Catch ex As Exception
                        TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End Try
                Else
                    ' On an existing name the user chooses: Yes overwrites it via the overwrite
                    ' flag, and No skips this file and keeps the folder copy.
                    If TPMessageBox(DISPLAYTEXT("TBar-MsgPListExists1") & vbCrLf & _
                        DISPLAYTEXT("TBar-MsgPListExists2"), "TurningPoint", MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        Try
                            File.Copy(sFile, sNewList, True)
                        Catch ex As Exception
                            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        End Try
                    End If

                End If
            Next

            ' Refresh the combo lists
            If Val(PPApp.Version) > 11 Then
                ' The task pane is refilled only if it exists and isn't disposed; otherwise this
                ' path does no refresh at all.
                If Not m_oPartTaskPane Is Nothing Then
                    If Not m_oPartTaskPane.IsDisposed Then
                        m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
                    End If
                End If
            Else
                ' After the refill, SelectListFromName restores the old name, or falls back to
                ' item 2 if that name is no longer in the combo.
                FillParticipantLists()

                'Preserve the setting from previous to new list
                SelectListFromName(sOldList)
            End If

        End If
        oDlg = Nothing

        ' This sits outside the dialog If, so the events come back on even when the user
        ' cancelled.
        m_oFWatcher.EnableRaisingEvents = True

    End Sub

    ''' <summary>
    ''' Sets the combo selection by name. Items are indexed from 1. With bNone it picks item 1 and
    ''' removes the participant list. Otherwise it selects the first item whose text equals Name
    ''' exactly; for example, Name "class" with "class" as item 4 gives ListIndex 4. With no match
    ''' it falls back to item 2.
    ''' </summary>
    Public Sub SelectListFromName(ByVal Name As String, Optional ByVal bNone As Boolean = False)
        'Selects the list in the combo from the list's name
        If bNone Then 'No list
            Me.cboPList.ListIndex = 1
            m_oData.RemoveParticipantList()

            Exit Sub
        End If

        ' The loop stops at the first match, so if names are duplicated the earlier item wins.
        For i As Integer = 1 To cboPList.ListCount
            If cboPList.List(i) = Name Then 'If this is the list user entering, set it 
                cboPList.ListIndex = i

                Exit Sub
            End If
        Next

        'If the selected list is a manually entered participant, put it on the end after the lists
        Me.cboPList.ListIndex = 2
        ' Only the fallback case writes the automatic participant list; a matched name leaves the
        ' data untouched.
        m_oData.WriteAutoParticipantList()
    End Sub

    ''' <summary>
    ''' Lets the user delete list files from the Participants folder, using the same watcher pause,
    ''' old-selection capture and two-path refresh as the import command.
    ''' </summary>
    Public Sub btnDPList_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        m_oFWatcher.EnableRaisingEvents = False
        CheckSlideEdit(True)

        ' The delete form gets the Participants folder and only the "tpl" extension.
        Dim oDelVote As New frmDelete(m_oSettings.GetPath(Settings.TurningPointPaths.Participants), "tpl")

        Dim sOldList As String
        If Val(PPApp.Version) > 11 Then
            sOldList = m_sSelectedPList
        Else
            sOldList = cboPList.Text
        End If

        ' The selection was read before the dialog, so if that list is deleted, SelectListFromName
        ' finds no match and falls back to item 2.
        oDelVote.ShowDialog()

        If Val(PPApp.Version) > 11 Then
            If Not m_oPartTaskPane Is Nothing Then
                If Not m_oPartTaskPane.IsDisposed Then
                    m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
                End If
            End If
        Else
            FillParticipantLists()

            'Preserve the setting from previous to new list
            SelectListFromName(sOldList)
        End If
        oDelVote = Nothing

        m_oFWatcher.EnableRaisingEvents = True

    End Sub

    ''' <summary>
    ''' Adds one answer-indicator type, picked by which button was clicked, to each eligible
    ''' selected slide, with a progress form while it runs.
    ''' </summary>
    Private Sub btnCIRectangle_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Dim sImage As String
        Dim eType As CAnsIndicator.CAIndicator

        If PPApp.Presentations.Count > 0 Then
            Dim oFProgress As New frmProgress
            Try
                Dim i As Integer = 1
                Dim oSlide As PowerPoint.Slide
                ' The button's DescriptionText must match one of these strings exactly; any other
                ' text leaves eType at its default value.
                Select Case Ctrl.DescriptionText
                    Case "Rectangle"
                        eType = CAnsIndicator.CAIndicator.Rectangle
                    Case "Checkmark"
                        eType = CAnsIndicator.CAIndicator.CheckMark
                    Case "Smiley Face"
                        eType = CAnsIndicator.CAIndicator.Smiley
                    Case "Star"
                        eType = CAnsIndicator.CAIndicator.Star
                    Case "Arrow"
                        eType = CAnsIndicator.CAIndicator.Arrow
                    Case "Blinking Rectangle"
                        eType = CAnsIndicator.CAIndicator.RectBlink
                    ' For Custom the user picks an image file. Cancelling leaves through Exit Sub,
                    ' and the Finally block still closes the progress form, which was never shown.
                    Case "Custom"
                        Dim oDlg As New System.Windows.Forms.OpenFileDialog
                        oDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                        oDlg.Filter = DISPLAYTEXT("TBar-ImageFiles") & "(*.bmp;*.jpg;*.gif;*.png;*.jpeg)|*.bmp;*.jpg;*.gif;*.png;*.jpeg"
                        oDlg.FilterIndex = 1
                        If oDlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                        Try

                        Catch ex As Exception

                        End Try
                        ' sImage is only set for Custom; the built-in types pass it to
                        ' AddIndicator as Nothing.
                        sImage = oDlg.FileName
                        oDlg = Nothing
                        eType = CAnsIndicator.CAIndicator.Custom
                End Select

                oFProgress.lblCaption.Text = DISPLAYTEXT("TBar-ProgressAddCAInd")
                oFProgress.PBar.Value = 0
                ' The maximum is the number of selected slides, and i counts from 1. With 3 slides
                ' the bar reads 1, 2, 3 and ends full, skipped slides included.
                oFProgress.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                oFProgress.Show()
                ' DoEvents lets the progress form paint before the loop keeps the thread busy.
                System.Windows.Forms.Application.DoEvents()

                For Each oSlide In PPApp.ActiveWindow.Selection.SlideRange
                    oFProgress.PBar.Value = i

                    ' Only slides with a non-empty SlideGUID tag, not tagged PictureSlide =
                    ' "True", and of SlideType Q, E or F get an indicator.
                    If Not oSlide.Tags.Item("SlideGUID") = "" And Not oSlide.Tags.Item("PictureSlide") = "True" Then
                        Select Case oSlide.Tags.Item("SlideType")
                            Case "Q", "E", "F"
                                m_oCAIndicators.AddIndicator(oSlide, eType, sImage, False)
                        End Select
                    End If

                    i = i + 1
                Next
            Catch ex As Exception
                ' An exception ends the loop; slides handled before it keep their indicators.
                TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Finally
                oFProgress.Close()
                oFProgress = Nothing
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The three insert-slide handlers pass the same argument list to InsertNewSlide; only the
    ''' slide type differs.
    ''' </summary>
    Sub btnFastest_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.FastestResponders, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

    End Sub

    Sub btnTeamAssign_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamAssign, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

    End Sub

    ''' <summary>
    ''' The monitor form is created on the first click and reused after that. The participant list
    ''' is updated before every modal show so the form starts from current data.
    ''' </summary>
    Public Sub btnPartMon_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        If m_oPartMon Is Nothing Then
            m_oPartMon = New frmPartMonitor
        End If

        m_oData.UpdateParticipantList()
        m_oPartMon.ShowDialog()

    End Sub

    Public Sub btnBranching_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ' CheckSlideEdit(True) runs before the branching dialog opens, as it does in the list
        ' import and delete commands.
        CheckSlideEdit(True)
        Dim oFrm As New frmBranchingRules()
        oFrm.ShowDialog()
        oFrm = Nothing
    End Sub


    ''' <summary>
    ''' Adds one typed text message to every selected slide. Unlike the indicator command, it
    ''' doesn't check slide tags or types.
    ''' </summary>
    Public Sub TextMessage_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        If PPApp.Presentations.Count > 0 Then
            If PPApp.ActiveWindow.Selection.SlideRange.Count > 0 Then
                Dim oFProgress As New frmProgress

                ' The prompt comes before the Try, so a blank answer leaves through the Exit Sub
                ' inside it, and Finally closes the unshown progress form.
                Dim sInput As String = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("TBar-InputTxtMsg"), "", False)

                ' Exceptions here are swallowed with no message; slides before the failing one
                ' keep their text.
                Try
                    If sInput = "" Then Exit Sub
                    Dim i As Integer = 1
                    oFProgress.lblCaption.Text = DISPLAYTEXT("TBar-ProgressAddTxtMsg")
                    oFProgress.PBar.Value = 0
                    oFProgress.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                    oFProgress.Show()
                    System.Windows.Forms.Application.DoEvents()

                    ' SlideRange.Item is 1-based, and i rises with SlideIndex, so the bar tracks
                    ' the slide being handled.
                    For SlideIndex As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                        oFProgress.PBar.Value = i
                        m_oResponseReminders.AddTextMessage(PPApp.ActiveWindow.Selection.SlideRange.Item(SlideIndex), sInput)
                        i = i + 1
                    Next
                Catch ex As Exception
                Finally
                    oFProgress.Close()
                    oFProgress = Nothing
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves the chosen audio file's full path as the CountdownSound tag of the first selected
    ''' slide. The file itself isn't copied or checked beyond its extension.
    ''' </summary>
    Private Sub btnCountdownAddSound_Click(ByVal Ctrl As CommandBarButton,
            ByRef CancelDefault As Boolean)

        Dim oSelection As PowerPoint.Selection

        Try
            oSelection = PPApp.ActiveWindow.Selection
            Dim oDlg As New System.Windows.Forms.OpenFileDialog
            oDlg.Title = DISPLAYTEXT("TBar-AddSndDlgTitle")
            oDlg.Filter = DISPLAYTEXT("TBar-AddSndFilter") & " (*.aiff; *.au; *.mid; *.midi; *.mp3; *.wav; *.wma)|*.aiff;*.au;*.mid;*.midi;*.mp3;*.wav;*.wma"
            oDlg.FilterIndex = 1
            oDlg.RestoreDirectory = True

            oDlg.CheckFileExists = True

            If oDlg.ShowDialog() = DialogResult.OK Then
                If oDlg.FileName.Length > 3 Then
                    ' The extension is checked again here on the uppercased last 3 to 5
                    ' characters; for example, "Beep.Wav" ends in ".WAV" and is accepted. A name
                    ' the dialog returns with another ending gets the information message, and no
                    ' tag is set.
                    If oDlg.FileName.Substring(oDlg.FileName.Length - 5).ToUpper = ".AIFF" Or _
                            oDlg.FileName.Substring(oDlg.FileName.Length - 3).ToUpper = ".AU" Or _
                            oDlg.FileName.Substring(oDlg.FileName.Length - 4).ToUpper = ".MID" Or _
                            oDlg.FileName.Substring(oDlg.FileName.Length - 5).ToUpper = ".MIDI" Or _
                            oDlg.FileName.Substring(oDlg.FileName.Length - 4).ToUpper = ".MP3" Or _
                            oDlg.FileName.Substring(oDlg.FileName.Length - 4).ToUpper = ".WAV" Or _
                            oDlg.FileName.Substring(oDlg.FileName.Length - 4).ToUpper = ".WMA" Then
                        
                        'The tag is stored for the first selected slide only
                        oSelection.SlideRange.Item(1).Tags.Add("CountdownSound", oDlg.FileName)
                    Else
                        TPMessageBox(DISPLAYTEXT("TBar-MsgMustbeWav"), "TurningPoint", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If

                End If
            End If
        Catch ex As Exception

        Finally
            ' Any exception, for example with no active window, is ignored; the Finally only drops
            ' the selection reference.
            oSelection = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Removes the CountdownSound tag from the first selected slide, the only slide the add command
    ''' writes it to. Any error, such as having no selection, is ignored.
    ''' </summary>
    Private Sub btnCountdownDeleteSound_Click(ByVal Ctrl As CommandBarButton,
            ByRef CancelDefault As Boolean)

        Try
            'Only delete on the first selected slide, as cannot add on groups
            PPApp.ActiveWindow.Selection.SlideRange.Item(1).Tags.Delete("CountdownSound")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the help file for the current UI language in its own process, picking the help base
    ''' name by PowerPoint version.
    ''' </summary>
    Public Sub btnHelp_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Dim sHelpName As String

        If Val(PPApp.Version) > 11 Then
            sHelpName = "TurningPoint2007"
        Else
            sHelpName = "TurningPoint2003"
        End If


        Try
            ' oProcess persists between clicks. While a help process started earlier is still
            ' running, the click does nothing, so a second copy isn't opened.
            If oProcess Is Nothing OrElse oProcess.HasExited = True Then
                oProcess = New Process

                ' The path is the application folder, then TPHelp, then the base name and a
                ' language suffix; Czech, for example, gives sHelpName & "_cz.chm" in that folder.
                Select Case m_eLangSelection

                    Case LangSelection.Arabic
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_ar.chm"
                    Case LangSelection.Czech
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_cz.chm"
                    Case LangSelection.Dutch
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_nl.chm"
                    Case LangSelection.English
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_en.chm"
                    Case LangSelection.French
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_fr.chm"
                    Case LangSelection.German
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_ge.chm"
                    Case LangSelection.Japanese
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_jp.chm"
                    Case LangSelection.Korean
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_kr.chm"
                    Case LangSelection.Portuguese
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_pt.chm"
                    Case LangSelection.Russian
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_ru.chm"
                    Case LangSelection.Spanish
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_es.chm"
                    Case LangSelection.Hungarian
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_hu.chm"
                    Case LangSelection.Italian
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_it.chm"
                    Case LangSelection.Swedish
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_se.chm"
                    Case LangSelection.Danish
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_dk.chm"
                    ' Any language without its own case falls back to the English file.
                    Case Else
                        oProcess.StartInfo.FileName = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\TPHelp\" & sHelpName & "_en.chm"
                End Select

                oProcess.Start()
            End If
        Catch ex As Exception
            ' Any failure to start the process, such as a missing help file, shows the same
            ' help-not-found warning.
            TPMessageBox(DISPLAYTEXT("TBar-HelpNotFnd"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try


    End Sub

    Public Sub btnEMDevices_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ' The devices dialog is shown modally; nothing is read from it afterwards.
        Dim oDevices As New frmDevices
        oDevices.ShowDialog()
        oDevices = Nothing

    End Sub

    ''' <summary>
    ''' Creates the watcher on the Participants folder and switches its events on. The import and
    ''' delete commands use m_oFWatcher directly, so this must run before either of them.
    ''' </summary>
    Public Sub StartFileWatcher()

        'Changed, deleted, renamed conditions only
        m_oFWatcher = New System.IO.FileSystemWatcher(m_oSettings.GetPath(Settings.TurningPointPaths.Participants))
        ' Size is in the filter, so writing a file's contents raises Changed. A newly copied list
        ' therefore still reaches PartDirChange even though Created isn't handled.
        m_oFWatcher.NotifyFilter = _
           ( _
             IO.NotifyFilters.DirectoryName Or _
             IO.NotifyFilters.FileName Or _
             IO.NotifyFilters.Size _
           )
        ' "*.tp*" covers both .tpl and .tpp list files.
        m_oFWatcher.Filter = "*.tp*"
        AddHandler m_oFWatcher.Changed, AddressOf PartDirChange
        AddHandler m_oFWatcher.Deleted, AddressOf PartDirChange
        AddHandler m_oFWatcher.Renamed, AddressOf PartDirChangeR
        m_oFWatcher.EnableRaisingEvents = True


    End Sub

    ''' <summary>
    ''' Refreshes the lists after a change in the watched folder. The task-pane path runs only above
    ''' version 11 with a live pane; in every other case, including a newer version with no pane,
    ''' the toolbar combo is refilled and its old text reselected.
    ''' </summary>
    Public Sub PartDirChange(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)
        If Val(PPApp.Version) > 11 AndAlso Not m_oPartTaskPane Is Nothing AndAlso Not m_oPartTaskPane.IsDisposed Then
            ' When the response devices hold responses, the pane's default list is set to the
            ' localized "Auto" text before the refill.
            If m_oResponseDevices.DeviceData.HasResponses Then  'Set the list to the transferred responses
                m_oPartTaskPane.setDefaultList(DISPLAYTEXT("Auto"))
            End If
            m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
        Else
            Dim sOldSelection As String = cboPList.Text


            FillParticipantLists()

            'Preserve the setting from previous to new list
            SelectListFromName(sOldSelection)
        End If
    End Sub

    ''' <summary>
    ''' Same body as PartDirChange; it's a separate method only because the Renamed event passes
    ''' RenamedEventArgs.
    ''' </summary>
    Public Sub PartDirChangeR(ByVal source As Object, ByVal e As System.IO.RenamedEventArgs)
        If Val(PPApp.Version) > 11 AndAlso Not m_oPartTaskPane Is Nothing AndAlso Not m_oPartTaskPane.IsDisposed Then
            If m_oResponseDevices.DeviceData.HasResponses Then  'Set the list to the transferred responses
                m_oPartTaskPane.setDefaultList(DISPLAYTEXT("Auto"))
            End If
            m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
        Else
            Dim sOldSelection As String = cboPList.Text


            FillParticipantLists()

            'Preserve the setting from previous to new list
            SelectListFromName(sOldSelection)
        End If
    End Sub

    ''' <summary>
    ''' Resets every tagged slide in the active presentation and clears the race tracking state
    ''' first, so a race can start again from scratch.
    ''' </summary>
    Public Sub btnResetAllSlides_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        If PPApp.Presentations.Count > 0 Then

            'Reset the tracking variables in case restarting a race
            m_bRacingGameWon = False
            m_bRaceStarted = False
            ' Clearing the previous scores drops any earlier scores, which matters when a race is
            ' restarted.
            m_sPreviousScores = Nothing

            Dim oFProgress As New frmProgress

            Try
                Dim i As Integer = 1
                oFProgress.lblCaption.Text = DISPLAYTEXT("ProgressResetAllSlides")
                oFProgress.PBar.Value = 0
                ' The bar's maximum is the whole slide count, because every slide moves it on,
                ' reset or not.
                oFProgress.PBar.Maximum = PPApp.ActivePresentation.Slides.Count
                oFProgress.Show()
                System.Windows.Forms.Application.DoEvents()

                For index As Integer = 1 To PPApp.ActivePresentation.Slides.Count
                    oFProgress.PBar.Value = i
                    ' Only slides with a non-empty SlideGUID tag are passed to ResetSlide.
                    If Not PPApp.ActivePresentation.Slides(index).Tags.Item("SlideGUID") = "" Then
                        ResetSlide(PPApp.ActivePresentation.Slides(index))
                    End If
                    i = i + 1
                Next
            Catch ex As Exception

            End Try
            ' The progress form is closed after the Try, so it also closes when an ignored
            ' exception ended the loop early.
            oFProgress.Close()
            oFProgress = Nothing

        End If
    End Sub

    ''' <summary>
    ''' After the presenter dialog closes, the response devices pick up the presenter ID from
    ''' settings.
    ''' </summary>
    Private Sub btnRDPresenter_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Dim oFrm As New frmPresenter()
        oFrm.ShowDialog()
        oFrm = Nothing

        ' The value is copied after every close, whether or not the dialog changed it.
        m_oResponseDevices.PresenterID = m_oSettings.RDPresenterID

    End Sub


    ''' <summary>
    ''' Inserts a stacked-ranking slide with the same argument list as the other insert-slide
    ''' commands.
    ''' </summary>
    Private Sub btnStackedRanking_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        m_oSlides.InsertNewSlide(Slides.TPSlideType.StackedRanking, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

    End Sub

End Class
End Namespace
