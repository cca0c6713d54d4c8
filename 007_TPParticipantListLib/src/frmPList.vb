' Runs a four-step wizard that builds a new participant list file: step 1 picks a template
' (education, corporate, all fields, or a saved custom template), step 2 arranges the participant
' fields, step 3 defines groups, and step 4 names the list. ChangeItems and FillListFields fill
' the selected-fields and available-fields list boxes, and ChangeStep swaps the step panels and
' copies the choices into DataMethods.m_PListFields and m_PListGroups. On Finish, btnNext_Click
' writes the list as XML through SaveParticipantList and can also save the field and group set as
' a reusable template through SaveTemplate. Fields are shown translated through DISPLAYTEXT but
' stored under language-neutral keys recovered by getKeyFromValue. The caller reads the saved path
' from ParticipantListName after the form closes.
Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.ComponentModel

Public Class frmPList
    Inherits System.Windows.Forms.Form

#Region "Variables and Enums"
#Region "Variables"
    ''' <summary>
    ''' The constructor sets this to a base folder plus the application subfolder. Other methods
    ''' append "\Participants\..." to it, and when it is empty they fall back to the paths in
    ''' m_oSettings instead.
    ''' </summary>
    Dim m_sCustomSaveLoc As String  'Used to save the participant list templates to a custom location
    ''' <summary>
    ''' Set whenever the template choice on step 1 changes, so the next move forward from step 1
    ''' rebuilds both field lists.
    ''' </summary>
    Dim m_bRefill As Boolean = False
    Dim m_bAllowEdit As Boolean = False
    ''' <summary>
    ''' The current wizard step, from 1 to 4. It indexes picStep, so picStep(m_iCurStep) is always
    ''' the panel being shown.
    ''' </summary>
    Dim m_iCurStep As Integer = 1
    Dim m_iPrevStep As Integer
    ''' <summary>
    ''' After a successful Finish this holds the full path of the saved .tpl file. frmPList_Closing
    ''' clears it when the form closes any other way.
    ''' </summary>
    Dim m_sPListName As String
    ''' <summary>
    ''' Empty when no template is to be written. Otherwise it first holds the name the user typed,
    ''' and is then replaced by the full, collision-free .tpc path that SaveTemplate writes to.
    ''' </summary>
    Dim m_sCustomName As String = ""
    ''' <summary>
    ''' Set only just before the form closes after a successful save, so the closing handler can
    ''' tell a finish from a cancel.
    ''' </summary>
    Dim m_bFinished As Boolean = False
    Dim m_bLaunchedDialog As Boolean = False
    ''' <summary>
    ''' Only slots 1 to 4 are filled, in the constructor, so that the step number can index the
    ''' array directly.
    ''' </summary>
    Dim picStep(5) As Panel
    ''' <summary>
    ''' Raised by any edit to the field or group lists and reset by ChangeItems. At Finish it
    ''' decides whether the user is offered to save the edited set as a template.
    ''' </summary>
    Dim m_bModified As Boolean = False
#End Region

#Region "Enums"
    ''' <summary>
    ''' Pipe-separated, language-neutral field keys. ChangeItems splits them and translates each one
    ''' through DISPLAYTEXT, and the order here becomes the initial order of the selected fields.
    ''' </summary>
    Private TEMPEDU As String = "Last Name|First Name|Student ID"
    Private TEMPCORP As String = "Last Name|First Name|Title|Company|Department|Address 1|Address 2|City|State/Province|Zip/Postal Code|Phone|Mobile|Fax|Email"
    Private TEMPALL As String = "Last Name|First Name|Voting Weight|Address 1|Address 2|City|State/Province|Zip/Postal Code|Country|Phone|Mobile|Fax|Company|Title|Email|Department|Student ID|Initial Points"

    'Fields in templates have these values. Language resources have different values.
    'Compare these with m_PListFields and use Language.DISPLAYTEXT[] to change to appropriate language.

#End Region
#End Region

#Region "Properties"
    ''' <summary>
    ''' Meant to be read by the caller after the dialog closes. An empty result means the wizard was
    ''' cancelled, because the closing handler clears the name unless Finish completed.
    ''' </summary>
    Public ReadOnly Property ParticipantListName() As String
        Get
            Return m_sPListName
        End Get
    End Property
#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Per-user roaming application-data path with a vendor and application subfolder appended.
    ''' </summary>
    Private APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"

    ''' <summary>
    ''' Works out the save folders before InitializeComponent, then applies language text,
    ''' right-to-left layout and tooltips once the controls exist.
    ''' </summary>
    Sub New()
        MyBase.New()

        'Modify participant list save paths to live in the same directory as the session file.
        DataMethods.m_oSettings.GetSettings()
        ' The settings must be loaded before TPSavePath is read. An empty setting falls back to
        ' the user's documents folder.
        m_sCustomSaveLoc = DataMethods.m_oSettings.TPSavePath
        If m_sCustomSaveLoc = "" Then m_sCustomSaveLoc = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ' The check looks for Participants but the call creates Participants\Templates.
        ' Directory.CreateDirectory also creates any missing parent folders, so both levels appear
        ' in a single call.
        If Not (System.IO.Directory.Exists(m_sCustomSaveLoc & "\TurningPoint\Participants")) Then
            Try
                Directory.CreateDirectory(m_sCustomSaveLoc & "\TurningPoint\Participants\Templates")
            Catch ex As Exception
                'Set default to Personal rather than "My Session Files"
                'This is needed because it seems that creating directories in My Session Files becomes
                'impossible if you don't have permissions.  This is a known problem and can be solved
                'by running SysInternals Process Monitor and seeing which directories access is denied to,
                'however this should solve the problem on a wider scale.  I'm still able to access directories
                'after this point, otherwise participant lists would not work.  Granting full control on My
                'Session Files to all users is another possible solution, but not one quite as user friendly.
                m_sCustomSaveLoc = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                'That failed, we're going to Personal, but then we need to check for Templates...
                If Not (System.IO.Directory.Exists(m_sCustomSaveLoc & "\TurningPoint\Participants")) Then
                    ' This is the fallback after the first create failed. It retries under the
                    ' documents folder, and an exception here is not caught.
                    Directory.CreateDirectory(m_sCustomSaveLoc & "\TurningPoint\Participants\Templates")
                End If
            End Try
        End If
        'Insure that templates directory exists, can occur with fresh setup or if user
        'moved SaveLocation in Utilities
        If Not (System.IO.Directory.Exists(m_sCustomSaveLoc & "\TurningPoint\Participants\Templates")) Then
            ' Templates can be missing even when Participants exists, for example after the save
            ' location changes, so it is checked separately.
            Directory.CreateDirectory(m_sCustomSaveLoc & "\TurningPoint\Participants\Templates")
        End If
        ' From here on, m_sCustomSaveLoc points at the application folder, and every other path in
        ' this form is built by appending "\Participants" or "\Participants\Templates" to it.
        m_sCustomSaveLoc = m_sCustomSaveLoc & "\TurningPoint"

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Handle Language initialization
        If Language.DISPLAYTEXT.Count <= 0 Then Language.InitLanguage()
        ' The texts are applied only after the language table is known to be loaded, because
        ' DISPLAYTEXT lookups would fail on an empty table.
        SetFormText()
        Language.RTLAlignForm(Me)

        'Switch icons for RTL Languages
        If DataMethods.m_bRightToLeft Then
            ' In right-to-left layouts, images 10 and 9 (the add and remove arrows) are mirrored
            ' in place and reassigned to toolbar buttons 0 and 1, so the arrows point toward the
            ' correct list.
            tbrAddRemove.ImageList.Images(10) = Language.FlipImage(TryCast(tbrAddRemove.ImageList.Images(10), System.Drawing.Image))
            tbrAddRemove.Buttons(0).ImageIndex = 10
            tbrAddRemove.ImageList.Images(9) = Language.FlipImage(TryCast(tbrAddRemove.ImageList.Images(9), System.Drawing.Image))
            tbrAddRemove.Buttons(1).ImageIndex = 9
        End If


        'Add any initialization after the InitializeComponent() call

        picStep(1) = pnlStep1
        picStep(2) = pnlStep2
        picStep(3) = pnlStep3
        picStep(4) = pnlStep4

        'Set the Tooltips on the Templates - make sure they use language resources
        ToolTip1.SetToolTip(btnEdu, DISPLAYTEXT("plwiz-TTipEdu"))
        ToolTip1.SetToolTip(btnCorp, DISPLAYTEXT("plwiz-TTipCorp"))
        ToolTip1.SetToolTip(btnAllFields, DISPLAYTEXT("plwiz-TTipAll"))
        ToolTip1.SetToolTip(btnCustom, DISPLAYTEXT("plwiz-TTipCustom"))
        'Set and internationalize the tooltip for the Number of Fields number
        ToolTip1.SetToolTip(lblCFieldNum, DISPLAYTEXT("plwiz-TTipChangeVal"))
        'Set and internationalize the tooltip for the Number of Groups number
        ToolTip1.SetToolTip(lblCGroupNum, DISPLAYTEXT("plwiz-TTipChangeVal"))
    End Sub

    '*********************************************************************************************
    '* Procedure: SetFormText
    '* Purpose:   Set the text of all the visible objects on the form
    '* Inputs:    none
    '* Outputs:   none
    '*********************************************************************************************
    Public Sub SetFormText()

        'internationalize the tooltips
        ToolBarButton5.ToolTipText = DISPLAYTEXT("plwiz-TTipAddFields")
        ToolBarButton6.ToolTipText = DISPLAYTEXT("plwiz-RemFields")
        ToolBarButton1.ToolTipText = DISPLAYTEXT("plwiz-TTipMoveTop")
        ToolBarButton2.ToolTipText = DISPLAYTEXT("plwiz-TTipMoveUp")
        ToolBarButton3.ToolTipText = DISPLAYTEXT("plwiz-TTipMoveDown")
        ToolBarButton4.ToolTipText = DISPLAYTEXT("plwiz-TTipMoveBottom")

        ' Step2
        btnAddField.Text = DISPLAYTEXT("Add")
        chkUseGroups.Text = DISPLAYTEXT("plwiz-UseGroup")
        Label2.Text = DISPLAYTEXT("plwiz-SelPartFields")
        lblMyField.Text = DISPLAYTEXT("plwiz-AddCustom")
        lblFields.Text = DISPLAYTEXT("plwiz-AvailFields")
        ldlSelected.Text = DISPLAYTEXT("plwiz-SelFields")
        mnuDel.Text = DISPLAYTEXT("plwiz-Remove")
        mnuDelAll.Text = DISPLAYTEXT("plwiz-RemoveAll")

        'Step 1
        btnDelete.Text = DISPLAYTEXT("plwiz-Delete")
        ColumnHeader1.Text = DISPLAYTEXT("plwiz-Template")
        btnCustom.Text = DISPLAYTEXT("plwiz-CustomTemp")
        btnAllFields.Text = DISPLAYTEXT("plwiz-AllTemp")
        btnCorp.Text = DISPLAYTEXT("plwiz-CorpTemp")
        btnEdu.Text = DISPLAYTEXT("plwiz-EduTemp")
        Label4.Text = DISPLAYTEXT("plwiz-SelPartTemp")
        Label3.Text = DISPLAYTEXT("plwiz-MyCustomTemp")

        'step 3
        Label13.Text = DISPLAYTEXT("plwiz-GrpInTeamComp")
        btnAddGroup.Text = DISPLAYTEXT("Add")
        Label9.Text = DISPLAYTEXT("plwiz-CreateGrp")
        Label8.Text = DISPLAYTEXT("plwiz-IncludeGroups")
        btnRemoveGroup.Text = DISPLAYTEXT("plwiz-Remove")
        Label12.Text = DISPLAYTEXT("plwiz-AddGroups")
        ColumnHeader2.Text = DISPLAYTEXT("plwiz-Group")
        lblGroup.Text = DISPLAYTEXT("plwiz-InclGroups")

        ' Step 4
        Label11.Text = DISPLAYTEXT("plwiz-ClickFinish")
        GroupBox1.Text = DISPLAYTEXT("plwiz-PLSummary")
        Label20.Text = DISPLAYTEXT("plwiz-NumGroups")
        Label18.Text = DISPLAYTEXT("plwiz-NumFields")
        Label14.Text = DISPLAYTEXT("plwiz-PLName")

        ' Misc
        Label1.Text = DISPLAYTEXT("plwiz-WaitLoad")

        'Buttons
        btnNext.Text = DISPLAYTEXT("Next")
        btnBack.Text = DISPLAYTEXT("Back")
        btnCancel.Text = DISPLAYTEXT("Cancel")

        Label10.Text = DISPLAYTEXT("plwiz-AddPartInfo")

        ' The window title is the concatenation of two resource strings with no separator added.
        Me.Text = DISPLAYTEXT("plwiz-TPDash") & DISPLAYTEXT("plwiz-PListWiz")
    End Sub

#End Region

    ''' <summary>
    ''' Checks the text against the nine characters / \ : * ? &lt; &gt; | and the double quote,
    ''' which cannot appear in file names. On the first one found it shows the warning itself and
    ''' returns True, so callers only need to abort.
    ''' </summary>
    Private Function HasInvalidChars(ByVal CurString As String) As Boolean
        Dim i As Short

        ' InStr returns the 1-based position of a match or 0, and a nonzero position counts as
        ' True.
        For i = 1 To Len("/\:*?<>|""")
            If InStr(CurString, Mid$("/\:*?<>|""", i, 1)) Then
                TPMessageBox(DISPLAYTEXT("plwiz-MsgInvalidChars") & ControlChars.CrLf & vbTab & vbTab & "/\:*?<>|""", "TurningPoint", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
                Return True
            End If
        Next

        ' Leaving without a Return yields the Boolean default, False, which means no invalid
        ' character was found.
        Exit Function
    End Function

    ''' <summary>
    ''' Moves the wizard one step forward or back. It first handles the step-1 work (rebuilding the
    ''' lists and naming a new custom template), then hides the current panel, shows the next one,
    ''' and publishes the fields or groups for the step being entered.
    ''' </summary>
    Private Sub ChangeStep(ByVal MoveNext As Boolean)
        'cancel if going in the wrong direction
        If m_iCurStep = 4 And MoveNext = True Then Exit Sub
        ' Step 4 forward is handled by the Finish branch of btnNext_Click, and step 1 has no
        ' previous step, so both cases return here before picStep could be indexed out of range.
        If m_iCurStep = 1 And MoveNext = False Then Exit Sub

        'handle Back button's enabled status
        If MoveNext = True OrElse (pnlStep2.Visible = False AndAlso MoveNext = False) Then
            ' Back stays enabled when moving forward, or when moving back from step 3 or 4. Moving
            ' back while step 2 is visible lands on step 1, where there is nothing to go back to.
            btnBack.Enabled = True
        Else
            btnBack.Enabled = False
        End If

        ' Runs only when leaving step 1, so a changed template choice is turned into list contents
        ' before step 2 is shown.
        If m_iCurStep = 1 And MoveNext = True Then
            ' ChangeItems must run before FillListFields: it fills the selected fields, and for
            ' custom templates FillListFields leaves out whatever is already selected.
            If m_bRefill = True Then
                ChangeItems()
                FillListFields()
                m_bRefill = False
            End If
            If btnCustom.Checked = True Then
                m_bAllowEdit = True
                ' Item 0 of TempView is the create-new-template entry. The name is asked for only
                ' once, because m_sCustomName stays filled after the first successful prompt.
                If TempView.Items(0).Selected = True And m_sCustomName = "" Then

                    ' Because m_sCustomName is empty here, the default offered is the new-template
                    ' text plus the current date and time. Slashes and colons are replaced with
                    ' dashes so the default passes HasInvalidChars.
                    m_sCustomName = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("plwiz-MsgEntCustTempName"), _
                            CType(IIf(m_sCustomName = "", DISPLAYTEXT("plwiz-NewTemp") & " " & _
                            Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-"), m_sCustomName), String), _
                            False)

                    ' An empty reply, from cancelling or clearing the box, keeps the wizard on
                    ' step 1 with the name cleared, so the next Next prompts again.
                    If m_sCustomName = "" Then
                        btnBack.Enabled = False
                        m_sCustomName = ""
                        Exit Sub
                    ElseIf HasInvalidChars(m_sCustomName) Then
                        ' HasInvalidChars has already shown its own message. The name is cleared
                        ' so the next attempt starts over.
                        btnBack.Enabled = False
                        m_sCustomName = ""
                        Exit Sub
                    End If

                    ' fileNameFormat holds a {0} placeholder for the numbered retry names, while
                    ' templateFile holds the first candidate.
                    Dim fileNameFormat As String
                    Dim templateFile As String
                    Dim indexer As Integer = 1
                    ' Uses the custom save location when one was set up, otherwise the template
                    ' path from settings.
                    If m_sCustomSaveLoc <> "" Then
                        fileNameFormat = m_sCustomSaveLoc & "\Participants\Templates\{0}.tpc"
                        templateFile = m_sCustomSaveLoc & "\Participants\Templates\" & m_sCustomName & ".tpc"

                    Else
                        fileNameFormat = m_oSettings.TEMPLATEPATH & "\{0}.tpc"
                        templateFile = m_oSettings.TEMPLATEPATH & "\" & m_sCustomName & ".tpc"

                    End If

                    ' Appends (1), (2), ... until no file of that name exists. For example, with
                    ' "Roster.tpc" and "Roster(1).tpc" already present, the loop settles on
                    ' "Roster(2).tpc".
                    If File.Exists(templateFile) Then
                        While File.Exists(templateFile)
                            templateFile = String.Format(fileNameFormat, m_sCustomName & "(" & indexer.ToString & ")")
                            indexer += 1
                        End While
                    End If

                    ' From here m_sCustomName is a full file path, not a display name, and
                    ' SaveTemplate writes to it at Finish.
                    m_sCustomName = templateFile

                End If
            End If
        End If

        ' Moving back from step 4 must turn Finish back into Next, because btnNext_Click decides
        ' between stepping and finishing by comparing this caption.
        If MoveNext = False Then btnNext.Text = DISPLAYTEXT("Next")

        ' Holds the shared hold flag while Application.DoEvents below pumps messages, so that
        ' Next, Back, Cancel and closing the form are ignored until the transition ends.
        DataMethods.m_bOnHold = True
        btnNext.Cursor = Cursors.WaitCursor
        btnBack.Cursor = Cursors.WaitCursor
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' The old panel is hidden and DoEvents lets it repaint before the step number changes.
        Me.picStep(m_iCurStep).Visible = False
        Application.DoEvents()

        If MoveNext = True Then
            m_iCurStep += 1
        Else
            m_iCurStep -= 1

        End If

        ' Each case prepares the step being entered, using the new value of m_iCurStep.
        Select Case m_iCurStep
            Case 2
                ' The context menu is attached only when there is something to remove.
                If lstFieldsAdded.Items.Count > 0 Then lstFieldsAdded.ContextMenu = CmnuListBox


            Case 3
                ' Rebuilds the field list as DEL1-separated text in display order. For fields A
                ' and B the loop builds DEL1 A DEL1 B, and the Remove call then leaves A DEL1 B.
                DataMethods.m_PListFields = ""
                lstFieldsAdded.ContextMenu = CmnuListBox
                Dim j As Integer
                For j = 0 To lstFieldsAdded.Items.Count - 1
                    DataMethods.m_PListFields += (DataMethods.DEL1 & lstFieldsAdded.Items(j).ToString())
                Next
                ' After the For loop, j equals the item count, so j > 0 means at least one field
                ' was added. Remove(0, 1) strips exactly one character, which relies on DEL1 being
                ' one character long.
                If j > 0 Then
                    'Remove leading field delimiter
                    DataMethods.m_PListFields = DataMethods.m_PListFields.Remove(0, 1)
                End If
                If GroupsView.Items.Count > 0 Then GroupsView.ContextMenu = CmnuListBox

            Case 4  'naming
                pnlStep4.Enabled = True
                ' Groups are published the same way as fields. The context menu is attached only
                ' when there is at least one group.
                DataMethods.m_PListGroups = ""
                Dim j As Integer
                For j = 0 To GroupsView.Items.Count - 1
                    DataMethods.m_PListGroups += (DataMethods.DEL1 & GroupsView.Items(j).ToString())
                Next
                If j > 0 Then
                    'Remove leading field delimiter
                    DataMethods.m_PListGroups = DataMethods.m_PListGroups.Remove(0, 1)
                    GroupsView.ContextMenu = CmnuListBox
                End If
                ' The summary counts on step 4 are also clickable labels that jump back to steps 2
                ' and 3.
                lblCFieldNum.Text = CStr(lstFieldsAdded.Items.Count)
                lblCGroupNum.Text = CStr(GroupsView.Items.Count)
                ' The caption change is what switches the next click into the save path in
                ' btnNext_Click.
                btnNext.Text = DISPLAYTEXT("Finish")

        End Select
        btnNext.Cursor = Cursors.Hand
        btnBack.Cursor = Cursors.Hand
        System.Windows.Forms.Cursor.Current = Cursors.Default

        ' BringToFront is needed because the step panels share the same area of the form, and only
        ' the top one can be seen.
        Me.picStep(m_iCurStep).BringToFront()
        picStep(m_iCurStep).Visible = True
        Application.DoEvents()

        'kinda hacky here, but it serves the purpose...
        If m_iCurStep = 3 Then
            ' Focus is placed in the first useful box of each step: the group name box on step 3,
            ' and the list name, fully selected, on step 4.
            txtGroup.Focus()
        End If

        If m_iCurStep = 4 And MoveNext = True Then
            txtNamePlist.Focus()
            txtNamePlist.SelectAll()
        End If

        ' The hold flag is lowered only after the new panel is visible and its message queue has
        ' been pumped.
        DataMethods.m_bOnHold = False
    End Sub

    'fill the Selected Fields Listbox. 
    '(filled with what appears in m_PListFields when switching between screens)
    Private Sub ChangeItems()
        ' Rebuilds the selected fields (and clears the groups) from the current step-1 choice.
        ' Built-in templates come from the TEMP strings, a saved custom template comes from its
        ' file, and a new custom template starts empty with every known field available.
        Dim i As Integer
        Dim sFields() As String
        lstFieldsAdded.Items.Clear()
        GroupsView.Items.Clear()

        ' Only one radio button is checked, so exactly one branch runs. Only the built-in
        ' templates set sFields, so the add loop below runs only for them.
        If btnEdu.Checked Then
            sFields = Split(TEMPEDU, "|")
        ElseIf btnCorp.Checked Then
            sFields = Split(TEMPCORP, "|")
        ElseIf btnAllFields.Checked Then
            sFields = Split(TEMPALL, "|")
        ElseIf btnCustom.Checked AndAlso TempView.SelectedIndices.Count > 0 Then
            ' Choosing an existing template clears m_sCustomName, so no new-template prompt
            ' appears. Edits are then caught at Finish through m_bModified.
            If TempView.Items(0).Selected = False Then
                m_sCustomName = ""
                If m_sCustomSaveLoc <> "" Then
                    LoadTemplate(m_sCustomSaveLoc & "\Participants\Templates\" & TempView.SelectedItems(0).Text & ".tpc")

                Else
                    LoadTemplate(m_oSettings.TEMPLATEPATH & "\" & TempView.SelectedItems(0).Text & ".tpc")
                End If

            Else
                ' lstFieldsAdded was cleared above, so every value in ValidFields goes into the
                ' available list.
                lstFields.Items.Clear()
                Dim FieldName As Object
                For Each FieldName In ValidFields.Keys
                    If Not lstFieldsAdded.Items.Contains(ValidFields(FieldName)) Then
                        lstFields.Items.Add(ValidFields(FieldName))
                    End If

                Next
            End If
        End If

        ' Empty entries, such as those from a doubled pipe, are skipped, and each key is shown in
        ' its translated form.
        If Not sFields Is Nothing Then
            For i = 0 To sFields.Length - 1
                If sFields(i) <> "" Then
                    lstFieldsAdded.Items.Add(DISPLAYTEXT(sFields(i)))
                End If
            Next
        End If

        ' A freshly loaded template counts as unmodified, so only later user edits trigger the
        ' offer to save a template.
        m_bModified = False

    End Sub

    ''' <summary>
    ''' Before step 4 this only advances the wizard. On step 4 it validates the name, picks a free
    ''' .tpl path, saves the list, optionally saves a template, and closes the form.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Ignored while m_bOnHold is set, so a click cannot re-enter during the DoEvents calls in
        ' ChangeStep.
        If m_bOnHold = True Then Exit Sub
        If btnNext.Text <> DISPLAYTEXT("Finish") Then
            ChangeStep(True)
        Else
            ' A name of only spaces counts as empty.
            If Trim(txtNamePlist.Text) = "" Then
                TPMessageBox(DISPLAYTEXT("plwiz-MsgEnterPLName"), "TurningPoint", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
                Exit Sub
            ElseIf HasInvalidChars(txtNamePlist.Text) OrElse IsInvalidPlistName(txtNamePlist.Text) OrElse txtNamePlist.Text.Length > 50 Then
                If txtNamePlist.Text.Length > 50 Then

                    TPMessageBox(DISPLAYTEXT("plwiz-NameTooLong"), "TurningPoint", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
                End If
                txtNamePlist.SelectAll()
                txtNamePlist.Focus()

                Exit Sub

            End If

            ' Numbering starts at 2, so the first clash with "Class.tpl" moves on to
            ' "Class(2).tpl", then "Class(3).tpl".
            Dim indexer As Integer = 2
            Dim fileName As String
            If m_sCustomSaveLoc <> "" Then
                fileName = m_sCustomSaveLoc & "\Participants\" & txtNamePlist.Text & ".tpl"
            Else
                fileName = m_oSettings.PARTPATH & "\" & txtNamePlist.Text & ".tpl"
            End If

            While File.Exists(fileName)
                If m_sCustomSaveLoc <> "" Then
                    fileName = m_sCustomSaveLoc & "\Participants\" & txtNamePlist.Text & "(" & indexer.ToString & ")" & ".tpl"

                Else
                    fileName = m_oSettings.PARTPATH & "\" & txtNamePlist.Text & "(" & indexer.ToString & ")" & ".tpl"

                End If
                indexer += 1
            End While

            m_sPListName = fileName
            ' fileName is always built ending in ".tpl". The check appends the extension only when
            ' it is missing, before saving.
            If m_sPListName.Substring(m_sPListName.Length - 4, 4) = ".tpl" Then
                ' A failed save has already shown its error in SaveParticipantList. Returning here
                ' keeps the wizard open so the user can try again.
                If Not Me.SaveParticipantList(m_sPListName) Then Exit Sub
            Else
                m_sPListName = m_sPListName & ".tpl"
                If Not Me.SaveParticipantList(m_sPListName) Then Exit Sub
            End If

            ' The offer to save a template is made only when the lists were edited and no template
            ' name is pending yet, for example after starting from a built-in template.
            If m_bModified = True And m_sCustomName = "" Then
                If TPMessageBox(DISPLAYTEXT("plwiz-MsgCurTempMod"), _
                    "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                    ' Repeats until the name is valid or the user gives up. After a rejected try
                    ' m_sCustomName still holds the rejected text, so the prompt shows it again
                    ' instead of the dated default.
                    Do
                        ' This check runs at the start of the next pass, so a name over 50
                        ' characters gets its message just before the user is asked again.
                        If m_sCustomName.Length > 50 Then
                            TPMessageBox(DISPLAYTEXT("plwiz-NameTooLong"), "TurningPoint", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                        MessageBoxDefaultButton.Button1)
                        End If

                        m_sCustomName = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("plwiz-EntCustomTempName"), _
                    CType(IIf(m_sCustomName = "", DISPLAYTEXT("plwiz-NewTemp") & " " & _
                    Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-"), m_sCustomName), String), _
                    False)

                        ' An empty reply ends the prompting and leaves m_sCustomName empty, so no
                        ' template is written.
                        If m_sCustomName = "" Then Exit Do


                    Loop While HasInvalidChars(m_sCustomName) OrElse m_sCustomName.Length > 50

                    ' Template numbering also starts at 2 here. Each retry keeps the directory of
                    ' the first candidate and only changes the file name.
                    If m_sCustomName <> "" Then
                        indexer = 2

                        If m_sCustomSaveLoc <> "" Then
                            fileName = m_sCustomSaveLoc & "\Participants\Templates\" & m_sCustomName & ".tpc"
                        Else
                            fileName = m_oSettings.TEMPLATEPATH & "\" & m_sCustomName & ".tpc"

                        End If

                        While File.Exists(fileName)
                            fileName = Path.Combine(Path.GetDirectoryName(fileName), m_sCustomName & "(" & indexer.ToString & ").tpc")
                            indexer += 1
                        End While

                        ' As in ChangeStep, the name is replaced by the full path that
                        ' SaveTemplate expects.
                        m_sCustomName = fileName

                    End If
                End If
            End If

            ' Runs both for a template named on step 1 and for one named just above. The list
            ' itself has already been saved.
            If m_sCustomName <> "" Then Me.SaveTemplate()

            ' Must be set before Close so that frmPList_Closing keeps m_sPListName and the caller
            ' sees the saved path.
            m_bFinished = True

            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shared entry point for code outside the form. It loads the language table first, because
    ''' getKeyFromValue compares against DISPLAYTEXT entries.
    ''' </summary>
    Public Shared Function GetKeyFromValueShared(ByVal Key As String) As String
        'CHECK FOR LANGUAGE INITIALIZATION
        'ENSURES THAT THERE IS NO NULLPOINTEREXCEPTION
        If DISPLAYTEXT.Count <= 0 Then InitLanguage()

        Return getKeyFromValue(Key)
    End Function

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If m_bOnHold = True Then Exit Sub
        ' m_bOnHold is checked first so a Back click cannot start a second step change while one
        ' is still running.
        Me.ChangeStep(False)
        btnBack.ForeColor = Color.White


    End Sub

    Private Sub frmPList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Any error from styling the buttons is ignored, so the wizard still opens.
            FormatFormButtons(Me)
        Catch
        End Try
        ' Checking the education template fires Generic_CheckedChanged, which sets m_bRefill, so
        ' the first Next fills the lists from that template.
        btnEdu.Checked = True
        ' Timer1 keeps the move toolbar in step with the selection on step 2.
        Timer1.Enabled = True
        m_bAllowEdit = False
        If ValidFields.Count = 0 Then FillValidFieldsHash()
        ' The default list name uses the long time format, with seconds, and dashes instead of
        ' slashes and colons, so it is usually unique and passes HasInvalidChars.
        txtNamePlist.Text = DISPLAYTEXT("plwiz-NewList") & " " & _
                Now.ToShortDateString.Replace("/", "-") & " " & Now.ToLongTimeString.Replace(":", "-")
        m_sPListName = txtNamePlist.Text

        ' Shows step 1. The later panels stay as designed until ChangeStep brings them forward.
        picStep(m_iCurStep).BringToFront()
        picStep(m_iCurStep).Visible = True
    End Sub

    '===============================  Step 1 materials ==============================
    Private Sub Generic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnEdu.CheckedChanged, btnCorp.CheckedChanged, btnAllFields.CheckedChanged
        ' Shared by the three built-in template buttons and uses a late-bound Checked, so it
        ' reacts only to the button that became checked. It drops any pending custom template name
        ' and empties the template list so that it is read again from disk next time.
        If sender.checked = True Then
            m_sCustomName = ""
            TempView.Enabled = False
            btnDelete.Enabled = False
            If TempView.Tag = "Filled" Then
                TempView.Items.Clear()
                TempView.Tag = ""
            End If
            m_bRefill = True
        End If
    End Sub

   
    Private Sub btnCustom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCustom.CheckedChanged

        If btnCustom.Checked = True Then
            'might as well Fill
            If TempView.Tag <> "Filled" Then
                ' The list is filled once per switch to custom templates. Item 0 is always the
                ' create-new entry, and the delete handler relies on that position.
                TempView.Items.Add(DISPLAYTEXT("plwiz-CreateNewTemp"), 11)
                FillTemplates()
                TempView.Tag = "Filled"
            End If

            TempView.Enabled = True
            btnDelete.Enabled = True
            ' Selecting item 0 raises TempView_SelectedIndexChanged, which calls ChangeItems, so
            ' the lists reset to an empty new template.
            TempView.Items(0).Selected = True
            TempView.Focus()
            m_bRefill = True
        End If
    End Sub

    '*********************************************************************************************
    '* Procedure: FillTemplates
    '* Purpose:   Grab the names of all the available participant list templates and place them
    '*              in the listview
    '* Inputs:    none
    '* Outputs:   none
    '*********************************************************************************************
    Private Sub FillTemplates()
        ' Lists every template file in the settings template folder by name, without its
        ' extension.
        Dim i As Integer
        Dim Files() As String = System.IO.Directory.GetFiles(DataMethods.m_oSettings.TEMPLATEPATH)
        For i = 0 To Files.Length - 1
            ' Path.GetExtension keeps the case of the name and the comparison is case-sensitive,
            ' so only names ending in lower-case ".tpc" are listed. Substring then removes those
            ' four characters.
            If Path.GetExtension(Files(i)) = ".tpc" Then
                Dim sName As String = Path.GetFileName(Files(i))
                TempView.Items.Add(sName.Substring(0, sName.Length - 4), 11)
            End If
        Next
    End Sub

    '===============================  Step 2 materials ==============================
    Private Function ContainsGroup(ByVal Value As String) As Boolean
        ' Case-insensitive test for whether a group with this name already exists, so a field and
        ' a group cannot share a name.
        Dim item As ListViewItem
        If GroupsView.Items.Count > 0 Then
            For Each item In GroupsView.Items
                If item.Text.ToUpper = Value.ToUpper Then
                    item = Nothing
                    Return True
                End If
            Next
        End If
        item = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Adds a typed field to the selected list. It rejects blanks, the reserved Device ID field,
    ''' group names and case-insensitive duplicates, and reuses the stored spelling when the name
    ''' matches an available field.
    ''' </summary>
    Private Sub btnAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddField.Click
        Dim i As Integer
        Dim sFieldX As String
        Dim sNewField As String = Trim(txtMyField.Text)

        ' Device ID is refused in both its translated and English forms, because
        ' SaveParticipantList always writes it as the first header item itself.
        If sNewField = "" OrElse (sNewField.ToUpper = DISPLAYTEXT("Device ID").ToString.ToUpper OrElse sNewField.ToUpper = "DEVICE ID") Then
            If sNewField.ToUpper = DISPLAYTEXT("Device ID").ToString.ToUpper OrElse sNewField.ToUpper = "DEVICE ID" Then
                TPMessageBox("""" & sNewField & """ " & DISPLAYTEXT("plwiz-MsgFieldUsed"), DISPLAYTEXT("plwiz-PListWiz"), _
                            MessageBoxButtons.OK, MessageBoxIcon.Information, _
                            MessageBoxDefaultButton.Button1)
            End If
            Exit Sub
        End If
        If ContainsGroup(sNewField) = True Then
            TPMessageBox(DISPLAYTEXT("plwiz-MsgGrpExists1") & " """ & sNewField & """." & "  " & _
                DISPLAYTEXT("plwiz-MsgFieldExists2"), "TurningPoint" & " - " & DISPLAYTEXT("plwiz-PListWiz"), _
                        MessageBoxButtons.OK, MessageBoxIcon.Information, _
                        MessageBoxDefaultButton.Button1)
            Exit Sub
        ElseIf lstFieldsAdded.Items.Contains(sNewField) = False And sNewField <> "" Then
            ' Items.Contains only catches exact matches, so this loop adds a case-insensitive
            ' check: "email" is refused when "Email" is already selected.
            For i = 0 To lstFieldsAdded.Items.Count - 1
                sFieldX = lstFieldsAdded.Items(i)
                If sNewField.ToUpper = sFieldX.ToUpper Then
                    TPMessageBox(DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & sNewField & """. " & _
                            DISPLAYTEXT("plwiz-MsgFieldExists2"), _
                            "TurningPoint" & " - " & DISPLAYTEXT("plwiz-PListWiz"), _
                            MessageBoxButtons.OK, MessageBoxIcon.Information, _
                            MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            Next
            ' A case-insensitive match with an available field moves that field over with its
            ' exact text instead of adding a second spelling of it.
            For i = 0 To lstFields.Items.Count - 1
                sFieldX = lstFields.Items(i)
                If sNewField.ToUpper = sFieldX.ToUpper Then
                    sNewField = sFieldX
                    lstFields.Items.RemoveAt(i)
                    Exit For
                End If
            Next
            ' Split with no delimiter splits on spaces, giving one more part than there are
            ' spaces. "a b" gives 2 parts, so 1 is not equal to 3 and the field is added. Only a
            ' name made entirely of spaces would be refused.
            Dim arrCheck() As String = Split(sNewField)
            If arrCheck.Length - 1 <> sNewField.Length Then
                m_bModified = True
                lstFieldsAdded.Items.Add(sNewField)
            End If
            ' The box is cleared and refocused so several fields can be typed in a row with Enter.
            txtMyField.Clear()
            txtMyField.Select()
            If lstFieldsAdded.Items.Count <> 0 Then
                lstFieldsAdded.ContextMenu = CmnuListBox
            End If
        Else
            TPMessageBox(DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & sNewField & """. " & _
                    DISPLAYTEXT("plwiz-MsgFieldExists2"), _
                    "TurningPoint" & " - " & DISPLAYTEXT("plwiz-PListWiz"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Information, _
                    MessageBoxDefaultButton.Button1)
        End If

        
    End Sub

    Private Sub chkUseGroups_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseGroups.CheckedChanged
        If chkUseGroups.Checked Then
            ' Only checking the box sets m_blnGroups. Unchecking leaves it as it was.
            m_blnGroups = True

        End If
    End Sub

    ''' <summary>
    ''' The context-menu Remove does different things by step: on step 2 it moves the selected
    ''' fields back to the available list, and on step 3 it deletes the selected groups.
    ''' </summary>
    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDel.Click
        Select Case m_iCurStep
            Case 2
                Dim i As Integer
                m_bAllowEdit = True
                m_bModified = True
                ' While blnIsTemplate is set, the available list and the custom field box are
                ' enabled again once a field is removed.
                If DataMethods.blnIsTemplate = True Then
                    lstFields.Enabled = True
                    txtMyField.Enabled = True
                End If
                ' Each SwapListBoxFields call handles only the current SelectedItem, so it is
                ' called once per selected item counted at the start of the loop.
                For i = 0 To lstFieldsAdded.SelectedItems.Count - 1
                    Me.SwapListBoxFields(lstFieldsAdded)
                Next
            Case 3
                If GroupsView.SelectedIndices.Count > 0 Then
                    'Remove Items from the listview, the groups that they point to, and
                    'remove them from the combo boxes
                    Dim j As Integer
                    m_bModified = True
                    ' Walks the selection from the highest index down, so removing one group does
                    ' not shift the indices still to be removed. After each removal the item above
                    ' is selected, or the first item when index 0 was removed.
                    For j = GroupsView.SelectedIndices.Count - 1 To 0 Step -1
                        Dim intIndex As Integer = GroupsView.SelectedIndices(j)
                        GroupsView.Items.RemoveAt(intIndex)
                        If intIndex > 0 Then intIndex -= 1
                        If intIndex > -1 And intIndex < GroupsView.Items.Count Then
                            GroupsView.Items(intIndex).Selected = True
                        End If
                    Next
                End If
                If GroupsView.Items.Count = 0 Then
                    GroupsView.ContextMenu = Nothing
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Removes every selected field or every group, depending on the step.
    ''' </summary>
    Private Sub mnuDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelAll.Click
        m_bModified = True
        Select Case m_iCurStep
            Case 2
                Dim i As Integer
                m_bAllowEdit = True
                ' The count is taken once. Each pass selects the top item and swaps it, so all
                ' items are handled. Fields that ValidFields does not contain are deleted rather
                ' than moved.
                For i = 0 To lstFieldsAdded.Items.Count - 1
                    lstFieldsAdded.SetSelected(0, True)
                    Me.SwapListBoxFields(lstFieldsAdded)
                Next
                lstFieldsAdded.ContextMenu = Nothing
            Case 3
                GroupsView.Items.Clear()
                GroupsView.ContextMenu = Nothing
        End Select
    End Sub

    Private Sub txtMyField_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMyField.KeyDown
        ' Enter in the custom field box works like the Add button.
        If e.KeyCode = Keys.Return Then
            Me.btnAddField_Click(btnAddField, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Toolbar buttons 0 to 3 move the selected field to the top, up one, down one, and to the
    ''' bottom. Only SelectedIndex is used, which is why Timer1 disables this toolbar while several
    ''' fields are selected.
    ''' </summary>
    Private Sub tbrUpDown_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrUpDown.ButtonClick
        If lstFieldsAdded.SelectedIndex <> -1 Then
            Dim insertString As String
            m_bModified = True
            Dim intIndex As Integer = lstFieldsAdded.SelectedIndex


            Select Case tbrUpDown.Buttons.IndexOf(e.Button)
                Case 0
                    ' The top and bottom moves are skipped when the item is already in place.
                    If intIndex <> 0 Then
                        'Only move the field to TOP if it is BELOW the top item.
                        If lstFieldsAdded.Items.Count > 1 Then
                            insertString = lstFieldsAdded.Items(intIndex)
                            lstFieldsAdded.Items.Remove(lstFieldsAdded.Items(intIndex))
                            lstFieldsAdded.Items.Insert(0, insertString)
                            lstFieldsAdded.SetSelected(0, True)
                        End If

                    End If
                Case 1
                    If intIndex > 0 Then
                        ' Swaps the item with its neighbour and moves the selection with it. With
                        ' A, B, C and C selected, Up gives A, C, B with index 1 selected.
                        insertString = lstFieldsAdded.Items(intIndex - 1)
                        lstFieldsAdded.Items(intIndex - 1) = lstFieldsAdded.Items(intIndex)
                        lstFieldsAdded.Items(intIndex) = insertString
                        lstFieldsAdded.SetSelected(intIndex, False)
                        lstFieldsAdded.SetSelected(intIndex - 1, True)
                    End If
                Case 2
                    If intIndex < lstFieldsAdded.Items.Count - 1 Then
                        insertString = lstFieldsAdded.Items(intIndex + 1)
                        lstFieldsAdded.Items(intIndex + 1) = lstFieldsAdded.Items(intIndex)
                        lstFieldsAdded.Items(intIndex) = insertString
                        lstFieldsAdded.SetSelected(intIndex, False)
                        lstFieldsAdded.SetSelected(intIndex + 1, True)
                    End If
                ' Adds a copy at the end, then removes the original. Remove takes the first equal
                ' item, and the original comes before the copy. With A, B, C and A selected, the
                ' list becomes B, C, A.
                Case 3
                    If intIndex <> lstFieldsAdded.Items.Count - 1 Then
                        If lstFieldsAdded.Items.Count > 1 Then
                            insertString = lstFieldsAdded.Items(intIndex)
                            lstFieldsAdded.Items.Add(insertString)
                            lstFieldsAdded.Items.Remove(lstFieldsAdded.Items(intIndex))
                            lstFieldsAdded.SetSelected(lstFieldsAdded.Items.Count - 1, True)
                        End If
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Button 0 moves the selected available fields into the selected list, and button 1 moves
    ''' selected fields back.
    ''' </summary>
    Private Sub tbrAddRemove_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrAddRemove.ButtonClick
        Dim i As Integer
        Dim selectedField As Object
        Dim j As Integer
        m_bModified = True
        Select Case tbrAddRemove.Buttons.IndexOf(e.Button)
            Case 0
                ' Each swap removes the moved item from the selection, so SelectedItems(0) is
                ' always the next one to handle.
                For j = 0 To lstFields.SelectedItems.Count - 1
                    selectedField = lstFields.SelectedItems(0)
                    'ensure that the new field is not an empty string and that it is not a duplicate entry
                    If ContainsGroup(CType(selectedField, String)) = True Then
                        TPMessageBox(DISPLAYTEXT("plwiz-MsgGrpExists1") & " """ & selectedField & """.  " & _
                            DISPLAYTEXT("plwiz-MsgFieldExists2"), "TurningPoint" & " - " & _
                            DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, _
                            MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        ' Stops at the first available field whose name matches a group. Fields
                        ' moved before it stay moved.
                        Exit Sub
                    Else
                        Me.SwapListBoxFields(lstFields)
                    End If
                Next
                If lstFieldsAdded.Items.Count > 0 Then lstFieldsAdded.ContextMenu = CmnuListBox
            Case 1
                ' As in mnuDel, blnIsTemplate re-enables the available list and the custom field
                ' box.
                If DataMethods.blnIsTemplate = True Then
                    lstFields.Enabled = True
                    txtMyField.Enabled = True
                End If
                For i = 0 To lstFieldsAdded.SelectedItems.Count - 1
                    Me.SwapListBoxFields(lstFieldsAdded)
                Next
                If lstFieldsAdded.Items.Count = 0 Then
                    lstFieldsAdded.ContextMenu = Nothing
                End If
        End Select
    End Sub

    Private Sub lstFieldsAdded_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFieldsAdded.DoubleClick
        ' The double-click moves fields only while the other list is enabled.
        If lstFields.Enabled = True Then
            m_bModified = True
            Me.SwapListBoxFields(CType(sender, ListBox))
            If lstFieldsAdded.Items.Count = 0 Then lstFieldsAdded.ContextMenu = Nothing
        End If
    End Sub

    Private Sub lstFieldsAdded_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFieldsAdded.KeyDown
        If e.Alt = True Then
            ' Keyboard equivalents while holding Alt: PageUp, Up, Down and PageDown for the four
            ' move buttons, and Left to move the field back to the available list.
            Select Case e.KeyCode
                Case Keys.PageUp
                    tbrUpDown_ButtonClick(tbrUpDown, New ToolBarButtonClickEventArgs(tbrUpDown.Buttons(0)))
                Case Keys.Up
                    tbrUpDown_ButtonClick(tbrUpDown, New ToolBarButtonClickEventArgs(tbrUpDown.Buttons(1)))
                Case Keys.Down
                    tbrUpDown_ButtonClick(tbrUpDown, New ToolBarButtonClickEventArgs(tbrUpDown.Buttons(2)))
                Case Keys.PageDown
                    tbrUpDown_ButtonClick(tbrUpDown, New ToolBarButtonClickEventArgs(tbrUpDown.Buttons(3)))
                Case Keys.Left
                    tbrAddRemove_ButtonClick(tbrAddRemove, New ToolBarButtonClickEventArgs(tbrAddRemove.Buttons(1)))
            End Select
        End If
    End Sub

    Private Sub lstFields_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFields.KeyDown
        ' Alt+Right moves the selected available fields into the selected list.
        If e.Alt = True And e.KeyCode = Keys.Right Then
            tbrAddRemove_ButtonClick(tbrAddRemove, New ToolBarButtonClickEventArgs(tbrAddRemove.Buttons(0)))
        End If
    End Sub

    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.DoubleClick
        If lstFieldsAdded.Enabled = True Then
            m_bModified = True
            Me.SwapListBoxFields(CType(sender, ListBox))
            If lstFieldsAdded.Items.Count > 0 Then lstFieldsAdded.ContextMenu = CmnuListBox
        End If
    End Sub

    '===============================  Step 3 materials ==============================
    Private Sub btnAddGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddGroup.Click
        ' Adds a group after rejecting blanks, existing groups, and any name used by a selected
        ' field, an available field or Device ID. All checks ignore case.
        If Trim(txtGroup.Text) = "" Then Exit Sub
        Dim i As Integer
        Dim sNewGroup As String = Trim(txtGroup.Text)
        'ensure that the new group is not an empty string and that it is not a duplicate entry
        If ContainsGroup(sNewGroup) = False And sNewGroup <> "" Then
            ' The exact-match test on the fields comes first. The loops below repeat the check
            ' ignoring case, so "city" is refused while "City" is a field.
            If lstFieldsAdded.Items.Contains(sNewGroup) OrElse _
                sNewGroup.ToUpper() = DISPLAYTEXT("Device ID").ToString.ToUpper OrElse _
                sNewGroup.ToUpper() = "DEVICE ID" Then
                TPMessageBox(DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & sNewGroup & """.  " & DISPLAYTEXT("plwiz-MsgGrpExists2"), _
                        "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, _
                        MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Dim sField As String
            For i = 0 To lstFieldsAdded.Items.Count - 1
                sField = lstFieldsAdded.Items(i)
                If sNewGroup.ToUpper = sField.ToUpper Then
                    TPMessageBox(DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & sNewGroup & """. " & _
                            DISPLAYTEXT("plwiz-MsgGrpExists2"), "TurningPoint" & " - " & _
                            DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, _
                            MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            Next
            ' Available fields are checked too, so a field added later cannot clash with a group.
            For i = 0 To lstFields.Items.Count - 1
                sField = lstFields.Items(i)
                If sNewGroup.ToUpper = sField.ToUpper Then
                    TPMessageBox(DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & sNewGroup & """. " & _
                            DISPLAYTEXT("plwiz-MsgGrpExists2"), "TurningPoint" & " - " & _
                            DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, _
                            MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            Next
            ' As in btnAddField, this refuses a name made only of spaces.
            Dim arrCheck() As String = Split(sNewGroup)
            If arrCheck.Length - 1 <> sNewGroup.Length Then
                m_bModified = True
                GroupsView.Items.Add(sNewGroup)
            End If
            txtGroup.Text = ""
            txtGroup.Select()

        Else
            TPMessageBox(DISPLAYTEXT("plwiz-MsgGrpExists1") & " """ & sNewGroup & """. " & DISPLAYTEXT("plwiz-MsgGrpExists2"), _
                    "TurningPoint" & " - " & DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

        If GroupsView.Items.Count <> 0 Then
            GroupsView.ContextMenu = CmnuListBox
        End If
    End Sub

    Private Sub btnRemoveGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveGroup.Click
        If GroupsView.SelectedIndices.Count > 0 Then
            'Remove Items from the listview, the groups that they point to, and
            'remove them from the combo boxes
            Dim j As Integer
            m_bModified = True
            ' Same removal order as the step-3 branch of mnuDel: highest index first, then the
            ' previous item is selected.
            For j = GroupsView.SelectedIndices.Count - 1 To 0 Step -1
                Dim intIndex As Integer = GroupsView.SelectedIndices(j)
                GroupsView.Items.RemoveAt(intIndex)
                If intIndex > 0 Then intIndex -= 1
                If intIndex > -1 And intIndex < GroupsView.Items.Count Then
                    GroupsView.Items(intIndex).Selected = True
                End If
            Next
        End If
        If GroupsView.Items.Count = 0 Then
            GroupsView.ContextMenu = Nothing
        End If
    End Sub

    Private Sub txtGroup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGroup.KeyDown
        If e.KeyCode = Keys.Return Then
            Me.btnAddGroup_Click(btnAddGroup, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Delete in the group list works like the Remove button.
    ''' </summary>
    Private Sub GroupsView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GroupsView.KeyDown
        If e.KeyCode = Keys.Delete Then
            Me.btnRemoveGroup_Click(btnRemoveGroup, New EventArgs)
        End If
    End Sub

    Private Sub lblCFieldNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCFieldNum.Click
        ' Setting the step to 3 makes the single backward move in ChangeStep land on step 2, where
        ' the fields are edited.
        m_iCurStep = 3 'go back an extra step
        Me.ChangeStep(False)
    End Sub

    ''' <summary>
    ''' From step 4, one step back is step 3, the groups step.
    ''' </summary>
    Private Sub lblCGroupNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCGroupNum.Click
        Me.ChangeStep(False)
    End Sub

    '===============================  Step 4 materials ==============================
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        If TempView.SelectedIndices.Count > 0 Then

            ' Index 0 is the create-new entry and is never deleted.
            If TempView.SelectedItems(0).Index <> 0 Then 'don't delete the New Template Button
                Dim sFile As String
                ' The folder is chosen by whether a custom template name is pending, not by the
                ' same test ChangeItems uses when it loads a template.
                If m_sCustomName <> "" Then
                    sFile = m_sCustomSaveLoc & "\Participants\Templates\" & TempView.SelectedItems(0).Text & ".tpc"
                Else
                    sFile = DataMethods.m_oSettings.TEMPLATEPATH & "\" & TempView.SelectedItems(0).Text & ".tpc"
                End If

                ' The file is deleted only after the user confirms. Saying No leaves both the file
                ' and the list entry alone. A file that no longer exists is removed from the list
                ' without asking.
                If File.Exists(sFile) Then
                    If TPMessageBox(DISPLAYTEXT("plwiz-DeleteChkMsg"), DISPLAYTEXT("plwiz-TPDash") & DISPLAYTEXT("plwiz-PListWiz"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, _
                        MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        File.Delete(sFile)

                    Else
                        Exit Sub
                    End If
                End If

                ' After removal the entry above is selected, which can be the create-new entry at
                ' index 0.
                Dim intIndex As Integer = TempView.SelectedItems(0).Index
                TempView.SelectedItems(0).Remove()
                If intIndex > 0 Then intIndex -= 1
                If intIndex > -1 And intIndex < TempView.Items.Count Then
                    TempView.Items(intIndex).Selected = True
                End If

            End If
        End If

    End Sub

    Private Sub TempView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TempView.KeyDown
        ' Delete in the template list works like the Delete button.
        If e.KeyCode = Keys.Delete Then
            Me.btnDelete_Click(btnDelete, New EventArgs)
        End If
    End Sub

    '*********************************************************************************************
    '* Procedure: LoadTemplate
    '* Purpose:   Loads in the data from the CurTemplate file, puts the fields in the selected
    '*              fields table and puts the groups in the groupsview group box
    '* Inputs:    string - filehandle
    '* Outputs:   none
    '*********************************************************************************************
    Private Sub LoadTemplate(ByVal CurTemplate As String)
        ' Reads a template's root children in order. "field" elements go to the selected list,
        ' shown translated when DISPLAYTEXT has an entry, and "group" elements go to the group
        ' list with their checked state. A missing file does nothing.
        Dim xmlTempDoc As New XmlDocument()
        Dim xmlFieldNode As XmlElement
        Dim item As System.Windows.Forms.ListViewItem

        If File.Exists(CurTemplate) Then

            Try
                'load the template file into an XML document object
                xmlTempDoc.XmlResolver = Nothing
                ' XmlResolver is set to Nothing so that loading does not fetch external DTDs or
                ' entities.
                xmlTempDoc.Load(CurTemplate)

                'loop through all the top level elements of the template file...
                For Each xmlFieldNode In xmlTempDoc.DocumentElement.ChildNodes
                    ' Other element names are ignored.
                    Select Case xmlFieldNode.Name
                        Case "field"
                            If xmlFieldNode.InnerText <> "Device ID" Then
                                'load fields into the selected fields box
                                If DISPLAYTEXT(xmlFieldNode.InnerText) IsNot Nothing Then
                                    ' Device ID is skipped because every saved list adds it
                                    ' itself. When there is no translation the stored text is
                                    ' shown as it is, which is how custom field names come back.
                                    lstFieldsAdded.Items.Add(DISPLAYTEXT(xmlFieldNode.InnerText))
                                Else
                                    lstFieldsAdded.Items.Add(xmlFieldNode.InnerText)
                                End If
                            End If
                        Case "group"
                            'load the groups into the group box
                            item = GroupsView.Items.Add(xmlFieldNode.InnerText)
                            ' A missing attribute gives "" from GetAttribute, and converting that
                            ' to Boolean throws, so the group ends up unchecked. "True" or "False"
                            ' converts directly.
                            Try
                                item.Checked = CType(xmlFieldNode.GetAttribute("checked"), Boolean)
                            Catch ex As Exception
                                item.Checked = False
                            End Try
                    End Select
                Next
            Catch ex As Exception
                ' Any load or parse error is shown in full and leaves whatever items were added
                ' before the error.
                TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        End If

        item = Nothing
        xmlTempDoc = Nothing
        xmlFieldNode = Nothing
    End Sub

    '*********************************************************************************************
    '* Procedure: SaveTemplate
    '* Purpose:   Saves a template file based on the information on the form. Since templates
    '*              are essentially miniature versions of participant lists, some of this
    '*              seemingly redundant functions.
    '* Inputs:    none
    '* Outputs:   none
    '*********************************************************************************************
    Public Sub SaveTemplate()
        Dim iLoopVar As Integer

        ' Writes the selected fields, as language-neutral keys, and the groups, each with its
        ' checked state, under a "template" root. The file is m_sCustomName, which must already
        ' hold the full .tpc path.
        Dim xmlTempDoc As New XmlDocument()
        xmlTempDoc.PreserveWhitespace = False
        Dim xmlTemplateNode As XmlElement
        Dim xmlFieldNode As XmlElement
        Dim xmlWriter As XmlTextWriter

        'create the template node
        xmlTemplateNode = xmlTempDoc.CreateElement("template")
        xmlTempDoc.AppendChild(xmlTemplateNode)

        'add the selected fields
        For iLoopVar = 0 To lstFieldsAdded.Items.Count - 1
            ' getKeyFromValue stores the English key, so a template saved in one language loads
            ' translated in another. Custom field names are stored as typed.
            xmlFieldNode = xmlTempDoc.CreateElement("field")
            xmlFieldNode.InnerText = getKeyFromValue(lstFieldsAdded.Items(iLoopVar))
            xmlTemplateNode.AppendChild(xmlFieldNode)
        Next

        'add the selected groups
        For iLoopVar = 0 To GroupsView.Items.Count - 1
            xmlFieldNode = xmlTempDoc.CreateElement("group")
            xmlFieldNode.InnerText = GroupsView.Items(iLoopVar).Text
            ' The Boolean is written as "True" or "False", which LoadTemplate converts back.
            xmlFieldNode.SetAttribute("checked", GroupsView.Items(iLoopVar).Checked.ToString)
            xmlTemplateNode.AppendChild(xmlFieldNode)
        Next

        'save the template
        xmlWriter = New XmlTextWriter(m_sCustomName, Nothing)
        ' The document is written without indentation. The writer is closed afterwards to release
        ' the file.
        xmlWriter.Formatting = Formatting.None
        xmlTempDoc.Save(xmlWriter)
        xmlWriter.WriteEndDocument()

        xmlWriter.Close()
        xmlWriter = Nothing
        xmlTemplateNode = Nothing
        xmlFieldNode = Nothing
        xmlTempDoc = Nothing


    End Sub

    '=============================== Independant Routines =============================
    Private Sub frmPList_Closing(ByVal sender As Object, ByVal e As _
                    System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is refused while a step change is running. Otherwise the list name is cleared
        ' unless Finish set m_bFinished, so a cancel reports an empty ParticipantListName.
        If m_bOnHold Then
            e.Cancel = True
            Exit Sub
        Else
            If m_bFinished = False Then m_sPListName = ""
        End If
    End Sub

    Private Sub TempView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TempView.SelectedIndexChanged
        ' Every change in the template selection reloads the lists right away, and m_bRefill makes
        ' leaving step 1 rebuild them again together with the available fields.
        ChangeItems()
        m_bRefill = True
    End Sub

    ''' <summary>
    ''' Turns a displayed, translated field name back into its language-neutral key by comparing it
    ''' with each known key's DISPLAYTEXT.
    ''' </summary>
    Private Shared Function getKeyFromValue(ByVal Value As String) As String
        ' Cases are tried in order and the first match wins. If two keys translated to the same
        ' text, the earlier key would be returned.
        Select Case Value
            Case DISPLAYTEXT("Last Name").ToString
                Return "Last Name"
            Case DISPLAYTEXT("First Name").ToString
                Return "First Name"
            Case DISPLAYTEXT("Device ID").ToString
                Return "Device ID"
            Case DISPLAYTEXT("Voting Weight").ToString
                Return "Voting Weight"
            Case DISPLAYTEXT("Address 1").ToString
                Return "Address 1"
            Case DISPLAYTEXT("Address 2").ToString
                Return "Address 2"
            Case DISPLAYTEXT("City").ToString
                Return "City"
            Case DISPLAYTEXT("State/Province").ToString
                Return "State/Province"
            Case DISPLAYTEXT("Zip/Postal Code").ToString
                Return "Zip/Postal Code"
            Case DISPLAYTEXT("Country").ToString
                Return "Country"
            Case DISPLAYTEXT("Phone").ToString
                Return "Phone"
            Case DISPLAYTEXT("Mobile").ToString
                Return "Mobile"
            Case DISPLAYTEXT("Fax").ToString
                Return "Fax"
            Case DISPLAYTEXT("Company").ToString
                Return "Company"
            Case DISPLAYTEXT("Title").ToString
                Return "Title"
            Case DISPLAYTEXT("Email").ToString
                Return "Email"
            Case DISPLAYTEXT("Department").ToString
                Return "Department"
            Case DISPLAYTEXT("Student ID").ToString
                Return "Student ID"
            Case DISPLAYTEXT("User ID").ToString
                Return "User ID"
            Case DISPLAYTEXT("Initial Points").ToString
                Return "Initial Points"
            ' Text matching no known field, such as a custom field, is returned unchanged and so
            ' is stored exactly as typed.
            Case Else
                Return Value
        End Select
    End Function

    ''' <summary>
    ''' Writes an empty participant list to outfile and returns whether it succeeded. Any failure is
    ''' shown to the user and gives False.
    ''' </summary>
    Public Function SaveParticipantList(ByVal outfile As String) As Boolean
        Dim bIsSaved As Boolean = False
        Dim iLoopVar As Integer, iLoopVar2 As Integer
        Dim xmlParticipantDoc As New XmlDocument()
        Dim xmlListNode As XmlElement = Nothing
        Dim xmlParticipantItem As XmlElement = Nothing
        Dim xmlDocFragment As XmlDocumentFragment = xmlParticipantDoc.CreateDocumentFragment()
        Dim xmlWriter As XmlTextWriter
        bIsSaved = True

        Try
            xmlListNode = xmlParticipantDoc.CreateElement("participantlist")
            ' The root carries a fixed "plistversion" attribute of "2008".
            xmlListNode.SetAttribute("plistversion", "2008")
            xmlParticipantDoc.AppendChild(xmlListNode)
            xmlListNode = xmlParticipantDoc.CreateElement("headeritems")
            ' The count covers the selected fields, the groups and the added Device ID. For 3
            ' fields and 2 groups the attribute is "6".
            xmlListNode.SetAttribute("count", CStr(CDbl(CStr(lstFieldsAdded.Items.Count + GroupsView.Items.Count)) + 1))
            xmlParticipantItem = xmlParticipantDoc.CreateElement("item")
            'Add Device Code to front of PList
            xmlParticipantItem.InnerText = "Device ID"
            ' Device ID is always the first header item, which is why field entry refuses that
            ' name.
            xmlParticipantItem.SetAttribute("type", "field")
            xmlListNode.AppendChild(xmlParticipantItem)
            For iLoopVar = 0 To lstFieldsAdded.Items.Count - 1
                xmlParticipantItem = xmlParticipantDoc.CreateElement("item")
                ' Field items hold language-neutral keys. Group items hold their text plus a
                ' checked flag.
                xmlParticipantItem.InnerText = getKeyFromValue(lstFieldsAdded.Items(iLoopVar).ToString)
                xmlParticipantItem.SetAttribute("type", "field")
                xmlListNode.AppendChild(xmlParticipantItem)
            Next
            For iLoopVar = 0 To GroupsView.Items.Count - 1
                xmlParticipantItem = xmlParticipantDoc.CreateElement("item")
                xmlParticipantItem.InnerText = GroupsView.Items(iLoopVar).Text
                xmlParticipantItem.SetAttribute("type", "group")
                xmlParticipantItem.SetAttribute("checked", GroupsView.Items(iLoopVar).Checked.ToString)
                xmlListNode.AppendChild(xmlParticipantItem)
            Next

            ' The header block and the participants element are collected in a fragment and
            ' appended to the root together, so the root holds headeritems followed by
            ' participants.
            xmlDocFragment.AppendChild(xmlListNode)

            xmlListNode = xmlParticipantDoc.CreateElement("participants")
            ' No participants are written, and iLoopVar2 keeps its default of 0, so the count is
            ' "0".
            xmlListNode.SetAttribute("count", iLoopVar2.ToString)
            xmlDocFragment.AppendChild(xmlListNode)
            xmlParticipantDoc.DocumentElement.AppendChild(xmlDocFragment)

            ' Any existing file is deleted first, so a list is never written over an older one.
            ' btnNext_Click has already picked a name that does not exist.
            If IO.File.Exists(outfile) Then
                IO.File.Delete(outfile)
            End If

            'this doesn't happen often so rather than keeping an instance of the xmlWriter
            'object around, we just create a new one each time
            xmlWriter = New XmlTextWriter(outfile, Nothing)
            xmlWriter.Formatting = Formatting.None
            ' Formatting.None writes the XML on one line with no indentation.
            xmlParticipantDoc.Save(xmlWriter)
            xmlWriter.WriteEndDocument()

            xmlWriter.Close()
            xmlWriter = Nothing

        Catch ex As Exception
            ' The error message is shown here, so callers only need to check the return value.
            bIsSaved = False
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        End Try
        xmlParticipantDoc = Nothing
        xmlDocFragment = Nothing
        xmlListNode = Nothing
        xmlParticipantItem = Nothing

        Return bIsSaved
    End Function

    '*********************************************************************************************
    '* Procedure: btnCancel_Click
    '* Purpose:   closes the form when the cancel button is clicked
    '* Inputs:    not used
    '* Outputs:   none
    '*********************************************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel is ignored during a step change. Closing this way leaves m_bFinished False, so
        ' the closing handler clears the list name.
        If m_bOnHold = True Then Exit Sub
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves the selected item of one field list to the other. lstFields pairs with lstFieldsAdded,
    ''' and any other list pairs with lstFields.
    ''' </summary>
    Private Sub SwapListBoxFields(ByRef lstBox As System.Windows.Forms.ListBox)
        Dim lstBox2 As ListBox
        If lstBox.Name = "lstFields" Then
            lstBox2 = lstFieldsAdded
        Else
            lstBox2 = lstFields
        End If

        If lstBox.SelectedItems.Count > 0 Then
            ' Only items that ValidFields.Contains accepts are moved. Anything else, such as a
            ' custom field typed in step 2, is simply deleted from the source list.
            If ValidFields.Contains(lstBox.SelectedItem) Then
                lstBox2.Items.Add(lstBox.SelectedItem)
                lstBox.Items.Remove(lstBox.SelectedItem)
            Else
                lstBox.Items.Remove(lstBox.SelectedItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Polled on a timer instead of using selection events. While step 2 is visible it disables the
    ''' move toolbar when more than one field is selected, because the move code works on
    ''' SelectedIndex only.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Me.Visible = True Then
            If pnlStep2.Visible = True Then
                If lstFieldsAdded.SelectedItems.Count > 1 Then
                    tbrUpDown.Enabled = False
                Else
                    tbrUpDown.Enabled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the available-fields list for the current template choice. For the education and
    ''' corporate templates it adds the fields their TEMP strings leave out. For custom templates it
    ''' adds every ValidFields value not already selected. For all fields it adds nothing.
    ''' </summary>
    Private Sub FillListFields()
        lstFields.Items.Clear()

        If btnEdu.Checked Then
            lstFields.Items.Add(DISPLAYTEXT("Voting Weight"))
            lstFields.Items.Add(DISPLAYTEXT("Address 1"))
            lstFields.Items.Add(DISPLAYTEXT("Address 2"))
            lstFields.Items.Add(DISPLAYTEXT("City"))
            lstFields.Items.Add(DISPLAYTEXT("State/Province"))
            lstFields.Items.Add(DISPLAYTEXT("Zip/Postal Code"))
            lstFields.Items.Add(DISPLAYTEXT("Country"))
            lstFields.Items.Add(DISPLAYTEXT("Phone"))
            lstFields.Items.Add(DISPLAYTEXT("Mobile"))
            lstFields.Items.Add(DISPLAYTEXT("Fax"))
            lstFields.Items.Add(DISPLAYTEXT("Company"))
            lstFields.Items.Add(DISPLAYTEXT("Title"))
            lstFields.Items.Add(DISPLAYTEXT("Email"))
            lstFields.Items.Add(DISPLAYTEXT("Department"))
            lstFields.Items.Add(DISPLAYTEXT("Initial Points"))
            lstFields.Items.Add(DISPLAYTEXT("User ID"))
        End If

        ' The If blocks are independent, but only one template button is checked at a time, so
        ' only one block adds items.
        If btnCorp.Checked Then
            lstFields.Items.Add(DISPLAYTEXT("Voting Weight"))
            lstFields.Items.Add(DISPLAYTEXT("Student ID"))
            lstFields.Items.Add(DISPLAYTEXT("Country"))
            lstFields.Items.Add(DISPLAYTEXT("Initial Points"))
            lstFields.Items.Add(DISPLAYTEXT("User ID"))
        End If

        If btnCustom.Checked Then
            Dim FieldName As Object
            For Each FieldName In ValidFields.Keys
                If Not lstFieldsAdded.Items.Contains(ValidFields(FieldName)) Then
                    lstFields.Items.Add(ValidFields(FieldName))
                End If

            Next
        End If
    End Sub

    Private Sub frmPList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If pnlStep2.Visible = True Then
            If e.KeyCode = Keys.F5 Then
                ' F5 on step 2 rebuilds both lists from the step-1 choice and discards any edits,
                ' and ChangeItems also clears the groups.
                ChangeItems()
                Me.FillListFields()
            End If
        End If
    End Sub
End Class
