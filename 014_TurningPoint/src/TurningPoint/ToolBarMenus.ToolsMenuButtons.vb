' Handlers for the session, participant-list, parser, chart, response-table and settings command
' bar buttons of the TurningPoint toolbar. Most of them open a modal dialog or run a parser, then
' refill the participant lists. When PowerPoint reports a version above 11 the lists are refilled
' through the participant task pane; otherwise the cboPList command bar combo is used. Several
' handlers switch off m_oFWatcher's events before they change participant files and switch them
' back on at the end. The parsers set m_bParsing while a parse runs and set m_bWSCExit once a file
' is picked, and btnSettings_Click checks m_bWSCExit before it opens.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core

Namespace TurningPoint
Partial Public Class ToolBarMenus

    'Pop-up Menus for the Session Management Button
    Public Sub SessionManagementButtons_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)

        ' The watcher is disposed before any dialog opens. It is started again through
        ' StartFileWatcher only after the lists have been refilled, so the disposed watcher raises
        ' nothing while the dialogs run.
        m_oFWatcher.Dispose()

        ' Exit Try and the Catch both lead to the participant list refresh below, so it runs
        ' even if a dialog throws.
        Try

            Dim frmSessionMgmt As frmSessionMgmt

            Dim sButtonText As String
            ' The button's DescriptionText, not its caption, picks the action. Text that matches
            ' no Case opens nothing, but the list refresh below still runs.
            sButtonText = Ctrl.DescriptionText

            Dim frmFeedback As frmUserFeedback

            Select Case sButtonText
                Case "Export Session"
                    ' Each frmSessionMgmt mode is shown modally and disposed as soon as ShowDialog
                    ' returns, so every click builds a new form.
                    frmSessionMgmt = New frmSessionMgmt(SessMgmtBtnVals.ExportSession, "", False)
                    frmSessionMgmt.ShowDialog()
                    frmSessionMgmt.Dispose()
                    frmSessionMgmt = Nothing

                    Exit Try

                Case "Merge Sessions"
                    frmSessionMgmt = New frmSessionMgmt(SessMgmtBtnVals.MergeSession, m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\Reports", False) 'Default to the Reports folder for merge files
                    frmSessionMgmt.ShowDialog()
                    frmSessionMgmt.Dispose()
                    frmSessionMgmt = Nothing

                    Exit Try

                Case "Extract PList"
                    frmSessionMgmt = New frmSessionMgmt(SessMgmtBtnVals.ExtractPList, "", False)
                    frmSessionMgmt.ShowDialog()
                    frmSessionMgmt.Dispose()
                    frmSessionMgmt = Nothing

                    Exit Try

                Case "Extract PPT"
                    frmSessionMgmt = New frmSessionMgmt(SessMgmtBtnVals.ExtractPPT, "", False)
                    frmSessionMgmt.ShowDialog()
                    frmSessionMgmt.Dispose()
                    frmSessionMgmt = Nothing


                    Exit Try


                Case "Extract XML"
                    frmSessionMgmt = New frmSessionMgmt(SessMgmtBtnVals.ExtractXML, "", False)
                    frmSessionMgmt.ShowDialog()
                    frmSessionMgmt.Dispose()
                    frmSessionMgmt = Nothing


                    Exit Try


                Case "Send Session"

                    ' Send Session uses the feedback form instead of frmSessionMgmt, and True is
                    ' passed straight to its constructor.
                    frmFeedback = New frmUserFeedback(True)
                    frmFeedback.ShowDialog()
                    frmFeedback.Dispose()
                    frmFeedback = Nothing
                    Exit Try

                ' This is the last Case, so no Exit Try is needed; control falls through End
                ' Select to the refresh.
                Case "Edit Session"
                    frmSessionMgmt = New frmSessionMgmt(SessMgmtBtnVals.EditSession, "", False)
                    frmSessionMgmt.ShowDialog()
                    frmSessionMgmt.Dispose()
                    frmSessionMgmt = Nothing

            End Select
        Catch ex As Exception
            ' Any exception from building or showing a dialog is reported by its message alone.
            ' The method then goes on to refill the lists and restart the watcher.
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Dim sListName As String

        sListName = ""

        ' Val reads the leading number of the version string, so "12.0" gives 12 and takes the
        ' task pane path, while "11.0" gives 11 and uses the combo. On version 12 and above,
        ' nothing is refilled when the pane is missing or disposed.
        If Val(PPApp.Version) > 11 Then
            If Not (m_oPartTaskPane Is Nothing) Then
                If Not m_oPartTaskPane.IsDisposed Then
                    m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
                Else

                End If
            Else

            End If
        Else
            ' The combo text is saved first because FillParticipantLists rebuilds the combo.
            ' SelectListFromName then selects the same list again.
            sListName = cboPList.Text
            FillParticipantLists()
            SelectListFromName(sListName, False)
        End If
        ' StartFileWatcher runs before EnableRaisingEvents is set, so the flag applies to
        ' m_oFWatcher as it stands after that call.
        StartFileWatcher()
        m_oFWatcher.EnableRaisingEvents = True
    End Sub
    'Merge participant list event
    Public Sub btnPartMerge_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' The form is shown modally and the reference is then dropped, with no list refresh and no
        ' watcher change.
        Dim frmMerge As New frmPartMerge
        frmMerge.ShowDialog()
        frmMerge = Nothing
    End Sub

    'LMS Button Event
    Public Sub btnLMS_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' Watcher events stay off while the LMS form is open and while the lists are refilled.
        ' They are switched back on only at the end.
        m_oFWatcher.EnableRaisingEvents = False
        LMSForm.TPLMS.DisplayForm("TurningPoint")
        If Val(PPApp.Version) > 11 Then
            If Not (m_oPartTaskPane Is Nothing) Then
                If Not m_oPartTaskPane.IsDisposed Then
                    m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
                Else

                End If
            Else

            End If
        Else
            Dim sListName As String
            sListName = cboPList.Text
            FillParticipantLists()
            SelectListFromName(sListName, False)
        End If
        m_oFWatcher.EnableRaisingEvents = True
    End Sub

    'Handles the Meeting Class Enterprise manager menu and separate button
    Public Sub btnEM_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim frmEM As New frmEntMan
        Dim bWasConnected As Boolean

        ' m_bEMConnected is read before the wizard runs, so a disconnect made inside the wizard
        ' can be detected afterwards.
        bWasConnected = m_bEMConnected
        Dim sPartArray(,) As String = frmEM.ShowWizard(Nothing, "", "", "")

        ' Only a change from connected to disconnected clears the participant monitor. Staying
        ' connected, staying disconnected or connecting leave it alone.
        If bWasConnected And Not m_bEMConnected Then
            If Not (m_oPartMon Is Nothing) Then
                m_oPartMon.ClearPartMonInfo()
            End If
        End If

        ' When ShowWizard returns Nothing, the watcher and the lists are left untouched.
        If Not sPartArray Is Nothing Then
            m_oFWatcher.EnableRaisingEvents = False

            Try
                ' An empty element (0, 1) is treated as no participants. Any exception in this
                ' block, such as an index outside the array's bounds, ends in the same message in
                ' the Catch.
                If sPartArray(0, 1) = "" Then
                    TPMessageBox(DISPLAYTEXT("TBar-NoPartsMsg"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else

                    ' GenerateTPL is called with the wizard's array before the lists are refilled,
                    ' so whatever it produces is present when they are read.
                    m_oData.GenerateTPL(sPartArray)

                    ' This single combined test differs from SessionManagementButtons_Click. When
                    ' the version is above 11 but the task pane is missing or disposed, it falls
                    ' back to refilling the combo.
                    If Val(PPApp.Version) > 11 AndAlso Not (m_oPartTaskPane Is Nothing) AndAlso Not m_oPartTaskPane.IsDisposed Then
                        m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
                    Else
                        Dim sListName As String
                        sListName = cboPList.Text

                        FillParticipantLists()
                        SelectListFromName(sListName, False)

                    End If
                End If
            Catch ex As Exception
                TPMessageBox(DISPLAYTEXT("TBar-NoPartsMsg"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
            m_oFWatcher.EnableRaisingEvents = True
        End If

        frmEM = Nothing
    End Sub

    'Adds a chart to the selected Slide
    Public Sub AddChart_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' The button's DescriptionText is passed to AddChart unchanged, so one handler serves
        ' every chart button.
        AddChart(Ctrl.DescriptionText)
    End Sub

    'Handles the QTI Parser button
    Public Sub btnQTIParser_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' CheckFileExists allows only an existing file to be picked, and RestoreDirectory puts the
        ' working directory back after the dialog closes.
        Dim diFileOpenDlg As New System.Windows.Forms.OpenFileDialog
        With diFileOpenDlg
            .Title = DISPLAYTEXT("TBar-OpenDlgTitle")
            .Filter = DISPLAYTEXT("TBar-ImpDocsFilter") & " (*.zip)|*.zip"
            .FilterIndex = 1
            .RestoreDirectory = True
            .CheckFileExists = True

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim sFile As String
                sFile = .FileName
                ' m_bWSCExit is set as soon as a file is chosen, before the extension test.
                ' btnSettings_Click returns at once while it is True.
                m_bWSCExit = True
                ' The last three characters, lower-cased, must be "zip", so "Quiz.ZIP" passes. A
                ' file with any other ending is ignored without a message.
                If LCase(sFile.Substring(sFile.Length - 3)) = "zip" Then 'this is a zip file

                    ' m_bParsing is True only while the parse and the answer-pane update run, and
                    ' it is cleared after them.
                    m_bParsing = True
                    Dim zp As New ZipParser(False)
                    zp.Parse(sFile)
                    zp = Nothing
                    ' On version 12 and above, the answer task pane's participant combo is updated
                    ' from this class's ParticipantList property.
                    If Val(PPApp.Version) > 11 Then
                        m_oAnsTaskPane.UpdatePartListCombo(m_oToolBarMenus.ParticipantList)
                    End If

                    m_bParsing = False
                End If
            End If
        End With

    End Sub

    'Handles the Word Parser button
    Public Sub btnWordParser_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim diFileOpenDlg As New System.Windows.Forms.OpenFileDialog

        With diFileOpenDlg
            .Title = DISPLAYTEXT("TBar-OpenDlgTitle")
            ' .docx is offered only when the version is above 11; older versions are offered .doc
            ' alone.
            If Val(PPApp.Version) > 11 Then
                .Filter = DISPLAYTEXT("TBar-ImpDocsFilter") & " (*.doc;*.docx)|*.doc;*.docx"
            Else
                .Filter = DISPLAYTEXT("TBar-ImpDocsFilter") & " (*.doc)|*.doc"
            End If
            .FilterIndex = 1
            .RestoreDirectory = True
            .CheckFileExists = True

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim sFile As String
                sFile = .FileName
                m_bWSCExit = True
                ' Either ending is accepted. For "Quiz.docx" the last three characters are "ocx",
                ' which fails the first test, but the last four, "docx", pass the second.
                If LCase(sFile.Substring(sFile.Length - 3)) = "doc" Or LCase(sFile.Substring(sFile.Length - 4)) = "docx" Then
                    m_bParsing = True
                    Dim psr As New Parser(False)
                    psr.parseDoc(sFile)
                    psr = Nothing
                    If Val(PPApp.Version) > 11 Then
                        m_oAnsTaskPane.UpdatePartListCombo(m_oToolBarMenus.ParticipantList)
                    End If

                    m_bParsing = False
                End If
            End If
        End With

    End Sub
    'Handles Excel Parser button
    Public Sub btnExcelParser_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' Same flow as the Word parser, except that parseSheet is called and .xlsx is offered only
        ' above version 11.
        Dim diFileOpenDlg As New System.Windows.Forms.OpenFileDialog

        With diFileOpenDlg
            .Title = DISPLAYTEXT("TBar-OpenDlgTitle")
            If Val(PPApp.Version) > 11 Then
                .Filter = DISPLAYTEXT("TBar-ImpDocsFilter") & " (*.xls;*.xlsx)|*.xls;*.xlsx"
            Else
                .Filter = DISPLAYTEXT("TBar-ImpDocsFilter") & " (*.xls)|*.xls"
            End If
            .FilterIndex = 1
            .RestoreDirectory = True
            .CheckFileExists = True

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim sFile As String
                sFile = .FileName
                m_bWSCExit = True
                ' "Grades.xlsx" matches on its last four characters and "Grades.xls" on its last
                ' three.
                If LCase(sFile.Substring(sFile.Length - 3)) = "xls" Or LCase(sFile.Substring(sFile.Length - 4)) = "xlsx" Then
                    m_bParsing = True
                    Dim psr As New Parser(False)
                    psr.parseSheet(sFile)
                    psr = Nothing
                    If Val(PPApp.Version) > 11 Then
                        m_oAnsTaskPane.UpdatePartListCombo(m_oToolBarMenus.ParticipantList)
                    End If

                    m_bParsing = False
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same dialog-then-parse flow as the other parsers, with the file passed to parseXML together
    ''' with Nothing and False.
    ''' </summary>
    Public Sub btnXMLParser_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim diFileOpenDlg As New System.Windows.Forms.OpenFileDialog

        With diFileOpenDlg
            .Title = DISPLAYTEXT("TBar-OpenDlgTitle")
            .Filter = DISPLAYTEXT("TBar-ImpDocsFilter") & " (*.xml)|*.xml"
            .FilterIndex = 1
            .RestoreDirectory = True
            .CheckFileExists = True

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim sFile As String
                sFile = .FileName
                m_bWSCExit = True
                If LCase(sFile.Substring(sFile.Length - 3)) = "xml" Then 'this is a xml file
                    m_bParsing = True
                    Dim psr As New Parser(False)
                    psr.parseXML(sFile, Nothing, False)
                    psr = Nothing
                    If Val(PPApp.Version) > 11 Then
                        m_oAnsTaskPane.UpdatePartListCombo(m_oToolBarMenus.ParticipantList)
                    End If

                    m_bParsing = False
                End If
            End If
        End With
    End Sub

    'Handles the .qp file parser button
    Public Sub btnQPParser_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' No file dialog is shown here and m_bWSCExit is not set. ParseQP takes no file name, and
        ' m_bParsing brackets both the call and the answer-pane update.
        m_bParsing = True
        Dim zp As New ZipParser(False)
        zp.ParseQP()
        If Val(PPApp.Version) > 11 Then
            m_oAnsTaskPane.UpdatePartListCombo(m_oToolBarMenus.ParticipantList)
        End If

        m_bParsing = False
    End Sub

    'Handles the Create Participant List option in the ParticipantList menu
    Public Sub btnCPList_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)

        Dim frmPartList As TPParticipantListLib.frmPList
        Dim pListInfo As TPParticipantListLib.TPPartInfoDialog

        Dim sListName As String

        m_oFWatcher.EnableRaisingEvents = False

        ' The selected list is remembered before the dialog, from m_sSelectedPList above version
        ' 11 or from the combo text otherwise, so it can be selected again after the combo is
        ' rebuilt.
        If Val(PPApp.Version) > 11 Then
            sListName = m_sSelectedPList
        Else
            sListName = cboPList.Text
        End If

        frmPartList = New TPParticipantListLib.frmPList()
        frmPartList.ShowDialog()

        ' An empty ParticipantListName skips the info dialog. Otherwise the info dialog opens with
        ' False and the new name.
        If frmPartList.ParticipantListName <> "" Then
            pListInfo = New TPParticipantListLib.TPPartInfoDialog(False, frmPartList.ParticipantListName)
            pListInfo.ShowDialog()
            pListInfo = Nothing
        End If

        ' The task pane is refilled only when the pane exists and is not disposed. In every other
        ' case the combo is refilled and the remembered list is selected again.
        If Val(PPApp.Version) > 11 AndAlso Not (m_oPartTaskPane Is Nothing) AndAlso Not m_oPartTaskPane.IsDisposed Then
            m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
        Else
            FillParticipantLists()
            SelectListFromName(sListName, False)
        End If

        m_oFWatcher.EnableRaisingEvents = True
    End Sub

    'Handles the Edit Account Roster (Participant List) Button
    Public Sub btnEPList_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' Watcher events are switched off around the dialog and the refill, and the list name is
        ' remembered the same way as in btnCPList_Click.
        m_oFWatcher.EnableRaisingEvents = False


        Dim sListName As String
        If Val(PPApp.Version) > 11 Then
            sListName = m_sSelectedPList
        Else
            sListName = cboPList.Text
        End If

        ' The dialog is built with True and an empty name, then shown through ShowPartInfoDialog
        ' instead of ShowDialog.
        Dim pListInfo As New TPParticipantListLib.TPPartInfoDialog(True, "")


        pListInfo.ShowPartInfoDialog("")
        pListInfo = Nothing

        If Val(PPApp.Version) > 11 Then
            If Not (m_oPartTaskPane Is Nothing) Then
                If Not m_oPartTaskPane.IsDisposed Then
                    m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
                Else

                End If
            Else

            End If
        ElseIf Val(PPApp.Version) < 12 Then
            ' On the combo path the remembered list is selected again. cboPList_Change is then
            ' called directly so its handling runs for that list.
            FillParticipantLists()
            SelectListFromName(sListName, False)
            cboPList_Change(cboPList)
        End If

        m_oFWatcher.EnableRaisingEvents = True
    End Sub

    'Event Handler for the Settings button
    Public Sub btnSettings_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' Settings stay closed while a session reset is in progress or once a parser has set
        ' m_bWSCExit.
        If m_bResettingSession Or m_bWSCExit Then
            Exit Sub
        End If

        ' Above version 11, a disabled answer task pane blocks the settings dialog and shows a
        ' warning instead.
        If Val(PPApp.Version) > 11 Then
            If Not m_oAnsTaskPane.Enabled Then
                TPMessageBox(DISPLAYTEXT("PollingNoSettings"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If
        ' CheckSlideEdit(False) runs before the settings form is built.
        CheckSlideEdit(False)
        m_ofrmSettings = New frmSettings()

        Dim notificationSetting As Boolean = m_oSettings.UpdateNotification

        m_ofrmSettings.ShowDialog()
        m_ofrmSettings = Nothing

        ' The presenter timer follows EnablePresentervPad when vPad is on, or when it is off and
        ' RDPresenterID is empty. With vPad off and an RDPresenterID set, the timer keeps whatever
        ' state it had.
        If (m_oSettings.PresentationSettings.EnablePresentervPad = False And m_oSettings.RDPresenterID = "") Or m_oSettings.PresentationSettings.EnablePresentervPad = True Then
            m_oPresenterTimer.Enabled = m_oSettings.PresentationSettings.EnablePresentervPad
        End If
    End Sub

    '************For the device reasigning code, in development
    Private Sub btnAcceptDevice_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' Opens the presenter authorisation through the response devices object.
        m_oResponseDevices.ShowPresenterAuth()
    End Sub

    'Sets the visibility of the menu if presenter mode
    Public Sub ShowHidePresenterMenu(ByVal bShow As Boolean)
        ' btnAcceptDevice's visibility simply follows bShow.
        If bShow Then
            btnAcceptDevice.Visible = True
        Else
            btnAcceptDevice.Visible = False
        End If
    End Sub

    'Puts a response table on the current slides
    Public Sub AddResponseTable_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)

        ' With no presentation open the method returns before ActiveWindow is read.
        If PPApp.Presentations.Count <= 0 Then Exit Sub
        Dim oSlide As PowerPoint.Slide
        Dim oprogress As frmProgress
        Dim cnt As Integer
        ' bAddBar is passed to AddRespTable as its second argument and is False only when
        ' DescriptionText is TBar-Rotating. The progress form is shown in both cases.
        Dim bAddBar As Boolean
        bAddBar = True
        'No Progress bar for rotating slides
        If Ctrl.DescriptionText = "TBar-Rotating" Then bAddBar = False

        Try

            oprogress = New frmProgress

            cnt = 1
            oprogress.lblCaption.Text = DISPLAYTEXT("TBar-ProgessAddRGrid")
            oprogress.PBar.Value = 0
            ' The bar's Maximum is the number of selected slides and cnt starts at 1. With three
            ' slides, Value runs 1, 2, 3 and ends full. DoEvents lets the form paint before the
            ' loop starts.
            oprogress.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
            oprogress.Show()
            System.Windows.Forms.Application.DoEvents()

            For Each oSlide In PPApp.ActiveWindow.Selection.SlideRange
                oprogress.PBar.Value = cnt
                ' Slides with an empty SlideGUID tag are skipped. Among tagged slides, only types
                ' Q, E, F and W get a table; every other type is passed over.
                If oSlide.Tags("SlideGUID") <> "" Then  'Need to confirm this is a TurningPoint slide
                    Select Case oSlide.Tags("SlideType")
                        Case "Q", "E", "F", "W"
                            'Add response table
                            m_oResponseTable.AddRespTable(oSlide, bAddBar)
                        Case Else
                    End Select
                End If
                cnt += 1
            Next

            oprogress.Close()
            oprogress = Nothing

            ' Releases the COM reference left in oSlide after the loop.
            ReleaseCOMObjects(oSlide)
        Catch ex As Exception
            ' The progress form is closed on failure as well, before the error message is shown.
            If Not oprogress Is Nothing Then
                oprogress.Close()
                oprogress = Nothing
            End If
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    'Change event for combobox to change input device sources
    Private Sub cboInputSource_Change(ByVal Ctrl As Microsoft.Office.Core.CommandBarComboBox)
        ' A ListIndex below 1 means no entry is chosen, so the previous index is restored before
        ' it is read below.
        If Ctrl.ListIndex < 1 Then
            Ctrl.ListIndex = _InputSourceIndex
        End If

        Dim iOldIndex As Integer
        iOldIndex = _InputSourceIndex

        _InputSourceIndex = Ctrl.ListIndex
        ' By the texts shown, index 1 is the response device, 2 is the keyboard and 3 is the
        ' simulator. Moving between 1 and either 2 or 3 while DeviceData holds responses asks
        ' whether to reset the session. A move between 2 and 3 is not asked about.
        If _InputSourceIndex = 1 And m_oResponseDevices.DeviceData.HasResponses And (iOldIndex = 2 Or iOldIndex = 3) Then
            If TPMessageBox(DISPLAYTEXT("TBar-ChangeDeviceInput") & " """ & DISPLAYTEXT("TBar-SelectRespDev") & """" & vbNewLine & DISPLAYTEXT("TBar-ResetQuestion?"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                btnResetSession_Click(btnResetSession, False)
            Else
                ' Declining puts both the combo and _InputSourceIndex back, so the two stay in
                ' step.
                Ctrl.ListIndex = iOldIndex
                _InputSourceIndex = iOldIndex
            End If
        ElseIf iOldIndex = 1 And m_oResponseDevices.DeviceData.HasResponses And (_InputSourceIndex = 2 Or _InputSourceIndex = 3) Then
            Dim sSource As String
            ' sSource gets a value only for 2 or 3, which the ElseIf test already ensures.
            Select Case _InputSourceIndex
                Case 2
                    sSource = DISPLAYTEXT("TBar-SelectKeybrd")
                Case 3
                    sSource = DISPLAYTEXT("TBar-SelectSim")
            End Select

            If TPMessageBox(DISPLAYTEXT("TBar-ChangeDeviceInput") & " """ & sSource & """" & vbNewLine & DISPLAYTEXT("TBar-ResetQuestion?"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                btnResetSession_Click(btnResetSession, False)
            Else
                Ctrl.ListIndex = iOldIndex
                _InputSourceIndex = iOldIndex
            End If
        Else
            'Ok to switch
            If _InputSourceIndex = 1 Then
                ' When no prompt is needed, WriteSimToSession gets False for index 1 and True for
                ' 2 or 3. For example, a switch from 3 to 2 writes True.
                m_oData.WriteSimToSession(False)
            Else
                m_oData.WriteSimToSession(True)
            End If
            ' When _ParticipantsIndex is above 2, the participant list change handler runs again
            ' after the switch.
            If _ParticipantsIndex > 2 Then
                cboPList_Change(cboPList)
            End If
        End If

    End Sub
    'Publicly accessable properties for the private variable within the class
    Public Property InputSourceIndex() As Integer
        Get
            Return _InputSourceIndex
        End Get
        Set(ByVal value As Integer)
            ' Setting this only stores the value. It does not move the combo or run the change
            ' logic in cboInputSource_Change.
            _InputSourceIndex = value
        End Set
    End Property

    Public Property ParticipantList() As String
        Get
            ' The parser handlers pass this value to the answer task pane's combo.
            Return _ParticipantList
        End Get
        Set(ByVal value As String)
            _ParticipantList = value
        End Set
    End Property

    'added for task pane index changes
    Public Sub CallPListChange()
        ' Lets code outside this class run the private cboPList_Change handler with the cboPList
        ' combo.
        cboPList_Change(cboPList)
    End Sub


End Class
End Namespace
