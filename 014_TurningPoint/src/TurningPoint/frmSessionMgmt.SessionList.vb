' Manages the session list form: on load it chooses the save root, builds the folder tree under it
' and under USERAPPDATA, unpacks the export schemes on first run, and shows the buttons that suit
' the function held in m_ButtonVal. FillSessions lists .tpz files from Sessions or
' Sessions\Backup, depending on which view is visible, and may put a red current-session row at
' the top. LoadSession copies files picked in a dialog into that folder through CopySession, then
' refreshes the list and reselects the new file. Column clicks re-sort through ListViewSort, which
' keeps the current-session row first, and SendIt mails the files listed in EmailSessionView
' through the Outlook interop. While m_bHold is set during a load, the backup clear button does
' nothing.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Graph
Imports System.Runtime.InteropServices.Marshal
Imports Chilkat
Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form
    '   Sort Management Variables

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DirName As String 'directory to Create
        Dim Files() As String

        SetText()
        ' The window title is looked up in DISPLAYTEXT by the form's own name, after SetText has
        ' run.
        Me.Text = DISPLAYTEXT.Item(Me.Name)

        ' Merge mode swaps the prompt label for one asking the user to select sessions.
        If m_ButtonVal = SessionMgmtFunctions.MergeSession Then
            Me.Label3.Text = DISPLAYTEXT.Item("SelectSessions")
        End If

        FormatFormButtons(Me)

        m_bHold = False

        ' An empty custom location means a TurningPoint folder under the user's Documents
        ' (Personal) folder; otherwise the custom path is used as-is, with no TurningPoint folder
        ' appended. Every later session path in this form is built from m_sMyDocs.
        If m_sCustomSaveLoc = "" Then
            m_sMyDocs = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TurningPoint"
        Else
            m_sMyDocs = m_sCustomSaveLoc
        End If

        '************************************************************
        '*** Ensure the necessary folders exist, if not create them.
        '*** Set the application to the DirName variable.
        DirName = m_sMyDocs
        ' CreateDirectory also creates any missing parent folders and does nothing for a folder
        ' that already exists, so the root exists after these checks.
        If Not System.IO.File.Exists(DirName) Then
            System.IO.Directory.CreateDirectory(DirName)
        End If

        'If the directory doesn't exist, then Create it and its sub directories.
        If Not System.IO.Directory.Exists(DirName) Then
            System.IO.Directory.CreateDirectory(DirName)
        End If

        '*** Create Subdirectories of Sessions, PPT Controler and Export Schemes
        If Not System.IO.Directory.Exists(m_sMyDocs & "\Sessions") Then
            System.IO.Directory.CreateDirectory(m_sMyDocs & "\Sessions")
        End If
        If Not System.IO.Directory.Exists(m_sMyDocs & "\Sessions\Backup") Then
            System.IO.Directory.CreateDirectory(m_sMyDocs & "\Sessions\Backup")
        End If

        ' The schemes archive is unpacked only when the Export Schemes folder is first created; if
        ' the folder already exists, even empty, nothing is extracted. Each step's result
        ' overwrites success and is not checked, so a failed unzip does not stop the form from
        ' loading.
        If Not System.IO.Directory.Exists(m_sMyDocs & "\Export Schemes") Then
            System.IO.Directory.CreateDirectory(m_sMyDocs & "\Export Schemes")

            '*** Now unzip the files to this location.
            Dim zipMgr As Zip
            zipMgr = New Chilkat.Zip()
            Dim success As Integer
            success = zipMgr.UnlockComponent("CHILKAT_UNLOCK_CODE")
            success = zipMgr.OpenZip(m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\schemes")
            success = zipMgr.Unzip(m_sMyDocs & "\Export Schemes")
            success = zipMgr.CloseZip()
            zipMgr = Nothing
        End If

        ' These working folders sit under USERAPPDATA, not the save root; FillSessions later looks
        ' for TPSession.xml inside Current Session.
        If Not System.IO.Directory.Exists(USERAPPDATA & "\Current Report") Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Current Report")
        End If

        If Not System.IO.Directory.Exists(USERAPPDATA & "\Current Session") Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Current Session")
        End If

        If Not System.IO.Directory.Exists(USERAPPDATA & "\Temp") Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Temp")
        End If

        If Not System.IO.Directory.Exists(USERAPPDATA & "\Bundle") Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Bundle")
        End If
        '************************************************************
        '*** Disable the back button at start.
        Me.btnBack.Enabled = False

        '*** The command line arguments are stored in a string array.
        Files = Environment.GetCommandLineArgs
        If Files.Length > 0 Then
            ' Files(0) is always the path of the application itself.
        End If

        '*** Create global Form 1 reference for message display
        m_frmMain = Me

        Me.pnlSessions.Visible = True

        Me.optSessions.Checked = True

        Me.lblRefresh.Text = DISPLAYTEXT.Item("SessViewF5Key")
        '********************************************************
        '*** Fill the Listviews with proper data.
        FillSessions(False)
        Me.SessionView.Focus()

        ' The first row is selected only when there is one, since Items(0) on an empty list would
        ' throw.
        If Me.SessionView.Items.Count > 0 Then
            Me.SessionView.Items(0).Selected = True
        End If

        '*** Multiselect is set to True so that multiple selections can be made on listview
        '*** But at the start point the MultiSelect is false
        Me.SessionView.MultiSelect = False
        ' Both views start single-select; only the merge and send blocks below turn multi-select
        ' back on.
        Me.BackupView.MultiSelect = False

        ' Every function button starts hidden, and each mode block below reveals only its own.
        Me.BtnExtractPPP.Visible = False
        Me.BtnExtractSessionXML.Visible = False
        Me.BtnExportSessionData.Visible = False
        Me.BtnMerge.Visible = False
        Me.BtnExtractPartList.Visible = False
        Me.ChkIncludePPT.Visible = False

        ' Merge mode allows several sessions to be picked, shows the merge button and the
        ' unchecked include-PPT box, hides the wizard navigation and relabels Cancel as Finish.
        If m_ButtonVal = SessionMgmtFunctions.MergeSession Then
            Me.Text = "TurningPoint - " & DISPLAYTEXT.Item("optMerge")
            Me.SessionView.MultiSelect = True
            Me.BackupView.MultiSelect = True
            Me.BtnMerge.Visible = True
            Me.ChkIncludePPT.Checked = False
            Me.ChkIncludePPT.Visible = True
            Me.btnNext.Visible = False
            Me.btnBack.Visible = False
            Me.btnFinish.Visible = False
            Me.linkReps.Visible = True
            btnCancel.Text = DISPLAYTEXT.Item("btnFinish")

        End If

        ' Each extract mode hides the wizard navigation, relabels Cancel as Finish and shows only
        ' its own extract button.
        If m_ButtonVal = SessionMgmtFunctions.ExtractPPT Then
            Me.Text = "TurningPoint - " & DISPLAYTEXT.Item("optExtractPPT")
            Me.btnNext.Visible = False
            Me.btnBack.Visible = False
            Me.btnFinish.Visible = False
            btnCancel.Text = DISPLAYTEXT.Item("btnFinish")
            Me.BtnExtractPPP.Visible = True
        End If

        If m_ButtonVal = SessionMgmtFunctions.ExtractXML Then
            Me.Text = "TurningPoint - " & DISPLAYTEXT.Item("optExtractXML")
            Me.btnNext.Visible = False
            Me.btnBack.Visible = False
            Me.btnFinish.Visible = False
            btnCancel.Text = DISPLAYTEXT.Item("btnFinish")
            Me.BtnExtractSessionXML.Visible = True
        End If

        If m_ButtonVal = SessionMgmtFunctions.ExtractPList Then
            Me.Text = "TurningPoint - " & DISPLAYTEXT.Item("optExtractPartList")
            Me.btnNext.Visible = False
            Me.btnBack.Visible = False
            Me.btnFinish.Visible = False
            btnCancel.Text = DISPLAYTEXT.Item("btnFinish")
            Me.BtnExtractPartList.Visible = True
        End If

        ' Send mode only enables multi-select; the navigation buttons stay visible.
        If m_ButtonVal = SessionMgmtFunctions.SendSession Then
            Me.Text = "TurningPoint - " & DISPLAYTEXT.Item("optSendMail")
            Me.SessionView.MultiSelect = True
            Me.BackupView.MultiSelect = True

        End If

        If m_ButtonVal = SessionMgmtFunctions.EditSession Then
            Me.Text = "TurningPoint - " & DISPLAYTEXT.Item("optEditSession")
        End If


        If m_ButtonVal = SessionMgmtFunctions.ExportSession Then
            Me.Text = "TurningPoint - " & DISPLAYTEXT.Item("optExport")
        End If

        Me.Refresh()
    End Sub

    Private Sub optSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSessions.CheckedChanged
        ' While m_bInitialized is false, changes to this option do not refill the list.
        If Not m_bInitialized Then Exit Sub

        If optSessions.Checked Then
            ' Visibility must be set before FillSessions, because FillSessions picks the folder
            ' from BackupView.Visible.
            Me.SessionView.Visible = True
            Me.BackupView.Visible = False

            '*** 12.21.2007 Additional button on that page
            If m_ButtonVal = SessionMgmtFunctions.MergeSession Then
                ChkIncludePPT.Visible = True
            End If

            '*** 12.21.2007
            BtnClearBkUpSession.Visible = False

            Me.FillSessions()

            ' When m_sCurSession matches the localized current-session text, the export, merge,
            ' part-list and XML modes get a red row with today's short date at index 0, tagged
            ' "Current Session" and selected.
            If m_sCurSession <> "" AndAlso m_sCurSession = DISPLAYTEXT.Item("CurSess") Then
                If m_ButtonVal = SessionMgmtFunctions.ExtractPList Or m_ButtonVal = SessionMgmtFunctions.ExportSession Or m_ButtonVal = SessionMgmtFunctions.MergeSession Or m_ButtonVal = SessionMgmtFunctions.ExtractXML Then
                    Dim TempLitem As New ListViewItem
                    TempLitem = SessionView.Items.Insert(0, DISPLAYTEXT.Item("ChgStepCurSess"), 10)
                    TempLitem.Tag = "Current Session"
                    TempLitem.SubItems.Add(Convert.ToString(Format(DateTime.Today, "short date")))
                    TempLitem.ForeColor = System.Drawing.Color.Red
                    TempLitem.Selected = True
                End If

            End If

        End If



    End Sub


    Private Sub LoadSession()
        '*** 8.29.2007 changed the value of  Shared m_bHold As Boolean from false to True. This help in avoiding pop of the form - for loading XML.
        '*** The function will be called after the directory where the file resides .tpz.
        Dim FileCount As Integer

        Dim SelctedLitm As Integer
        Dim i As Integer
        Dim RetStr As String
        Dim ExtDBSessName As String
        Dim m_sExtDBPath As String

        ' m_bHold stays True until the Finally block or the cancel path clears it.
        m_bHold = True

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' DoEvents lets the wait cursor paint before the modal dialog opens.
        System.Windows.Forms.Application.DoEvents()
        '************************************************************************
        '*** Set the Properties of the Open File Dialog to .tpz extension and 
        '*** the folder within M docs.
        With OpenFileDialog1
            .Title = DISPLAYTEXT.Item("LoadTPSess")
            .DefaultExt = ".tpz"
            .Filter = DISPLAYTEXT.Item("LoadTPSessTPSess") & " (*.tpz) |*.tpz"
            .FilterIndex = 0

            ' With no custom location the dialog starts in Documents; otherwise it starts in the
            ' Sessions folder under the custom root.
            If m_sCustomSaveLoc = "" Then
                .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Else
                .InitialDirectory = m_sMyDocs & "\Sessions"
            End If

            ' Cancel restores the state and leaves before the Try, so the Finally block does not
            ' run on this path.
            If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                m_bHold = False
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

        End With

        Try
        '*** Get the Number of Files Selected
        Dim strArr As String()
        strArr = OpenFileDialog1.FileNames
        '*** Copy selected file to local harddrive
        If UBound(strArr) = 0 Then             'Only one file was selected
            ExtDBSessName = OpenFileDialog1.FileName
            ' Keeps the text after the last backslash, e.g. "C:\in\a.tpz" becomes "a.tpz".
            ExtDBSessName = ExtDBSessName.Substring(ExtDBSessName.LastIndexOf("\") + 1)
            ' CopySession returns Nothing when the name was free and the file kept its own name,
            ' so RetStr falls back to that name; otherwise it holds the "Copy of" name.
            RetStr = CopySession(strArr(0), ExtDBSessName)
            If RetStr Is Nothing Then
                RetStr = ExtDBSessName
            End If
            '*** Just pick the file we selected
            m_sExtDBPath = OpenFileDialog1.FileName
        Else
            ' With several files each one is copied, but only the last one's result is kept in
            ' RetStr; its fallback is the full path, which the match below trims. m_sExtDBPath
            ' takes the file at index 1.
            For FileCount = 0 To UBound(strArr)          'not amount of files, but last item index
                ExtDBSessName = strArr(FileCount)
                ExtDBSessName = ExtDBSessName.Substring(ExtDBSessName.LastIndexOf("\") + 1)
                If FileCount = UBound(strArr) Then       'Last file selected, of many
                    RetStr = CopySession(strArr(FileCount), ExtDBSessName)
                    If RetStr Is Nothing Then
                        RetStr = strArr(FileCount)
                    End If
                Else
                    CopySession(strArr(FileCount), ExtDBSessName)
                End If
                If FileCount = 1 Then
                    m_sExtDBPath = strArr(FileCount)
                End If
            Next
        End If

        ' The list is refilled, and then the row whose text equals RetStr after its last backslash
        ' is selected. For example, RetStr "D:\in\b.tpz" matches row "b.tpz"; rows before the
        ' match are deselected and rows after it are left as they were.
        FillSessions()

        '*** Set the selection in the Session view to newly added session
        FileCount = 0
        ' The view follows optSessions while CopySession picked its folder from
        ' BackupView.Visible; the option handlers keep the two in step.
        Dim LoadView As ListView = CType(IIf(optSessions.Checked, Me.SessionView, Me.BackupView), ListView)
        For i = 0 To LoadView.Items.Count - 1
            If LoadView.Items.Item(i).Text = RetStr.Substring(RetStr.LastIndexOf("\") + 1) Then
                LoadView.Items(i).Selected = True
                SelctedLitm = i
                Exit For
            Else
                LoadView.Items(i).Selected = False
            End If
        Next i

        '************************************************************************
        Finally
        ' There is no Catch, so a failed copy still propagates, but the cursor is restored and
        ' m_bHold cleared first.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        System.Windows.Forms.Application.DoEvents()
        m_bHold = False
        End Try

    End Sub


    ''' <summary>
    ''' The destination is Sessions or Sessions\Backup, chosen by BackupView.Visible. A free name is
    ''' copied as-is and DestName is returned unassigned, as Nothing. On a clash the localized "copy
    ''' of" prefix is added again until the name is free: with a.tpz and "Copy of a.tpz" present,
    ''' the result is "Copy of Copy of a.tpz".
    ''' </summary>
    Private Function CopySession(ByVal SourcePath As String, ByVal SessionName As String) As String
        Dim DidErr As Boolean
        Dim FoundOne As Boolean
        Dim sDestPath As String
        Dim DestName As String

        DidErr = False
        FoundOne = False
        sDestPath = IIf(Me.BackupView.Visible, m_sMyDocs & "\Sessions\Backup", m_sMyDocs & "\Sessions")
        If File.Exists(sDestPath & "\" & SessionName) Then
            FoundOne = True
            Try
                DestName = DISPLAYTEXT.Item("CpySessCpyOf") & " " & SessionName
                While File.Exists(sDestPath & "\" & DestName)
                    DestName = DISPLAYTEXT.Item("CpySessCpyOf") & " " & DestName
                End While
              
                File.Copy(SourcePath, sDestPath & "\" & DestName, True)
            Catch ex As Exception
                DidErr = True
            End Try
            ' If the localized attempt threw, the same loop runs with the English "Copy of"
            ' prefix, and any exception here goes to the caller.
            If DidErr = True Then
                DestName = "Copy of " & SessionName
                While File.Exists(sDestPath & "\" & DestName)
                    DestName = "Copy of " & DestName
                End While
                File.Copy(SourcePath, sDestPath & "\" & DestName, True)
            End If
        Else
            File.Copy(SourcePath, sDestPath & "\" & SessionName, True)
        End If

        Return DestName
    End Function


    ''' <summary>
    ''' The view is chosen by optSessions but the folder by BackupView.Visible, so callers set
    ''' visibility first.
    ''' </summary>
    Private Sub FillSessions(Optional ByVal Refresh As Boolean = False)
        'FILLSESSION  fills the Session list with files from the MyDocs directory.

        '*** Chanign the grouping of the file le at the start 
        '*** so even the current sessions come in alpha order.
        Dim i As Integer
        Dim MyDir As String
        Dim Filename As String
        Dim Item As ListViewItem
        Dim TempLitem As ListViewItem
        Dim MyView As ListView

        If optSessions.Checked = True Then
            MyView = Me.SessionView
        Else
            MyView = Me.BackupView
        End If

        MyView.Items.Clear()

        ' The sorter is removed so that rows are not re-sorted as they are added.
        MyView.ListViewItemSorter = Nothing

        MyDir = IIf(Me.BackupView.Visible, m_sMyDocs & "\Sessions\Backup", m_sMyDocs & "\Sessions")

        '************************************************
        '*** Fill the listview with DateTime from files
        '************************************************
        Dim Files As String()
        Files = System.IO.Directory.GetFiles(MyDir)

        ' Retreive and process command line arguments.
        Dim strParams As String()
        strParams = Environment.GetCommandLineArgs

        'get current session if active and place at top of listbox
        If m_oData.HasSessionData AndAlso System.IO.File.Exists(USERAPPDATA & "\Current Session\TPSession.xml") Then
            Select Case m_ButtonVal
                Case SessionMgmtFunctions.ExportSession, SessionMgmtFunctions.MergeSession, SessionMgmtFunctions.ExtractPList, SessionMgmtFunctions.ExtractXML
                    TempLitem = SessionView.Items.Insert(0, DISPLAYTEXT.Item("CurSess"), 10)
                    TempLitem.Tag = "Current Session"
                    TempLitem.SubItems.Add(Convert.ToString(Format(DateTime.Today, "short date")))
                    TempLitem.ForeColor = System.Drawing.Color.Red
                    TempLitem.Selected = True
            End Select
        End If

        For i = 0 To Files.Length - 1
            Try
                ' The extension is taken from the last dot onward. A path with no dot makes
                ' LastIndexOf return -1, so Substring throws, and the empty Catch skips that file.
                If Files(i).Substring(Files(i).LastIndexOf(".")) = ".tpz" Then
                    '*** Load only if it is a TPZ file  
                    Item = MyView.Items.Add(System.IO.Path.GetFileName(Files(i)), 10)
                    ' Name mirrors the file name so the row can be found by key, and the second
                    ' column shows the file's creation time.
                    Item.Name = Item.Text
                    Item.SubItems.Add(Convert.ToString(System.IO.File.GetCreationTime(Files(i))))
                End If
            Catch
                '*** We may need to capture the Error and do something with it, but until we do
                '*** Just skip over it and move on.
            End Try
        Next i

        TempLitem = Nothing
    End Sub

    ''' <summary>
    ''' Clicking the same column twice toggles m_iSortOrder between 1 and 2, and a new column resets
    ''' it to 1; for example, clicking column 1, column 1 and then column 0 gives 1, 2, 1. Type 1
    ''' only installs the comparer. Type 2 also sets Sorting, with order 1 giving Descending and
    ''' order 2 Ascending, then calls Sort. Type 3 changes nothing.
    ''' </summary>
    Private Sub ListViewSort(ByRef CurView As ListView, ByVal Index As Integer, ByVal ColType As Integer)

        Dim TempItem As ListViewItem
        Dim TempInteger As Integer

        '************************************************
        '*** Track last column sorted & increment order
        '************************************************
        If m_iLastColClicked <> Index Then
            m_iLastColClicked = Index
            m_iSortOrder = 1
        Else
            If m_iSortOrder = 1 Then
                m_iSortOrder = 2
            Else
                m_iSortOrder = 1
            End If
        End If

        Select Case ColType
            Case 1          '*** Sort Type 1 for Numeric - Need to check
                CurView.ListViewItemSorter = New MyComparer(Index, m_iSortOrder, 1)
            Case 2          '*** Sort Type 2 is for Character - Working - Sorting is not okay
                CurView.ListViewItemSorter = New MyComparer(Index, m_iSortOrder, 2)

                Select Case m_iSortOrder
                    Case 1
                        CurView.Sorting = System.Windows.Forms.SortOrder.Descending
                    Case 2
                        CurView.Sorting = System.Windows.Forms.SortOrder.Ascending
                End Select

                CurView.Sort()

            Case 3
                '*** Sort type 3 is for Dates

        End Select

        '***** Current Session - Red to the top
        For i As Integer = 0 To CurView.Items.Count - 1
            ' Only a row showing the ChgStepCurSess text is moved, and only when it is not already
            ' first; TempInteger stays 0 when nothing needs moving.
            If CurView.Items(i).Text = DISPLAYTEXT.Item("ChgStepCurSess") Then
                If i <> 0 Then
                    TempItem = CurView.Items(i)
                    TempInteger = i
                    Exit For
                End If
            End If
        Next
        If TempInteger <> 0 Then
            ' The sorter is cleared before the move, so the inserted row stays at index 0.
            CurView.ListViewItemSorter = Nothing
            CurView.Items.Item(TempInteger).Remove()
            CurView.Items.Insert(0, TempItem)
        End If
        ' Items(0) must exist here; both column-click handlers call this only when their view has
        ' rows.
        CurView.Items(0).Selected = True
    End Sub

    Private Sub SessionView_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles SessionView.ColumnClick
        If SessionView.Items.Count > 0 Then
            Dim Coltype As Integer

            ' Column 0 sorts as type 1 and column 1 as type 2; any other column falls back to type
            ' 1.
            Select Case e.Column
                Case 0
                    Coltype = 1 'Text
                Case 1
                    Coltype = 2 'Date
                Case Else
                    Coltype = 1 'Text
            End Select
            ListViewSort(Me.SessionView, e.Column, Coltype)
        End If
    End Sub

    Private Sub optBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackup.Click
        ' The backup view is shown before FillSessions so the Backup folder is read. The clear
        ' button appears only on this page, and the include-PPT box is hidden in merge mode.
        If Me.optBackup.Checked Then
            Me.BackupView.Visible = True
            Me.SessionView.Visible = False

            '*** 12.21.2007
            BtnClearBkUpSession.Visible = True

            '*** 12.21.2007 Additional button on that page
            If m_ButtonVal = SessionMgmtFunctions.MergeSession Then
                ChkIncludePPT.Visible = False
            End If

            FillSessions()
        End If

    End Sub

    ''' <summary>Clears the backup sessions chosen in the backup list.</summary>
    Private Sub BtnClearBkUpSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClearBkUpSession.Click
        ' A click is ignored while LoadSession holds m_bHold.
        If m_bHold Then Exit Sub
        DeleteSession()
    End Sub

    Private Sub BackupView_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles BackupView.ColumnClick
        If BackupView.Items.Count > 0 Then
            Dim Coltype As Integer
            Select Case e.Column
                Case 0
                    Coltype = 1 'Text
                Case 1
                    Coltype = 2 'Date
                Case Else
                        Coltype = 1 'Text


            End Select
            ListViewSort(Me.BackupView, e.Column, Coltype)
        End If
    End Sub


    '*** This should be placed in TP Dev Main
    Public Sub SendIt()
        '*** Building the Email using Outlook
        'Create an instance of Microsoft Outlook
        Dim oApp As Microsoft.Office.Interop.Outlook.Application
        Dim i As Integer
        Dim FileName As String
        Dim oMsg As Microsoft.Office.Interop.Outlook.MailItem
        Dim ResolvedOK As Boolean
        Dim WorkDir As String

        ' Attachments come from whichever folder matches the selected option.
        If optSessions.Checked Then
            WorkDir = m_sMyDocs & "\Sessions\"
        Else
            WorkDir = m_sMyDocs & "\Sessions\Backup\"
        End If

        Try
            oApp = New Microsoft.Office.Interop.Outlook.Application
            'Create a new message
            oMsg = oApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)

            'Add the recipient.
            With oMsg
                ' Text with no semicolon is added as one recipient; otherwise each piece between
                ' semicolons is added separately.
                If InStr(Me.TxtEmail.Text, ";") = 0 Then ' If only one address
                    .Recipients.Add(Me.TxtEmail.Text)
                Else
                    Dim Addresses() As String
                    Addresses = Split(Me.TxtEmail.Text, ";")
                    For i = 0 To UBound(Addresses)
                        .Recipients.Add(Addresses(i))
                    Next
                End If
                ' The ResolveAll result later decides whether the message is sent or shown for
                ' correction.
                ResolvedOK = .Recipients.ResolveAll() ' Check that the recipients are valid
            End With

            'Specify the subject the text of the message.
            For i = 0 To Me.EmailSessionView.Items.Count - 1
                FileName = Me.EmailSessionView.Items(i).Text
                If System.IO.File.Exists(WorkDir & "\" & FileName) Then
                    'Specify the path to the file you want to attach in the mail.
                    oMsg.Attachments.Add(WorkDir & "\" & FileName)
                End If
            Next
            oMsg.Subject = DISPLAYTEXT.Item("SendItTurnSess")
            ' Resolved recipients lead to sending directly, or to showing the message for editing
            ' when ChkAdd is checked. Unresolved recipients bring an information box, then the
            ' message is shown and the method returns without the success box.
            If ResolvedOK Then
                If Me.ChkAdd.Checked = True Then
                    'Display the window for the message
                    oMsg.Display()
                Else
                    oMsg.Send()
                End If
            Else ' The recipients were unknown.
                TPMessageBox(DISPLAYTEXT.Item("SendItUnableResolve"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                oMsg.Display()
                oApp = Nothing
                oMsg = Nothing
                Exit Sub
            End If

            oApp = Nothing
            oMsg = Nothing
            TPMessageBox(DISPLAYTEXT.Item("SendItSucc"), DISPLAYTEXT.Item("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch e As Exception
            ' Error number 429 gets its own warning; any other error is logged with its number and
            ' description and is not shown to the user.
            If Err.Number = 429 Then
                TPMessageBox(DISPLAYTEXT.Item("SendItInstOutlk"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Err.Clear()
            Else
                LogNewEvent("SendIt " & Err.Number & " - " & Err.Description)
                Err.Clear()
            End If
        End Try

    End Sub

End Class
End Namespace
