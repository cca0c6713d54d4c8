' Runs a registration screen that shows a loaded participant list ten names at a time and links
' response devices to names while polling is open. A list is loaded either from the toolbar's
' chosen list file or through a file dialog. PopulateInternalPages then splits it into pages, and
' ShowNewPage copies the current page into a fixed ten-row grid. While polling runs, each key
' press reaches SetDevice, which maps the key to a grid row and assigns the pressing device to
' that row's participant. A timer can flip through the pages, and closing the form offers to save
' the edited list.
Imports System.Xml
Imports System.IO

Namespace TurningPoint
Public Class frmRegistration

    'Form Variables
    Private bIsDirty As Boolean 'flag to see if the project has changed
    ''' <summary>
    ''' The participant list being registered, or Nothing until a load succeeds; most list
    ''' operations check it first.
    ''' </summary>
    Private oPartList As TPSessionLibrary.TPParticipantList
    ''' <summary>
    ''' Pages of at most ten participants each, rebuilt from oPartList on every load, with
    ''' participants that have no name left out.
    ''' </summary>
    Private oPagesList As List(Of List(Of TPSessionLibrary.TPParticipant))
    ''' <summary>
    ''' Index into oPagesList of the page shown in the grid; ChangePage wraps it at both ends.
    ''' </summary>
    Private iCurrentPage As Integer
    Private bIsCycling As Boolean 'Bool for cycling the current page
    ''' <summary>
    ''' Timer ticks since the last page change; the manual page buttons reset it so each page gets a
    ''' full interval.
    ''' </summary>
    Private iTimerCount As Integer
    ''' <summary>
    ''' Running count of devices matched to participants, raised and lowered by SetDevice and
    ''' UnsetRow.
    ''' </summary>
    Private iPartsMatchedCount As Integer
    Private bCurrentSessionList As Boolean
    ''' <summary>
    ''' Folder used for temporary list files and the current session file; left empty when the
    ''' application-data folder does not exist.
    ''' </summary>
    Private sWorkingDirectory As String
    Private m_oSession As TPSessionLibrary.TPSession
    ''' <summary>
    ''' Participants with neither a first nor a last name; it is created once in New and only added
    ''' to, and PopulateInternalPages skips anyone in it.
    ''' </summary>
    Private oNoNameParts As List(Of TPSessionLibrary.TPParticipant)

    ''' <summary>
    ''' Polling is ended before the save prompt so no device responses arrive while the form is
    ''' closing.
    ''' </summary>
    Private Sub frmRegistration_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If ControlModule.m_oResponseDevices.PollingOpen Then
            ControlModule.m_oResponseDevices.EndPolling()
            btnRegistration.Text = CStr(DISPLAYTEXT("RegistrationClosed"))
            btnRegistration.Image = My.Resources.reddot
        End If
        ' CheckDirty returns False only when the user picks Cancel, which keeps the form open;
        ' otherwise the temporary registration file is removed and the page timer stopped.
        If CheckDirty() = False Then
            e.Cancel = True
        Else
            If File.Exists(sWorkingDirectory + "\RegistrationPList.tpl") Then
                File.Delete(sWorkingDirectory + "\RegistrationPList.tpl")
            End If
            tmrPageChange.Stop()
        End If
    End Sub

    ''' <summary>
    ''' The navigation buttons start disabled and are enabled by LoadParticipantList only once a
    ''' list with more than one page is shown.
    ''' </summary>
    Private Sub frmRegistration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeGrid()

        btnBack.Enabled = False
        btnForward.Enabled = False
        btnCycle.Enabled = False

        LoadParticipantList(True)

    End Sub

    ''' <summary>
    ''' Registers this instance in ControlModule.m_oRegistrationForm and sets the starting state;
    ''' the arrow images are mirrored for right-to-left layouts so they still point the way they
    ''' move.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        RTLAlignForm(Me)
        If m_bRightToLeft Then
            btnBack.Image = FlipImage(btnBack.Image)
            btnForward.Image = FlipImage(btnForward.Image)
        End If
        ControlModule.m_oRegistrationForm = Me
        SetFormText()
        bIsDirty = False
        iCurrentPage = 0
        bIsCycling = False
        bCurrentSessionList = False

        ' The working folder is used only if it already exists; it is not created here.
        If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\TurningPoint") Then
            sWorkingDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\TurningPoint"
        Else
            sWorkingDirectory = ""
        End If
        iPartsMatchedCount = 0
        iTimerCount = 0
        ' One tick per second; tmrPageChange_Tick counts these ticks to space out the page
        ' changes.
        tmrPageChange.Interval = 1000
        oNoNameParts = New List(Of TPSessionLibrary.TPParticipant)
    End Sub

    Private Sub SetFormText()
        Me.Text = "TurningPoint - " & DISPLAYTEXT("RegToolHeader")
        btnLoad.Text = CStr(DISPLAYTEXT("LoadPList"))
        btnSave.Text = CStr(DISPLAYTEXT("SavePList"))
        btnRegistration.Text = CStr(DISPLAYTEXT("RegistrationClosed"))
        colDevID.HeaderText = CStr(DISPLAYTEXT("FieldDevID"))
        colName.HeaderText = CStr(DISPLAYTEXT("FieldName"))
        lblPartRegister.Text = CStr(DISPLAYTEXT("PartsRegistered"))
        SetToolTips()
    End Sub

    Private Sub SetToolTips()
        ' The cycle tooltip follows bIsCycling, so it reads as pause while cycling and as cycle
        ' otherwise.
        RegisterToolTip.SetToolTip(btnCycle, DISPLAYTEXT(If(bIsCycling, "TT-RegPause", "TT-RegCycle")))
        RegisterToolTip.SetToolTip(btnForward, DISPLAYTEXT("TT-RegForward"))
        RegisterToolTip.SetToolTip(btnBack, DISPLAYTEXT("TT-RegBack"))
    End Sub

    ''' <summary>
    ''' Creates the ten fixed rows that every page reuses. Rows 0 to 8 are labelled 1 to 9, and the
    ''' last row is labelled 0, the same keypad order SetDevice uses to turn a key into a row.
    ''' </summary>
    Private Sub InitializeGrid()
        dgvRegistration.Rows.Add(10)
        Dim i As Integer
        For i = 0 To 8
            dgvRegistration.Rows(i).Cells(0).Value = i + 1
        Next
        ' After the loop i is 9, so this labels the tenth row.
        dgvRegistration.Rows(i).Cells(0).Value = 0
    End Sub

    ''' <summary>
    ''' Columns get 10, 65 and 25 percent of the grid width. Each row gets a tenth of the height
    ''' left after the header and a 10-pixel margin; for example, a 460-pixel grid with a 30-pixel
    ''' header gives rows of (460-30-10)*0.1 = 42 pixels.
    ''' </summary>
    Private Sub frmRegistration_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        colRegNum.Width = dgvRegistration.Width * 0.1
        colName.Width = dgvRegistration.Width * 0.65
        colDevID.Width = dgvRegistration.Width * 0.25
        For Each oRow As DataGridViewRow In dgvRegistration.Rows
            oRow.Height = ((dgvRegistration.Height - dgvRegistration.ColumnHeadersHeight - 10) * 0.1)
        Next
    End Sub

    ''' <summary>
    ''' The MouseDown and MouseUp pairs give the image buttons a pressed look by switching the
    ''' border while the mouse is held.
    ''' </summary>
    Private Sub btnBack_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnBack.MouseDown
        btnBack.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub btnBack_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnBack.MouseUp
        btnBack.BorderStyle = BorderStyle.None
    End Sub

    Private Sub btnForward_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnForward.MouseDown
        btnForward.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub btnForward_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnForward.MouseUp
        btnForward.BorderStyle = BorderStyle.None
    End Sub

    Private Sub btnCycle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCycle.MouseDown
        btnCycle.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub btnCycle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCycle.MouseUp
        btnCycle.BorderStyle = BorderStyle.None
    End Sub

    'row selection can cause some colors to change.  This method addresses this issue
    Private Sub dgvRegistration_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvRegistration.SelectionChanged
        ' The grid is expected to have a current row here, because its ten rows are created on
        ' load.
        SetRowColor(dgvRegistration.CurrentRow.Index)
    End Sub

    ''' <summary>
    ''' Colours a row by whether its device cell holds a value: blank rows are white and matched
    ''' rows are powder blue. The selection colours are set the same as the normal ones, so a
    ''' selected row looks like an unselected one, and the text stays black in both cases.
    ''' </summary>
    Private Sub SetRowColor(ByVal RowIndex As Integer)
        If dgvRegistration.Rows(RowIndex) IsNot Nothing Then
            If (dgvRegistration.Rows(RowIndex).Cells(2).Value Is Nothing) OrElse (dgvRegistration.Rows(RowIndex).Cells(2).Value.ToString = "") Then
                dgvRegistration.Rows(RowIndex).Cells(0).Style.BackColor = Color.White
                dgvRegistration.Rows(RowIndex).Cells(1).Style.BackColor = Color.White
                dgvRegistration.Rows(RowIndex).Cells(2).Style.BackColor = Color.White

                dgvRegistration.Rows(RowIndex).Cells(0).Style.SelectionBackColor = Color.White
                dgvRegistration.Rows(RowIndex).Cells(1).Style.SelectionBackColor = Color.White
                dgvRegistration.Rows(RowIndex).Cells(2).Style.SelectionBackColor = Color.White

                dgvRegistration.Rows(RowIndex).Cells(0).Style.ForeColor = Color.Black
                dgvRegistration.Rows(RowIndex).Cells(1).Style.ForeColor = Color.Black
                dgvRegistration.Rows(RowIndex).Cells(2).Style.ForeColor = Color.Black

                dgvRegistration.Rows(RowIndex).Cells(0).Style.SelectionForeColor = Color.Black
                dgvRegistration.Rows(RowIndex).Cells(1).Style.SelectionForeColor = Color.Black
                dgvRegistration.Rows(RowIndex).Cells(2).Style.SelectionForeColor = Color.Black

            Else
                dgvRegistration.Rows(RowIndex).Cells(0).Style.BackColor = Color.PowderBlue
                dgvRegistration.Rows(RowIndex).Cells(1).Style.BackColor = Color.PowderBlue
                dgvRegistration.Rows(RowIndex).Cells(2).Style.BackColor = Color.PowderBlue

                dgvRegistration.Rows(RowIndex).Cells(0).Style.SelectionBackColor = Color.PowderBlue
                dgvRegistration.Rows(RowIndex).Cells(1).Style.SelectionBackColor = Color.PowderBlue
                dgvRegistration.Rows(RowIndex).Cells(2).Style.SelectionBackColor = Color.PowderBlue

                dgvRegistration.Rows(RowIndex).Cells(0).Style.ForeColor = Color.Black
                dgvRegistration.Rows(RowIndex).Cells(1).Style.ForeColor = Color.Black
                dgvRegistration.Rows(RowIndex).Cells(2).Style.ForeColor = Color.Black

                dgvRegistration.Rows(RowIndex).Cells(0).Style.SelectionForeColor = Color.Black
                dgvRegistration.Rows(RowIndex).Cells(1).Style.SelectionForeColor = Color.Black
                dgvRegistration.Rows(RowIndex).Cells(2).Style.SelectionForeColor = Color.Black
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the grid row that shows DeviceID and lowers the matched count. Leading zeros are
    ''' trimmed on both sides, so "007" matches "7". Only the first matching row is cleared, and
    ''' nothing changes if no row matches.
    ''' </summary>
    Private Sub UnsetRow(ByVal DeviceID As String)
        For i As Integer = 0 To dgvRegistration.Rows.Count - 1
            If LTrimZeros(dgvRegistration.Rows(i).Cells(2).Value.ToString) = LTrimZeros(DeviceID) Then
                dgvRegistration.Rows(i).Cells(2).Value = ""
                SetRowColor(i)
                iPartsMatchedCount -= 1
                Exit Sub
            End If
        Next
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        LoadParticipantList()
    End Sub

    ''' <summary>
    ''' On the initial load the toolbar's participant mode decides the path. Modes 1 and 2 show an
    ''' error panel instead of a list, and other modes load the toolbar's named list from the
    ''' participants folder without a dialog. Otherwise the user picks a file. A cancelled or failed
    ''' open leaves the earlier list and pages untouched.
    ''' </summary>
    Private Sub LoadParticipantList(Optional ByVal bInitialLoad As Boolean = False)
        If bInitialLoad Then
            Select Case m_oToolBarMenus.ParticipantsIndex
                ' Modes 1 and 2 get their own message text and leave all navigation disabled,
                ' because no named list is loaded in these modes.
                Case 1, 2
                    If m_oToolBarMenus.ParticipantsIndex = 1 Then
                        lblError.Text = CStr(DISPLAYTEXT("TBar-Anon"))
                    ElseIf m_oToolBarMenus.ParticipantsIndex = 2 Then
                        lblError.Text = CStr(DISPLAYTEXT("Auto"))
                    End If
                    pnlError.Visible = True
                    pnlError.BringToFront()
                    btnBack.Enabled = False
                    btnForward.Enabled = False
                    btnCycle.Enabled = False
                    Exit Sub

                Case Else
                    If File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) + "\" + m_oToolBarMenus.ParticipantList + ".tpl") Then
                        oPartList = SilentOpenPList(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) + "\" + m_oToolBarMenus.ParticipantList + ".tpl")
                    Else
                        ' A missing list file ends the load quietly, leaving the grid empty and
                        ' the buttons disabled.
                        Exit Sub
                    End If
            End Select
        Else
            oPartList = OpenPList()
            bCurrentSessionList = False
        End If
        If Not oPartList Is Nothing Then
            ' Resets to the first page and builds a fresh page list before repainting, so pages
            ' from an earlier list never mix with the new one.
            iCurrentPage = 0
            oPagesList = New List(Of List(Of TPSessionLibrary.TPParticipant))   'clear out the old list
            bIsDirty = True
            PopulateInternalPages()
            ShowNewPage()
            SetRowColor(dgvRegistration.CurrentRow.Index)

            ' Paging and cycling are offered only when there is more than one page.
            btnBack.Enabled = oPagesList.Count > 1
            btnForward.Enabled = oPagesList.Count > 1
            btnCycle.Enabled = oPagesList.Count > 1
        End If
    End Sub

    ''' <summary>
    ''' For participant mode 1 the session's list is made anonymous, and for mode 2 it is made
    ''' automatic; nothing happens without a session.
    ''' </summary>
    Private Sub CheckPartList()
        If Not m_oSession Is Nothing Then
            Select Case m_oToolBarMenus.ParticipantsIndex
                Case 1
                    m_oSession.ParticipantList.MakeAnonymousList()
                Case 2
                    m_oSession.ParticipantList.MakeAutoList()
            End Select
        End If
    End Sub

    'PList Functions
    Private Function LoadCurrentSessionList() As TPSessionLibrary.TPParticipantList
        ' Saves the session's participant list to a temporary file, then reads it back as a new
        ' list object built from that XML, so the result is not the session's own instance. The
        ' temporary file is removed afterwards. If the save fails, no file exists and the open
        ' returns Nothing.
        SilentSavePList(sWorkingDirectory + "\RegistrationPList.tpl", m_oSession.ParticipantList)
        LoadCurrentSessionList = SilentOpenPList(sWorkingDirectory + "\RegistrationPList.tpl")
        If File.Exists(sWorkingDirectory + "\RegistrationPList.tpl") Then
            File.Delete(sWorkingDirectory + "\RegistrationPList.tpl")
        End If
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveParticipantList()
    End Sub

    ''' <summary>
    ''' Uses the dialog-based save; the dirty flag is cleared whenever a list is loaded.
    ''' </summary>
    Private Sub SaveParticipantList()
        If Not oPartList Is Nothing Then
            SavePList(oPartList)
            bIsDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the form may close. With no list loaded it closes without asking. Yes
    ''' overwrites the toolbar's named list file in the participants folder with the edited list, No
    ''' closes without saving, and Cancel returns False.
    ''' </summary>
    Private Function CheckDirty() As Boolean
        If oPartList Is Nothing Then Return True
        Dim res As DialogResult
        res = TPMessageBox(CStr(DISPLAYTEXT("SavePListPrompt")), "TurningPoint", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        If res = Windows.Forms.DialogResult.Cancel Then
            Return False
        ElseIf res = Windows.Forms.DialogResult.Yes Then
            File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) + "\" + m_oToolBarMenus.ParticipantList + ".tpl")
            SilentSavePList(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) + "\" + m_oToolBarMenus.ParticipantList + ".tpl", oPartList)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Splits oPartList into pages of ten, skipping no-name participants. The counter runs 0 to 9;
    ''' on the tenth name the page is stored and the counter is set to -1 so the increment brings it
    ''' back to 0, which starts a new page on the next name. For example, 23 named participants give
    ''' pages of 10, 10 and 3.
    ''' </summary>
    Private Sub PopulateInternalPages()

        Dim iCountOnPage As Integer
        Dim i As Integer
        Dim oCurrentList As List(Of TPSessionLibrary.TPParticipant)
        iCountOnPage = 0 'start the count at 0
        RemoveNoNameParticipants()
        For i = 0 To oPartList.Count - 1
            ' A skipped participant that arrives when the counter is 0 just replaces an empty new
            ' list, so skipping never leaves an empty page.
            If iCountOnPage = 0 Then oCurrentList = New List(Of TPSessionLibrary.TPParticipant)
            'check that the participant is not in the No Name list
            If oNoNameParts.Contains(oPartList.Participants(i)) = False Then
                oCurrentList.Add(oPartList.Participants(i))
                If iCountOnPage = 9 Then 'page counting
                    iCountOnPage = -1
                    oPagesList.Add(oCurrentList)
                End If
                iCountOnPage = iCountOnPage + 1
            End If
        Next
        ' Stores the last partial page. A counter of 0 means the last page was already stored when
        ' it filled.
        If Not oCurrentList Is Nothing AndAlso iCountOnPage > 0 Then
            'add the last remaining users to the list
            oPagesList.Add(oCurrentList)
        End If
    End Sub

    ''' <summary>
    ''' Must run before the paging loop, which filters against the list built here. A participant
    ''' goes in only when both names are missing or empty.
    ''' </summary>
    Private Sub RemoveNoNameParticipants()
        'find all participants with no name and add them to the list
        Dim i As Integer
        Do While i < oPartList.Count
            If oPartList.Participants(i).FirstName Is Nothing OrElse oPartList.Participants(i).FirstName = "" Then
                If oPartList.Participants(i).LastName Is Nothing OrElse oPartList.Participants(i).LastName = "" Then
                    oNoNameParts.Add(oPartList.Participants(i))
                End If
            End If
            i = i + 1
        Loop
    End Sub

    ''' <summary>
    ''' Redraws the grid from the current page. Every row is cleared first, so rows past the end of
    ''' a short page show blank. When the page is full, rows 0 to 8 are filled in the loop and the
    ''' tenth entry is written separately to row 9; otherwise the loop fills every entry, for
    ''' example rows 0 to 6 for a page of seven.
    ''' </summary>
    Private Sub ShowNewPage()
        Dim i As Integer
        Dim iLimit As Integer
        ' With no pages, for instance when every participant lacks a name, the grid is left as it
        ' was.
        If oPagesList.Count = 0 Then
            Exit Sub
        End If

        If oPagesList(iCurrentPage).Count = 10 Then
            iLimit = oPagesList(iCurrentPage).Count - 2
        Else
            iLimit = oPagesList(iCurrentPage).Count - 1
        End If

        ClearPage()

        'since the datagridview rows and columns have been preset, this is merely switching data.
        For i = 0 To iLimit
            dgvRegistration.Rows(i).Cells(1).Value = oPagesList(iCurrentPage).Item(i).FirstName + " " + oPagesList(iCurrentPage).Item(i).LastName
            If oPagesList(iCurrentPage).Item(i).DeviceID IsNot Nothing AndAlso oPagesList(iCurrentPage).Item(i).DeviceID <> "" Then
                dgvRegistration.Rows(i).Cells(2).Value = oPagesList(iCurrentPage).Item(i).DeviceID
                dgvRegistration.Rows(i).Cells(0).Style.BackColor = Color.PowderBlue
                dgvRegistration.Rows(i).Cells(1).Style.BackColor = Color.PowderBlue
                dgvRegistration.Rows(i).Cells(2).Style.BackColor = Color.PowderBlue

                dgvRegistration.Rows(i).Cells(0).Style.SelectionBackColor = Color.PowderBlue
                dgvRegistration.Rows(i).Cells(1).Style.SelectionBackColor = Color.PowderBlue
                dgvRegistration.Rows(i).Cells(2).Style.SelectionBackColor = Color.PowderBlue
            End If
        Next

        ' Here i is 9 after the loop that ran to 8, so Rows(i) and Rows(9) are the same row.
        If oPagesList(iCurrentPage).Count = 10 Then
            dgvRegistration.Rows(i).Cells(1).Value = oPagesList(iCurrentPage).Item(9).FirstName + " " + oPagesList(iCurrentPage).Item(9).LastName
            If oPagesList(iCurrentPage).Item(9).DeviceID IsNot Nothing AndAlso oPagesList(iCurrentPage).Item(9).DeviceID <> "" Then
                dgvRegistration.Rows(i).Cells(2).Value = oPagesList(iCurrentPage).Item(9).DeviceID
                dgvRegistration.Rows(9).Cells(0).Style.BackColor = Color.PowderBlue
                dgvRegistration.Rows(9).Cells(1).Style.BackColor = Color.PowderBlue
                dgvRegistration.Rows(9).Cells(2).Style.BackColor = Color.PowderBlue

                dgvRegistration.Rows(9).Cells(0).Style.SelectionBackColor = Color.PowderBlue
                dgvRegistration.Rows(9).Cells(1).Style.SelectionBackColor = Color.PowderBlue
                dgvRegistration.Rows(9).Cells(2).Style.SelectionBackColor = Color.PowderBlue
            End If
        End If
        ' Reapplies the colour rules to the first row after the rows are rewritten.
        SetRowColor(0)

    End Sub

    ''' <summary>
    ''' Blanks the name and device cells of all ten rows and resets them to white, so no colour from
    ''' the earlier page stays behind.
    ''' </summary>
    Private Sub ClearPage()
        For i As Integer = 0 To 9
            dgvRegistration.Rows(i).Cells(1).Value = ""
            dgvRegistration.Rows(i).Cells(2).Value = ""
            dgvRegistration.Rows(i).Cells(0).Style.BackColor = Color.White
            dgvRegistration.Rows(i).Cells(1).Style.BackColor = Color.White
            dgvRegistration.Rows(i).Cells(2).Style.BackColor = Color.White

            dgvRegistration.Rows(i).Cells(0).Style.SelectionBackColor = Color.White
            dgvRegistration.Rows(i).Cells(1).Style.SelectionBackColor = Color.White
            dgvRegistration.Rows(i).Cells(2).Style.SelectionBackColor = Color.White
        Next
    End Sub

    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click
        ChangePage(True)
        iTimerCount = 0
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ChangePage(False)
        iTimerCount = 0
    End Sub

    ''' <summary>
    ''' Moves one page and wraps at both ends: with three pages, forward from page 2 goes to page 0,
    ''' and back from page 0 goes to page 2. Nothing happens before a list has been loaded.
    ''' </summary>
    Private Sub ChangePage(ByVal bMoveForward As Boolean)
        If bMoveForward Then
            If Not oPagesList Is Nothing Then
                If iCurrentPage + 1 <= oPagesList.Count - 1 Then
                    iCurrentPage += 1
                Else
                    iCurrentPage = 0
                End If
                ShowNewPage()
            End If
        Else
            If Not oPagesList Is Nothing Then
                If iCurrentPage - 1 >= 0 Then
                    iCurrentPage -= 1
                Else
                    iCurrentPage = oPagesList.Count - 1
                End If
                ShowNewPage()
            End If
        End If
    End Sub

    Private Sub btnCycle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCycle.Click
        ChangeTimerStatus()
    End Sub

    ''' <summary>
    ''' Starts or stops the page timer and swaps the button image and tooltip to match, then flips
    ''' bIsCycling. The flag is changed last, so it still holds the old state while the branch is
    ''' chosen.
    ''' </summary>
    Private Sub ChangeTimerStatus()
        If bIsCycling Then
            tmrPageChange.Stop()
            btnCycle.Image = My.Resources.CyclePlay
            RegisterToolTip.SetToolTip(btnCycle, CStr(DISPLAYTEXT("TT-RegCycle")))
        Else
            tmrPageChange.Start()
            btnCycle.Image = My.Resources.CyclePause
            RegisterToolTip.SetToolTip(btnCycle, CStr(DISPLAYTEXT("TT-RegPause")))
        End If
        bIsCycling = Not bIsCycling
    End Sub

    ''' <summary>
    ''' The page changes on the tick that finds the counter at 15. Counting up from 0 takes sixteen
    ''' one-second ticks, so each page stays about sixteen seconds.
    ''' </summary>
    Private Sub tmrPageChange_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPageChange.Tick
        If iTimerCount = 15 Then
            ChangePage(True)
            iTimerCount = 0
        Else
            iTimerCount += 1
        End If
    End Sub

    ''' <summary>
    ''' Opening registration requires at least one page of participants. The button toggles polling,
    ''' and load and save are disabled while polling is open so the list cannot be replaced during
    ''' registration.
    ''' </summary>
    Private Sub btnRegistration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistration.Click
        If oPagesList IsNot Nothing AndAlso oPagesList.Count > 0 Then
            If ControlModule.m_oResponseDevices.PollingOpen Then
                ControlModule.m_oResponseDevices.EndPolling()
                btnRegistration.Text = CStr(DISPLAYTEXT("RegistrationClosed"))
                btnRegistration.Image = My.Resources.reddot
            Else
                ControlModule.m_oResponseDevices.StartPolling(ResponseDevices.SlideTypes.Standard, 1, False, 1, 10, False, True, False, False)
                btnRegistration.Text = CStr(DISPLAYTEXT("RegistrationOpen"))
                btnRegistration.Image = My.Resources.greendot
            End If
            btnLoad.Enabled = Not ControlModule.m_oResponseDevices.PollingOpen
            btnSave.Enabled = Not ControlModule.m_oResponseDevices.PollingOpen
        Else
            TPMessageBox(CStr(DISPLAYTEXT("LoadBeforeRegister")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    ''' <summary>
    ''' Entry point for incoming device responses; it hands them straight to SetDevice.
    ''' </summary>
    Public Sub Response(ByVal DeviceID As String, ByVal Response As String)
        SetDevice(DeviceID, Response)
    End Sub

    ''' <summary>
    ''' Maps the key pressed to a grid row: "1" to "9" give rows 0 to 8, and "0" gives row 9,
    ''' matching the labels set in InitializeGrid. A key on a row without a name is ignored.
    ''' </summary>
    Public Sub SetDevice(ByVal DeviceID As String, ByVal Response As String)
        If Not IsNumeric(Response) Then Exit Sub 'Old scrolling marquee included responses in the data from a specific DeviceID and this response was returning a value other than a number.
        ' The list is marked changed as soon as a numeric response arrives, even if the row turns
        ' out to be empty.
        bIsDirty = True
        Dim iAnsIndex As Integer
        If Response <> "0" Then
            iAnsIndex = CInt(Response) - 1
        Else
            iAnsIndex = 9
        End If
        If dgvRegistration.Rows(iAnsIndex).Cells(1).Value IsNot Nothing AndAlso dgvRegistration.Rows(iAnsIndex).Cells(1).Value <> "" Then
            ' If this device already belongs to a participant, it is taken off that participant
            ' and the old row is cleared. The matched count is saved and restored around UnsetRow,
            ' so moving a device between names leaves the count unchanged; a device seen for the
            ' first time adds one.
            If oPartList.Participants(LTrimZeros(DeviceID)) IsNot Nothing Then
                oPartList.Participants(LTrimZeros(DeviceID)).RemoveDeviceID()
                Dim iMatchedBefore As Integer = iPartsMatchedCount
                UnsetRow(LTrimZeros(DeviceID))
                iPartsMatchedCount = iMatchedBefore
            Else
                iPartsMatchedCount = iPartsMatchedCount + 1
            End If
            ' If the target participant already had a different device, that device loses its
            ' match, so the count drops by one before the new device is assigned.
            If oPagesList(iCurrentPage)(iAnsIndex).DeviceID IsNot Nothing AndAlso oPagesList(iCurrentPage)(iAnsIndex).DeviceID <> "" Then iPartsMatchedCount -= 1
            oPagesList(iCurrentPage)(iAnsIndex).RemoveDeviceID()
            ' Device IDs are stored and shown with leading zeros trimmed, so later lookups and
            ' UnsetRow compare the same form.
            oPagesList(iCurrentPage)(iAnsIndex).AssignDeviceID(LTrimZeros(DeviceID))
            dgvRegistration.Rows(iAnsIndex).Cells(2).Value = LTrimZeros(DeviceID)
            SetRowColor(iAnsIndex)
        End If
    End Sub

    'XML Related Functions
    Private Function OpenPList() As TPSessionLibrary.TPParticipantList
        ' Setting XmlResolver to Nothing stops the XML loader from fetching external resources. A
        ' cancelled dialog, or any error while parsing or building the list, returns Nothing.
        Dim res As DialogResult
        Dim oFileDialog As New OpenFileDialog
        Dim oDoc As New XmlDocument
        Dim oList As New TPSessionLibrary.TPParticipantList
        oDoc.XmlResolver = Nothing
        ' The dialog shows only .tpl files and starts in the user's SendTo folder.
        oFileDialog.Filter = DISPLAYTEXT("TaskPane-PartLists") & " " & "(*.tpl)|*.tpl"
        oFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.SendTo)
        res = oFileDialog.ShowDialog() 'show the dialog
        If res <> Windows.Forms.DialogResult.Cancel Then
            Try
                oDoc.Load(oFileDialog.FileName) 'load the XmlDocument
                oList.Load(oDoc) 'Use the XmlDocument to build the participant list
                Return oList
            Catch oex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same as OpenPList but with no dialog; a missing file or a load error returns Nothing.
    ''' </summary>
    Private Function SilentOpenPList(ByVal FileName As String) As TPSessionLibrary.TPParticipantList
        Dim oDoc As New XmlDocument
        Dim oList As New TPSessionLibrary.TPParticipantList
        oDoc.XmlResolver = Nothing
        If File.Exists(FileName) Then
            Try
                oDoc.Load(FileName) 'load the XmlDocument
                oList.Load(oDoc) 'Use the XmlDocument to build the participant list
                Return oList
            Catch oex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Returns True only when the user confirms a file name and the list produces an XML document.
    ''' </summary>
    Private Function SavePList(ByVal oPList As TPSessionLibrary.TPParticipantList) As Boolean
        Dim res As DialogResult
        Dim oFileDialog As New SaveFileDialog
        oFileDialog.Filter = DISPLAYTEXT("TaskPane-PartLists") & " " & "(*.tpl)|*.tpl"
        oFileDialog.InitialDirectory = Environment.SpecialFolder.SendTo
        res = oFileDialog.ShowDialog()
        'save the file
        If res <> Windows.Forms.DialogResult.Cancel Then
            Dim oDoc As XmlDocument
            oDoc = oPList.Save 'get the XmlDocument
            If Not oDoc Is Nothing Then
                oDoc.Save(oFileDialog.FileName)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any existing file is deleted before writing. Returns False when the list gives no document
    ''' or the write throws; the delete step itself is not inside the Try.
    ''' </summary>
    Private Function SilentSavePList(ByVal FileName As String, ByVal oPList As TPSessionLibrary.TPParticipantList) As Boolean
        'If the file already exists - delete it
        If File.Exists(FileName) Then
            File.Delete(FileName)
        End If
        Dim oDoc As XmlDocument
        oDoc = oPList.Save 'get the XmlDocument
        If Not oDoc Is Nothing Then
            Try
                oDoc.Save(FileName)
                Return True
            Catch oex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a session from the session file in the working folder's Current Session subfolder,
    ''' returning Nothing if the file is missing or fails to load.
    ''' </summary>
    Private Function LoadCurrentSession() As TPSessionLibrary.TPSession
        Dim oNewSession As New TPSessionLibrary.TPSession
        Dim oDoc As New XmlDocument
        oDoc.XmlResolver = Nothing

        If File.Exists(sWorkingDirectory + "\Current Session\TPSession.xml") Then
            Try
                oDoc.Load(sWorkingDirectory + "\Current Session\TPSession.xml")
                oNewSession.Load(oDoc)
                Return oNewSession
            Catch oex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Writes the list to a temporary file named after the list, passes that path to
    ''' m_oData.WriteExistingParticipantList, and then deletes the file. Any exception along the way
    ''' returns False.
    ''' </summary>
    Private Function SaveCurrentSessionList() As Boolean
        If oPartList Is Nothing Then Return False

        If File.Exists(sWorkingDirectory + "\" + oPartList.Name + ".tpl") Then
            File.Delete(sWorkingDirectory + "\" + oPartList.Name + ".tpl")
        End If
        Dim oDoc As XmlDocument
        oDoc = oPartList.Save  'get the XmlDocument
        If Not oDoc Is Nothing Then
            Try
                oDoc.Save(sWorkingDirectory + "\" + oPartList.Name + ".tpl")
                m_oData.WriteExistingParticipantList(sWorkingDirectory + "\" + oPartList.Name + ".tpl")
                File.Delete(sWorkingDirectory + "\" + oPartList.Name + ".tpl")
            Catch oex As Exception
                Return False
            End Try
            Return True
        Else
            Return False
        End If

    End Function

End Class
End Namespace
