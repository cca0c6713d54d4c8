Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Core

Namespace TurningPoint
Partial Public Class Connect

#Region "Ribbon Control Callbacks (Ribbon Embedded in this class)"
    ''' <summary>
    ''' True until the first selected-index query for the input source control has been answered.
    ''' </summary>
    Private m_bInputSourceFirstTime As Boolean = True
    ''' <summary>
    ''' Labels for the three input sources in drop-down order, filled by GetInputSourceItemCount.
    ''' </summary>
    Private m_sInputSourceSplit(2) As String
    ''' <summary>
    ''' Zero-based index of the input source in use, or -1 before it is first loaded.
    ''' </summary>
    Private m_iInputSourceSelectedIndex As Integer = -1

    ''' <summary>
    ''' Visibility is fixed per control ID. Any control not listed is always shown.
    ''' </summary>
    Public Function callbackGetVisible(ByVal control As IRibbonControl) As Object
        'This function checks the controls on the Ribbon whose ID
        'is assigned a value and returns whether they are visible
        Select Case control.Id
            Case "AcceptDevice"
                'Only visible when the presenter menu is shown
                Return m_bShowPresenterMenu
            Case Else
                'If a ribbon item is not handled set it to true, this will 
                'just speed up processing instead of a bunch of else ifs
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Toolbar click handlers are reused here with Nothing as sender and event args, so they must
    ''' not read either.
    ''' </summary>
    Public Sub controlTurningReports(ByVal control As IRibbonControl)
        'Called when user clicks on Reports
        m_oToolBarMenus.btnReports_Click(Nothing, Nothing)
    End Sub

    Public Sub controlExportSessionData(ByVal control As IRibbonControl)
        'Called when user clicks on Export Session Menu
        SessionManagement("Export Session")
    End Sub
    Public Sub controlExportCSV(ByVal control As IRibbonControl)
        'Called when user clicks on Export CSV Menu
        m_oToolBarMenus.btnExportCSV_Click(Nothing, Nothing)
    End Sub
    Public Sub controlParticipantMerge(ByVal control As IRibbonControl)
        'Called when user clicks on the Participant Merge Menu
        m_oToolBarMenus.btnPartMerge_Click(Nothing, Nothing)
    End Sub
    Public Sub controlMergeSessionFiles(ByVal control As IRibbonControl)
        'Called when the user clicks on the Merge Session Files Menu
        SessionManagement("Merge Sessions")
    End Sub
    Public Sub controlExPartList(ByVal control As IRibbonControl)
        'Called when the user clicks on the Extract Participant List Menu
        SessionManagement("Extract PList")
    End Sub
    Public Sub controlExPPTPres(ByVal control As IRibbonControl)
        'Called when the user clicks on the Extract PowerPoint Presentation Menu
        SessionManagement("Extract PPT")
    End Sub

    Public Sub controlExSessionXML(ByVal control As IRibbonControl)
        'Called when the user clicks on the Extract Session XML Menu
        SessionManagement("Extract XML")
    End Sub
    Public Sub controlSendSession(ByVal control As IRibbonControl)
        'Called when the user clicks on the Send Session Menu
        SessionManagement("Send Session")
    End Sub
    Public Sub controlEditSession(ByVal control As IRibbonControl)
        'Called when the user clicks on Edit Session Data
        SessionManagement("Edit Session")
    End Sub

    Public Sub SessionManagement(ByVal sDescriptionText As String)
        'Called for Session Management Routines
        'Stop watching the progress file
        m_oFWatcher.EnableRaisingEvents = False
        'Depending on the requested action load the appropriate form
        Dim l_oFrm As frmSessionMgmt

        Select Case sDescriptionText
            Case "Export Session"
                ' The first argument selects the form's mode. Send Session uses the feedback form
                ' instead, so mode 6 is never passed here.
                l_oFrm = New frmSessionMgmt(1, "", False)
                l_oFrm.ShowDialog()
            Case "Merge Sessions"
                ' Only the merge mode gets a starting folder, the Reports folder under the
                ' application path.
                l_oFrm = New frmSessionMgmt(2, IO.Path.Combine(m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath), "Reports.exe"), False)
                l_oFrm.ShowDialog()
            Case "Extract PList"
                l_oFrm = New frmSessionMgmt(3, "", False)
                l_oFrm.ShowDialog()
                ' The participant pane is reloaded from the presentation's Participants folder
                ' after the dialog closes, so lists extracted there appear at once. With no
                ' presentation open there is no pane (or only a removed one).
                If Not m_oPartTaskPane Is Nothing AndAlso Not m_oPartTaskPane.IsDisposed Then
                    m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint\Participants")
                End If
            Case "Extract PPT"
                l_oFrm = New frmSessionMgmt(4, "", False)
                l_oFrm.ShowDialog()
            Case "Extract XML"
                l_oFrm = New frmSessionMgmt(5, "", False)
                l_oFrm.ShowDialog()
            ' The feedback form runs without frmSessionMgmt, so l_oFrm stays unset in this case.
            Case "Send Session"
                Dim l_oFrmFeedback As frmUserFeedback
                l_oFrmFeedback = New frmUserFeedback(True)
                l_oFrmFeedback.ShowDialog()
                l_oFrmFeedback.Dispose()
                l_oFrmFeedback = Nothing
            Case "Edit Session"
                l_oFrm = New frmSessionMgmt(7, "", False)
                l_oFrm.ShowDialog()
        End Select

        If l_oFrm IsNot Nothing Then l_oFrm.Dispose()
        l_oFrm = Nothing

        'Now begin watching the progress file
        m_oFWatcher.EnableRaisingEvents = True
    End Sub

    Public Sub controlStandards(ByVal control As IRibbonControl)
        'Called when the user clicks on Show Standards
        m_oToolBarMenus.btnStandards_Click(Nothing, Nothing)
    End Sub

    Public Sub controlComparativeLinks(ByVal control As IRibbonControl)
        'Called when the user wants to turn on or off comparative link functions
        m_oToolBarMenus.btnCompare_Click(Nothing, Nothing)
    End Sub

    Public Sub controlConditionalBranching(ByVal control As IRibbonControl)
        'Called when the user wants to turn on or off conditional branching
        m_oToolBarMenus.btnBranching_Click(Nothing, Nothing)
    End Sub

    Public Sub controlImportTest(ByVal control As IRibbonControl)
        'Called when a user clicks on Question Bank from the ribbon menu
        m_oToolBarMenus.btnTXLTImp_Click(Nothing, Nothing)
    End Sub

    Public Sub controlQTIDocument(ByVal control As IRibbonControl)
        'Called when a user clicks on QTI - DAISY XML document from the ribbon menu
        m_oToolBarMenus.btnQTIParser_Click(Nothing, Nothing)
    End Sub

    Public Sub controlWordDocument(ByVal control As IRibbonControl)
        'Called when a user clicks on Word Document from the ribbon menu
        m_oToolBarMenus.btnWordParser_Click(Nothing, Nothing)
    End Sub

    Public Sub controlExcelSpreadsheet(ByVal control As IRibbonControl)
        'Called when a user clicks on Excel Spreadsheet from the ribbon menu
        m_oToolBarMenus.btnExcelParser_Click(Nothing, Nothing)
    End Sub

    Public Sub controlXMLDocument(ByVal control As IRibbonControl)
        'Called when a user clicks on XML Importer from the ribbon menu
        m_oToolBarMenus.btnXMLParser_Click(Nothing, Nothing)
    End Sub

    Public Sub controlRankingWizard(ByVal control As IRibbonControl)
        'Called when a user clicks on Ranking Wizard
        m_oToolBarMenus.btnRanking_Click(Nothing, Nothing)
    End Sub

    Public Sub controlLMSWizard(ByVal control As IRibbonControl)
        'Called when a user clicks on LMS Wizard
        m_oToolBarMenus.btnLMS_Click(Nothing, Nothing)
    End Sub

    Public Sub controlZalveFen(ByVal control As IRibbonControl)
        'Called when a user clicks on ZalveFen Menu Item
        m_oToolBarMenus.btnVntgPnt_Click(Nothing, Nothing)
    End Sub

    Public Sub controlQuestionPoint(ByVal control As IRibbonControl)
        'Called when a user clicks on questionpoint menu item
        m_oToolBarMenus.btnQPParser_Click(Nothing, Nothing)
    End Sub

    Public Sub controlEnterpriseManager(ByVal control As IRibbonControl)
        'Called when a user clicks on the Enterprise Manager
        m_oToolBarMenus.btnEM_Click(Nothing, Nothing)
    End Sub

    Public Sub controlCheckForUpdate(ByVal control As IRibbonControl)
        'Called when a user clicks on the Check for Updates
        m_oToolBarMenus.btnCheckForUpdate_Click(Nothing, Nothing)
    End Sub

    Public Sub controlActivateUpgrade(ByVal control As IRibbonControl)
        'Called when a user clicks on Activate your Upgrade
        m_oToolBarMenus.btnActivateReceiver_Click(Nothing, Nothing)
    End Sub

    Public Sub controlResponseWareWeb(ByVal control As IRibbonControl)
        'Called when a user clicks on ResponseWareWeb Analysis
        m_oToolBarMenus.btnResponseWareWeb_Click(Nothing, Nothing)
    End Sub

    Public Sub controlResponseDeviceWizard(ByVal control As IRibbonControl)
        'Called when a user clicks on the Response Device Wizard
        m_oToolBarMenus.btnRespDeviceWiz_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Handles a change in the input source drop-down. Index 0 is response device, 1 is keyboard
    ''' and 2 is simulate. Leaving the response device, or returning to it, while responses exist
    ''' needs a confirmed session reset.
    ''' </summary>
    Public Sub controlInputSource(ByVal control As IRibbonControl, ByVal selectedId As String, ByVal selectedIndex As Integer)
        'Called the first time this ribbon combo box is selected
        If m_iInputSourceSelectedIndex = -1 Then
            m_iInputSourceSelectedIndex = m_oSettings.PresentationSettings.InputSource - 1
        End If

        ' And evaluates every operand, so DeviceData is read on every change and must not be
        ' Nothing, even when no prompt can follow.
        If selectedIndex = 0 And m_oResponseDevices.DeviceData.HasResponses And (m_iInputSourceSelectedIndex = 1 Or m_iInputSourceSelectedIndex = 2) Then
            'If the user has selected Response Device and currently they are using the Keyboard or Simulate and there are currently students logged in
            If TPMessageBox(DISPLAYTEXT.Item("TBar-ChangeDeviceInput") & " """ & DISPLAYTEXT.Item("TBar-SelectRespDev") & """" & vbNewLine & DISPLAYTEXT.Item("TBar-ResetQuestion?"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                ' The session is reset before the new index is stored, so nothing recorded under
                ' the old source is kept once the source changes.
                m_oToolBarMenus.btnResetSession_Click(Nothing, Nothing)
                m_iInputSourceSelectedIndex = selectedIndex
                ' InputSourceIndex is one-based, so index 0 (response device) is stored as 1.
                m_oToolBarMenus.InputSourceIndex = selectedIndex + 1
                'Simulate the original authors as the source for simulate content slides in the session
                Select Case selectedIndex
                    Case 0
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectRespDev")
                        m_oData.WriteSimToSession(False)
                    Case 1
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectKeybrd")
                        m_oData.WriteSimToSession(True)
                    Case 2
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectSim")
                        m_oData.WriteSimToSession(True)
                End Select

                TPRibbon.InvalidateControl("InputSource")
            Else
                'reset it to the previous values
                Select Case m_iInputSourceSelectedIndex
                    Case 0
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectRespDev")
                        m_oData.WriteSimToSession(False)
                    Case 1
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectKeybrd")
                        m_oData.WriteSimToSession(True)
                    Case 2
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectSim")
                        m_oData.WriteSimToSession(True)
                End Select

                TPRibbon.InvalidateControl("InputSource")
            End If
        ElseIf (selectedIndex = 1 Or selectedIndex = 2) And m_oResponseDevices.DeviceData.HasResponses And m_iInputSourceSelectedIndex = 0 Then
            'If the user has selected Simulate or Keyboard and they are currently using the Response Device and there are students logged in
            Dim sWhichInputSource As String

            'Must also change the simulated authors here, since this is a change on input source
            Select Case selectedIndex
                Case 1
                    sWhichInputSource = DISPLAYTEXT.Item("TBar-SelectKeybrd")
                    m_oData.WriteSimToSession(True)
                Case 2
                    sWhichInputSource = DISPLAYTEXT.Item("TBar-SelectSim")
                    m_oData.WriteSimToSession(True)
            End Select

            ' sWhichInputSource is always set by this point, since this branch is only entered for
            ' index 1 or 2.
            If TPMessageBox(DISPLAYTEXT.Item("TBar-ChangeDeviceInput") & " """ & sWhichInputSource & """" & vbNewLine & DISPLAYTEXT.Item("TBar-ResetQuestion?"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                m_oToolBarMenus.btnResetSession_Click(Nothing, Nothing)
                'Clear all students in the part lists
                m_oPartTaskPane.ExternalSelectList("", True)

                m_iInputSourceSelectedIndex = selectedIndex
                m_oToolBarMenus.InputSourceIndex = selectedIndex + 1
                Select Case selectedIndex
                    Case 0
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectRespDev")
                        m_oData.WriteSimToSession(False)
                    Case 1
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectKeybrd")
                        m_oData.WriteSimToSession(True)
                    Case 2
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectSim")
                        m_oData.WriteSimToSession(True)
                End Select

                TPRibbon.InvalidateControl("InputSource")
            Else
                'reset it to the previous values
                Select Case m_iInputSourceSelectedIndex
                    Case 0
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectRespDev")
                        m_oData.WriteSimToSession(False)
                    Case 1
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectKeybrd")
                        m_oData.WriteSimToSession(True)
                    Case 2
                        m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectSim")
                        m_oData.WriteSimToSession(True)
                End Select

                TPRibbon.InvalidateControl("InputSource")
            End If
        Else
            'These are allowable changes
            m_iInputSourceSelectedIndex = selectedIndex
            m_oToolBarMenus.InputSourceIndex = selectedIndex + 1
            'Call the list change event so that code can recompile list of responses for new input type
            CallChangeListEvent()
            Select Case m_iInputSourceSelectedIndex
                Case 0
                    m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectRespDev")
                    m_oData.WriteSimToSession(False)
                Case 1
                    m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectKeybrd")
                    m_oData.WriteSimToSession(True)
                Case 2
                    m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectSim")
                    m_oData.WriteSimToSession(True)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The labels are refilled on every count request, so invalidating the control picks up current
    ''' display text. The array needs at least three slots before this runs.
    ''' </summary>
    Public Function GetInputSourceItemCount(ByVal control As IRibbonControl) As Integer
        'Always return 3 because there are always three options in this group
        m_sInputSourceSplit(0) = DISPLAYTEXT.Item("TBar-SelectRespDev")
        m_sInputSourceSplit(1) = DISPLAYTEXT.Item("TBar-SelectKeybrd")
        m_sInputSourceSplit(2) = DISPLAYTEXT.Item("TBar-SelectSim")
        Return 3
    End Function

    ''' <summary>
    ''' Reads the labels cached by GetInputSourceItemCount, so the count must be requested before
    ''' any label. An index outside 0 to 2 throws.
    ''' </summary>
    Public Function GetInputSourceItemLabel(ByVal control As IRibbonControl, ByRef index As Integer) As String
        Return m_sInputSourceSplit(index)
    End Function

    ''' <summary>
    ''' The first query seeds the label, the toolbar index and the zero-based index from settings.
    ''' For example, InputSource 3 gives index 2 (simulate). Later queries read the toolbar index,
    ''' so a rejected change reverts here.
    ''' </summary>
    Public Function GetInputSourceSelectedItemIndex(ByVal control As IRibbonControl) As Integer
        'The first time this control is displayed
        If m_bInputSourceFirstTime Then
            m_bInputSourceFirstTime = False
            'Set the input source variable accordingly
            Select Case m_oSettings.PresentationSettings.InputSource - 1
                Case 0
                    m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectRespDev")
                Case 1
                    m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectKeybrd")
                Case 2
                    m_sSelectedInputSource = DISPLAYTEXT.Item("TBar-SelectSim")
            End Select
            'Also need to update the toolbar menus object
            m_oToolBarMenus.InputSourceIndex = m_oSettings.PresentationSettings.InputSource
            ' This also sets m_iInputSourceSelectedIndex, so the -1 check in controlInputSource
            ' only applies if a selection arrives before this first query.
            m_iInputSourceSelectedIndex = m_oToolBarMenus.InputSourceIndex - 1
            Return m_oSettings.PresentationSettings.InputSource - 1
        Else
            Return m_oToolBarMenus.InputSourceIndex - 1
        End If
    End Function

    Public Sub controlPartMonitor(ByVal control As IRibbonControl)
        'Called when a user clicks on the Participant Monitoring Menu
        m_oToolBarMenus.btnPartMon_Click(Nothing, Nothing)
    End Sub

    Public Sub controlPartListWizard(ByVal control As IRibbonControl)
        'Called when a user clicks on Participant List Wizard
        m_oToolBarMenus.btnCPList_Click(Nothing, Nothing)
    End Sub

    Public Sub controlImportPartList(ByVal control As IRibbonControl)
        'Called when a user clicks on Import Participant List
        m_oToolBarMenus.btnIPList_Click(Nothing, Nothing)
    End Sub

    Public Sub controlEditPartList(ByVal control As IRibbonControl)
        'Called when a user clicks on Edit Participant List
        m_oToolBarMenus.btnEPList_Click(Nothing, Nothing)
    End Sub

    Public Sub controlDeletePartList(ByVal control As IRibbonControl)
        'Called when a user clicks on Delete Participant List
        m_oToolBarMenus.btnDPList_Click(Nothing, Nothing)
    End Sub

    Public Sub controlRealTimeRegistration(ByVal control As IRibbonControl)
        'Called when a user clicks on Real Time Registration
        m_oToolBarMenus.btnRealTimeRegister_Click(Nothing, Nothing)
    End Sub

    Public Sub controlPListDisplay(ByVal control As IRibbonControl)
        'Called when a user clicks on Participant List Display
        m_oToolBarMenus.btnPListDisplay_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' With no participant pane created, the click does nothing. Otherwise it flips the current
    ''' visibility.
    ''' </summary>
    Public Sub controlParticipantList(ByVal control As IRibbonControl)
        'Called when a user clicks on Participant List Toggle
        If PTP IsNot Nothing Then
            PTP.Visible = Not PTP.Visible
        End If
    End Sub

    Public Sub controlTurningTalk(ByVal control As IRibbonControl)
        'Called when a user chooses the TurningTalk Menu item
        m_oToolBarMenus.btnTurningTalk_Click(Nothing, Nothing)
    End Sub

    Public Sub controlHelp(ByVal control As IRibbonControl)
        'Called when a user chooses to go to Help
        m_oToolBarMenus.btnHelp_Click(Nothing, Nothing)
    End Sub

#End Region

End Class

End Namespace
