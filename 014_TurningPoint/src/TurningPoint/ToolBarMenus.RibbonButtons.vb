' Handles the TurningPoint toolbar and ribbon commands inside PowerPoint: choosing the participant
' list and mode, turning slides into picture slides, adding statistics, continuing a session,
' saving the presentation and editing standards. The participant-list combo handler reads and
' writes the shared _ParticipantsIndex and _ParticipantList fields, and it restarts device polling
' when the mode changes. It also stops the participant file watcher and starts it again before it
' returns. CheckSlideEdit runs before the wizard-style commands so that the slide being edited is
' checked first. btnContSession_Click relies on SaveCurrentPresentation to decide whether it may
' go on.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Windows.Forms
Imports System.Threading
Imports System.IO
Imports Microsoft.Win32

Namespace TurningPoint
Partial Public Class ToolBarMenus

#Region "TurningPoint 3 PowerPoint Ribbon"

    ''' <summary>
    ''' Index of the selected participant entry, where 1 is anonymous mode. The setter restarts
    ''' polling only when the value moves onto or off 1 and actually changes: 3→1 and 1→2 restart,
    ''' 1→1 and 2→3 do not.
    ''' </summary>
    Public Property ParticipantsIndex() As Integer
        Get
            Return _ParticipantsIndex
        End Get
        Set(ByVal value As Integer)

            'detect if switching to or off of anonymous mode
            If (_ParticipantsIndex = 1 Or value = 1) And Not value = _ParticipantsIndex Then
                ' Any exception from ending or restarting polling is swallowed, so the new value
                ' is still stored.
                Try
                    m_oResponseDevices.m_oGarmeNex.EndPolling()
                    m_oResponseDevices.ListenForUserData()
                Catch ex As System.Exception
                    'do nothing - consume this exception
                End Try
            End If

            _ParticipantsIndex = value

        End Set
    End Property

    ''' <summary>
    ''' Applies a new combo selection: 1 is anonymous, 2 builds an automatic list, and any other
    ''' index loads the named list file. Moving between anonymous and named modes is refused while
    ''' the devices hold responses, and the combo and index are put back. The method then updates
    ''' the web host, restarts polling if it is closed and checks for duplicate names. That check
    ''' may call this handler again.
    ''' </summary>
    Private Sub cboPList_Change(Ctrl As Microsoft.Office.Core.CommandBarComboBox)
        Dim sPlist As String
        Dim lCurrentParticipantIndex As Integer
        Dim dlgPartInfoDialog As TPParticipantListLib.TPPartInfoDialog

        ' The previous index is saved here so the code below can detect a mode switch and roll
        ' back to it.
        lCurrentParticipantIndex = _ParticipantsIndex

        ' Reselecting the list that is already active does nothing when Val of the PowerPoint
        ' version is above 11.
        If _ParticipantList = Ctrl.List(Ctrl.ListIndex) And Val(PPApp.Version) > 11 Then
            Exit Sub
        End If


        'If no list is selected, set list index back to current index
        If Ctrl.ListIndex < 1 Then Ctrl.ListIndex = _ParticipantsIndex

        ' The backing field is set directly, so the property setter's polling restart does not run
        ' here. The PollingOpen check further down does that job instead.
        _ParticipantsIndex = Ctrl.ListIndex
        _ParticipantList = Ctrl.List(Ctrl.ListIndex)

        Select Case _ParticipantsIndex

            Case 1 'anonymous
                'display the info message if not coming from anonymous
                'and if there are no responses in the device
                If lCurrentParticipantIndex <> _ParticipantsIndex Then

                    ' Anonymous mode is accepted only while the devices have no responses. The
                    ' warning is skipped when continuing a session, but the participant list is
                    ' removed in both cases.
                    If m_oResponseDevices.DeviceData.HasResponses = False Then

                        If m_bContinuingSession = False Then
                            'Give them the warning. Really, we just lose
                            'the ability to check the list of anonymous users who responded on the dv.
                            'That is not possible--so we will no longer allow
                            'the ability to define it either.
                            TPMessageBox(DISPLAYTEXT("AnonWarning"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        End If

                        m_oData.RemoveParticipantList()

                    Else

                        'Warn the user that they cannot switch modes if Responses exist on devices
                        'Return to last used participant list.
                        TPMessageBox(DISPLAYTEXT("TBar-AnonymousWarning"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        'set the list index back to the last one used
                        Ctrl.ListIndex = lCurrentParticipantIndex
                        ' Rollback to the previous index. Exiting here skips the web host update,
                        ' the polling restart and the watcher handling below.
                        _ParticipantsIndex = lCurrentParticipantIndex
                        Exit Sub

                    End If
                End If

            ' The switch is refused only when leaving anonymous mode while responses exist. In
            ' that case the combo is forced back to index 1.
            Case 2 ' auto-create list
                'warn them not to do this if there are reps in the buffer

                If lCurrentParticipantIndex = 1 And m_oResponseDevices.DeviceData.HasResponses = True Then


                    'Warn the user that they cannot switch modes if Responses exist on devices
                    'Return to last used participant list.
                    TPMessageBox(DISPLAYTEXT("TBar-AnonymousWarning2"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    'set the list index back to the last one used
                    Ctrl.ListIndex = 1
                    _ParticipantsIndex = 1
                    Exit Sub

                Else

                    ' Builds an automatic participant list in place of a file-based one.
                    m_oData.WriteAutoParticipantList()

                End If

            Case Else 'Participants
                'warn them not to do this if there are reps in the buffer
                If lCurrentParticipantIndex = 1 And m_oResponseDevices.DeviceData.HasResponses = True Then

                    'Warn the user that they cannot switch modes if Responses exist on devices
                    'Return to last used participant list.
                    TPMessageBox(DISPLAYTEXT("TBar-AnonymousWarning2"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    'set the list index back to the last one used
                    Ctrl.ListIndex = 1
                    _ParticipantsIndex = 1
                    Exit Sub

                Else

                    ' Looks in the Participants folder for "<name>.tpp" first and then for
                    ' "<name>.tpl". For example, the list "Period1" tries "<dir>\Period1.tpp" and
                    ' then "<dir>\Period1.tpl".
                    sPlist = String.Concat(m_oSettings.GetPath(Settings.TurningPointPaths.Participants), "\", _ParticipantList, ".tpp")
                    If IO.File.Exists(sPlist) Then
                        m_oData.WriteExistingParticipantList(sPlist)
                    Else
                        sPlist = String.Concat(m_oSettings.GetPath(Settings.TurningPointPaths.Participants), "\", _ParticipantList, ".tpl")
                        'Inform user about participant list moves.
                        If IO.File.Exists(sPlist) Then
                            m_oData.WriteExistingParticipantList(sPlist)
                        Else
                            ' Neither file exists, so the user is told the list moved and the
                            ' available lists are reloaded.
                            TPMessageBox(DISPLAYTEXT("TBar-MsgPlistMoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                            ' On versions above 11 with a live task pane, the pane reloads from
                            ' the presentation's save path and the index is kept. Otherwise the
                            ' combo is refilled and reset to index 1.
                            If Val(PPApp.Version) > 11 AndAlso Not m_oPartTaskPane Is Nothing AndAlso Not m_oPartTaskPane.IsDisposed Then

                                m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")

                            Else
                                'We need to get a new list here and set the combobox
                                FillParticipantLists()
                                cboPList.ListIndex = 1
                                _ParticipantsIndex = 1
                            End If
                        End If
                    End If

                End If
        End Select

        ' Only when a web host exists: set its anonymous flag, push the changed flags, then upload
        ' the participant list, in that order.
        If Not m_oResponseDevices.m_oWebPadHost Is Nothing Then
            ' The second "=" is a comparison, so the flag becomes True exactly when the index is
            ' 1.
            m_oResponseDevices.m_oWebPadHost.SessionFlags(WebPadHost.eSessionFlags.AnonymousSession) = _ParticipantsIndex = 1
            m_oResponseDevices.m_oWebPadHost.ChangeSessionFlags()
            m_oResponseDevices.UploadParticipantList()
        End If

        ' If we were switching modes we will need to restart polling.
        If m_oResponseDevices.PollingOpen = False Then
            m_oResponseDevices.m_oGarmeNex.EndPolling()
            m_oResponseDevices.ListenForUserData()
        End If

        'Check for duplicate names
        m_oFWatcher.EnableRaisingEvents = False
        m_oFWatcher.Dispose()


        ' When the loaded list has duplicate names, the user can edit it. Every branch below
        ' selects a list and runs this handler again.
        If m_oData.m_oCurrentParticipantList.HasDuplicates = True Then

            'allow ppt to finish his business 
            Thread.Sleep(1000)

            If TPMessageBox(CStr(DISPLAYTEXT("TBar-MsgDupsFnd1") & vbNewLine & vbNewLine & DISPLAYTEXT("TBar-MsgDupsFnd2") & vbNewLine & vbNewLine & DISPLAYTEXT("TBar-MsgDupsFnd3")), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                ' The list name is read from the combo text now, before the dialog runs.
                Dim part_list As String = cboPList.Text
                dlgPartInfoDialog = New TPParticipantListLib.TPPartInfoDialog(True, "")

                ' The dialog always opens the ".tpl" path, even when the list was loaded from a
                ' ".tpp" file.
                dlgPartInfoDialog.ShowPartInfoDialog(String.Concat(m_oSettings.GetPath(Settings.TurningPointPaths.Participants), "\", part_list, ".tpl"))

                If dlgPartInfoDialog.Edited Then
                    ' After an edit, the same list is reselected and reloaded through a nested
                    ' call, which checks for duplicates again.
                    SelectListFromName(part_list, False)
                    cboPList_Change(cboPList)
                Else
                    SelectListFromName("", False)
                    cboPList_Change(cboPList)
                End If

                dlgPartInfoDialog = Nothing


            Else

                SelectListFromName("", False)
                cboPList_Change(cboPList)
            End If



        End If

        ' Nested calls above reach this same check, so this call starts the watcher only if
        ' raising events is still off.
        If m_oFWatcher.EnableRaisingEvents = False Then
            StartFileWatcher()
        End If

    End Sub

    Public Sub btnWordScramble_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertWordScramble()
    End Sub

    Public Sub btnAnalogy_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertAnalogy()
    End Sub

    ''' <summary>
    ''' Converts each selected question or demographic slide (tags "Q" or "D") into a picture slide.
    ''' Other slides only trigger an information message. The view is switched to normal for the
    ''' work and then restored, and any exception is swallowed.
    ''' </summary>
    Public Sub btnPicSlide_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Try
            Dim oSlide As Slide
            Dim ppOldView As PpViewType = PpViewType.ppViewNormal
            Dim bNotAllQorD As Boolean = False
            Dim lSelectedSlides() As Int32
            Dim lSelIndex As Int32

            ppOldView = PPApp.ActiveWindow.ViewType

            'collect indices for each selected slide
            lSelIndex = 0
            ' Slide indices are stored before the view changes, so the loop works from the user's
            ' original selection. For example, selecting slides 3 and 5 gives {3, 5}. With no
            ' selection the array stays Nothing and the loop is skipped.
            If PPApp.ActiveWindow.Selection.SlideRange.Count > 0 Then
                ReDim lSelectedSlides(PPApp.ActiveWindow.Selection.SlideRange.Count - 1)
                For Each oSlide In PPApp.ActiveWindow.Selection.SlideRange
                    lSelectedSlides(lSelIndex) = oSlide.SlideIndex
                    lSelIndex += 1
                Next
            End If

            If Not ppOldView = PpViewType.ppViewNormal Then PPApp.ActiveWindow.ViewType = PpViewType.ppViewNormal

            'for each original selected slide,
            'select the shapes and switch to picture
            If Not lSelectedSlides Is Nothing Then
                For lSelIndex = 0 To UBound(lSelectedSlides)
                    oSlide = PPApp.ActivePresentation.Slides(lSelectedSlides(lSelIndex))
                    Select Case oSlide.Tags("SlideType")
                        Case "Q", "D"
                            ' Selecting the slide makes the window's ShapeRange refer to that
                            ' slide's shapes.
                            oSlide.Select()
                            Try
                                ' With fewer than two shapes selected, or if reading the shape
                                ' range throws, the picture objects are selected explicitly before
                                ' the conversion.
                                If PPApp.ActiveWindow.Selection.ShapeRange.Count < 2 Then
                                    m_oSlides.SelectPictureObjects(oSlide)
                                End If
                            Catch exSel As Exception
                                m_oSlides.SelectPictureObjects(oSlide)
                            End Try
                            m_oSlides.MakePictureSlide(oSlide)
                        Case Else
                            bNotAllQorD = True
                    End Select
                Next
            End If

            'return view to normal
            PPApp.ActiveWindow.ViewType = ppOldView

            ' Releases the COM reference to the last slide the loop used.
            ReleaseCOMObjects(oSlide)

            If bNotAllQorD Then TPMessageBox(DISPLAYTEXT("TBar-MsgConvPicSlide"),
                "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Deletes every shape whose "ShapeType" tag is numeric and between 1 and 7. For example, "3"
    ''' is deleted, "8" is kept, and an empty tag fails IsNumeric and is skipped.
    ''' </summary>
    Private Sub RemoveCorrectAnswerIndicators(ByRef CurSlide As Slide)
        Dim msgAnsr As Boolean

        Dim i As Integer
        msgAnsr = False

        ' The loop runs backward so that deleting a shape does not shift the indices of shapes
        ' still to be visited.
        For i = CurSlide.Shapes.Count To 1 Step -1
            If IsNumeric(CurSlide.Shapes(i).Tags("ShapeType")) Then
                If Val(CurSlide.Shapes(i).Tags("ShapeType")) >= 1 And Val(CurSlide.Shapes(i).Tags("ShapeType")) <= 7 Then
                    CurSlide.Shapes(i).Delete()
                End If
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Checks the slide last tracked as being edited. When SetNothing is True (the default), the
    ''' tracking is cleared afterwards.
    ''' </summary>
    Private Sub CheckSlideEdit(Optional ByVal SetNothing As Boolean = True)

        'we want to check the slide edit every time we deselect
        'a slide...testing for an error when having more than one
        'presentation open

        If Not m_oCurrentSlide Is Nothing Then
            Try
                Dim lTest As Object
                ' Reading SlideIndex is a probe. If it throws, the stored slide no longer belongs
                ' to the active presentation.
                lTest = m_oCurrentSlide.SlideIndex
            Catch objException As System.Exception
                If PPApp.ActivePresentation.Slides.Count > 0 Then
                    Dim oCur As Slide
                    'if we've switched presentations set cur slide to first one
                    'for slide check routine
                    oCur = PPApp.ActivePresentation.Slides(1)
                    If PPApp.ActiveWindow.Selection.SlideRange.Count > 0 Then
                        oCur = PPApp.ActiveWindow.Selection.SlideRange(1)
                    End If
                    m_oCurrentSlide = oCur
                End If
            End Try

            CheckSlide(m_oCurrentSlide, False)
            If SetNothing Then m_oCurrentSlide = Nothing
        End If

    End Sub

    Public Sub btnRanking_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Dim oRanking As frmRanking

        ' Finishes checking the current slide before the ranking wizard opens.
        CheckSlideEdit()

        oRanking = New frmRanking
        oRanking.ShowWizard()
    End Sub

    ''' <summary>
    ''' Continues a saved session. On versions above 11 the file watcher is turned off during the
    ''' work, and the user must first save or decline saving any unsaved presentation.
    ''' </summary>
    Public Sub btnContSession_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        If Val(PPApp.Version) > 11 Then m_oFWatcher.EnableRaisingEvents = False

        If Not PPApp.Presentations.Count() <= 0 Then
            ' If the user cancels the save, the handler returns here, before the watcher is turned
            ' back on.
            If Not SaveCurrentPresentation() Then Exit Sub
        End If

        CheckSlideEdit()
        Try
            ' The flag is raised only while ContinueSession runs. Finally clears it even if an
            ' exception is swallowed.
            m_bWSCExit = True
            ContinueSession(False)
        Catch ex As System.Exception

        Finally
            m_bWSCExit = False
        End Try

        If Val(PPApp.Version) > 11 Then m_oFWatcher.EnableRaisingEvents = True

    End Sub

    ''' <summary>
    ''' Returns True when there is no presentation, the presentation is already saved, the user
    ''' answers No, or the user saves through the dialog. It returns False when the user cancels
    ''' either the prompt or the dialog.
    ''' </summary>
    Public Function SaveCurrentPresentation() As Boolean
        Dim bProceed As Boolean = False
        If Not PPApp.Presentations.Count() <= 0 Then


            If PPApp.ActivePresentation.Saved = MsoTriState.msoFalse Then


                Dim dlgres As DialogResult = TPMessageBox(DISPLAYTEXT("TBar-ContSessionPresNotSaved-1") & vbCrLf & DISPLAYTEXT("TBar-ContSessionPresNotSaved-2"), "TurningPoint", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                If dlgres = Windows.Forms.DialogResult.Cancel Then
                    bProceed = False
                ElseIf dlgres = Windows.Forms.DialogResult.Yes Then
                    Dim oSaveDialog As SaveFileDialog = New SaveFileDialog()
                    Dim extension As String = ".ppt"
                    ' The extension is ".pptx" when Val of the version is above 11 and ".ppt"
                    ' otherwise. The dialog filter offers only that extension.
                    If Val(PPApp.Version) > 11 Then
                        extension = ".pptx"
                    End If
                    oSaveDialog.Filter = "(*" & extension & ")|*" & extension

                    If PPApp.ActivePresentation.FullName <> "" Then
                        ' Compares the last 4 and last 5 characters of FullName with the
                        ' extension. For example, "D:\x\Talk.pptx" ends in ".pptx" and is kept as
                        ' it is. A name ending in neither gets the extension appended.
                        If Not (PPApp.ActivePresentation.FullName.Substring(PPApp.ActivePresentation.FullName.Length - 4) = extension) And Not (PPApp.ActivePresentation.FullName.Substring(PPApp.ActivePresentation.FullName.Length - 5) = extension) Then
                            oSaveDialog.FileName = PPApp.ActivePresentation.FullName & extension
                        Else
                            oSaveDialog.FileName = PPApp.ActivePresentation.FullName


                        End If

                    Else
                        ' A presentation with an empty FullName is given the default file name
                        ' "Presentation" plus the extension.
                        oSaveDialog.FileName = "Presentation" & extension

                    End If

                    ' The dialog opens in the user's Personal folder.
                    oSaveDialog.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
                    Dim dlgDialogResult As DialogResult = oSaveDialog.ShowDialog

                    If dlgDialogResult = Windows.Forms.DialogResult.Cancel Then
                        bProceed = False

                    Else
                        ' Saves in PowerPoint's default format to whatever path the user accepted.
                        PPApp.ActivePresentation.SaveAs(oSaveDialog.FileName, PpSaveAsFileType.ppSaveAsDefault, MsoTriState.msoTriStateMixed)
                        bProceed = True
                    End If

                Else
                    bProceed = True
                End If

            Else
                bProceed = True
            End If

        Else
            bProceed = True
        End If
        Return bProceed
    End Function

    ''' <summary>
    ''' Adds the statistic named by the button's DescriptionText ("Mean", "Median", "Variance" or
    ''' "StdDev") to every selected slide tagged as a question with a slide GUID. Progress is shown
    ''' while it runs, and any error is shown in a message box. Any other text leaves
    ''' eStatObjectType at its default value.
    ''' </summary>
    Private Sub btnMean_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Dim oStats As StatObjects = New StatObjects()
        Dim oProg As frmProgress

        ' Without a presentation the handler exits before the progress form is created, so Finally
        ' never sees a Nothing form.
        If PPApp.Presentations.Count <= 0 Then Exit Sub

        oProg = New frmProgress


        Try


            Dim lCt As Integer = 1
            Dim oSlide As Slide
            Dim eStatObjectType As StatObjects.TPStatObjectType
            Dim sType As String = Ctrl.DescriptionText

            If sType = "Mean" Then
                eStatObjectType = StatObjects.TPStatObjectType.Mean
            ElseIf sType = "Median" Then
                eStatObjectType = StatObjects.TPStatObjectType.Median
            ElseIf sType = "Variance" Then
                eStatObjectType = StatObjects.TPStatObjectType.Variance
            ElseIf sType = "StdDev" Then
                eStatObjectType = StatObjects.TPStatObjectType.Stand_Dev
            End If


            oProg.lblCaption.Text = DISPLAYTEXT("Tbar-ProgressAddStats")
            oProg.PBar.Value = 0
            oProg.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
            oProg.Show()
            Windows.Forms.Application.DoEvents()
            For Each oSlide In PPApp.ActiveWindow.Selection.SlideRange

                ' The counter starts at 1, so the bar reaches Maximum on the last slide. With four
                ' selected slides it shows 1, 2, 3 and then 4.
                oProg.PBar.Value = lCt

                ' Slides without a SlideGUID tag, and slides whose type is not "Q", are counted
                ' for progress but get no statistic.
                If Not oSlide.Tags("SlideGUID") = "" Then
                    If oSlide.Tags("SlideType") = "Q" Then
                        Call oStats.AddStatObject(oSlide, eStatObjectType)
                    End If
                End If

                lCt = lCt + 1
            Next

        Catch ex As System.Exception
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' The progress form is closed even when adding a statistic throws.
            oProg.Close()
            oProg = Nothing
        End Try

    End Sub

    Public Sub btnTeamBoard_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamBoard, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the standards wizard, then writes the TPStandards tag to the data store only if the
    ''' wizard left it non-empty and different from the earlier value.
    ''' </summary>
    Public Sub btnStandards_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        CheckSlideEdit()
        Dim oStand As frmStandards
        Dim strStandard As String = ""

        oStand = New frmStandards
        ' The tag value is captured before the wizard so that a change can be detected afterwards.
        If Not PPApp.ActivePresentation.Tags.Item("TPStandards").Equals("") Then
            strStandard = PPApp.ActivePresentation.Tags.Item("TPStandards")
        End If
        oStand.ShowWizard()

        If Not PPApp.ActivePresentation.Tags.Item("TPStandards").Equals("") AndAlso Not PPApp.ActivePresentation.Tags.Item("TPStandards").Equals(strStandard) Then
            m_oData.WritePresentationStandards(PPApp.ActivePresentation.Tags.Item("TPStandards"))
        Else
            m_oData.ClearPresentationStandards()
        End If
        oStand = Nothing

    End Sub

#End Region

End Class
End Namespace
