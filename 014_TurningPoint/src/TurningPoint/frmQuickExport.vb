' Lets the user pick a saved or current TurningPoint session and export it to a gradebook text
' file in a chosen format. On load, the form fills the format list from built-in names and custom
' .tpx schemes, restores the last used format, settles on a sessions root folder and lists the
' sessions found there. Export writes the chosen format back into the presentation settings,
' builds a TPSession from either the unzipped .tpz or the current session XML, and hands it to
' SaveCSVFile. The toolbar can import more .tpz files into the sessions folder, after which the
' list is rebuilt and the imported file is selected.
Imports System.IO
Imports System.Xml
Imports TurningPoint.TPSessionLibrary
Imports System.Threading
Imports Chilkat

Namespace TurningPoint
Public Class frmQuickExport

    Private sessionName As String
    ''' <summary>
    ''' Remembers the column sorted last, so a repeat click on it toggles m_iSortOrder between 1 and
    ''' 2 while a click on a new column restarts at 1.
    ''' </summary>
    Private m_iLastColClicked As Integer
    Private m_iSortOrder As Integer
    ''' <summary>
    ''' Root folder whose Sessions subfolder is listed by FillSessions, read by ExportCSV and
    ''' written by CopySession. It is set in Load, before FillSessions runs.
    ''' </summary>
    Private m_sCustomSaveLoc As String = ""

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
        ' The right-to-left alignment is applied before SetFormText fills the captions with
        ' localized text.
        Language.RTLAlignForm(Me)

        SetFormText()

    End Sub

#Region "Form Events"
    Private Sub frmQuickExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Items are cleared first so that reloading the form does not duplicate entries.
        cboExportFormat.Items.Clear()

        cboExportFormat.Items.Add("A2Z")
        cboExportFormat.Items.Add("Blackboard")
        cboExportFormat.Items.Add("WebCT")
        cboExportFormat.Items.Add("Sakai")
        cboExportFormat.Items.Add("Moodle")
        cboExportFormat.Items.Add("Desire2Learn") 'part of d2l
        cboExportFormat.Items.Add("GradeSpeed")
        cboExportFormat.Items.Add("ProgressBook")

        If Directory.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.ExportSchemes)) Then
            ' Each custom scheme file adds an entry named after the file, with the folder and
            ' ".tpx" stripped, e.g. "...\Grades.tpx" becomes "Grades". That name is later saved as
            ' CSVCustomScheme when exporting.
            For Each tpxFile As String In Directory.GetFiles(m_oSettings.GetPath(Settings.TurningPointPaths.ExportSchemes))
                If tpxFile.EndsWith(".tpx") Then
                    cboExportFormat.Items.Add(tpxFile.Substring(tpxFile.LastIndexOf("\") + 1).Replace(".tpx", ""))
                End If
            Next
        End If

        ' Maps the saved format enum back to its combo text. Any other value falls to the saved
        ' custom scheme name, which is selected only if it matches an entry added above.
        Select Case m_oSettings.PresentationSettings.CSVFormat
            Case TPPresentationSettings.CSVSaveFormat.Blackboard

                cboExportFormat.SelectedItem = "Blackboard"

            Case TPPresentationSettings.CSVSaveFormat.WebCT

                cboExportFormat.SelectedItem = "WebCT"

            Case TPPresentationSettings.CSVSaveFormat.Sakai

                cboExportFormat.SelectedItem = "Sakai"

            Case TPPresentationSettings.CSVSaveFormat.Moodle

                cboExportFormat.SelectedItem = "Moodle"

            Case TPPresentationSettings.CSVSaveFormat.D2L

                cboExportFormat.SelectedItem = "Desire2Learn"

            Case TPPresentationSettings.CSVSaveFormat.GradeSpeed

                cboExportFormat.SelectedItem = "GradeSpeed"

            Case TPPresentationSettings.CSVSaveFormat.Progressbook

                cboExportFormat.SelectedItem = "ProgressBook"

            Case TPPresentationSettings.CSVSaveFormat.A2Z

                cboExportFormat.SelectedItem = "A2Z"

            Case Else

                cboExportFormat.SelectedItem = m_oSettings.PresentationSettings.CSVCustomScheme

        End Select

        ' Uses TPSavePath\TurningPoint when it already has a Sessions folder; otherwise it falls
        ' back to My Documents\TurningPoint, whose Sessions folder FillSessions creates if needed.
        m_sCustomSaveLoc = m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint"

        If Not Directory.Exists(m_sCustomSaveLoc & "\Sessions") Then
            m_sCustomSaveLoc = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\TurningPoint"
        End If

        FillSessions()

        ' Selecting the first row raises SelectedIndexChanged, which enables the export button.
        If SessionView.Items.Count > 0 Then
            SessionView.Items(0).Selected = True
        End If

    End Sub
#End Region

#Region "Form Methods"
    Private Sub SetFormText()

        lblFormat.Text = DISPLAYTEXT("CSV-labelFormat")
        Me.Text = DISPLAYTEXT("TBar-ExportCSV")
        btnCancel.Text = DISPLAYTEXT("btnCancel")
        btnSave.Text = DISPLAYTEXT("btnExport")
        lblSelectSession.Text = DISPLAYTEXT("SelectSess")

        ColumnHeader1.Text = DISPLAYTEXT("ColumnHeader1")
        ColumnHeader2.Text = DISPLAYTEXT("ColumnHeader2")

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' Stops the export when no format is selected, so ExportCSV always has a format to save.
        If cboExportFormat.SelectedItem = "" Then
            TPMessageBox(DISPLAYTEXT("CVSSelFormat"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return
        End If

        ExportCSV()

    End Sub

    Private Sub tbMenu_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMenu.ButtonClick

        Dim index As Integer = tbMenu.Buttons.IndexOf(e.Button)

        Select Case index
            Case 0

                ' Toolbar button 0 imports sessions after a 200 ms pause; other buttons do nothing
                ' here.
                Thread.Sleep(200)
                LoadSession()

        End Select

    End Sub

    Private Sub SessionView_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles SessionView.ColumnClick

        If SessionView.Items.Count > 0 Then
            Dim iColType As Integer

            ' Column 0 sorts as text and column 1 as a date; any other column falls back to text.
            Select Case e.Column
                Case 0
                    iColType = 1  'Name (text)
                Case 1
                    iColType = 2  'Date
                Case Else
                    iColType = 1 'Name
            End Select

            ListViewSort(SessionView, e.Column, iColType)
        End If
    End Sub

    Private Sub SessionView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionView.SelectedIndexChanged

        ' Export is enabled only while a session row is selected.
        If SessionView.SelectedItems.Count = 0 Then btnSave.Enabled = False Else btnSave.Enabled = True


    End Sub

    ''' <summary>
    ''' Asks for a target file, records the chosen format, loads the selected session and writes it
    ''' through SaveCSVFile. The form closes only when SaveCSVFile reports success.
    ''' </summary>
    Private Sub ExportCSV()

        Dim filename As String = Nothing
        Dim sfd As New SaveFileDialog
        sfd.Title = "TurningPoint - " & DISPLAYTEXT("CtlMod-SaveSessionTitle") '"Save TurningPoint Session"
        sfd.DefaultExt = ".tpz"
        sfd.OverwritePrompt = True
        sfd.ValidateNames = True
        sfd.CheckPathExists = True
        sfd.Filter = (DISPLAYTEXT("BtnSvEdSessFilter") & " (*.txt) |*.txt")
        sfd.FilterIndex = 0
        sfd.InitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Sessions)

        Dim result As DialogResult = sfd.ShowDialog()

        If result = DialogResult.OK Then

            filename = sfd.FileName

            Dim selection As String = cboExportFormat.SelectedItem

            ' Saving the format choice is separate, and any error in it is ignored, so the export
            ' below still runs. A name that is not built in is treated as a custom scheme and also
            ' written to the presentation settings XML.
            Try
                Select Case selection
                    Case "A2Z"
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.A2Z
                    Case "Blackboard"
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.Blackboard
                    Case "WebCT"
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.WebCT
                    Case "Sakai"
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.Sakai
                    Case "Moodle"
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.Moodle
                    Case "Desire2Learn"
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.D2L
                    Case "GradeSpeed"
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.GradeSpeed
                    Case "ProgressBook"
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.Progressbook
                    ' The "None" entry is compared with its localized text, so it maps to
                    ' CSVSaveFormat.None only in the language that produced it.
                    Case DISPLAYTEXT("None")
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.None
                    Case Else
                        m_oSettings.PresentationSettings.CSVFormat = TPPresentationSettings.CSVSaveFormat.Custom
                        m_oSettings.PresentationSettings.CSVCustomScheme = selection
                        m_oSettings.PresentationSettings.UpdatePresSettingXML("csvcustomscheme", selection)
                End Select
            Catch ex As Exception

            End Try

            Try
                Dim newSession As New TPSession
                Dim doc As New XmlDocument

                If SessionView.SelectedItems.Count > 0 Then

                    ' A stored session row is unzipped into its own new GUID-named temp folder.
                    ' The "current session" row is read instead from the live TPSession.xml.
                    If SessionView.SelectedItems(0).Text <> DISPLAYTEXT("CurSess") Then
                        doc = UnZipFile(m_sCustomSaveLoc & "\Sessions\" & SessionView.SelectedItems(0).Text, System.IO.Path.GetTempPath & "AlvaTra" & "\" & Guid.NewGuid.ToString)
                    Else
                        doc.Load(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\" & "TPSession.xml")
                    End If
                    newSession.Load(doc)
                    ' The selected row's index is passed along with the session. Any exception in
                    ' loading or saving shows the not-saved message.
                    If SaveCSVFile(filename, newSession, SessionView.SelectedItems(0).Index) = True Then
                        TPMessageBox(DISPLAYTEXT("ExportSuccess"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Me.Close()
                    End If
                End If
            Catch ex As Exception
                TPMessageBox(DISPLAYTEXT("CSVNotSaved"), DISPLAYTEXT("SaveCSVSession"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Extracts a .tpz archive into ExtractPath and returns its TPSession.xml as an XmlDocument, or
    ''' Nothing if any step throws. The extract folder is deleted after the XML is read, and deleted
    ''' again in Finally if a failure left it behind. Errors during that cleanup are swallowed.
    ''' </summary>
    Private Function UnZipFile(ByVal ZipPath As String, ByVal ExtractPath As String) As XmlDocument

        Dim zip As New Chilkat.Zip

        Try

            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")

            Call zip.OpenZip(ZipPath)

            zip.Unzip(ExtractPath)

            zip.CloseZip()

            Dim sDoc As New XmlDocument
            sDoc.Load(ExtractPath & "\TPSession.xml")

            System.IO.Directory.Delete(ExtractPath, True)

            Return sDoc

        Catch
            Return Nothing
        Finally
            zip.CloseZip()
            Try
                If Directory.Exists(ExtractPath) Then Directory.Delete(ExtractPath, True)
            Catch
            End Try
        End Try

    End Function
#End Region

#Region "Session Management"
    ''' <summary>
    ''' Rebuilds the session list: an optional "current session" row first, then one row per .tpz
    ''' file in the sessions folder with its creation date. The sorter is cleared first so rows stay
    ''' in insertion order.
    ''' </summary>
    Private Sub FillSessions(Optional ByVal Refresh As Boolean = False)

        With SessionView
            .Items.Clear()
            .ListViewItemSorter = Nothing

            Dim newListItem As ListViewItem

            Dim SessionDir As String = m_sCustomSaveLoc & "\Sessions"
            If Not Directory.Exists(SessionDir) Then
                Directory.CreateDirectory(SessionDir)
            End If
            Dim sessionFiles As String() = Directory.GetFiles(SessionDir)
            Dim cmdArgs As String() = Environment.GetCommandLineArgs

            ' The current session row appears only when session data exists and its XML file is
            ' present. It is red, dated today and tagged so it can be told apart from file rows.
            If m_oData.HasSessionData Then
                If File.Exists(USERAPPDATA & "\" & "Current Session\TPSession.xml") Then
                    newListItem = SessionView.Items.Insert(0, DISPLAYTEXT("CurSess"), 10)
                    newListItem.Tag = "Current Session"
                    newListItem.SubItems.Add(Now.ToShortDateString)
                    newListItem.ForeColor = Drawing.Color.Red
                    newListItem.Selected = True
                End If
            End If

            For count = 0 To sessionFiles.Length - 1
                Try
                    ' A file name with no dot makes Substring(-1) throw, and the empty Catch skips
                    ' that file rather than ending the loop.
                    If sessionFiles(count).Substring(sessionFiles(count).LastIndexOf(".")) = ".tpz" Then
                        newListItem = .Items.Add(Path.GetFileName(sessionFiles(count)), 10)
                        newListItem.Name = newListItem.Text
                        newListItem.SubItems.Add(File.GetCreationTime(sessionFiles(count)).ToShortDateString)
                    End If
                Catch : End Try
            Next

            newListItem = Nothing
            ' Export is enabled whenever there is at least one row, even if none is selected yet.
            If SessionView.Items.Count > 0 Then
                btnSave.Enabled = True
            Else
                btnSave.Enabled = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Imports one or more .tpz files into the sessions folder and selects the imported one.
    ''' m_bHold stays True and the wait cursor shows while the dialog and copy run. Both are reset
    ''' on cancel and in Finally.
    ''' </summary>
    Private Sub LoadSession()

        Dim result As New Windows.Forms.OpenFileDialog
        Dim I As Integer
        Dim CopiedSessionName As String
        Dim LastSelectedSession As Integer

        m_bHold = True
        Cursor = Cursors.WaitCursor
        Application.DoEvents()

        result.Title = DISPLAYTEXT("LoadTPSess")
        result.DefaultExt = ".tpz"
        result.Filter = DISPLAYTEXT("LoadTPSessTPSess") & " (*.tpz) |*.tpz"
        result.FilterIndex = 0
        If m_sCustomSaveLoc <> "" Then
            ' When m_sCustomSaveLoc is set, the dialog opens in m_sMyDocs\Sessions rather than the
            ' custom root.
            result.InitialDirectory = m_sMyDocs & "\Sessions"
        Else
            result.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If
        If result.ShowDialog = DialogResult.Cancel Then
            m_bHold = False
            Cursor = Cursors.Default
            Exit Sub
        End If

        Dim filename As String
        Dim CopyError As String
        Dim LastFile As String
        Dim SessionsToLoad As String() = result.FileNames
        Dim SourcePath As String

        Try

        ' Despite its name, CopyError holds the name to select afterwards. It is the renamed copy
        ' returned by CopySession, or the original name when no rename was needed. With several
        ' files, only the last one's result is kept.
        If UBound(SessionsToLoad) = 0 Then
            filename = result.FileName
            filename = filename.Substring(filename.LastIndexOf("\") + 1)
            CopyError = CopySession(SessionsToLoad(0), filename)
            If CopyError Is Nothing Then CopyError = filename
            SourcePath = result.FileName
        Else
            For I = 0 To UBound(SessionsToLoad)
                filename = SessionsToLoad(I)
                filename = filename.Substring(filename.LastIndexOf("\") + 1)
                If I = UBound(SessionsToLoad) Then
                    CopyError = CopySession(SessionsToLoad(I), filename)
                    If CopyError Is Nothing Then CopyError = SessionsToLoad(I)
                Else
                    CopySession(SessionsToLoad(I), filename)
                End If
                If I = 1 Then
                    SourcePath = SessionsToLoad(I)
                End If
            Next
        End If

        FillSessions()
        For I = 0 To SessionView.Items.Count - 1
            ' Compares only the file-name part, e.g. "...\Quiz.tpz" matches the row "Quiz.tpz".
            ' Rows before the match are deselected and the loop stops at the first hit.
            If SessionView.Items(I).Text = CopyError.Substring(CopyError.LastIndexOf("\") + 1) Then
                SessionView.Items(I).Selected = True
                LastSelectedSession = I
                Exit For
            Else
                SessionView.Items(I).Selected = False
            End If
        Next
        Catch ex As Exception
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Finally
            Cursor = Cursors.Default
            Application.DoEvents()

            m_bHold = False
        End Try

    End Sub

    ''' <summary>
    ''' Copies a session into the sessions folder without overwriting an existing one. If the name
    ''' is taken, the localized "copy of" prefix is added again and again until it is free, e.g.
    ''' "Quiz.tpz" becomes "&lt;prefix&gt; Quiz.tpz", then "&lt;prefix&gt; &lt;prefix&gt; Quiz.tpz".
    ''' Returns that new name, or Nothing when the file was copied under its own name.
    ''' </summary>
    Private Function CopySession(ByVal SourcePath As String, ByVal SessionFileName As String) As String
        Dim MatchFound As Boolean
        Dim SessionDir As String = m_sCustomSaveLoc & "\Sessions"
        Dim CopyName As String
        If File.Exists(SessionDir & "\" & SessionFileName) Then
            MatchFound = True
            CopyName = DISPLAYTEXT("CpySessCpyOf") & " " & SessionFileName
            Do While File.Exists(SessionDir & "\" & CopyName)
                CopyName = DISPLAYTEXT("CpySessCpyOf") & " " & CopyName
            Loop
            File.Copy(SourcePath, SessionDir & "\" & CopyName, True)
        Else
            File.Copy(SourcePath, SessionDir & "\" & SessionFileName, True)
        End If
        Return CopyName
    End Function
#End Region

#Region "Private functions"
    ''' <summary>
    ''' Sorts the list by a column through MyComparer, using the toggled sort order, then moves the
    ''' current-session row back to the top and selects row 0. Callers run it only when the list has
    ''' rows.
    ''' </summary>
    Private Sub ListViewSort(ByRef CurView As ListView, ByVal Index As Integer, ByVal ColType As Integer)


        If m_iLastColClicked <> Index Then
            m_iLastColClicked = Index
            m_iSortOrder = 1
        ElseIf m_iSortOrder = 1 Then
            m_iSortOrder = 2
        Else
            m_iSortOrder = 1
        End If

        Select Case ColType
            Case 1  'Name
                CurView.ListViewItemSorter = New MyComparer(Index, m_iSortOrder, 1)
            ' For dates, order 1 sets Descending and order 2 Ascending before an explicit Sort.
            Case 2  'Date
                CurView.ListViewItemSorter = New MyComparer(Index, m_iSortOrder, 2)
                Select Case m_iSortOrder
                    Case 1
                        CurView.Sorting = SortOrder.Descending
                    Case 2
                        CurView.Sorting = SortOrder.Ascending
                End Select
                CurView.Sort()

            Case 3  'Size
        End Select

        'Find current session and make sure it stays at the top
        Dim count As Integer
        Dim currentIndex As Integer
        Dim currentSession As ListViewItem
        ' Looks for the current-session row anywhere below the top. If it is already first or not
        ' found, currentIndex stays 0 and nothing is moved.
        For count = 0 To CurView.Items.Count - 1
            If CurView.Items(count).Text = DISPLAYTEXT("ChgStepCurSess") Then
                If Not count = 0 Then
                    currentSession = CurView.Items(count)
                    currentIndex = count
                    Exit For
                End If
            End If
        Next
        If Not currentIndex = 0 Then
            ' The sorter is removed before reinserting, so the row stays at index 0 instead of
            ' being placed again by the comparer.
            CurView.ListViewItemSorter = Nothing
            CurView.Items(currentIndex).Remove()
            CurView.Items.Insert(0, currentSession)
        End If

        CurView.Items(0).Selected = True

    End Sub
#End Region

End Class
End Namespace
