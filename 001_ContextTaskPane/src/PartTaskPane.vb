' Shows the participant-list files (.tpl and .tpp) found in one folder in a listbox, lets the user
' import or choose one, and reports the choice to its host through events. SetPartPath reads the
' folder from a settings XML file, and a FileSystemWatcher refreshes the listbox when that folder
' changes. Most paths follow one pattern: clear m_bDone, Invoke FillParticipantLists on the
' listbox's thread, pump messages until m_bDone is True, cut m_sCurList down to its bare name,
' then Invoke SelectList to highlight it. m_sCurList holds the current choice and m_sLastList the
' one before it, and SetCurrentList copies the current choice into the label. The flags
' m_bSuppressEvent, m_bRaiseRenameEvent, m_bLock and m_bLock2 change how SelectList and the
' refresh handlers behave during these calls.
Imports System.Xml

Public Class PartTaskPane

    ''' <summary>
    ''' Created by EnableFileWatcher on its first call and then reused. DisableFileWatcher
    ''' dereferences it, so it expects EnableFileWatcher to have run at least once.
    ''' </summary>
    Private m_oFileWatcher As System.IO.FileSystemWatcher
    ''' <summary>
    ''' Folder that holds the list files. SetPartPath or ExternalFillLists replace this
    ''' Documents-based starting value, and every file path in the class is built by appending "\"
    ''' and a name to it.
    ''' </summary>
    Private m_sPartPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TurningPoint\Participants"
    ''' <summary>
    ''' True while the watcher raises events. The import and dispose paths read it to decide whether
    ''' the watcher has to be paused or stopped.
    ''' </summary>
    Private m_bEnabled As Boolean = False
    ''' <summary>
    ''' Either a full file path ending in .tpl or .tpp, or exactly the None or Auto text. Load
    ''' replaces this literal with localized text.
    ''' </summary>
    Private m_sCurList As String = "(None)"
    ''' <summary>
    ''' Choice used when the current list is missing from the refilled listbox (SelectList) and when
    ''' there is no previous choice (ExternalSetToPrevious).
    ''' </summary>
    Private m_sDefaultList As String = "(None)"
    ''' <summary>
    ''' Text of the two fixed entries that always head the listbox. Comparisons against the selected
    ''' item use these fields, so they must match the item text exactly.
    ''' </summary>
    Private m_sNoneString As String = "(None)"
    Private m_sAutoString As String = "(Auto)"

    ''' <summary>
    ''' Argument of ImportingEvent. Enable is False when an import begins and True once it has
    ''' finished, which lets a handler block its own UI while the dialog is open.
    ''' </summary>
    Public Class ImportEventArgs
        Public [Enable] As Boolean
    End Class

    Public Event ImportingEvent(ByVal e As ImportEventArgs)

    ''' <summary>
    ''' While True, SelectList's fallback to the default list raises no SelectedListChanged. Callers
    ''' set it around an Invoke of SelectList and then raise the event themselves.
    ''' </summary>
    Private m_bSuppressEvent As Boolean = False
    ''' <summary>
    ''' Reentry guard for the watcher handlers. A notification that arrives while a refresh is
    ''' running is dropped, not queued.
    ''' </summary>
    Private m_bLock As Boolean = False
    ''' <summary>
    ''' Handshake flag. FillParticipantLists and SelectList set it to True; callers clear it,
    ''' Invoke, then spin on DoEvents until it is set.
    ''' </summary>
    Private m_bDone As Boolean = False
    ''' <summary>
    ''' Keeps FillParticipantLists from running inside itself, which the DoEvents loops could
    ''' otherwise cause.
    ''' </summary>
    Private m_bLock2 As Boolean = False
    ''' <summary>
    ''' True only inside ExternalFillLists. It makes SelectList report a missing current list
    ''' through SelectedListRenamedOrErased instead of switching to the default.
    ''' </summary>
    Private m_bRaiseRenameEvent As Boolean = False

    ''' <summary>
    ''' Copies the chosen files into the save folder, then rebuilds the listbox and reselects the
    ''' current list. ImportingEvent brackets the whole operation, False first and True last, and
    ''' the closing event also fires after an error has been shown. The watcher is paused while
    ''' files are copied so the copies do not start a refresh of their own, and it is restarted only
    ''' if it was running before.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim FireImport As New ImportEventArgs
        FireImport.Enable = False
        RaiseEvent ImportingEvent(FireImport)
        ' A Boolean stored in an Integer becomes -1 for True and 0 for False. The If at the end
        ' treats any nonzero value as True, so the restore test still works.
        Dim wasenabled As Integer = m_bEnabled
        If m_bEnabled Then
            DisableFileWatcher()
        End If
        Dim importDialog As OpenFileDialog = New OpenFileDialog()
        importDialog.InitialDirectory = m_sPartPath
        importDialog.Title = "DraleZa - " & Language.DISPLAYTEXT.Item("TBar-ImpPlistDlgTitle")
        importDialog.DefaultExt = ".tpl"
        importDialog.Filter = Language.DISPLAYTEXT.Item("TBar-PListFilter") & " (*.tpl, *.tpp)|*.tpl;*.tpp"
        importDialog.RestoreDirectory = True
        importDialog.CheckFileExists = True
        importDialog.Multiselect = True
        Dim filename As String
        Try
            ' Any result other than Cancel goes ahead. CheckFileExists makes sure every returned
            ' name exists.
            If importDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                For Each filename In importDialog.FileNames
                    ' For example, "D:\x\Class A.tpl" becomes m_sPartPath & "\Class A.tpl".
                    Dim targetAddress As String = m_sPartPath & "\" & IO.Path.GetFileName(filename)
                    ' A new name is copied without asking. An existing one is overwritten only on
                    ' Yes, and a failed overwrite is reported for that file while the loop goes on
                    ' with the next one.
                    If IO.File.Exists(targetAddress) = False Then
                        IO.File.Copy(filename, targetAddress)
                    Else
                        If TPMessageBox(Language.DISPLAYTEXT.Item("TBar-MsgPListExists1") & ControlChars.CrLf & Language.DISPLAYTEXT.Item("TBar-MsgPListExists2"), "DraleZa", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            Try
                                IO.File.Copy(filename, targetAddress, True)
                            Catch ex As Exception
                                TPMessageBox(ex.Message, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            End Try
                        End If
                    End If
                Next
                ' The refill runs on the control's thread through Invoke. DoEvents keeps messages
                ' flowing until m_bDone shows that it has finished.
                m_bDone = False
                Dim fillDelegate As New FillLists(AddressOf FillParticipantLists)
                lstAllLists.Invoke(fillDelegate)
                Do Until m_bDone
                    Application.DoEvents()
                Loop
                ' Cuts m_sCurList down to the item text shown in the listbox: "C:\L\Class A.tpl"
                ' becomes "Class A". The None or Auto text passes through unchanged unless it
                ' contains a backslash or a dot.
                Dim justFile As String = m_sCurList
                If justFile.LastIndexOf("\") <> -1 Then
                    justFile = justFile.Substring(justFile.LastIndexOf("\") + 1)
                End If
                If justFile.LastIndexOf(".") <> -1 Then
                    justFile = justFile.Substring(0, justFile.LastIndexOf("."))
                End If
                Dim selectDelegate As New ListSelect(AddressOf SelectList)
                lstAllLists.Invoke(selectDelegate, New Object() {justFile})
            End If
        Catch ex As Exception
            ' Errors from the dialog, the refill or the selection all land here. The watcher
            ' restore and the closing ImportingEvent below still run afterwards.
            TPMessageBox(ex.Message, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
        importDialog = Nothing
        If wasenabled Then
            EnableFileWatcher()
        End If
        FireImport.Enable = True
        RaiseEvent ImportingEvent(FireImport)
    End Sub

    ''' <summary>
    ''' Set by Load and cleared by the first setDefaultList call, so only that first call refreshes
    ''' and reselects.
    ''' </summary>
    Private m_bJustLoaded As Boolean = False

    ''' <summary>
    ''' Switches to the Auto entry as if the user had chosen it. It saves the old choice in
    ''' m_sLastList, highlights Auto with SelectList's own event suppressed, updates the label, then
    ''' raises SelectedListChanged once.
    ''' </summary>
    Public Sub ExternalSelectAutoList()
        m_sLastList = m_sCurList
        m_sCurList = m_sAutoString
        Dim newFile As String = m_sCurList
        If newFile.LastIndexOf("\") <> -1 Then
            newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
        End If
        If newFile.LastIndexOf(".") <> -1 Then
            newFile = newFile.Substring(0, newFile.LastIndexOf("."))
        End If
        Dim selectDelegate As New ListSelect(AddressOf SelectList)
        m_bSuppressEvent = True
        lstAllLists.Invoke(selectDelegate, New Object() {newFile})
        m_bSuppressEvent = False
        SetCurrentList()
        Dim selfChangeList As New SelectedListChangedEventArgs
        selfChangeList.NewList = m_sCurList
        ' NewIndex is one-based. SelectedIndex 0 (None) gives 1, 1 (Auto) gives 2, and -1 (nothing
        ' selected) gives 0.
        selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
        RaiseEvent SelectedListChanged(selfChangeList)
    End Sub

    ''' <summary>
    ''' Applies the highlighted entry. None and Auto are taken as they are. Any other item is a bare
    ''' name that is looked up in the folder, trying .tpl first and .tpp only when no .tpl exists.
    ''' If neither file exists, or nothing is highlighted, m_sCurList stays as it is and the listbox
    ''' is reset to it. Every branch ends by raising SelectedListChanged, even when the choice did
    ''' not change.
    ''' </summary>
    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        ' SelectedItem is Nothing when no item is selected. VB string comparison treats Nothing as
        ' equal to "", so that case reaches the final Else.
        Dim setList As String = lstAllLists.SelectedItem
        If setList <> "" Then
            If setList = m_sNoneString Then
                m_sLastList = m_sCurList
                m_sCurList = m_sNoneString
                Dim newFile As String = m_sCurList
                If newFile.LastIndexOf("\") <> -1 Then
                    newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                End If
                If newFile.LastIndexOf(".") <> -1 Then
                    newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                End If
                Dim selectDelegate As New ListSelect(AddressOf SelectList)
                m_bSuppressEvent = True
                lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                m_bSuppressEvent = False
                SetCurrentList()
                Dim selfChangeList As New SelectedListChangedEventArgs
                selfChangeList.NewList = m_sCurList
                selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                RaiseEvent SelectedListChanged(selfChangeList)
            ElseIf setList = m_sAutoString Then
                m_sLastList = m_sCurList
                m_sCurList = m_sAutoString
                Dim newFile As String = m_sCurList
                If newFile.LastIndexOf("\") <> -1 Then
                    newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                End If
                If newFile.LastIndexOf(".") <> -1 Then
                    newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                End If
                Dim selectDelegate As New ListSelect(AddressOf SelectList)
                m_bSuppressEvent = True
                lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                m_bSuppressEvent = False
                SetCurrentList()
                Dim selfChangeList As New SelectedListChangedEventArgs
                selfChangeList.NewList = m_sCurList
                selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                RaiseEvent SelectedListChanged(selfChangeList)
            Else
                ' For example, item "Class A" becomes the folder & "\Class A". The code then
                ' checks for "Class A.tpl" and, failing that, "Class A.tpp".
                setList = m_sPartPath & "\" & setList
                If System.IO.File.Exists(setList & ".tpl") Then
                    m_sLastList = m_sCurList
                    m_sCurList = setList & ".tpl"
                    Dim newFile As String = m_sCurList
                    If newFile.LastIndexOf("\") <> -1 Then
                        newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                    End If
                    If newFile.LastIndexOf(".") <> -1 Then
                        newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                    End If
                    Dim selectDelegate As New ListSelect(AddressOf SelectList)
                    m_bSuppressEvent = True
                    lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                    m_bSuppressEvent = False
                    SetCurrentList()
                    Dim selfChangeList As New SelectedListChangedEventArgs
                    selfChangeList.NewList = m_sCurList
                    selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                    RaiseEvent SelectedListChanged(selfChangeList)
                ElseIf System.IO.File.Exists(setList & ".tpp") Then
                    m_sLastList = m_sCurList
                    m_sCurList = setList & ".tpp"
                    Dim newFile As String = m_sCurList
                    If newFile.LastIndexOf("\") <> -1 Then
                        newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                    End If
                    If newFile.LastIndexOf(".") <> -1 Then
                        newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                    End If
                    Dim selectDelegate As New ListSelect(AddressOf SelectList)
                    m_bSuppressEvent = True
                    lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                    m_bSuppressEvent = False
                    SetCurrentList()
                    Dim selfChangeList As New SelectedListChangedEventArgs
                    selfChangeList.NewList = m_sCurList
                    selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                    RaiseEvent SelectedListChanged(selfChangeList)
                Else
                    ' No matching file, for example because it was deleted since the last refresh,
                    ' so the current list is kept and reselected. If that list is gone too,
                    ' SelectList quietly switches to the default because m_bSuppressEvent is set,
                    ' and the event below then reports the default.
                    Dim newFile As String = m_sCurList
                    If newFile.LastIndexOf("\") <> -1 Then
                        newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                    End If
                    If newFile.LastIndexOf(".") <> -1 Then
                        newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                    End If
                    Dim selectDelegate As New ListSelect(AddressOf SelectList)
                    m_bSuppressEvent = True
                    lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                    m_bSuppressEvent = False
                    SetCurrentList()
                    Dim selfChangeList As New SelectedListChangedEventArgs
                    selfChangeList.NewList = m_sCurList
                    selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                    RaiseEvent SelectedListChanged(selfChangeList)
                End If
            End If

        Else
            ' Nothing highlighted: the listbox is reset to the current list, just as for a missing
            ' file.
            Dim newFile As String = m_sCurList
            If newFile.LastIndexOf("\") <> -1 Then
                newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
            End If
            If newFile.LastIndexOf(".") <> -1 Then
                newFile = newFile.Substring(0, newFile.LastIndexOf("."))
            End If
            Dim selectDelegate As New ListSelect(AddressOf SelectList)
            m_bSuppressEvent = True
            lstAllLists.Invoke(selectDelegate, New Object() {newFile})
            m_bSuppressEvent = False
            SetCurrentList()
            Dim selfChangeList As New SelectedListChangedEventArgs
            selfChangeList.NewList = m_sCurList
            selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
            RaiseEvent SelectedListChanged(selfChangeList)
        End If
    End Sub

    ''' <summary>
    ''' Creates the watcher on first use and points it at the current save folder. FileName covers
    ''' deletes and renames, and Size covers content changes. GetFullPath turns the folder's
    ''' backslashes into slashes under MONO_IOMAP=all, since Mono's watcher does not map them.
    ''' </summary>
    Public Sub EnableFileWatcher()
        ' Kept across enable and disable cycles. Only the first call creates it.
        If m_oFileWatcher Is Nothing Then
            m_oFileWatcher = New IO.FileSystemWatcher
        End If
        m_oFileWatcher.Path = IO.Path.GetFullPath(m_sPartPath)
        ' With "*.*" and these notify filters, adding, deleting or renaming any file or subfolder,
        ' or changing a file's size, starts a full refresh, not only changes to list files.
        m_oFileWatcher.Filter = "*.*"
        m_oFileWatcher.NotifyFilter = IO.NotifyFilters.FileName Or IO.NotifyFilters.DirectoryName Or IO.NotifyFilters.Size
        AddHandler m_oFileWatcher.Changed, AddressOf OnChanged
        AddHandler m_oFileWatcher.Deleted, AddressOf OnChanged
        AddHandler m_oFileWatcher.Renamed, AddressOf OnChangedR
        m_bEnabled = True
        m_oFileWatcher.EnableRaisingEvents = True
    End Sub

    ''' <summary>
    ''' Stops events but keeps the watcher and its handlers, so EnableFileWatcher can resume it
    ''' later.
    ''' </summary>
    Public Sub DisableFileWatcher()
        m_bEnabled = False
        m_oFileWatcher.EnableRaisingEvents = False
    End Sub

    ''' <summary>
    ''' Runs on a watcher thread for Changed and Deleted events. Any change rebuilds the whole list;
    ''' the changed file's name is not used. The refill and reselect both go through Invoke, so the
    ''' listbox is touched only on its own thread. SelectList is not suppressed here, so if the
    ''' current list's file is gone it switches to the default and raises SelectedListChanged. After
    ''' an error, the full exception text is shown and the lock is released so later events can
    ''' still refresh.
    ''' </summary>
    Private Sub OnChanged(ByVal source As Object, ByVal e As IO.FileSystemEventArgs)
        Try
            If m_bLock = False Then
                m_bLock = True
                m_bDone = False
                Dim fillDelegate As New FillLists(AddressOf FillParticipantLists)
                lstAllLists.Invoke(fillDelegate)
                Do Until m_bDone
                    Application.DoEvents()
                Loop
                Dim justFile As String = m_sCurList
                If justFile.LastIndexOf("\") <> -1 Then
                    justFile = justFile.Substring(justFile.LastIndexOf("\") + 1)
                End If
                If justFile.LastIndexOf(".") <> -1 Then
                    justFile = justFile.Substring(0, justFile.LastIndexOf("."))
                End If
                Dim selectDelegate As New ListSelect(AddressOf SelectList)
                lstAllLists.Invoke(selectDelegate, New Object() {justFile})
                m_bLock = False
            End If
        Catch ex As Exception
            TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            m_bLock = False
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as OnChanged, for Renamed events. Renaming the current list's file therefore
    ''' switches to the default list and raises SelectedListChanged.
    ''' </summary>
    Private Sub OnChangedR(ByVal source As Object, ByVal e As IO.RenamedEventArgs)
        Try
            If m_bLock = False Then
                m_bLock = True
                m_bDone = False
                Dim fillDelegate As New FillLists(AddressOf FillParticipantLists)
                lstAllLists.Invoke(fillDelegate)
                Do Until m_bDone
                    Application.DoEvents()
                Loop
                Dim justFile As String = m_sCurList
                If justFile.LastIndexOf("\") <> -1 Then
                    justFile = justFile.Substring(justFile.LastIndexOf("\") + 1)
                End If
                If justFile.LastIndexOf(".") <> -1 Then
                    justFile = justFile.Substring(0, justFile.LastIndexOf("."))
                End If
                Dim selectDelegate As New ListSelect(AddressOf SelectList)
                lstAllLists.Invoke(selectDelegate, New Object() {justFile})
                m_bLock = False
            End If
        Catch ex As Exception
            TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            m_bLock = False
        End Try
    End Sub

    ''' <summary>
    ''' Parameterless delegate type that lets FillParticipantLists be passed to Control.Invoke.
    ''' </summary>
    Private Delegate Sub FillLists()

    ''' <summary>
    ''' Rebuilds the list from the save folder. The extension test ignores case. Four characters are
    ''' cut off each name, which is the length of ".tpl" or ".tpp". A file whose name matches the
    ''' None or Auto text is skipped, so those entries appear only once. A folder that cannot be
    ''' read leaves the list as it was.
    ''' </summary>
    Private Sub FillParticipantLists()
        Try
            If m_bLock2 = False Then
                Dim ReadFiles As ArrayList
                m_bLock2 = True
                ReadFiles = New ArrayList
                Dim PFiles As String() = IO.Directory.GetFiles(m_sPartPath)
                lstAllLists.Items.Clear()
                Dim i As Integer
                For i = 0 To PFiles.Length - 1
                    ' A path without a dot is skipped. For "C:\L\a.TPL" the substring from the
                    ' last dot is ".TPL", which lowercases to a match.
                    If PFiles(i).LastIndexOf(".") <> -1 Then
                        If PFiles(i).Substring(PFiles(i).LastIndexOf(".")).ToLower = ".tpp" _
                                OrElse PFiles(i).Substring(PFiles(i).LastIndexOf(".")).ToLower = ".tpl" Then
                            ReadFiles.Add(IO.Path.GetFileName(PFiles(i)))
                        End If
                    End If
                Next i
                ' The sort keeps the extensions, so a name stored as both .tpl and .tpp shows up
                ' as two identical, adjacent items.
                ReadFiles.Sort()
                ' None always takes index 0 and Auto index 1, ahead of all files. The one-based
                ' NewIndex values raised elsewhere depend on this order.
                lstAllLists.Items.Add(m_sNoneString)
                lstAllLists.Items.Add(m_sAutoString)
                For i = 0 To ReadFiles.Count - 1
                    If Not ReadFiles.Item(i).substring(0, ReadFiles.Item(i).length - 4) = m_sNoneString AndAlso Not ReadFiles.Item(i).substring(0, ReadFiles.Item(i).length - 4) = m_sAutoString Then
                        lstAllLists.Items.Add(ReadFiles.Item(i).substring(0, ReadFiles.Item(i).length - 4))
                    End If
                Next i
                ReadFiles = Nothing
                ' m_bDone is set here and after an exception. It stays False if m_bLock2 was
                ' already set.
                m_bDone = True
                m_bLock2 = False
            End If
        Catch ex As Exception
            TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            m_bLock2 = False
            m_bDone = True
        End Try
    End Sub

    ''' <summary>
    ''' Delegate type that passes SelectList and its item text through Control.Invoke.
    ''' </summary>
    Private Delegate Sub ListSelect(ByVal curList As String)

    ''' <summary>
    ''' Highlights the item whose text equals curList. If no item matches, it either reports the
    ''' loss (inside ExternalFillLists) or switches to m_sDefaultList: it updates m_sCurList,
    ''' m_sLastList and the label and, unless suppressed, raises SelectedListChanged. m_bDone is set
    ''' at the end on every path, including after an error, which ends the wait in
    ''' ExternalFillLists.
    ''' </summary>
    Private Sub SelectList(ByVal curList As String)
        Try
            ' Assigning text that is not among the items leaves no selection, so SelectedItem
            ' reads back as Nothing. That is how a missing list is detected.
            lstAllLists.SelectedItem = curList
            If lstAllLists.SelectedItem Is Nothing Then
                If m_bRaiseRenameEvent Then
                    Dim renamed As New SelectedListRenamedOrErasedEventArgs
                    renamed.Code = 1
                    RaiseEvent SelectedListRenamedOrErased(renamed)
                Else
                    ' If the default text is not an item either, nothing stays selected and the
                    ' NewIndex raised below is 0.
                    curList = m_sDefaultList
                    lstAllLists.SelectedItem = curList
                    m_sLastList = m_sCurList
                    m_sCurList = m_sDefaultList
                    SetCurrentList()
                    If Not m_bSuppressEvent Then
                        Dim selfChangeList As New SelectedListChangedEventArgs
                        selfChangeList.NewList = m_sCurList
                        selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                        RaiseEvent SelectedListChanged(selfChangeList)
                    End If
                End If
            End If
        Catch ex As Exception
            TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
        m_bDone = True
    End Sub

    ''' <summary>
    ''' Stops the watcher if it is running, then drops the reference. The second branch drops it
    ''' without stopping it when events are already off.
    ''' </summary>
    Private Sub PartTaskPane_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If m_bEnabled And Not m_oFileWatcher Is Nothing Then
            DisableFileWatcher()
            m_oFileWatcher = Nothing
        ElseIf Not m_oFileWatcher Is Nothing Then
            m_oFileWatcher = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads the save folder and the localized None and Auto texts, then starts on the Auto entry.
    ''' The default also starts as the Auto text. FillParticipantLists is called directly here,
    ''' without Invoke, because Load runs on the control's own thread.
    ''' </summary>
    Private Sub PartTaskPane_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        SetPartPath()
        Language.InitLanguage()
        ' m_sCurList and m_sDefaultList both start as the Auto text. setDefaultList may replace
        ' the default later.
        m_sCurList = Language.DISPLAYTEXT.Item("AutoList")
        m_sDefaultList = Language.DISPLAYTEXT.Item("AutoList")
        m_sNoneString = Language.DISPLAYTEXT.Item("AnonList")
        m_sAutoString = Language.DISPLAYTEXT.Item("AutoList")

        ' Lets the host's first setDefaultList call replace this starting selection.
        m_bJustLoaded = True
        m_sCurList = m_sDefaultList
        FillParticipantLists()
        Dim ListToBeSelected As String = m_sCurList
        If ListToBeSelected.LastIndexOf("\") <> -1 Then
            ListToBeSelected = ListToBeSelected.Substring(ListToBeSelected.LastIndexOf("\") + 1)
        End If
        If ListToBeSelected.LastIndexOf(".") <> -1 Then
            ListToBeSelected = ListToBeSelected.Substring(0, ListToBeSelected.LastIndexOf("."))
        End If
        lstAllLists.SelectedItem = ListToBeSelected
        ' The refill always adds an item with m_sAutoString's text, which Load took from the same
        ' key, so this fallback runs only if that item is missing.
        If lstAllLists.SelectedItem Is Nothing Then
            ListToBeSelected = m_sDefaultList
            lstAllLists.SelectedItem = ListToBeSelected
            m_sCurList = m_sDefaultList
            SetCurrentList()
            Dim selfChangeList As New SelectedListChangedEventArgs
            selfChangeList.NewList = m_sCurList
            selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
            RaiseEvent SelectedListChanged(selfChangeList)
        End If
        ' Runs on both branches so the label always reflects m_sCurList after Load.
        SetCurrentList()
    End Sub

    ''' <summary>
    ''' Replaces the shared display-text table and relabels the controls. The None and Auto texts
    ''' come from the keys "TBar-Anon" and "Auto" here, not "AnonList" and "AutoList" as in Load.
    ''' Items already in the listbox keep their old text until the next FillParticipantLists.
    ''' </summary>
    Public Sub setDisplayText(ByRef DT As Hashtable)
        Language.DISPLAYTEXT = DT
        m_sNoneString = Language.DISPLAYTEXT.Item("TBar-Anon")
        m_sAutoString = Language.DISPLAYTEXT.Item("Auto")

        lblCListDesc.Text = Language.DISPLAYTEXT.Item("PTP - Current List")
        lblAvailDesc.Text = Language.DISPLAYTEXT.Item("PTP - Available Lists")
        btnImport.Text = Language.DISPLAYTEXT.Item("PTP - Import a List")
        btnSet.Text = Language.DISPLAYTEXT.Item("PTP - Use Current")
    End Sub

    ''' <summary>
    ''' Stores the fallback list. Only the first call after Load also makes it current: it refills,
    ''' selects it and updates the label. This method raises no event itself, but SelectList does if
    ''' it has to fall back.
    ''' </summary>
    Public Sub setDefaultList(ByVal DefList As String)
        m_sDefaultList = DefList
        If m_bJustLoaded = True Then
            m_bJustLoaded = False
            m_sCurList = m_sDefaultList
            m_bDone = False
            Dim fillDelegate As New FillLists(AddressOf FillParticipantLists)
            lstAllLists.Invoke(fillDelegate)
            Do Until m_bDone
                Application.DoEvents()
            Loop
            Dim justFile As String = m_sCurList
            If justFile.LastIndexOf("\") <> -1 Then
                justFile = justFile.Substring(justFile.LastIndexOf("\") + 1)
            End If
            If justFile.LastIndexOf(".") <> -1 Then
                justFile = justFile.Substring(0, justFile.LastIndexOf("."))
            End If
            Dim selectDelegate As New ListSelect(AddressOf SelectList)
            lstAllLists.Invoke(selectDelegate, New Object() {justFile})
            SetCurrentList()
        End If
    End Sub

    ''' <summary>
    ''' NewList is m_sCurList: a full path for a file list, otherwise the None or Auto text.
    ''' NewIndex is the selected index plus one.
    ''' </summary>
    Public Class SelectedListChangedEventArgs
        Public NewList As String
        Public NewIndex As Integer
    End Class

    Public Event SelectedListChanged(ByVal e As SelectedListChangedEventArgs)

    ''' <summary>
    ''' Code is set to 1, the only value used. It signals that the current list was missing after
    ''' the refill in ExternalFillLists.
    ''' </summary>
    Public Class SelectedListRenamedOrErasedEventArgs
        Public Code As Integer
    End Class

    Public Event SelectedListRenamedOrErased(ByVal e As SelectedListRenamedOrErasedEventArgs)

    ''' <summary>
    ''' Lets the host point the pane at another folder and refresh it; a blank Path keeps the
    ''' current folder. Unlike the other paths, it also waits for SelectList, with
    ''' m_bRaiseRenameEvent set. A missing current list then raises SelectedListRenamedOrErased, and
    ''' m_sCurList, the label and m_sLastList stay unchanged.
    ''' </summary>
    Public Sub ExternalFillLists(ByVal Path As String)
        ' Trim means a path of spaces also keeps the old folder. The new folder is not checked
        ' here; if it is missing, FillParticipantLists shows the resulting error.
        If Trim(Path) <> "" Then
            m_sPartPath = Path
        End If
        m_bSuppressEvent = True
        m_bDone = False
        Dim fillDelegate As New FillLists(AddressOf FillParticipantLists)
        lstAllLists.Invoke(fillDelegate)
        Do Until m_bDone
            Application.DoEvents()
        Loop
        Dim justFile As String = m_sCurList
        If justFile.LastIndexOf("\") <> -1 Then
            justFile = justFile.Substring(justFile.LastIndexOf("\") + 1)
        End If
        If justFile.LastIndexOf(".") <> -1 Then
            justFile = justFile.Substring(0, justFile.LastIndexOf("."))
        End If
        ' Cleared again because the refill just set it. SelectList sets it once more at its end,
        ' which ends the second wait.
        m_bDone = False
        m_bRaiseRenameEvent = True
        Dim selectDelegate As New ListSelect(AddressOf SelectList)
        lstAllLists.Invoke(selectDelegate, New Object() {justFile})
        Do Until m_bDone
            Application.DoEvents()
        Loop
        m_bRaiseRenameEvent = False
        m_bSuppressEvent = False
    End Sub

    ''' <summary>
    ''' Chooses a list by bare name, full path, or None or Auto text. A bare name is looked up in
    ''' the folder, .tpl before .tpp. If neither file exists, the method returns at once, by which
    ''' time m_sLastList has already been set to the unchanged current list.
    ''' </summary>
    Public Sub ExternalSelectList(ByVal newFilePath As String, Optional ByVal throwEvent As Boolean = False)
        ' An empty argument skips straight to the refresh and reselects the current list, leaving
        ' m_sLastList untouched.
        If Not newFilePath = "" Then
            m_sLastList = m_sCurList
            If newFilePath.Contains("\") = False _
                    AndAlso newFilePath <> m_sNoneString _
                    AndAlso newFilePath <> m_sAutoString Then
                If System.IO.File.Exists(m_sPartPath + "\" + newFilePath + ".tpl") Then
                    m_sCurList = m_sPartPath + "\" + newFilePath + ".tpl"
                ElseIf System.IO.File.Exists(m_sPartPath + "\" + newFilePath + ".tpp") Then
                    m_sCurList = m_sPartPath + "\" + newFilePath + ".tpp"
                Else
                    Exit Sub
                End If
            Else
                ' Values with a backslash are stored as given, with no existence check.
                ' "C:\L\Class A.tpl" later selects the item "Class A".
                m_sCurList = newFilePath

            End If
        End If
        SetCurrentList()
        m_bDone = False
        Dim fillDelegate As New FillLists(AddressOf FillParticipantLists)
        lstAllLists.Invoke(fillDelegate)
        Do Until m_bDone
            Application.DoEvents()
        Loop
        Dim useFile As String = m_sCurList
        If useFile.LastIndexOf("\") <> -1 Then
            useFile = useFile.Substring(useFile.LastIndexOf("\") + 1)
        End If
        If useFile.LastIndexOf(".") <> -1 Then
            useFile = useFile.Substring(0, useFile.LastIndexOf("."))
        End If
        ' Suppressed so a missing list falls back to the default quietly. throwEvent lets the
        ' caller decide whether to announce the change.
        m_bSuppressEvent = True
        Dim selectDelegate As New ListSelect(AddressOf SelectList)
        lstAllLists.Invoke(selectDelegate, New Object() {useFile})
        m_bSuppressEvent = False
        If throwEvent Then
            Dim selfChangeList As New SelectedListChangedEventArgs
            selfChangeList.NewList = m_sCurList
            selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
            RaiseEvent SelectedListChanged(selfChangeList)
        End If
    End Sub

    ''' <summary>
    ''' Previous choice, saved before each change. It stays "" until the first change, and
    ''' ExternalSetToPrevious treats "" as a request for the default.
    ''' </summary>
    Dim m_sLastList As String = ""

    ''' <summary>
    ''' Makes m_sLastList current again. m_sLastList itself is not updated, so two calls in a row
    ''' return to the same list. SelectList is not suppressed here: a missing previous list switches
    ''' to the default and raises SelectedListChanged even when throwEvent is False, and with
    ''' throwEvent True a second event follows.
    ''' </summary>
    Public Sub ExternalSetToPrevious(Optional ByVal throwEvent As Boolean = False)
        m_sCurList = m_sLastList
        ' With no earlier change recorded, the default list is used.
        If m_sCurList = "" Then
            m_sCurList = m_sDefaultList
        End If
        SetCurrentList()
        m_bDone = False
        Dim fillDelegate As New FillLists(AddressOf FillParticipantLists)
        lstAllLists.Invoke(fillDelegate)
        Do Until m_bDone
            Application.DoEvents()
        Loop
        Dim useFile As String = m_sCurList
        If useFile.LastIndexOf("\") <> -1 Then
            useFile = useFile.Substring(useFile.LastIndexOf("\") + 1)
        End If
        If useFile.LastIndexOf(".") <> -1 Then
            useFile = useFile.Substring(0, useFile.LastIndexOf("."))
        End If
        Dim selectDelegate As New ListSelect(AddressOf SelectList)
        lstAllLists.Invoke(selectDelegate, New Object() {useFile})
        If throwEvent Then
            Dim selfChangeList As New SelectedListChangedEventArgs
            selfChangeList.NewList = m_sCurList
            selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
            RaiseEvent SelectedListChanged(selfChangeList)
        End If
    End Sub

    ''' <summary>
    ''' Shows the bare name of m_sCurList in the label, shortened to fit its width. It measures the
    ''' text with the control's Graphics and, while the text is too wide, drops one more character
    ''' and appends "...". For example, if "Class A Morning" is too wide and "Class A Mo..." fits,
    ''' the label shows "Class A Mo...".
    ''' </summary>
    Private Sub SetCurrentList()
        Dim Cutback As String = m_sCurList
        If Cutback.LastIndexOf("\") <> -1 Then
            Cutback = Cutback.Substring(Cutback.LastIndexOf("\") + 1)
        End If
        If Cutback.LastIndexOf(".") <> -1 Then
            Cutback = Cutback.Substring(0, Cutback.LastIndexOf("."))
        End If
        Dim g As Graphics = Me.CreateGraphics()
        Dim retLength As SizeF = g.MeasureString(Cutback, Me.lblCurPList.Font)
        ' Stays False when the full name fits, so the text is shown without an ellipsis.
        Dim hasEllipses As Boolean = False
        Dim baseLength As Integer = Cutback.Length
        While retLength.Width > Me.lblCurPList.Width
            hasEllipses = True
            baseLength = baseLength - 1
            retLength = g.MeasureString(Cutback.Substring(0, baseLength) + "...", Me.lblCurPList.Font)
        End While
        If hasEllipses Then
            Me.lblCurPList.Text = Cutback.Substring(0, baseLength) + "..."
        Else
            Me.lblCurPList.Text = Cutback
        End If
    End Sub

    ''' <summary>
    ''' The label's width can change with the pane, so the shortening is redone.
    ''' </summary>
    Private Sub PartTaskPane_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetCurrentList()
    End Sub

    ''' <summary>
    ''' A double-click applies the highlighted item in exactly the same way as btnSet_Click, raising
    ''' SelectedListChanged on every branch.
    ''' </summary>
    Private Sub lstAllLists_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAllLists.MouseDoubleClick
        Dim setList As String = lstAllLists.SelectedItem
        If setList <> "" Then
            If setList = m_sNoneString Then
                m_sLastList = m_sCurList
                m_sCurList = m_sNoneString
                Dim newFile As String = m_sCurList
                If newFile.LastIndexOf("\") <> -1 Then
                    newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                End If
                If newFile.LastIndexOf(".") <> -1 Then
                    newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                End If
                Dim selectDelegate As New ListSelect(AddressOf SelectList)
                m_bSuppressEvent = True
                lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                m_bSuppressEvent = False
                SetCurrentList()
                Dim selfChangeList As New SelectedListChangedEventArgs
                selfChangeList.NewList = m_sCurList
                selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                RaiseEvent SelectedListChanged(selfChangeList)
            ElseIf setList = m_sAutoString Then
                m_sLastList = m_sCurList
                m_sCurList = m_sAutoString
                Dim newFile As String = m_sCurList
                If newFile.LastIndexOf("\") <> -1 Then
                    newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                End If
                If newFile.LastIndexOf(".") <> -1 Then
                    newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                End If
                Dim selectDelegate As New ListSelect(AddressOf SelectList)
                m_bSuppressEvent = True
                lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                m_bSuppressEvent = False
                SetCurrentList()
                Dim selfChangeList As New SelectedListChangedEventArgs
                selfChangeList.NewList = m_sCurList
                selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                RaiseEvent SelectedListChanged(selfChangeList)
            Else
                ' Same lookup as the Set button: the .tpl file if it exists, otherwise the .tpp
                ' file.
                setList = m_sPartPath & "\" & setList
                If System.IO.File.Exists(setList & ".tpl") Then
                    m_sLastList = m_sCurList
                    m_sCurList = setList & ".tpl"
                    Dim newFile As String = m_sCurList
                    If newFile.LastIndexOf("\") <> -1 Then
                        newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                    End If
                    If newFile.LastIndexOf(".") <> -1 Then
                        newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                    End If
                    Dim selectDelegate As New ListSelect(AddressOf SelectList)
                    m_bSuppressEvent = True
                    lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                    m_bSuppressEvent = False
                    SetCurrentList()
                    Dim selfChangeList As New SelectedListChangedEventArgs
                    selfChangeList.NewList = m_sCurList
                    selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                    RaiseEvent SelectedListChanged(selfChangeList)
                ElseIf System.IO.File.Exists(setList & ".tpp") Then
                    m_sLastList = m_sCurList
                    m_sCurList = setList & ".tpp"
                    Dim newFile As String = m_sCurList
                    If newFile.LastIndexOf("\") <> -1 Then
                        newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                    End If
                    If newFile.LastIndexOf(".") <> -1 Then
                        newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                    End If
                    Dim selectDelegate As New ListSelect(AddressOf SelectList)
                    m_bSuppressEvent = True
                    lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                    m_bSuppressEvent = False
                    SetCurrentList()
                    Dim selfChangeList As New SelectedListChangedEventArgs
                    selfChangeList.NewList = m_sCurList
                    selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                    RaiseEvent SelectedListChanged(selfChangeList)
                Else
                    Dim newFile As String = m_sCurList
                    If newFile.LastIndexOf("\") <> -1 Then
                        newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
                    End If
                    If newFile.LastIndexOf(".") <> -1 Then
                        newFile = newFile.Substring(0, newFile.LastIndexOf("."))
                    End If
                    Dim selectDelegate As New ListSelect(AddressOf SelectList)
                    m_bSuppressEvent = True
                    lstAllLists.Invoke(selectDelegate, New Object() {newFile})
                    m_bSuppressEvent = False
                    SetCurrentList()
                    Dim selfChangeList As New SelectedListChangedEventArgs
                    selfChangeList.NewList = m_sCurList
                    selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
                    RaiseEvent SelectedListChanged(selfChangeList)
                End If
            End If

        Else
            Dim newFile As String = m_sCurList
            If newFile.LastIndexOf("\") <> -1 Then
                newFile = newFile.Substring(newFile.LastIndexOf("\") + 1)
            End If
            If newFile.LastIndexOf(".") <> -1 Then
                newFile = newFile.Substring(0, newFile.LastIndexOf("."))
            End If
            Dim selectDelegate As New ListSelect(AddressOf SelectList)
            m_bSuppressEvent = True
            lstAllLists.Invoke(selectDelegate, New Object() {newFile})
            m_bSuppressEvent = False
            SetCurrentList()
            Dim selfChangeList As New SelectedListChangedEventArgs
            selfChangeList.NewList = m_sCurList
            selfChangeList.NewIndex = lstAllLists.SelectedIndex + 1
            RaiseEvent SelectedListChanged(selfChangeList)
        End If
    End Sub

    ''' <summary>
    ''' The settings file under the user's application data takes precedence over the one under
    ''' common application data. If neither exists, or the file cannot be read, the Documents
    ''' fallback is used. tpsavepath is the root folder (as in 014's SetPath), and the participants
    ''' folder is TurningPoint\Participants under it. A tpsavepath that is empty, or whose
    ''' participants folder is missing, leaves m_sPartPath unchanged.
    ''' </summary>
    Public Sub SetPartPath()
        Dim settingsDoc As New XmlDocument
        ' With no resolver, Load does not fetch external resources such as a referenced DTD.
        settingsDoc.XmlResolver = Nothing
        Dim settingsFile As String = ""
        ' The per-user settings file is checked first. The common one is used only when the
        ' per-user file is absent.
        If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint\settings.xml") Then
            settingsFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint\settings.xml"
        ElseIf System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\TurningPoint\settings.xml") Then
            settingsFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\TurningPoint\settings.xml"
        End If
        Try
            If settingsFile <> "" AndAlso Not IsNothing(settingsFile) Then
                Dim settingsRoot As XmlElement
                settingsDoc.Load(settingsFile)
                settingsRoot = settingsDoc.SelectSingleNode("settings")
                ' A missing settings or tpsavepath element makes SelectSingleNode return Nothing.
                ' The dereference then throws into the Catch, which sets the Documents fallback.
                settingsFile = settingsRoot.SelectSingleNode("tpsavepath").InnerText
                If settingsFile <> "" AndAlso System.IO.Directory.Exists(settingsFile & "\TurningPoint\Participants") Then
                    m_sPartPath = settingsFile & "\TurningPoint\Participants"
                End If
            Else
                m_sPartPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TurningPoint\Participants"
            End If
        Catch ex As Exception
            m_sPartPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TurningPoint\Participants"
            Exit Sub
        End Try
        settingsDoc = Nothing
    End Sub

    ''' <summary>
    ''' Every message box in this pane goes through here so that Language.m_bRightToLeft is
    ''' honoured. The optional parameters default to the caption, buttons and icon most callers pass
    ''' anyway.
    ''' </summary>
    Public Function TPMessageBox(ByVal text As String, Optional ByVal caption As String = "DraleZa", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Information, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If Language.m_bRightToLeft Then
            'The following line is the right-to-left version (for languages such as Hebrew and Arabic)
            Return (MessageBox.Show(text, caption, buttons, icon, defaultButton, MessageBoxOptions.RtlReading, False))
        Else
            'The following line is the left-to-right version (for English and other languages)
            Return (MessageBox.Show(text, caption, buttons, icon, defaultButton))
        End If
    End Function
End Class
