' Runs a wizard dialog that connects to a learning management system through an ILMSService. It
' logs the user in with a username and password or through an embedded browser, then either
' imports participant lists from chosen courses or exports session grades and emailed reports to
' one course. iStepNum holds the current step. ChangeStep validates that step before moving on,
' and MakePanelVisible shows the matching panel. Slow service calls run in nested Worker
' subclasses; some update the form from their completion handler, while others are polled in a
' DoEvents loop so the caller can read their result. Shared fields such as oDescriptor,
' oInstitution, oCourse and oSession carry choices from step to step.
Imports System.Xml
Imports TurningPoint.TPSessionLibrary

Imports TurningPoint.Animation
Imports TurningPoint.Animation.Property
Imports TurningPoint.LMS
Imports TurningPoint.LMS.API
Imports TurningPoint.LMS.Extended
Imports TurningPoint.LMS.Common
Imports TurningPoint.TPFileHandler
Imports TurningPoint.LMSForm
Imports TurningPoint.Util

Namespace TurningPoint
Public Class frmLMS
    Inherits TPOrangeForm

#Region "Properties"
    ''' <summary>
    ''' Collapsed and expanded form heights. hAnimator moves Height between them, and both the step
    ''' 3 branch of MakePanelVisible and hAnimator_animationStopped compare Me.Height with the
    ''' expanded value to tell which state the form is in.
    ''' </summary>
    Private iNormalHeight = 274
    Private iExpandedHeight = 644
    ''' <summary>
    ''' Declared WithEvents so hAnimator_animationStopped runs when an animation ends; it is built
    ''' in frmLMS_Load with ReverseOnStop set.
    ''' </summary>
    Private WithEvents hAnimator As Animator
    Private hAnimatedProperty As IntegerProperty
    ''' <summary>
    ''' Caption for most message boxes, passed in by the constructor.
    ''' </summary>
    Private sProductName As String
    ''' <summary>
    ''' Name of the selected descriptor, copied in SetDescriptor and fed to DISPLAYTEXT so captions
    ''' can name the chosen LMS.
    ''' </summary>
    Private sLMSName As String
    ''' <summary>
    ''' Filled in GetSettings with the full application path.
    ''' </summary>
    Private sWorkingDirectory As String
    Private sMyDocsPath As String = Environment.GetFolderPath( _
    Environment.SpecialFolder.Personal)
    ''' <summary>
    ''' Current wizard step: 0 chooses the LMS and server, 1 logs in, 2 picks import or export, 3
    ''' selects courses and 4 sets export options. It is Friend so the nested workers can read it.
    ''' </summary>
    Friend iStepNum As Integer = 0
    ''' <summary>
    ''' Defaults to Import. The action radio buttons change it, and so does MakePanelVisible when
    ''' Task preselects the action.
    ''' </summary>
    Private eAction As SelectedAction = SelectedAction.Import

    Private Enum SelectedAction
        Import
        Export
    End Enum
    ''' <summary>
    ''' Obtained once in GetDescriptorList; every step and worker calls through this same service
    ''' instance.
    ''' </summary>
    Private oService As ILMSService
    ''' <summary>
    ''' Descriptor for the selected LMS. It carries URL, credentials and AllowInvalidSSL into each
    ''' service call.
    ''' </summary>
    Private oDescriptor As ILMSDescriptor
    Private oInstitution As ILMSInstitution
    Private oCourse As ILMSCourse
    ''' <summary>
    ''' Filled by GetCoursesWorker in the same order as the names in lstCourses, so
    ''' GetSelectedCourses can turn list indices into courses.
    ''' </summary>
    Private oCourses As List(Of ILMSCourse)
    ''' <summary>
    ''' Replaced by ConnectToServiceWorker and SetInstitution, and kept index-aligned with the names
    ''' in cboInstitution.
    ''' </summary>
    Private oInstitutions As New List(Of ILMSInstitution)
    ''' <summary>
    ''' Session whose grades are previewed and exported; it may be the application's open session or
    ''' one loaded from a file.
    ''' </summary>
    Private oSession As New TPSession

    ''' <summary>
    ''' Set when an institution list loads or browser authentication succeeds, and cleared whenever
    ''' a different LMS is chosen.
    ''' </summary>
    Private bConnected As Boolean = False
    Private oToolTip As New System.Windows.Forms.ToolTip()
    Private oTest As frmBrowserLogin
    ''' <summary>
    ''' Records whether oSession is the application's open session, so a cancelled or rejected file
    ''' load in rdoOther_Click can fall back to it.
    ''' </summary>
    Private wasCurrentSession As Boolean = False
    ''' <summary>
    ''' Points possible shown in txtMax, taken either from the session's questions or from the
    ''' selected existing gradebook item.
    ''' </summary>
    Private iMaxScore As Integer = 0

    ''' <summary>
    ''' Set by GetGradeDescriptorsWorker when the LMS reports existing grade items;
    ''' UpdateAddGradeStates uses it to enable rdoExistingCol.
    ''' </summary>
    Private hasExistingGrades As Boolean = False
    ''' <summary>
    ''' True when the descriptor supports LookupTests. In that case btnFindTest is shown, txtMax
    ''' stays read-only, and AddGrades skips the maximum-value check.
    ''' </summary>
    Private canLookupTests As Boolean = False
    ''' <summary>
    ''' When the descriptor supports ValidateInstitutions, cboLMS_SelectedIndexChanged does not
    ''' fetch institutions right away.
    ''' </summary>
    Private shouldValidateInst As Boolean = False
    Private canEmail As Boolean = True
    ''' <summary>
    ''' Guards PopulateCourseList so a second GetCoursesWorker is not started while one is still
    ''' filling lstCourses.
    ''' </summary>
    Private IsUpdatingCourses As Boolean = False
    ''' <summary>
    ''' True while ConnectToServiceWorker or LoginWorker is running. It stops
    ''' cboInstitution_SelectedIndexChanged from refetching while the combo is being filled, and
    ''' ValidateUser waits on it.
    ''' </summary>
    Private isLoading As Boolean = False
    ''' <summary>
    ''' Temporary item shown in cboInstitution and lstCourses while a worker runs; SetFormText
    ''' replaces it with localized text.
    ''' </summary>
    Private LOADING As String = "Loading..."
    ''' <summary>
    ''' True once browser-based login is in use. ChangeStep then skips the username/password panel
    ''' going forward and going back.
    ''' </summary>
    Private bSsoLogin As Boolean = False
    ''' <summary>
    ''' Set by GetAltLoginWorker when the user refuses an invalid certificate, so ChangeStep keeps
    ''' the wizard on step 0.
    ''' </summary>
    Private bInvalidCertDeclined As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so handlesAuthenticationSuccess runs when the embedded browser login
    ''' succeeds; it is logged out when the form closes.
    ''' </summary>
    Private WithEvents oAltLoginHandler As AlternateLoginHandler
    ''' <summary>
    ''' Optional preselected task. When it is Nothing, every integration is listed and the user
    ''' chooses import or export.
    ''' </summary>
    Private taskMode As LMSTask = Nothing
#End Region


#Region "Form Load and Initialization"


    ''' <summary>
    ''' SetFormText runs here before any descriptor is chosen; SetDescriptor runs it again once an
    ''' LMS is picked, so the captions take on LMS-specific wording.
    ''' </summary>
    Public Sub New(ByVal ProductName As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Language.RTLAlignForm(Me)

        ' Add any initialization after the InitializeComponent() call.
        sProductName = ProductName
        SetFormText()
        SetToolTips()

    End Sub

    ''' <summary>
    ''' Pressing Tab on cboLMS or cboExistingCols runs their change handlers directly, so a choice
    ''' made with the keyboard is applied before focus leaves. Those branches return the Function's
    ''' default False, so the Tab is still processed normally and focus moves.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        'Adjusting the tab keys for the main LMS combo box
        If keyData = Keys.Tab And cboLMS.Focused Then
            cboLMS_SelectedIndexChanged(Nothing, Nothing)
        ElseIf keyData = Keys.Tab And cboExistingCols.Focused Then
            cboExistingCols_SelectedValueChanged(Nothing, Nothing)

        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If

    End Function

    ''' <summary>
    ''' Ends the alternate-login session, if one was created, whenever the dialog closes, whether by
    ''' Cancel, Finish or the window's close box.
    ''' </summary>
    Private Sub frmLMS_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not (oAltLoginHandler Is Nothing) Then
            oAltLoginHandler.Logout()
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. GetDescriptorList fills cboLMS before GetSettings selects the saved
    ''' position, and that selection fires cboLMS_SelectedIndexChanged and SetDescriptor. Only after
    ''' that is panel 0 shown and the height animation built.
    ''' </summary>
    Private Sub frmLMS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        GetDescriptorList()
        GetSettings()
        MakePanelVisible(0, True)
        ' Records whether the application had a session open when the dialog loaded.
        wasCurrentSession = Not (m_oSession(False) Is Nothing)

        Me.Height = iNormalHeight
        hAnimatedProperty = New IntegerProperty()
        hAnimatedProperty.propertyName = "Height"
        hAnimatedProperty.targetObject = Me

        ' Animates the form's Height property between the two heights, with 250 as the last
        ' argument.
        hAnimator = New Animator(hAnimatedProperty, iNormalHeight, iExpandedHeight, 250)
        hAnimator.ReverseOnStop = True

    End Sub

    ''' <summary>
    ''' Every caption comes from DISPLAYTEXT, which depends on oDescriptor, so this method is rerun
    ''' after the descriptor changes so that sLMSName and any LMS-specific wording appear. It also
    ''' refreshes LOADING.
    ''' </summary>
    Private Sub SetFormText()
        Text = "TurningPoint - " + DISPLAYTEXT("Integrations")
        lblLogin.Text = DISPLAYTEXT("LMSGUI-Login", sLMSName) '"TurningPoint LMS Logout"
        lblAltLoginHeader.Text = DISPLAYTEXT("LMSGUI-Login", sLMSName)
        lblSelectLMS.Text = DISPLAYTEXT("LMSGUI-Header") '"LMS Wizard"
        gbLMSSettings.Text = DISPLAYTEXT("LMSGUI-Header") '"LMS Wizard"
        lblLMS.Text = DISPLAYTEXT("LMSGUI-LMS")
        lblServerName.Text = DISPLAYTEXT("URL")
        lblInstitution.Text = DISPLAYTEXT("LMSGUI-Institution")
        gbLogin.Text = DISPLAYTEXT("Login") '"Log-In Information"
        lblUserName.Text = DISPLAYTEXT("Username") '"User Name:"
        lblPassword.Text = DISPLAYTEXT("Password") '"Password:"
        chkSaveInfo.Text = DISPLAYTEXT("SaveInfo") '"Save this information for future use"
        gbSelectAction.Text = DISPLAYTEXT("LMSGUI-LikeToDo") '"What would you like to do?"
        rdoImport.Text = DISPLAYTEXT("LMSGUI-ImportPList") '"Import Participant Lists"
        rdoExport.Text = DISPLAYTEXT("LMSGUI-ExportData") '"Export Question Data to Gradebook/Email Reports"
        gbSession.Text = DISPLAYTEXT("SelectSession") '"Select a Session"
        rdoCurrentSession.Text = DISPLAYTEXT("CurrentSession") '"Current Session"
        rdoOther.Text = DISPLAYTEXT("OtherSession") '"Other Session"
        gbExpOpts.Text = DISPLAYTEXT("LMSGUI-ExportOpts") '"Export Options"
        rdoNewCol.Text = DISPLAYTEXT("LMSGUI-NewColHeader") '"New Item"
        rdoExistingCol.Text = DISPLAYTEXT("LMSGUI-ExistingColHeader") '"Existing Item"
        lblMax.Text = DISPLAYTEXT("LMSGUI-MaxVal") '"Maximum Value:"
        lblYourEmail.Text = DISPLAYTEXT("LMSGUI-YourEmail") '"Your Email Address:"
        chkCommonMsg.Text = DISPLAYTEXT("LMSGUI-IncludeMsg") '"Include Common Message:"
        rdoTop.Text = DISPLAYTEXT("LMSGUI-ReportTop") '"Top of Report"
        rdoBottom.Text = DISPLAYTEXT("LMSGUI-ReportBottom") '"Bottom of Report"
        btnBack.Text = DISPLAYTEXT("btnBack") '"Back"
        btnCancel.Text = DISPLAYTEXT("btnCancel") '"Cancel"
        btnNext.Text = DISPLAYTEXT("btnNext") '"Next"
        LOADING = DISPLAYTEXT("LMSGUI-Loading") '"Loading..."
        cbIgnoreNonResp.Text = DISPLAYTEXT("LMSGUI-IgnoreNonResponders") '"Ignore non-responders"


        colLastName.Text = DISPLAYTEXT("FieldLName") '"Last Name"
        colFirstName.Text = DISPLAYTEXT("FieldFName") '"First Name"
        colScore.Text = DISPLAYTEXT("SakaiExp-Score") '"Score"
        btnFindTest.Text = DISPLAYTEXT("Find")
        lblAltLogin.Text = DISPLAYTEXT("LMS-GUI-PleaseLogin")

        chkLoad.Text = DISPLAYTEXT("LMSGUI-LoadImportedPList")

    End Sub

    ''' <summary>
    ''' SetToolTip stores the label's text as it is now, so later changes to lblSession.Text are not
    ''' reflected in the tooltip.
    ''' </summary>
    Private Sub SetToolTips()
        oToolTip.SetToolTip(lblSession, lblSession.Text)
        oToolTip.Active = True
    End Sub

    ''' <summary>
    ''' Positions in cboLMS are mapped back to getAvailableTemplates through TemplateIndex
    ''' (SetDescriptor, ConnectToServer, the workers), which repeats the filter used here.
    ''' </summary>
    Private Sub GetDescriptorList()
        ' The same service instance is reused by every later call in the form and by each worker.
        oService = TurningPoint.LMS.TPLMSServiceManager.getTPLMSServiceInstance
        AddIntegrations(oService.getAvailableTemplates)
    End Sub

    ''' <summary>
    ''' Adds only the Description text of descriptors that pass CanDoTask. A Nothing or empty list
    ''' leaves cboLMS empty.
    ''' </summary>
    Private Sub AddIntegrations(ByVal oDescriptionList As List(Of ILMSDescriptor))
        cboLMS.Items.Clear()

        If (Not oDescriptionList Is Nothing) AndAlso oDescriptionList.Count > 0 Then
            For Each des As ILMSDescriptor In oDescriptionList
                If CanDoTask(des) Then
                    cboLMS.Items.Add(des.Description)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lists every descriptor when Task is Nothing. With a task set, a descriptor passes only if
    ''' its task list contains that task, compared by reference with the shared LMSTask values. A
    ''' Nothing task list, or a Task other than import or export, still passes.
    ''' </summary>
    Private Function CanDoTask(ByVal oDescript As ILMSDescriptor) As Boolean
        If Not Task Is Nothing Then
            Dim oTasks As List(Of LMSTask) = oService.getAvailableTasks(oDescript)
            If Not oTasks Is Nothing Then
                If Task Is LMSTask.ImportParticipantList Then
                    Return oTasks.Contains(LMSTask.ImportParticipantList)
                ElseIf Task Is LMSTask.ExportGrades Then
                    Return oTasks.Contains(LMSTask.ExportGrades)
                End If
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns a cboLMS position into a getAvailableTemplates index by counting only templates that
    ''' pass CanDoTask. Example: templates A (passes), B (fails) and C (passes) with comboIndex 1: A
    ''' makes shown 0, B is skipped, C makes shown 1, so the result is 2. A position past the end
    ''' gives -1. This relies on the template order and the Task filter staying the same between
    ''' calls.
    ''' </summary>
    Private Function TemplateIndex(ByVal comboIndex As Integer) As Integer
        Dim templates As List(Of ILMSDescriptor) = oService.getAvailableTemplates
        Dim shown As Integer = -1
        For i As Integer = 0 To templates.Count - 1
            If CanDoTask(templates.Item(i)) Then
                shown += 1
                If shown = comboIndex Then Return i
            End If
        Next
        Return -1
    End Function

#End Region

#Region "Select LMS Events"

    Private Sub cboLMS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLMS.SelectedIndexChanged
        ' Selecting -1, as happens when the saved settings were cleared, leaves everything
        ' unchanged.
        If cboLMS.SelectedIndex < 0 Then Return

        SetDescriptor(cboLMS.SelectedIndex)
        ' updates form's text box textbox info based on descriptor
        txtServer.Enabled = (Not oDescriptor Is Nothing AndAlso oDescriptor.CanChangeURL)
        ' Next is blocked only when the URL is editable and still empty; fixed-URL integrations
        ' can move on at once.
        btnNext.Enabled = Not (oDescriptor.CanChangeURL AndAlso txtServer.Text = "")

        If Not txtServer.Text = "" Then

            ' Normalizes the typed URL before asking the service for a login URL for it.
            oDescriptor.URL = AdjustServerName(txtServer.Text)

            Try
                ' The username/password group is enabled only when the service reports no login
                ' URL, meaning browser login is not needed. If getLoginURL throws, gbLogin keeps
                ' its previous state.
                gbLogin.Enabled = oService.getLoginURL(oDescriptor) = Nothing
            Catch ex As Exception
                ' i guess you can't get a login url!?
            End Try
        Else
            ' In this branch txtServer is empty, so gbLogin is always disabled here.
            gbLogin.Enabled = Not txtServer.Text = ""
        End If
        chkSaveInfo.Enabled = True
        bConnected = False

        ' When institutions must be validated, no connection is made on selection; otherwise
        ' UpdateConnect may start loading the institution list.
        shouldValidateInst = oService.getAvailableTasks(oDescriptor).Contains(LMSTask.ValidateInstitutions)
        If Not shouldValidateInst Then
            UpdateConnect()
        End If
    End Sub

    Private Sub cboInstitution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboInstitution.SelectedIndexChanged
        ' While ConnectToServiceWorker fills the combo, isLoading suppresses this handler so the
        ' service is not queried again.
        If Not isLoading Then
            SetInstitution(cboInstitution.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes whether Next is enabled on every key press, and treats Enter in the password box
    ''' as clicking Next once both fields are filled.
    ''' </summary>
    Private Sub Control_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboInstitution.KeyDown, txtPassword.KeyDown, txtUserName.KeyDown, rdoExport.KeyDown, rdoImport.KeyDown, lstCourses.KeyDown
        EnableInstitutionControls()
        If (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Enter) AndAlso sender Is txtPassword AndAlso btnNext.Enabled Then
            btnNext.PerformClick()
        End If
    End Sub

    Private Sub txtUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged, txtUserName.TextChanged
        EnableInstitutionControls()
    End Sub

    Private Sub EnableInstitutionControls()
        ' In Visual Basic, comparing a String with Nothing treats Nothing as the empty string, so
        ' an empty box also disables Next.
        btnNext.Enabled = Not (txtUserName.Text = Nothing OrElse txtPassword.Text = Nothing)
    End Sub
    ''' <summary>
    ''' Clears the institution list, SSO state and oInstitution so nothing from the previous LMS is
    ''' carried over. Setting txtServer.Text also fires txtServer_TextChanged, which drops
    ''' oAltLoginHandler.
    ''' </summary>
    Private Sub SetDescriptor(ByVal Index As Integer)
        If Index < 0 Then Return
        cboInstitution.Items.Clear()
        bSsoLogin = False
        oDescriptor = oService.getAvailableTemplates.Item(TemplateIndex(Index))
        If Not oDescriptor Is Nothing Then
            ' Resets certificate acceptance so each newly chosen LMS has to be accepted again in
            ' GetAltLoginWorker.
            oDescriptor.AllowInvalidSSL = False
            sLMSName = oDescriptor.Name
            txtServer.Text = oDescriptor.URL
            txtServer.Enabled = oDescriptor.CanChangeURL
            SetFormText()
            oInstitution = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fetches the institution list from the service again rather than reusing oInstitutions, then
    ''' picks the entry at the combo's index. On LMSException the message is shown and oInstitution
    ''' keeps its old value.
    ''' </summary>
    Private Sub SetInstitution(ByVal Index As Integer)
        If Index < 0 Then Return
        Try
            oInstitutions = oService.getInstitutionList(oDescriptor)
            oInstitution = oInstitutions.Item(Index)
        Catch ex As LMSException
            MessageBox.Show(ex.Message, sProductName)
        End Try
    End Sub

    Private Sub txtServer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtServer.KeyDown
        If e.KeyCode = Keys.Return OrElse e.KeyCode = Keys.Enter Then
            If btnNext.Enabled Then
                btnNext.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any edit to the URL drops the institutions, the SSO state and the login handler, because
    ''' they belong to the previous server.
    ''' </summary>
    Private Sub txtServer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServer.TextChanged
        oInstitutions = Nothing
        cboInstitution.Items.Clear()
        cboInstitution.Enabled = False
        bSsoLogin = False
        oAltLoginHandler = Nothing
        ' Next needs an LMS selected and at least two non-space characters: "a" leaves it
        ' disabled, "ab" enables it.
        btnNext.Enabled = Not (cboLMS.SelectedIndex <= -1 OrElse txtServer.Text = Nothing OrElse txtServer.Text.Trim.Length <= 1)
    End Sub

    Private Sub UpdateConnect()
        ' Connects only when a URL is present, an LMS is selected and that LMS lets the URL be
        ' changed.
        If Not txtServer.Text = "" AndAlso cboLMS.SelectedIndex <> -1 AndAlso oDescriptor.CanChangeURL Then
            ConnectToServer()
        End If
    End Sub

    ''' <summary>
    ''' isLoading is set before the worker starts and cleared by its WorkDone. ValidateUser spins on
    ''' it to wait for the list. The LOADING item keeps the disabled combo from looking empty
    ''' meanwhile.
    ''' </summary>
    Private Sub ConnectToServer()
        isLoading = True
        cboInstitution.Items.Clear()
        cboInstitution.Enabled = False
        cboInstitution.Items.Add(LOADING)
        cboInstitution.SelectedItem = LOADING

        Dim worker = New ConnectToServiceWorker(Me, oService.getAvailableTemplates.Item(TemplateIndex(cboLMS.SelectedIndex)))
        worker.start()
    End Sub

    ''' <summary>
    ''' Runs the login on the worker and pumps messages with DoEvents until it finishes, so the UI
    ''' stays responsive but the call acts synchronously. An LMSException caught on the worker is
    ''' rethrown here so that ValidateUser's Catch handles it on the UI thread.
    ''' </summary>
    Private Function LoginToServer(ByVal d As ILMSDescriptor, ByVal i As ILMSInstitution) As Boolean
        isLoading = True
        btnNext.Enabled = False
        loadImage.BringToFront()
        loadImage.Visible = True
        Dim worker As LoginWorker = New LoginWorker(Me, d, i)
        worker.Start()
        Do While worker.IsBusy
            Application.DoEvents()
        Loop
        If Not worker.LoginError Is Nothing Then
            Throw worker.LoginError
        End If
        Return worker.Result
    End Function

    Private Function AdjustServerName(ByVal url As String) As String
        If url IsNot Nothing Then
            url = url.Trim.ToLower
            If Not (url.StartsWith("http://")) Then
                If Not url.StartsWith("https://") Then
                    url = "http://" & url
                End If
            End If
            If url.EndsWith("/") Then
                url = url.Substring(0, url.Length - 1)
            End If
        End If
        Return url
    End Function

#End Region

#Region "Navigation Methods"

    Private Sub GetSettings()

        ' Loads the last saved settings
        If cboLMS.Items.Count - 1 >= Settings.TPAppSettings.IntegrationSettings.ManagementSystem Then
            ' Setting SelectedIndex fires cboLMS_SelectedIndexChanged, which sets oDescriptor
            ' before the URL check below.
            cboLMS.SelectedIndex = Settings.TPAppSettings.IntegrationSettings.ManagementSystem
        Else
            cboLMS.SelectedIndex = 0
        End If

        If oDescriptor IsNot Nothing Then
            ' The saved server name is used only when the chosen descriptor has no built-in URL.
            If oDescriptor.URL Is Nothing Then
                txtServer.Text = Settings.TPAppSettings.IntegrationSettings.ServerName
            End If
        End If

        If Settings.TPAppSettings.IntegrationSettings.SaveLMSInfo Then
            If Not Settings.TPAppSettings.IntegrationSettings.Institution Is Nothing AndAlso _
            cboInstitution.Items.Contains(Settings.TPAppSettings.IntegrationSettings.Institution) Then
                cboInstitution.SelectedItem = Settings.TPAppSettings.IntegrationSettings.Institution
            ElseIf cboInstitution.Items.Count > 0 Then
                cboInstitution.SelectedIndex = 0
            End If

            ' Only the username is restored; UpdateSettings never stores the password.
            txtUserName.Text = Settings.TPAppSettings.IntegrationSettings.Username
            chkSaveInfo.Checked = True
        End If

        sWorkingDirectory = System.IO.Path.GetFullPath(m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath))


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ChangeStep(True)
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ChangeStep(False)
    End Sub

    ''' <summary>
    ''' Forward moves validate the current step, then raise iStepNum up to the last step of the
    ''' chosen action. Back moves lower it and hide the loading image. Each branch of the Select
    ''' returns early whenever the user must stay on the current step.
    ''' </summary>
    Private Sub ChangeStep(ByVal bForward As Boolean)
        If bForward Then
            Select Case iStepNum
                Case 0
                    ' Runs GetAltLoginWorker synchronously. Its completion handler may show the
                    ' certificate prompt, start browser login or enable gbLogin before the checks
                    ' below run.
                    DoConnect()

                    If bInvalidCertDeclined Then
                        ' Set to -1 so the increment at the end brings the wizard back to step 0.
                        iStepNum = -1
                    End If

                    If bSsoLogin Then
                        ' With SSO, the login panel is skipped. Example: if the handler is already
                        ' valid, iStepNum goes to 1 here and to 2 at the end, landing on action
                        ' selection.
                        iStepNum += 1
                        If pnlAltLogin.Visible Then
                            ' The embedded browser is showing, so the step stays put until
                            ' handlesAuthenticationSuccess advances it.
                            Return
                        End If
                        If Not oAltLoginHandler Is Nothing AndAlso Not oAltLoginHandler.IsValid Then
                            ' The browser login produced no valid session, so the wizard falls
                            ' back to the username/password panel with SSO turned off.
                            iStepNum -= 1
                            bSsoLogin = False
                        End If

                    End If
                Case 1
                    If Not ValidateUser() Then
                        Return
                    End If
                    If Not ValidateLMSInfo() Then
                        Return
                    End If
                    ' Settings are written only after a successful login, and cleared when the
                    ' user chose not to save them.
                    If chkSaveInfo.Checked = True Then
                        UpdateSettings(True)
                    Else
                        UpdateSettings(False)
                    End If
                Case 2
                    If bSsoLogin Then
                        ' Tries to authenticate with the browser session. Either way it returns
                        ' without advancing, and falls through to advance only when the handler
                        ' was already valid.
                        If Not oAltLoginHandler.IsValid Then
                            oAltLoginHandler.AuthenticateUser()
                            If oAltLoginHandler.IsValid Then
                                Return
                            Else
                                MessageBox.Show(DISPLAYTEXT("LMSGUI-UnableSSOLogin"), sProductName)
                                Return

                            End If
                        End If

                    End If
                Case 3
                    If Not GetSelectedCourses() Then
                        Return
                    End If
                    If eAction = SelectedAction.Import Then
                        ' For import, a successful course download finishes the wizard.
                        Me.Close()
                    End If
                Case 4
                    If Not (oSession Is Nothing) AndAlso (oSession.QuestionCount > 0) Then
                        ' Next stays disabled while grades and reports are sent, so the export
                        ' cannot be started twice.
                        btnNext.Enabled = False
                        If ExportGrades() Then
                            If chkReports.Checked Then
                                If Not AddReports() Then
                                    btnNext.Enabled = True

                                    Return
                                End If
                            End If
                            btnNext.Enabled = True
                            ' Success is reported and the dialog closed only after the grades, and
                            ' any reports, were sent without a failure.
                            MessageBox.Show(DISPLAYTEXT("LMSGUI-SuccessfulExportMsg"), sProductName)
                            Me.Close()
                            Return
                        Else
                            btnNext.Enabled = True

                            Return

                        End If
                    Else
                        btnNext.Enabled = True
                        MessageBox.Show(DISPLAYTEXT("NoSessionData"), sProductName)
                        Return
                    End If

            End Select

            ' Import ends at step 3 and export at step 4, so Next on the last step never goes past
            ' it.
            If (eAction = SelectedAction.Import And iStepNum < 3) Or (eAction = SelectedAction.Export And iStepNum < 4) Then
                iStepNum += 1


            End If
            MakePanelVisible(iStepNum, bForward)
        Else
            loadImage.Visible = False

            ' With SSO, Back skips the username/password panel. From the browser panel, or from
            ' step 2, iStepNum is set to 1 so the decrement below lands on step 0.
            If bSsoLogin Then
                If pnlAltLogin.Visible Then
                    pnlAltLogin.Visible = False
                    iStepNum = 1

                Else
                    If iStepNum = 2 Then
                        iStepNum = 1
                    End If
                End If
            End If

            iStepNum -= 1
            MakePanelVisible(iStepNum, bForward)
        End If
    End Sub

    ''' <summary>
    ''' Shows only the panel for iPanelNum and sets the buttons for it. The LMS choice and URL can
    ''' be edited only on panel 0. Step 2 may jump straight past itself when Task preselects an
    ''' action.
    ''' </summary>
    Private Sub MakePanelVisible(ByVal iPanelNum As Integer, ByVal bForward As Boolean)

        cboLMS.Enabled = iPanelNum = 0
        txtServer.Enabled = iPanelNum = 0
        Select Case iPanelNum
            Case 0
                pnlLogin.Visible = False
                pnlLMS.Visible = True
                pnlAltLogin.Visible = False
                pnlSelectAction.Visible = False
                pnlCourseSelect.Visible = False
                pnlExport.Visible = False
                btnBack.Enabled = False
                btnNext.Enabled = Not (txtServer.Text = Nothing OrElse cboLMS.SelectedIndex <= -1)
                btnNext.Text = DISPLAYTEXT("Next")
                btnBack.Enabled = False 'Disable the back button on the first screen

            Case 1
                pnlLMS.Visible = False
                pnlAltLogin.Visible = False
                pnlLogin.Visible = True
                pnlSelectAction.Visible = False
                pnlCourseSelect.Visible = False
                pnlExport.Visible = False
                btnBack.Enabled = False
                btnNext.Text = DISPLAYTEXT("Next")
                btnNext.Enabled = Not (txtUserName.Text = Nothing OrElse txtPassword.Text = Nothing)
                ' Back is re-enabled here, overriding the earlier assignment, so step 1 can return
                ' to step 0.
                btnBack.Enabled = True
                ' Coming back into the login step clears the institution so ValidateUser fetches
                ' it again for any new credentials.
                If Not bForward Then
                    cboInstitution.Items.Clear()
                    cboInstitution.Enabled = False
                    oInstitution = Nothing
                End If
            Case 2
                pnlLMS.Visible = False
                pnlLogin.Visible = False
                pnlSelectAction.Visible = True
                pnlCourseSelect.Visible = False
                pnlExport.Visible = False
                btnBack.Enabled = True
                btnNext.Text = DISPLAYTEXT("Next")
                btnNext.Enabled = True

                Dim oTasks As List(Of LMSTask) = oService.getAvailableTasks(oDescriptor)
                If Not oTasks Is Nothing Then
                    ' Each action is offered only if the descriptor's task list includes it;
                    ' export is also allowed when only emailing grades is supported.
                    rdoImport.Enabled = (oTasks.Contains(LMSTask.ImportParticipantList))
                    rdoExport.Enabled = (oTasks.Contains(LMSTask.ExportGrades) Or oTasks.Contains(LMSTask.EmailGrades))
                End If
                ' A preselected task skips the action panel. Going forward it jumps to course
                ' selection; going back it returns to login. iStepNum is changed to match, so the
                ' next Next or Back starts from the right step.
                If Task Is LMSTask.ImportParticipantList AndAlso rdoImport.Enabled Then
                    eAction = SelectedAction.Import
                    If bForward Then
                        iStepNum = 3
                        MakePanelVisible(3, bForward)
                    Else
                        iStepNum = 1
                        MakePanelVisible(1, bForward)
                    End If
                ElseIf Task Is LMSTask.ExportGrades AndAlso rdoExport.Enabled Then
                    eAction = SelectedAction.Export
                    If bForward Then
                        iStepNum = 3
                        MakePanelVisible(3, bForward)
                    Else
                        iStepNum = 1
                        MakePanelVisible(1, bForward)
                    End If
                Else
                    lblLMSHeader.Text = DISPLAYTEXT("LMSGUI-Wizard", sLMSName)
                    btnNext.Focus()
                End If
            Case 3
                ' The form is still expanded, as after Back from step 4, so the animation is
                ' started to leave the expanded height.
                If Me.Height = iExpandedHeight Then
                    hAnimator.startAnimation()
                End If
                pnlLMS.Visible = False
                pnlSelectAction.Visible = False
                pnlCourseSelect.Visible = True
                pnlExport.Visible = False
                lblSelectCourse.Text = DISPLAYTEXT("LMSGUI-SelectCourse", sLMSName)
                If eAction = SelectedAction.Import Then
                    ' Import takes several courses at once, while export works with exactly one
                    ' course, so Finish or Next is labeled to match.
                    lstCourses.SelectionMode = SelectionMode.MultiExtended
                    btnNext.Text = DISPLAYTEXT("btnFinish")

                    lblCourse.Text = DISPLAYTEXT("LMSGUI-SelectCourseImport") '"Please select the plists you wish to import:"
                    Application.DoEvents()
                    chkLoad.Visible = True
                Else
                    lstCourses.SelectionMode = SelectionMode.One
                    btnNext.Text = DISPLAYTEXT("btnNext")

                    lblCourse.Text = DISPLAYTEXT("LMSGUI-SelectCourseExport") '"Please select the courses you wish to gather session data from:"
                    chkLoad.Visible = False
                End If
                btnBack.Enabled = True


                ' Courses are fetched only going forward, so Back from step 4 keeps the earlier
                ' list and selection.
                If bForward Then
                    PopulateCourseList()
                End If

                btnNext.Enabled = (lstCourses.SelectedIndex > -1)
            Case 4
                hAnimator.startAnimation()
                pnlLMS.Visible = False
                pnlSelectAction.Visible = False
                pnlCourseSelect.Visible = False
                pnlExport.Visible = True
                btnNext.Text = DISPLAYTEXT("btnFinish")
                lblExportHeader.Text = DISPLAYTEXT("LMSGUI-ExportPreview", sLMSName) '"LMS Export Preview/Options"
                colLMSID.Text = DISPLAYTEXT("LMSGUI-ID", sLMSName) '"LMS ID:"
                chkAddGrade.Text = DISPLAYTEXT("LMSGUI-AddToGradebook", sLMSName) '"Add grades shown above to the WebCT Gradebook"
                chkReports.Text = DISPLAYTEXT("LMSGUI-EmailResults", sLMSName) '"Email individualized reports to students through WebCT"
                ' The task list is read again because the export options depend on what this LMS
                ' supports.
                canLookupTests = oService.getAvailableTasks(oDescriptor).Contains(LMSTask.LookupTests)
                shouldValidateInst = oService.getAvailableTasks(oDescriptor).Contains(LMSTask.ValidateInstitutions)
                btnFindTest.Visible = canLookupTests
                If Not canLookupTests Then
                    ' A narrower combo leaves room for btnFindTest when tests can be looked up.
                    cboExistingCols.Width = 343
                Else
                    cboExistingCols.Width = 263
                End If
                txtMax.Enabled = Not canLookupTests
                txtMax.Text = GetPointsPossible(oSession)
                ' Existing columns stay disabled until GetGradeDescriptorsWorker reports some.
                hasExistingGrades = False
                rdoExistingCol.Enabled = hasExistingGrades
                cboExistingCols.Enabled = rdoExistingCol.Enabled

                canEmail = oService.getAvailableTasks(oDescriptor).Contains(LMSTask.EmailGrades)
                chkReports.Enabled = canEmail
                pnlEmail.Visible = canEmail
                ' chkAddGrade starts checked only when emailing is not supported; otherwise the
                ' user chooses.
                chkAddGrade.Checked = Not canEmail
                UpdateAddGradeStates()
                btnBack.Enabled = True
                ' Next is disabled until GetGradeDescriptorsWorker finishes and has picked a
                ' session for the preview.
                btnNext.Enabled = False
                loadImage.Visible = True
                Dim worker = New GetGradeDescriptorsWorker(Me, oService.getAvailableTemplates.Item(TemplateIndex(cboLMS.SelectedIndex)))
                worker.start()

        End Select
    End Sub

    ''' <summary>
    ''' Tries login methods in order. An already valid alternate login is accepted at once. A login
    ''' URL from the service starts browser login, and DoBrowserLogin always returns True. Without
    ''' one, the username and password are required, the institution is resolved, and LoginToServer
    ''' is called. Reaching the end of the function returns the default False.
    ''' </summary>
    Private Function ValidateUser() As Boolean
        If Not oDescriptor Is Nothing Then
            Try
                If Not (oAltLoginHandler Is Nothing) AndAlso oAltLoginHandler.IsValid Then
                    Return True
                End If
                Dim sisAuthenticated As Boolean
                Dim sAuthURL = oService.getLoginURL(oDescriptor)
                Dim sLogoutURL = oService.getLogoutURL(oDescriptor)
                If Not sAuthURL Is Nothing Then
                    sisAuthenticated = DoBrowserLogin(oDescriptor, sAuthURL, sLogoutURL)
                    If sisAuthenticated Then
                        ' After browser authentication, a fixed non-empty password is stored on
                        ' the descriptor in place of a typed one.
                        oDescriptor.Password = "SSO_PLACEHOLDER_PASSWORD"
                    End If

                    Return sisAuthenticated
                End If
            Catch ex As Exception
                ' doesn't use alt-login
            End Try
            If txtUserName.Text <> "" Then
                oDescriptor.UserName = txtUserName.Text
            Else
                MessageBox.Show(DISPLAYTEXT("LMSGUI-InvalidUsername"), sProductName)
                Return False
            End If
            If txtPassword.Text <> "" Then
                oDescriptor.Password = txtPassword.Text
            Else
                MessageBox.Show(DISPLAYTEXT("LMSGUI-InvalidUsername"), sProductName)
                Return False
            End If

            Try

                ' With no institution chosen yet, the list is fetched now. Exactly one entry is
                ' picked automatically by ConnectToServiceWorker; several make the user choose,
                ' and none is an error.
                If oInstitution Is Nothing Then

                    loadImage.Visible = True
                    ' check for multiple institutions
                    ConnectToServer()

                    ' Pumps messages until ConnectToServiceWorker.WorkDone clears isLoading.
                    Do While isLoading
                        Application.DoEvents()
                    Loop

                    loadImage.Visible = False
                    If (Not oInstitutions Is Nothing) Then
                        If (oInstitutions.Count > 1) Then
                            MessageBox.Show(DISPLAYTEXT("LMSGUI-ChooseInstitution"), sProductName)
                            Return False
                        ElseIf (oInstitutions.Count < 1) Then
                            MessageBox.Show(DISPLAYTEXT("LMSGUI-NoInstitution"), sProductName)
                            Return False
                        End If
                    End If
                End If

                If oInstitution Is Nothing Then
                    Return False
                End If

                If LoginToServer(oDescriptor, oInstitution) Then
                    Return True
                End If
            Catch exLMS As LMSException
                btnNext.Enabled = True
                loadImage.Visible = False
                ' The server asked for single sign-on, so login switches to the embedded browser
                ' instead of reporting an error.
                If exLMS.ExceptionType = LMSException.Type.LMSRequiresSSOLogin Then
                    Return DoBrowserLogin(oDescriptor)
                End If

                MessageBox.Show(exLMS.Message, sProductName)
            End Try
        Else
            MessageBox.Show(DISPLAYTEXT("LMSGUI-ValidateServerMsg"), sProductName)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Step 1 also requires an institution; it may be missing when the list failed to load or the
    ''' user cleared it by going back.
    ''' </summary>
    Private Function ValidateLMSInfo() As Boolean
        If oInstitution Is Nothing Then
            MessageBox.Show(DISPLAYTEXT("LMSGUI-ValidateInstitutionMsg"), sProductName)
            Return False
        End If

        Return True
    End Function

    Private Sub rdoImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoImport.Click
        eAction = SelectedAction.Import
    End Sub

    Private Sub rdoExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoExport.Click
        eAction = SelectedAction.Export
    End Sub

    ''' <summary>
    ''' Starts GetCoursesWorker unless one is already running, in which case only the buttons are
    ''' reset. The worker clears IsUpdatingCourses, enables the list and picks the first course.
    ''' </summary>
    Private Sub PopulateCourseList()
        If Not IsUpdatingCourses Then
            IsUpdatingCourses = True
            lstCourses.Items.Clear()
            lstCourses.Items.Add(LOADING)
            loadImage.Visible = True
            lstCourses.Enabled = False
            btnBack.Enabled = True
            btnNext.Enabled = False
            Dim worker = New GetCoursesWorker(Me, oService.getAvailableTemplates.Item(TemplateIndex(cboLMS.SelectedIndex)))
            worker.start()
        Else
            btnBack.Enabled = True
            btnNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Waits for the download with DoEvents. Result is Nothing when the service threw, after the
    ''' worker has shown the error.
    ''' </summary>
    Private Function DownloadParicipantList(ByVal lms As ILMSDescriptor, ByVal inst As ILMSInstitution, ByVal course As ILMSCourse) As TPSessionLibrary.TPParticipantList
        Dim worker As ParticipantListWorker = New ParticipantListWorker(Me, lms, inst, course)
        worker.Start()
        Do While worker.IsBusy
            Application.DoEvents()
        Loop
        Return worker.Result
    End Function

    Private Function GetSelectedCourses() As Boolean
        Dim courseList As New List(Of ILMSCourse)
        Dim selectedCourses As New List(Of ILMSCourse)
        Dim index As Integer
        Dim bOkay As Boolean = False
        ' SelectedIndices give positions in lstCourses, which line up with oCourses because
        ' GetCoursesWorker added the names in list order.
        Dim selected = lstCourses.SelectedIndices

        'Step 1 build a list of ILMSCourse objects based on the indices selected
        If Not oCourses Is Nothing AndAlso oCourses.Count >= selected.Count Then
            For i As Integer = 0 To selected.Count - 1
                index = selected.Item(i)
                selectedCourses.Add(oCourses.Item(index))
            Next
        End If


        'partially fills a participant list for the course
        If eAction = SelectedAction.Import Then

            Dim plist As New TPParticipantList
            Dim plistFile As New TPPListFile
            If selectedCourses.Count > 0 Then
                ' Downloads and saves each selected course in turn. bOkay reflects the last course
                ' saved, and a Nothing list stops the loop with False.
                For i As Integer = 0 To selectedCourses.Count - 1
                    Try
                        btnBack.Enabled = False
                        btnNext.Enabled = False
                        loadImage.Visible = True
                        plist = DownloadParicipantList(oDescriptor, oInstitution, selectedCourses(i))
                    Catch ex As LMSException
                        ' Thrown if session not populated or more than one course is selected
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        loadImage.Visible = False
                        MessageBox.Show(ex.Message, sProductName)
                    End Try
                    If plist Is Nothing Then
                        Return False
                    End If
                    ' Each list is saved under the course name plus a timestamp, so repeated
                    ' imports of a course do not share a file name.
                    If plistFile.Save(plist, MakePlistFilename(selectedCourses(i).Name).Trim) Then
                        MessageBox.Show(DISPLAYTEXT("LMSGUI-SuccessfulImportMsg", sProductName), sProductName)
                        ' Loads the saved file into the application only when chkLoad is checked
                        ' and enabled, which needs exactly one selected course.
                        If chkLoad.Checked AndAlso chkLoad.Enabled Then
                            importPListFromLMS(plistFile.ParticipantListSavePath)
                        End If
                        bOkay = True
                    Else
                        bOkay = False
                    End If
                    ' Empties the list object once its file has been written, before the next
                    ' course is handled.
                    plist.Clear()
                Next
                btnBack.Enabled = True
                btnNext.Enabled = True
                loadImage.Visible = False
                Return bOkay
            End If
        Else
            If selectedCourses.Count > 0 Then
                ' Export uses a single course, the first selected; lstCourses allows only one in
                ' this mode.
                oCourse = selectedCourses.Item(0)
            Else
                Return False
            End If

            Return True
        End If
        ' Nothing converts to False, so an import with no selected courses fails.
        Return Nothing
    End Function

    Private Function MakePlistFilename(ByRef filename As String) As String
        ' Slashes in the short date and colons in the short time become hyphens so the text can be
        ' used in a Windows file name.
        Return filename & " " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")
    End Function

    ''' <summary>
    ''' Copies the saved participant list into the participants folder unless a file with that name
    ''' is already there, and an existing file is kept. It then refreshes the application's
    ''' participant-list UI by the file's base name, through the task pane for versions above 11 or
    ''' the toolbar otherwise.
    ''' </summary>
    Private Sub importPListFromLMS(ByRef sImportedParticipantList As String)
        Dim bPListExists As Boolean = False
        Dim oArray() As String
        Dim sPListFilename As String
        Dim sImportedFilename As String

        If Val(PPApp.Version) > 11 Then
            sPListFilename = m_sSelectedPList
        Else
            sPListFilename = m_oToolBarMenus.cboPList.Text
        End If

        ' Substring from the last backslash keeps that backslash, so it joins the folder path with
        ' the file name.
        sImportedFilename = m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & _
                               sImportedParticipantList.Substring(sImportedParticipantList.LastIndexOf("\"))
        bPListExists = System.IO.File.Exists(sImportedFilename)

        If Not bPListExists Then
            Try
                System.IO.File.Copy(sImportedParticipantList, sImportedFilename)
            Catch ex As Exception
                TPMessageBox(ex.Message, "TurningPoint", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation, _
                            MessageBoxDefaultButton.Button1)
            End Try
        End If

        oArray = sImportedParticipantList.Split("\")
        sImportedFilename = oArray(oArray.Length - 1)
        ' Drops the last four characters, the extension with its dot, to get the name that the
        ' list controls show.
        sImportedFilename = sImportedFilename.Substring(0, sImportedFilename.Length - 4)

        If Val(PPApp.Version) > 11 AndAlso Not m_oPartTaskPane Is Nothing AndAlso Not m_oPartTaskPane.IsDisposed Then
            m_oAnsTaskPane.UpdatePartListComboLMS(sImportedFilename)
        ElseIf Not (Val(PPApp.Version) > 11) Then
            m_oToolBarMenus.FillParticipantLists()
            m_oToolBarMenus.SelectListFromName(sImportedFilename, False)
            m_oToolBarMenus.CallPListChange()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the user answers Yes to the overwrite question.
    ''' </summary>
    Private Function promptPlistOverwrite() As Boolean
        Dim strPList As String = DISPLAYTEXT("TBar-MsgPListExists1") _
                                 & vbNewLine _
                                 & DISPLAYTEXT("TBar-MsgPListExists2")

        If TPMessageBox(strPList, "TurningPoint", _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Information, _
                        MessageBoxDefaultButton.Button1) = vbYes Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Next is enabled only while at least one course is selected.
    ''' </summary>
    Private Sub lstCourses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCourses.Click
        If lstCourses.SelectedItems.Count > 0 Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If
    End Sub

#End Region

#Region "Select Export Options"

    Private Sub chkAddGrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddGrade.Click
        UpdateAddGradeStates()
    End Sub

    ''' <summary>
    ''' Every export option depends on chkAddGrade. Unchecking it disables them all, including Next,
    ''' because ExportGrades fails without it. When it is checked, the sub-options follow the radio
    ''' buttons and the email checkboxes.
    ''' </summary>
    Private Sub UpdateAddGradeStates()
        If chkAddGrade.Checked Then
            txtCol.Enabled = rdoNewCol.Checked
            ' The maximum is editable only for a new column and only when it cannot come from a
            ' looked-up test.
            txtMax.Enabled = rdoNewCol.Checked AndAlso Not canLookupTests
            rdoNewCol.Enabled = True
            cboExistingCols.Enabled = rdoExistingCol.Checked
            btnFindTest.Enabled = rdoExistingCol.Checked
            btnNext.Enabled = True
            ' Existing columns can be picked once the LMS reported some, or when tests can be
            ' found with btnFindTest.
            rdoExistingCol.Enabled = hasExistingGrades OrElse canLookupTests
            lblMax.Enabled = rdoNewCol.Checked
            chkReports.Enabled = canEmail
            If chkReports.Checked Then
                txtYourEmail.Enabled = True
                lblYourEmail.Enabled = True
                chkCommonMsg.Enabled = True
                txtCommonMsg.Enabled = True
                If chkCommonMsg.Checked Then
                    rdoTop.Enabled = True
                    rdoBottom.Enabled = True
                End If
            End If
        Else
            btnNext.Enabled = False
            txtCol.Enabled = False
            txtMax.Enabled = False
            rdoNewCol.Enabled = False
            rdoExistingCol.Enabled = False
            cboExistingCols.Enabled = False
            btnFindTest.Enabled = False
            lblMax.Enabled = False
            chkReports.Enabled = False
            txtYourEmail.Enabled = False
            lblYourEmail.Enabled = False
            chkCommonMsg.Enabled = False
            txtCommonMsg.Enabled = False
            rdoTop.Enabled = False
            rdoBottom.Enabled = False


        End If
    End Sub

    ''' <summary>
    ''' Email address and common-message controls are usable only while reports are to be emailed;
    ''' unchecking also disables the message position options.
    ''' </summary>
    Private Sub chkReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReports.Click
        If chkReports.Checked Then
            txtYourEmail.Enabled = True
            lblYourEmail.Enabled = True
            chkCommonMsg.Enabled = True
        Else
            txtYourEmail.Enabled = False
            lblYourEmail.Enabled = False
            chkCommonMsg.Enabled = False
            txtCommonMsg.Enabled = False
            rdoTop.Enabled = False
            rdoBottom.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Message text and its top or bottom position are usable only while a common message is
    ''' included.
    ''' </summary>
    Private Sub chkCommonMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCommonMsg.Click
        If chkCommonMsg.Checked Then
            txtCommonMsg.Enabled = True
            rdoTop.Enabled = True
            rdoBottom.Enabled = True
        Else
            txtCommonMsg.Enabled = False
            rdoTop.Enabled = False
            rdoBottom.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the application's open session as oSession. For the PM descriptor it must first pass
    ''' ValidatePMSession, and if it fails the current-session option is disabled. Any exception
    ''' returns False.
    ''' </summary>
    Private Function LoadCurrentSession() As Boolean
        Dim xml As New XmlDocument

        Try
            'loading sequence if pm or not pm
            If (oDescriptor.Name = "Performance Matters") Then
                If Not ValidatePMSession(m_oSession(False)) Then
                    rdoCurrentSession.Enabled = False
                    rdoCurrentSession.Checked = False
                Else
                    oSession = m_oSession(False)
                End If
            Else
                oSession = m_oSession(False)
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub rdoCurrentSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoCurrentSession.Click
        ' Resets to an empty session first, so a failed load leaves the preview empty rather than
        ' showing the old session.
        oSession = New TPSession

        LoadCurrentSession()

        lblSession.Text = ""
        PopulatePreview()
        wasCurrentSession = True
    End Sub

    ''' <summary>
    ''' Opens a session file chosen by the user and makes it oSession after removing anonymous
    ''' questions. A PM session must also pass validation, and other sessions must have no skipped
    ''' questions. On cancel or rejection the open application session is restored if it was the one
    ''' in use.
    ''' </summary>
    Private Sub rdoOther_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoOther.Click
        Dim oLoadSession As Object
        Dim oSessionToLoad As New TPSessionFile

        oLoadSession = oSessionToLoad.OpenSession(False)

        ' Recorded before the load so that a cancelled or rejected file can fall back to the
        ' application session.
        If Not oSession Is Nothing AndAlso Not m_oSession(False) Is Nothing AndAlso m_oSession(False) Is oSession Then
            wasCurrentSession = True
        Else
            wasCurrentSession = False
        End If
        If Not oLoadSession Is Nothing Then

            'Checks if the session has a question if it is anonymous
            'and removes the response, participant, and question objects

            Dim i As Integer = 0
            ' i advances only when a question is kept, because removing a question moves the next
            ' one into index i. Example: [anon A, B, anon C] removes A to give [B, C], keeps B
            ' with i becoming 1, then removes C.
            Do While i < oLoadSession.QuestionCount
                If oLoadSession.Questions(i).Anonymous = True Then
                    ' Removes each participant that answered the anonymous question; the loop
                    ' relies on each removal lowering the question's ResponseCount.
                    While oLoadSession.Questions(i).ResponseCount > 0
                        oLoadSession.Questions(i).Responses(0).Participant.Remove()
                    End While
                    oLoadSession.Questions(i).Remove()
                Else
                    i += 1
                End If
            Loop

            If oDescriptor.Name = "Performance Matters" Then
                'validate session if is PM

                If Not ValidatePMSession(oLoadSession) Then
                    If wasCurrentSession Then
                        oSession = m_oSession(False)
                        rdoCurrentSession.Checked = True
                    Else
                        rdoCurrentSession.Checked = False
                    End If
                Else
                    oSession = oLoadSession
                    lblSession.Text = oSession.LongFileName
                    wasCurrentSession = False
                    PopulatePreview()
                    ' Shows the points possible that PopulatePreview just computed for the loaded
                    ' session.
                    txtMax.Text = iMaxScore
                End If
            ElseIf oLoadSession.SkippedQuestionCount > 0 Then
                MessageBox.Show(DISPLAYTEXT("SessionNotSupported"), "TurningPoint")
                If wasCurrentSession Then
                    oSession = m_oSession(False)
                    rdoCurrentSession.Checked = True
                End If
            Else
                'Standard LMS behavior
                'Loads the session if it is not pm
                oSession = oLoadSession
                lblSession.Text = oSession.LongFileName
                wasCurrentSession = False
                PopulatePreview()
                txtMax.Text = iMaxScore
            End If
        Else
            If wasCurrentSession Then
                oSession = m_oSession(False)
                rdoCurrentSession.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks a session for PM export and marks each question's "PMInvalid" item. Invalid questions
    ''' are not removed; GetPointsPossible and CalculatePMScore skip them. The session is rejected
    ''' if it is anonymous, has no participant with the ID header, or has no valid question.
    ''' Otherwise the number of invalid questions is reported and True is returned.
    ''' </summary>
    Private Function ValidatePMSession(ByRef oPMSession As TPSession) As Boolean
        Dim strInvalidQuestions As String = ""
        Dim bInvalidQuestions As Boolean
        Dim bIdExists As Boolean
        Dim iNumExpAnswers As Integer
        Dim iCount As Integer = 0
        Dim bStdSkip As Boolean = False

        If Not oPMSession Is Nothing Then
            If oPMSession.Anonymous Then
                MessageBox.Show(DISPLAYTEXT("PM-Anonymous"), "TurningPoint")
                Return False
            End If

            ' At least one participant must carry a non-empty value in the ID header column.
            For Each part As TPParticipant In oPMSession.ParticipantList.Participants
                If (part.Header("Performance Matters ID") <> "") Then
                    bIdExists = True
                End If
            Next

            If Not bIdExists Then
                MessageBox.Show(DISPLAYTEXT("PM-NoPartWithID"), "TurningPoint")
                Return False
            End If


            For Each quest As TPQuestion In oPMSession.Questions

                ' Every question is reset first, so flags from an earlier validation do not stick.
                quest.Item("PMInvalid") = False

                ' A question is valid only if it is single-response, has a response length of 1,
                ' and has exactly one correct answer.
                If quest.TPQuestionType <> eQuestionType.SingleResponse Then
                    quest.Item("PMInvalid") = True
                End If

                If quest.ResponseLength <> 1 Then
                    quest.Item("PMInvalid") = True
                End If

                iNumExpAnswers = 0
                Try
                    If Not quest.Answers Is Nothing Then
                        For Each ans As TPAnswer In quest.Answers
                            If Not ans Is Nothing Then

                                If ans.IsCorrect Then
                                    iNumExpAnswers += 1
                                End If

                            End If

                        Next
                    End If
                Catch ex As Exception
                End Try
                If iNumExpAnswers <> 1 Then
                    quest.Item("PMInvalid") = True

                End If

                ' Questions with more than one standard stay valid but trigger an extra notice.
                If quest.Standards.Count > 1 Then
                    bStdSkip = True
                End If

                If (quest.Item("PMInvalid")) Then
                    iCount += 1
                End If

            Next

            ' A session with zero questions also lands here, since 0 equals 0, and is rejected.
            ' Example: 10 questions with 3 invalid gives a message beginning with "3", mentioning
            ' 10, and returns True.
            If iCount = oPMSession.QuestionCount Then
                MessageBox.Show(DISPLAYTEXT("PM-AllInvalid"), "TurningPoint")
                Return False
            Else
                If iCount > 0 Then
                    strInvalidQuestions = iCount & DISPLAYTEXT("PM-QuesRemoved1") & oPMSession.QuestionCount & " " & DISPLAYTEXT("PM-QuesRemoved2") & " "
                End If

                If bStdSkip Then
                    strInvalidQuestions += DISPLAYTEXT("PM-StandardsSkipped")
                End If

                If strInvalidQuestions <> "" Then
                    MessageBox.Show(strInvalidQuestions, "TurningPoint")
                End If

                Return True
            End If

            'Checks if all the questions are objective and have one correct answer
            'and if they do not, then invalidate the question
            'return true if the session has questions
            'return false if the session contains no valid questions
        Else

            Return False
        End If
    End Function

    ''' <summary>
    ''' Fills lvPreview with one row per student from convertToStudentList and sets iMaxScore and
    ''' txtMax from the session. Anonymous sessions are refused, and oSession is reset to an empty
    ''' one. A Nothing oSession gives an empty preview and True.
    ''' </summary>
    Private Function PopulatePreview() As Boolean

        Dim oStudentList As New List(Of ILMSStudent)
        Dim oLI As ListViewItem
        Dim oPart As TPParticipant
        Dim oPList As New TPParticipantList


        lvPreview.Items.Clear()
        If Not oSession Is Nothing Then
            iMaxScore = GetPointsPossible(oSession)
            txtMax.Text = iMaxScore

            If oSession.Anonymous = False Then ' Disable export to gradebook for anonymous sessions
                oPList = oSession.ParticipantList

                Try
                    oStudentList = oService.convertToStudentList(oDescriptor, oPList, ShouldIgnoreNonResponders)
                Catch ex As LMSException
                    ' With the current session chosen and no students converted, the error is
                    ' dropped silently and False returned; otherwise the message is shown and the
                    ' rows shown so far are kept.
                    If rdoCurrentSession.Checked AndAlso oStudentList.Count < 1 Then
                        Return False
                    Else
                        MessageBox.Show(ex.Message, sProductName)
                    End If
                End Try

                If Not oStudentList Is Nothing Then
                    Dim noLMSStuId As Boolean = False
                    Dim noDeviceId As Boolean = False
                    For Each oStudent As ILMSStudent In oStudentList
                        oPart = oPList.Participants(oStudent.DeviceId)
                        ' Two descriptor names list the device ID in the first column; every other
                        ' LMS lists the LMS student ID. Missing values of the shown ID trigger a
                        ' single warning after the loop.
                        If Not (oDescriptor.Name = "Sakai" OrElse oDescriptor.Name = "Moodle") Then
                            oLI = lvPreview.Items.Add(oStudent.Id)
                            If oStudent.Id Is Nothing OrElse oStudent.Id = "" Then
                                noLMSStuId = True
                            End If
                        Else
                            oLI = lvPreview.Items.Add(oStudent.DeviceId)
                            If oStudent.DeviceId Is Nothing OrElse oStudent.DeviceId = "" Then
                                noDeviceId = True
                            End If
                        End If
                        oLI.SubItems.Add(oStudent.LastName)
                        oLI.SubItems.Add(oStudent.FirstName)
                        If oDescriptor.Name = "Performance Matters" Then
                            ' PM scores are recomputed so that questions marked invalid are left
                            ' out.
                            CalculatePMScore(oStudent)
                        End If
                        oLI.SubItems.Add(oStudent.Score)
                    Next
                    If noLMSStuId Then
                        MessageBox.Show(DISPLAYTEXT("LMSGUI-MissingID", sLMSName))
                    ElseIf noDeviceId Then
                        MessageBox.Show(DISPLAYTEXT("LMSGUI-MissingDeviceID", sLMSName))
                    End If

                    Return True
                Else
                    Return False
                End If

            Else
                MessageBox.Show(DISPLAYTEXT("LMSGUI-AnonSessionExp", sProductName), sProductName)
                'Session must be selected from file to export if ILMSBasic is selected
                oSession = New TPSession
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Sets the student's Score to the sum of Points over the participant's responses whose
    ''' question is not marked "PMInvalid". CBool of an unset item is False, so questions never
    ''' validated count. Example: responses worth 1, 1 and 0, with the second on an invalid
    ''' question, give 1. A student whose device ID matches no participant keeps their score.
    ''' </summary>
    Private Sub CalculatePMScore(ByRef oStudent As ILMSStudent)
        If Not oStudent Is Nothing Then
            Dim dScore As Double = 0.0
            Dim oParticipant As TPParticipant = Me.oSession.ParticipantList.Participants(oStudent.DeviceId)
            If Not oParticipant Is Nothing Then
                For Each response As TPResponse In oParticipant.Responses
                    If Not CBool(response.Question.Item("PMInvalid")) Then
                        dScore += response.Points
                    End If
                Next
                oStudent.Score = dScore
            End If
        End If
    End Sub

    ''' <summary>
    ''' Grades are exported only when chkAddGrade is checked. Otherwise this returns False and step
    ''' 4 stays open.
    ''' </summary>
    Private Function ExportGrades() As Boolean
        If chkAddGrade.Checked Then
            If AddGrades() Then
                Return True

            End If
        End If
        Return False
    End Function

    Private Function AddGrades() As Boolean
        ' Checked first so a bad address stops the export before any grades are sent.
        If chkReports.Checked AndAlso Not IsEmailValid(txtYourEmail.Text) Then
            MessageBox.Show(DISPLAYTEXT("LMSGUI-InvalidEmail"), DISPLAYTEXT("LMSGUI-YourEmail"))
            Return False
        End If
        Dim strColHeader As String = GetColumnName()
        Dim strMaxVal As String
        If Not (strColHeader Is Nothing OrElse strColHeader.Trim = "") Then
        Else
            MessageBox.Show(DISPLAYTEXT("LMSGUI-InvalidHeader"), sProductName)
            Return False
        End If
        Try

            ' The maximum must be a positive number unless tests can be looked up. Example: "25"
            ' passes, while "0" and "abc" are refused. Parsing errors are caught and reported the
            ' same way.
            If canLookupTests OrElse (IsNumeric(txtMax.Text) AndAlso Double.Parse(txtMax.Text) > 0) Then
                strMaxVal = txtMax.Text
            Else
                MessageBox.Show(DISPLAYTEXT("LMSGUI-InvalidMaxValue"), sProductName)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(DISPLAYTEXT("LMSGUI-InvalidMaxValue"), sProductName)
            Return False
        End Try
        Dim oGradebookDescriptor As ILMSGradebookDescriptor
        ' An existing column uses the ILMSGradebookDescriptor chosen in cboExistingCols; otherwise
        ' a new one is built from the header and the maximum.
        If rdoExistingCol.Checked Then
            oGradebookDescriptor = cboExistingCols.SelectedItem
        Else
            oGradebookDescriptor = New LMSGradebookDescriptor(strColHeader, strMaxVal, Nothing)
        End If

        If Not oDescriptor Is Nothing _
           AndAlso Not oCourse Is Nothing _
           AndAlso Not oSession Is Nothing _
           AndAlso Not oGradebookDescriptor Is Nothing Then
            Try
                loadImage.Visible = True
                ' Existing items are updated in place, and new ones are added.
                If rdoExistingCol.Checked AndAlso Not (cboExistingCols.SelectedItem Is Nothing) Then
                    oService.updateGrades(oDescriptor, oInstitution, oCourse, oSession, oGradebookDescriptor, ShouldIgnoreNonResponders)
                Else
                    oService.addGrades(oDescriptor, oInstitution, oCourse, oSession, oGradebookDescriptor, ShouldIgnoreNonResponders)
                End If

                loadImage.Visible = False
                Return True
            Catch exLMS As LMSException
                loadImage.Visible = False
                ' Some LMS messages are reported through LMSException but still mean the grades
                ' were accepted, so they are shown and counted as success.
                If IsInfoMessage(exLMS.Message) Then
                    MessageBox.Show(exLMS.Message, sProductName)
                    Return True
                End If
                MessageBox.Show(exLMS.Message, sProductName)
                Return False
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Emails individual reports through the service. The common message goes before or after the
    ''' report depending on rdoTop and rdoBottom. With no message text, or neither radio checked,
    ''' both parts stay Nothing.
    ''' </summary>
    Private Function AddReports() As Boolean
        ' call oService.emailGrades
        ' make ILMSReportDescriptor with Bottom, Top, or neither message
        If IsEmailValid(txtYourEmail.Text) Then
            Dim strAdminEmail As String = txtYourEmail.Text
        Else
            MessageBox.Show(DISPLAYTEXT("LMSGUI-InvalidEmail"), DISPLAYTEXT("LMSGUI-YourEmail"))
            Return False
        End If

        Dim strPreMsg As String
        Dim strPostMsg As String

        If Not txtCommonMsg.Text Is Nothing AndAlso Not txtCommonMsg.Text = "" Then
            If rdoTop.Checked Then
                strPreMsg = txtCommonMsg.Text
                strPostMsg = ""
            ElseIf rdoBottom.Checked Then
                strPreMsg = ""
                strPostMsg = txtCommonMsg.Text
            End If
        End If

        Dim oReportDescriptor As New LMSReportDescriptor(txtYourEmail.Text, strPreMsg, strPostMsg)

        ' Unlike AddGrades, this also requires an institution before calling the service.
        If Not oDescriptor Is Nothing _
           AndAlso Not oInstitution Is Nothing _
           AndAlso Not oCourse Is Nothing _
           AndAlso Not oSession Is Nothing _
           AndAlso Not oReportDescriptor Is Nothing Then
            Try
                oService.emailGrades(oDescriptor, oInstitution, oCourse, oSession, oReportDescriptor, ShouldIgnoreNonResponders)
                Return True
            Catch exLMS As LMSException
                MessageBox.Show(exLMS.Message, sProductName)
                Return False
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Matches two phrases without regard to case. Any message containing either one counts as
    ''' information, not failure.
    ''' </summary>
    Private Function IsInfoMessage(ByVal message As String) As Boolean
        If Not (message Is Nothing) Then
            message = message.ToLower()
            If message.Contains("saved in escrow") Then
                Return True
            End If
            If message.Contains("is not registered") Then
                Return True
            End If
        End If
        Return False
    End Function


#End Region

#Region "LMS Task Properties"

    ''' <summary>
    ''' Read by CanDoTask while the form loads and by MakePanelVisible at step 2, so it must be set
    ''' before the form is shown to filter the LMS list.
    ''' </summary>
    Property Task() As LMSTask
        Get
            Return taskMode
        End Get
        Set(ByVal value As LMSTask)
            taskMode = value
        End Set
    End Property
#End Region


#Region "Export Routines"

    ''' <summary>
    ''' Returns the new column text when that option is active, or the selected existing item's
    ''' text. Nothing makes AddGrades refuse the export.
    ''' </summary>
    Private Function GetColumnName() As String
        If rdoNewCol.Enabled AndAlso rdoNewCol.Checked Then
            Return txtCol.Text
        ElseIf rdoExistingCol.Enabled AndAlso Not cboExistingCols.SelectedItem Is Nothing Then
            Return cboExistingCols.SelectedItem.ToString
        End If
        Return Nothing
    End Function

    Private Function IsEmailValid(ByVal emailAddress As String) As Boolean
        If emailAddress IsNot Nothing AndAlso emailAddress <> "" Then
            Dim index As Integer = emailAddress.IndexOf("@")
            If index > 0 Then
                Dim lastdot As Integer = emailAddress.LastIndexOf(".")
                If lastdot > index + 1 AndAlso lastdot < emailAddress.Length() - 2 Then
                    Return True
                End If
            End If
        End If
        Return False

    End Function

#End Region

#Region "Settings"

    ''' <summary>
    ''' Saving stores the cboLMS position, URL, institution name and username; declining resets them
    ''' to -1 and empty strings. In both cases the settings XML is written at once.
    ''' </summary>
    Private Sub UpdateSettings(ByVal bSaveSettings As Boolean)
        If bSaveSettings Then
            Settings.TPAppSettings.IntegrationSettings.ManagementSystem = cboLMS.SelectedIndex
            Settings.TPAppSettings.IntegrationSettings.ServerName = txtServer.Text
            Settings.TPAppSettings.IntegrationSettings.Institution = cboInstitution.SelectedItem
            Settings.TPAppSettings.IntegrationSettings.Username = txtUserName.Text
            Settings.TPAppSettings.IntegrationSettings.SaveLMSInfo = True
        Else
            Settings.TPAppSettings.IntegrationSettings.ManagementSystem = -1
            Settings.TPAppSettings.IntegrationSettings.ServerName = ""
            Settings.TPAppSettings.IntegrationSettings.Institution = ""
            Settings.TPAppSettings.IntegrationSettings.Username = ""
            Settings.TPAppSettings.IntegrationSettings.SaveLMSInfo = False
        End If
        Settings.TPAppSettings.UpdateSettingsXML()
    End Sub

#End Region

#Region "Login"

    ''' <summary>
    ''' Always returns True after starting or reusing the alternate login; the outcome arrives later
    ''' through oAltLoginHandler's events.
    ''' </summary>
    Private Function DoBrowserLogin(ByRef lms As ILMSDescriptor, Optional ByVal sAuthURL As String = Nothing, Optional ByVal sLogoutURL As String = Nothing) As Boolean

        DoAlternateLogin(oDescriptor, sAuthURL, sLogoutURL)
        Return True
    End Function

    ''' <summary>
    ''' Keeps the existing handler unless its Host differs from the descriptor URL. An already valid
    ''' handler only supplies the user ID. Otherwise the browser panel is shown and sent to the auth
    ''' URL, or to the host when no auth URL was given.
    ''' </summary>
    Private Sub DoAlternateLogin(ByRef lms As ILMSDescriptor, Optional ByVal sAuthURL As String = Nothing, Optional ByVal sLogoutURL As String = Nothing)
        If oAltLoginHandler Is Nothing Then
            oAltLoginHandler = New AlternateLoginHandler(oDescriptor, sAuthURL, sLogoutURL)
        Else
            If oAltLoginHandler.Host <> lms.URL Then
                oAltLoginHandler = New AlternateLoginHandler(oDescriptor, sAuthURL, sLogoutURL)
            End If
        End If
        If oAltLoginHandler.IsValid Then
            lms.UserName = oAltLoginHandler.UserID
        Else
            oAltLoginHandler.SetBrowser(browserAltLogin)
            bSsoLogin = True
            btnBack.Enabled = True
            pnlLogin.Visible = False
            pnlLMS.Visible = False
            pnlAltLogin.Visible = True
            pnlAltLogin.BringToFront()
            If Not sAuthURL Is Nothing Then
                browserAltLogin.Navigate(oAltLoginHandler.AuthURL)

            Else
                browserAltLogin.Navigate(oAltLoginHandler.Host)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Hides the browser panel and selects the first institution. If the wizard is still on the
    ''' login step it advances, which brings ChangeStep's SSO path on to action selection.
    ''' </summary>
    Private Sub handlesAuthenticationSuccess() Handles oAltLoginHandler.AuthenticationSuccessful
        pnlAltLogin.Visible = False
        bConnected = True
        SetInstitution(0)
        If iStepNum = 1 Then
            ChangeStep(True)
        End If
    End Sub

    Private Sub handlesAuthenticationFailure() Handles oAltLoginHandler.AuthenticationFailed
    End Sub



#End Region

#Region "Other methods"
    ''' <summary>
    ''' Choosing a new column resets the maximum to the session's points possible, replacing any
    ''' value taken from an existing item.
    ''' </summary>
    Private Sub rdoNewCol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoNewCol.CheckedChanged
        txtCol.Enabled = rdoNewCol.Checked AndAlso chkAddGrade.Checked
        txtMax.Enabled = rdoNewCol.Checked AndAlso chkAddGrade.Checked AndAlso Not canLookupTests
        iMaxScore = GetPointsPossible(oSession)
        txtMax.Text = iMaxScore
    End Sub

    Private Sub rdoExistingCol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoExistingCol.CheckedChanged
        cboExistingCols.Enabled = rdoExistingCol.Checked AndAlso chkAddGrade.Checked
        btnFindTest.Enabled = rdoExistingCol.Checked AndAlso chkAddGrade.Checked
        If Not cboExistingCols.SelectedItem Is Nothing Then
            ' SelectedItem is typed Object, so MaximumValue is read through late binding from the
            ' grade item.
            iMaxScore = cboExistingCols.SelectedItem.MaximumValue
            txtMax.Text = iMaxScore
        End If


    End Sub

    Private Sub cboExistingCols_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboExistingCols.SelectedValueChanged
        'Looks at our combobox and grabs the selected item and uses it as our highest grade possible
        If Not cboExistingCols.SelectedItem Is Nothing Then
            iMaxScore = cboExistingCols.SelectedItem.MaximumValue
            txtMax.Text = iMaxScore
        End If
    End Sub

    ''' <summary>
    ''' A test chosen in the dialog is added to cboExistingCols and selected. The selection fires
    ''' cboExistingCols_SelectedValueChanged, which sets the maximum from it.
    ''' </summary>
    Private Sub btnFindTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindTest.Click
        Dim oFt As New frmFindPMTest(oDescriptor)
        oFt.ShowDialog(Me)
        If Not oFt.SelectedTest Is Nothing Then
            Dim index = cboExistingCols.Items.Add(oFt.SelectedTest)
            cboExistingCols.SelectedIndex = index
        End If
    End Sub


    ''' <summary>
    ''' All captions go through the descriptor so wording can differ per LMS; key2 is passed through
    ''' for inserted values such as sLMSName.
    ''' </summary>
    Private Function DISPLAYTEXT(ByVal key As String, Optional ByVal key2 As String = Nothing) As String
        Return TPLMSLanguage.DISPLAYTEXTWRAPPER(oDescriptor, key, key2)
    End Function


    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoConnect()
    End Sub
    ''' <summary>
    ''' Skipped when a valid alternate login already exists. Otherwise the URL is normalized and
    ''' GetAltLoginWorker runs while this waits with DoEvents. Its completion decides between the
    ''' certificate prompt, browser login and enabling gbLogin.
    ''' </summary>
    Private Sub DoConnect()
        If bSsoLogin Then
            If Not (oAltLoginHandler Is Nothing) AndAlso (oAltLoginHandler.IsValid) Then
                Return
            End If

        End If

        btnNext.Enabled = False
        oDescriptor.URL = AdjustServerName(txtServer.Text)
        Dim worker As GetAltLoginWorker = New GetAltLoginWorker(Me, oDescriptor)
        loadImage.Visible = True
        worker.Start()
        Do While worker.IsBusy
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Sums MaxPoints over the session's questions. For PM, every question not marked invalid
    ''' counts; for other LMSs, only graded questions count. Example: graded questions worth 2 and 3
    ''' plus an ungraded one worth 5 give 5.
    ''' </summary>
    Public Function GetPointsPossible(ByVal session As TPSession) As Integer
        Dim total As Integer = 0
        For Each oQ As TPQuestion In session.Questions
            If oDescriptor.Name = "Performance Matters" Then
                'bypasses invalid questions
                If Not CBool(oQ.Item("PMInvalid")) Then
                    total += oQ.MaxPoints
                End If
            ElseIf oQ.IsGraded Then
                total += oQ.MaxPoints
            End If
        Next
        Return total
    End Function

    Public Function ShouldIgnoreNonResponders() As Boolean
        Return cbIgnoreNonResp.Checked
    End Function

    Private Sub cbIgnoreNonResp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIgnoreNonResp.CheckedChanged
        ' Rebuilds the preview because the student list depends on whether non-responders are
        ' ignored.
        PopulatePreview()
    End Sub

    ''' <summary>
    ''' Once the form has reached its expanded height, the export panel and its captions are shown.
    ''' Repainting afterwards clears leftover drawing from the resize.
    ''' </summary>
    Private Sub hAnimator_animationStopped() Handles hAnimator.animationStopped
        If Me.Height = iExpandedHeight Then
            pnlLMS.Visible = False
            pnlSelectAction.Visible = False
            pnlCourseSelect.Visible = False
            pnlExport.Visible = True
            btnNext.Text = DISPLAYTEXT("btnFinish")
            lblExportHeader.Text = DISPLAYTEXT("LMSGUI-ExportPreview", sLMSName) '"LMS Export Preview/Options"
            colLMSID.Text = DISPLAYTEXT("LMSGUI-ID", sLMSName) '"LMS ID:"
            chkAddGrade.Text = DISPLAYTEXT("LMSGUI-AddToGradebook", sLMSName) '"Add grades shown above to the WebCT Gradebook"
            chkReports.Text = DISPLAYTEXT("LMSGUI-EmailResults", sLMSName) '"Email individualized reports to students through WebCT"

        End If

        Invalidate()
        Refresh()
    End Sub

#End Region

    Private Sub chkLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLoad.Click

        ' Loading the imported list is refused while the open session is anonymous and has unsaved
        ' changes; the box is unchecked after a warning.
        If chkLoad.Checked Then
            If (Not m_oSession(False) Is Nothing) AndAlso m_oSession(False).QuestionCount > 0 Then
                If (m_oSession(False).IsDirty) AndAlso (m_oSession(False).Anonymous) Then
                    TPMessageBox(DISPLAYTEXT("AnonymousWarning2"), "TurningPoint", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
                    chkLoad.Checked = False
                End If
            End If
        End If

    End Sub

    Private Sub lstCourses_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCourses.SelectedIndexChanged
        ' Uses the import caption on lblCourse to tell import mode apart. chkLoad is enabled only
        ' when exactly one course is selected.
        If lblCourse.Text = DISPLAYTEXT("LMSGUI-SelectCourseImport") Then
            If lstCourses.SelectedItems.Count > 1 OrElse lstCourses.SelectedItems.Count < 1 Then
                chkLoad.Enabled = False
            Else
                chkLoad.Enabled = True
            End If
        End If
    End Sub

#Region "Workers and Callbacks"

    ''' <summary>
    ''' Loads the institution list for the selected LMS. Work copies the URL and, unless SSO is
    ''' active, the typed credentials onto oDescriptor before calling the service, and keeps any
    ''' LMSException message. WorkDone fills cboInstitution and picks the first entry.
    ''' </summary>
    Private Class ConnectToServiceWorker
        Inherits Worker

        Private form As frmLMS
        Private errorMessage As String
        Private lms As LMSDescriptor

        Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor)
            Me.form = form
            Me.lms = lms
        End Sub

        Protected Overrides Sub Work()
            If Not (form.oService Is Nothing) Then
                If Not (form.oDescriptor Is Nothing) Then
                    form.oDescriptor.URL = form.AdjustServerName(form.txtServer.Text)
                    If Not (form.bSsoLogin) Then
                        form.oDescriptor.UserName = form.txtUserName.Text
                        form.oDescriptor.Password = form.txtPassword.Text
                    End If
                End If
                Try
                    errorMessage = Nothing
                    form.oInstitutions = form.oService.getInstitutionList(lms)
                Catch ex As LMSException
                    errorMessage = ex.Message
                End Try
            End If
        End Sub

        Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MyBase.WorkCompelted
            If Not errorMessage Is Nothing Then
                MessageBox.Show(errorMessage, form.sProductName)
            End If
            form.cboInstitution.Items.Clear()
            If Not form.oInstitutions Is Nothing Then
                For Each inst As ILMSInstitution In form.oInstitutions
                    form.cboInstitution.Items.Add(inst.Name)
                Next
                If form.cboInstitution.Items.Count > 0 Then
                    ' isLoading is still True here, so this selection does not make
                    ' cboInstitution_SelectedIndexChanged query the service again.
                    form.cboInstitution.SelectedIndex = 0
                    form.oInstitution = form.oInstitutions.Item(0)
                    form.bConnected = True
                    form.btnNext.Enabled = True
                End If
            End If
            form.cboInstitution.Enabled = True
            ' Cleared last, on every path, so ValidateUser's wait loop always ends.
            form.isLoading = False
        End Sub
    End Class

    ''' <summary>
    ''' Calls the service login off the UI thread. Result and LoginError are read by LoginToServer
    ''' after its wait loop ends, and only LMSException is captured.
    ''' </summary>
    Private Class LoginWorker
        Inherits Worker

        Private form As frmLMS
        Private ex As LMSException
        Private lms As LMSDescriptor
        Private inst As ILMSInstitution
        Private ok As Boolean = False

        Sub New(ByRef form As frmLMS, ByVal lms As ILMSDescriptor, ByVal i As ILMSInstitution)
            Me.form = form
            Me.lms = lms
            inst = i
        End Sub

        ReadOnly Property Result() As Boolean
            Get
                Return ok
            End Get
        End Property

        ReadOnly Property LoginError() As Exception
            Get
                Return ex
            End Get
        End Property

        Protected Overrides Sub Work()
            If Not (form.oService Is Nothing) Then
                Try
                    ex = Nothing
                    ok = form.oService.login(lms, inst)
                Catch exLMS As LMSException
                    ex = exLMS
                End Try
            End If
        End Sub

        Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MyBase.WorkCompelted
            form.loadImage.Visible = False
            form.btnNext.Enabled = True
            form.isLoading = False
        End Sub
    End Class


    ''' <summary>
    ''' Fetches the course's existing gradebook items and then picks the session to preview. Errors
    ''' in Work are swallowed, which leaves the existing-item list empty.
    ''' </summary>
    Private Class GetGradeDescriptorsWorker
        Inherits Worker

        Private form As frmLMS
        Private errorMessage As String
        Private lms As LMSDescriptor
        Private existingGradeItems As List(Of ILMSGradebookDescriptor)

        Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor)
            Me.form = form
            Me.lms = lms
        End Sub


        Protected Overrides Sub Work()
            Try
                errorMessage = Nothing
                existingGradeItems = form.oService.getGradeDescriptorList(form.oDescriptor, form.oInstitution, form.oCourse)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MyBase.WorkCompelted
            form.loadImage.Visible = False
            form.btnNext.Enabled = True
            If Not errorMessage Is Nothing Then
                MessageBox.Show(errorMessage, form.sProductName)
            End If
            form.cboExistingCols.Items.Clear()
            If Not existingGradeItems Is Nothing AndAlso existingGradeItems.Count > 0 Then
                For Each gradebookDes As ILMSGradebookDescriptor In existingGradeItems
                    ' Duplicate items are skipped so each grade column appears once.
                    If Not form.cboExistingCols.Items.Contains(gradebookDes) Then
                        form.cboExistingCols.Items.Add(gradebookDes)
                    End If
                Next
                form.hasExistingGrades = True
            End If
            ' Recomputed at once by UpdateAddGradeStates, which also allows existing items when
            ' hasExistingGrades is set.
            form.rdoExistingCol.Enabled = form.chkAddGrade.Checked AndAlso form.canLookupTests
            form.cboExistingCols.Enabled = form.chkAddGrade.Checked AndAlso form.rdoExistingCol.Checked
            form.UpdateAddGradeStates()

            ' added to clear the last session from the previous export (anon)
            If Not (m_oSession(True) Is Nothing) AndAlso m_oSession(False).QuestionCount > 0 Then

                Dim i As Integer = 0
                Do While i < m_oSession(False).QuestionCount
                    If m_oSession(False).Questions(i).Anonymous = True Then
                        While m_oSession(False).Questions(i).ResponseCount > 0
                            m_oSession(False).Questions(i).Responses(0).Participant.Remove()
                        End While
                        m_oSession(False).Questions(i).Remove()
                    Else
                        i += 1
                    End If
                Loop


                If (form.oDescriptor.Name = "Performance Matters") Then
                    'Checks if we have a pm session open if there is a pm sesson then do not allow user to use the currently open session for export
                    If Not form.ValidatePMSession(m_oSession(False)) Then
                        form.rdoCurrentSession.Enabled = False
                        form.rdoCurrentSession.Checked = False
                    Else
                        form.rdoCurrentSession.Enabled = True
                        form.rdoCurrentSession.Checked = True
                        form.oSession = m_oSession(False)
                        form.PopulatePreview()

                    End If
                Else
                    form.rdoCurrentSession.Enabled = True
                    form.rdoCurrentSession.Checked = True
                    form.oSession = m_oSession(False)
                    form.PopulatePreview()
                End If

            Else
                form.rdoCurrentSession.Enabled = False
                ' Setting Checked in code raises CheckedChanged but not Click, so no file dialog
                ' opens here.
                form.rdoOther.Checked = True

            End If
            form.btnNext.Focus()
        End Sub
    End Class

    ''' <summary>
    ''' Fetches the course list for the chosen institution. WorkDone stores it in oCourses and lists
    ''' the names in the same order, and selects the first course only if the wizard is still on
    ''' step 3.
    ''' </summary>
    Private Class GetCoursesWorker
        Inherits Worker

        Private form As frmLMS
        Private errorMessage As String
        Private lms As LMSDescriptor
        Dim courses As List(Of ILMSCourse)

        Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor)
            Me.form = form
            Me.lms = lms
        End Sub


        Protected Overrides Sub Work()
            Try
                errorMessage = Nothing
                courses = form.oService.getCourseList(form.oDescriptor, form.oInstitution)
            Catch ex As Exception
                errorMessage = ex.Message
            End Try
        End Sub

        Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MyBase.WorkCompelted
            If Not errorMessage Is Nothing Then
                MessageBox.Show(errorMessage, form.sProductName)
            End If
            form.IsUpdatingCourses = True
            form.lstCourses.Items.Clear()
            form.oCourses = courses

            If Not courses Is Nothing Then
                For Each oCourse As ILMSCourse In courses
                    form.lstCourses.Items.Add(oCourse.Name)
                Next
            End If
            form.IsUpdatingCourses = False
            form.lstCourses.Enabled = True
            ' The user may have gone back while the list loaded, so the selection and buttons are
            ' set only on the course step.
            If form.iStepNum = 3 Then
                form.btnBack.Enabled = True
                If form.lstCourses.Items.Count > 0 Then
                    form.lstCourses.SelectedIndex = 0
                    form.btnNext.Enabled = True
                    form.btnNext.Focus()
                Else
                    form.btnNext.Enabled = False
                    form.btnBack.Focus()
                End If

            End If
            form.loadImage.Visible = False
        End Sub
    End Class


    ''' <summary>
    ''' Checks the server's SSL certificate and asks the service for login and logout URLs. WorkDone
    ''' then chooses one of three paths: the invalid-certificate prompt, browser login, or enabling
    ''' username/password login.
    ''' </summary>
    Private Class GetAltLoginWorker
        Inherits Worker

        Private form As frmLMS
        Private errorMessage As String
        Private lms As LMSDescriptor
        Private loginURL As String
        Private logoutURL As String
        Private vaildSSLCert As Boolean


        Sub New(ByRef form As frmLMS, ByVal lms As LMSDescriptor)
            Me.form = form
            Me.lms = lms
        End Sub


        Protected Overrides Sub Work()
            Try
                errorMessage = Nothing
                vaildSSLCert = LMSUtil.HasValidSSLCert(lms.URL)
                loginURL = form.oService.getLoginURL(lms)
                logoutURL = form.oService.getLogoutURL(lms)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MyBase.WorkCompelted

            form.bInvalidCertDeclined = False

            If Not errorMessage Is Nothing Then
                form.btnBack.Enabled = form.iStepNum > 1
                MessageBox.Show(errorMessage, form.sProductName)

            End If

            If Not (vaildSSLCert) Then
                ' Accepting allows invalid SSL on this descriptor and enables the login group.
                ' Declining sets bInvalidCertDeclined so ChangeStep stays on step 0. In this pass
                ' the login URL is not checked.
                If MessageBox.Show(form.DISPLAYTEXT("LMSGUI-AllowInvalidCertMsg", lms.URL.ToString), "Invalid SSL Certificate", MessageBoxButtons.OKCancel) = System.Windows.Forms.DialogResult.OK Then
                    lms.AllowInvalidSSL = True
                    form.gbLogin.Enabled = True
                Else
                    lms.AllowInvalidSSL = False
                    form.bInvalidCertDeclined = True

                End If

            ElseIf Not (loginURL Is Nothing) Then

                form.bSsoLogin = True
                form.DoBrowserLogin(lms, loginURL, logoutURL)
            Else

                form.gbLogin.Enabled = True
            End If


            form.loadImage.Visible = False
        End Sub
    End Class

    ''' <summary>
    ''' Downloads one course's participant list for GetSelectedCourses. Result stays Nothing after
    ''' an LMSException, whose message WorkDone shows.
    ''' </summary>
    Private Class ParticipantListWorker
        Inherits Worker

        Private form As frmLMS
        Private errorMessage As String
        Private plist As TPParticipantList
        Private lms As LMSDescriptor
        Private inst As ILMSInstitution
        Private course As ILMSCourse


        Sub New(ByRef form As frmLMS, ByVal lms As ILMSDescriptor, ByVal i As ILMSInstitution, ByVal c As ILMSCourse)
            Me.form = form
            Me.lms = lms
            inst = i
            course = c
        End Sub

        ReadOnly Property Result() As TPParticipantList
            Get
                Return plist

            End Get
        End Property


        Protected Overrides Sub Work()
            If Not (form.oService Is Nothing) Then
                Try
                    errorMessage = Nothing
                    plist = form.oService.getParticipantList(lms, inst, course)
                Catch ex As LMSException
                    errorMessage = ex.Message

                End Try
            End If
        End Sub

        Private Sub WorkDone(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MyBase.WorkCompelted
            If Not (errorMessage Is Nothing) Then
                MessageBox.Show(errorMessage, form.sProductName)
            End If
            form.loadImage.Visible = False
            form.btnNext.Enabled = True
            form.isLoading = False
        End Sub
    End Class

#End Region


End Class
End Namespace
