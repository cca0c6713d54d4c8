' Handles the participant-list grid dialog's translated captions, mouse-driven selection, column
' sorting with row renumbering, Device ID editing under Arabic, validation of Device ID, voting
' weight and initial points, and saving on Done or on close. Fields carry state between handlers:
' m_iRow and m_iCol are set on each mouse-down and read by SortColumn. m_ChangesSaved is cleared
' on every cell change and set only after a successful ConvertToXml, and Closing reads it to
' decide whether to prompt. cEnglishKey is consumed when a Device ID edit begins and reset after
' each value change. CheckDupIDs colours cells with the styles that SetGroupStyles prepares.
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridViewTriState
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports System.IO

Partial Public Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every caption and tooltip from Language.DISPLAYTEXT by key. The Copy, Cut, Paste,
    ''' ClearContents and SelectAll keys are shared by the column, row, cell and Edit menus, so one
    ''' translation updates all of them.
    ''' </summary>
    Private Sub SetFormText()
        lblWait.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Loading"))

        'Grid-Col Pop-up
        mnuDelRow.Text = CStr(Language.DISPLAYTEXT("InfoDlg-RemovePart"))
        ' The same last-row tooltip key is given to RowMnuAdd further down, so both
        ' add-participant commands show the same hint.
        mnuAddRow.ToolTipText = Language.DISPLAYTEXT("InfoDlg-TTipLastRow")
        mnuFind.Text = CStr(Language.DISPLAYTEXT("InfoDlg-btnFind"))

        'Grid-Column Pop-up
        'ColMnuSort (Sort)
        ColMnuSort.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Sort"))
        'ColMnuClear (Clear all cells in column)
        ColMnuClear.Text = CStr(Language.DISPLAYTEXT("InfoDlg-ClearContents"))
        'ColMnuCopy   (Copy)
        ColMnuCopy.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Copy"))
        'ColMnuCut    (Cut)
        ColMnuCut.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Cut"))
        'ColMnuPaste  (Paste)
        ColMnuPaste.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Paste"))
        'ColMnuFreeze (Freeze Column)
        ColMnuFreeze.Text = CStr(Language.DISPLAYTEXT("InfoDlg-FreezeCol"))
        'ColMnuAddField (Add Field)
        ColMnuAddField.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddField"))
        'ColMnuAddGroup (Add Group)
        ColMnuAddGroup.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddGrp"))
        'ColMnuAddCol (Add Column)
        ColMnuAddCol.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddFieldOrGrp"))
        'ColMnuRemoveCol (Remove Column)
        ColMnuRemoveCol.Text = CStr(Language.DISPLAYTEXT("InfoDlg-RemoveField"))
        'ColMnuRenameCol (Rename Column)
        ColMnuRenameCol.Text = CStr(Language.DISPLAYTEXT("InfoDlg-RenameField"))
        'ColMnuAll    (Select all)
        ColMnuAll.Text = CStr(Language.DISPLAYTEXT("InfoDlg-SelectAll"))

        'Grid-Row Pop-up
        'RowMnuPaste (Paste - row header)
        RowMnuPaste.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Paste"))
        ' The row pop-up reuses the add and remove participant keys of the grid pop-up, so both
        ' menus read alike.
        RowMnuAdd.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddPart"))
        RowMnuDelRow.Text = CStr(Language.DISPLAYTEXT("InfoDlg-RemovePart"))
        'RowMnuClear  (Clear all)
        RowMnuClear.Text = CStr(Language.DISPLAYTEXT("InfoDlg-ClearContents"))
        'RowMnuCut    (Cut - row header)
        RowMnuCut.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Cut"))
        'RowMnuCopy   (Copy - row header)
        RowMnuCopy.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Copy"))
        'RowMnuAll    (Select all)
        RowMnuAll.Text = CStr(Language.DISPLAYTEXT("InfoDlg-SelectAll"))
        RowMnuAdd.ToolTipText = Language.DISPLAYTEXT("InfoDlg-TTipLastRow")

        'Grid-Cell Pop-up
        'CellMnuCopy  (Copy - cell)
        CellMnuCopy.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Copy"))
        'CellMnuPaste (Paste - cell)
        CellMnuPaste.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Paste"))
        'CellMnuClear (Clear cell)
        CellMnuClear.Text = CStr(Language.DISPLAYTEXT("InfoDlg-ClearContents"))
        'CellMnuCut   (Cut - cell)
        CellMnuCut.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Cut"))
        'CellMnuAll   (Select all)
        CellMnuAll.Text = CStr(Language.DISPLAYTEXT("InfoDlg-SelectAll"))

        ' Edit Checkbox
        chkMode.Text = CStr(Language.DISPLAYTEXT("InfoDlg-ChkMode"))

        ' Edit Column Add Options
        mnuAddFieldOrGrp.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddFieldOrGrp"))
        mnuRenameField.Text = CStr(Language.DISPLAYTEXT("InfoDlg-RenameField"))
        mnuRemoveField.Text = CStr(Language.DISPLAYTEXT("InfoDlg-RemoveField"))

        mnuAddRow.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddPart"))

        ' File Menu
        MnuFile.Text = CStr(Language.DISPLAYTEXT("InfoDlg-File"))
        mnuOpen.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Open"))
        mnuSave.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Save"))
        mnuSaveAs.Text = CStr(Language.DISPLAYTEXT("InfoDlg-SaveAs"))
        mnuReturn.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Exit"))

        ' Edit Menu
        MnuEdit.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Edit"))
        mnuCut.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Cut"))
        mnuCopy.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Copy"))
        mnuPaste.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Paste"))
        mnuClear.Text = CStr(Language.DISPLAYTEXT("InfoDlg-ClearContents"))
        mnuSelectAll.Text = CStr(Language.DISPLAYTEXT("InfoDlg-SelectAll"))
        mnuFreeze.Text = CStr(Language.DISPLAYTEXT("InfoDlg-FreezeCol"))

        ' Excel Import Menu
        MnuImport.Text = CStr(Language.DISPLAYTEXT("InfoDlg-Import"))
        mnuGetDelText.Text = CStr(Language.DISPLAYTEXT("InfoDlg-XlDel"))

        ' Bottom ToolTip Label
        lblTips.Text = CStr(Language.DISPLAYTEXT("InfoDlg-TTipOpenList"))

        ' Form Title Bar
        Me.Text = CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo"))

        ' Done/Cancel Buttons
        btnDone.Text = CStr(Language.DISPLAYTEXT("Done"))
        btnCancel.Text = CStr(Language.DISPLAYTEXT("Cancel"))

        ' Add Field/Rubric
        mnuAddField.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddField"))
        mnuAddGrp.Text = CStr(Language.DISPLAYTEXT("InfoDlg-AddGrp"))

        ' Print List
        mnuPrint.Text = CStr(Language.DISPLAYTEXT("PrintList"))
    End Sub


    ''' <summary>
    ''' Sorts the grid by the column in m_iCol, which the last CellMouseDown recorded. Sorting
    ''' counts as an edit, so _Edited is set first.
    ''' </summary>
    Private Sub SortColumn()
        _Edited = True

        ' Clicking Sort again on the column already sorted ascending flips it to descending, and a
        ' second flip goes back to ascending. Any other column always starts ascending.
        If PLGridView.Columns(m_iCol) Is PLGridView.SortedColumn Then
            If PLGridView.SortOrder = Windows.Forms.SortOrder.Ascending Then
                PLGridView.Sort(PLGridView.Columns(m_iCol), ComponentModel.ListSortDirection.Descending)
            Else
                PLGridView.Sort(PLGridView.Columns(m_iCol), ComponentModel.ListSortDirection.Ascending)
            End If
        Else
            PLGridView.Sort(PLGridView.Columns(m_iCol), ComponentModel.ListSortDirection.Ascending)
        End If
        ' Sorting moves rows, but the header numbers belong to row positions, so they must be
        ' rewritten or they would travel with their rows.
        UpdateRowNumbers()
    End Sub

    ' Need to know when the DeviceID Cell goes into Edit Mode
    Private Sub PLGridView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles PLGridView.CellBeginEdit
        ' Only with the Arabic language selection does a Device ID edit get ChrW(8206), the
        ' Unicode left-to-right mark, so the ID is laid out left to right inside right-to-left
        ' text.
        If DataMethods.m_eLangSelection = DataMethods.LangSelection.Arabic Then
            If e.ColumnIndex >= 0 Then
                If PLGridView.Columns(e.ColumnIndex).Name = "fld-Device ID" Then
                    ' An empty cell becomes the mark followed by cEnglishKey.
                    If PLGridView.CurrentCell.Value Is Nothing Then
                        PLGridView.CurrentCell.Value = ChrW(8206) & cEnglishKey
                    ElseIf PLGridView.CurrentCell.Value.ToString.Contains(ChrW(8206)) Then
                        PLGridView.CurrentCell.Value = PLGridView.CurrentCell.Value & cEnglishKey
                    Else
                        ' A value without the mark gets the mark in front and cEnglishKey appended;
                        ' the old text is kept.
                        PLGridView.CurrentCell.Value = ChrW(8206) & PLGridView.CurrentCell.Value.ToString & cEnglishKey
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub plGridView_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles PLGridView.CellMouseDown
        ' These indexes are kept so that SortColumn and the context-menu commands act on the cell,
        ' row or column last pressed. A header gives -1 on its axis.
        m_iRow = e.RowIndex
        m_iCol = e.ColumnIndex

        ' In edit mode a header click selects nothing: the selection mode is set to full-column
        ' and then back to cell, both context menus are disabled, and the handler stops.
        If chkMode.Checked Then
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then
                PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                ColumnMenu.Enabled = False
                RowMenu.Enabled = False
                Exit Sub
            End If
        End If

        ' Both menus are switched back on here, because an earlier header click in edit mode may
        ' have disabled them.
        ColumnMenu.Enabled = True
        RowMenu.Enabled = True

        ' Both indexes are -1 only for the top-left corner cell, which selects every cell.
        If e.ColumnIndex = -1 AndAlso e.RowIndex = -1 Then
            ' Upper left hand (blank header) cell clicked
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            PLGridView.SelectAll()
            Exit Sub
        End If

        Select Case e.Button
            ' A left click picks the selection mode from what was hit: a cell gives CellSelect, a
            ' column header FullColumnSelect, and a row header FullRowSelect.
            Case MouseButtons.Left
                If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 Then
                    ' Some sort of non-header cell clicked  
                    PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                Else
                    If e.ColumnIndex >= 0 Then
                        ' Column header clicked
                        PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                    End If
                    If e.RowIndex >= 0 Then
                        'Row header clicked
                        PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    End If
                End If
                'to handle select all cells
                If e.ColumnIndex = -1 Then
                    ' A header stores 0 instead of -1 on its axis, so the right-click code can
                    ' index m_oldCol and m_oldRow as real columns and rows.
                    m_oldCol = 0
                Else
                    m_oldCol = e.ColumnIndex
                End If
                If e.RowIndex = -1 Then
                    m_oldRow = 0
                Else
                    m_oldRow = e.RowIndex
                End If

            ' A right click changes the selection mode only when it lands on a header or on a cell
            ' that is not yet selected.
            Case MouseButtons.Right

                If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then
                    ' Column header clicked
                    PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex = -1 Then
                    ' Row header clicked
                    PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                ElseIf Not PLGridView(e.ColumnIndex, e.RowIndex).Selected Then
                    PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                End If
                ' The mode here was either chosen just above or, for a right click on an
                ' already-selected cell, left over from earlier clicks. That is how a multi-cell,
                ' multi-row or multi-column selection survives to the context menu.
                Select Case PLGridView.SelectionMode
                    Case DataGridViewSelectionMode.CellSelect
                        ' Right-clicking an unselected cell drops the whole selection and selects
                        ' only that cell, so the pop-up acts on the cell under the pointer.
                        If Not PLGridView(e.ColumnIndex, e.RowIndex).Selected Then
                            ' clear all selection
                            While PLGridView.SelectedCells.Count <> 0
                                PLGridView.SelectedCells(0).Selected = False
                            End While
                            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                            PLGridView(e.ColumnIndex, e.RowIndex).Selected = True
                        End If
                    Case DataGridViewSelectionMode.FullRowSelect
                        If e.RowIndex > -1 Then
                            ' When one row or none is selected, the previously clicked row is
                            ' deselected, so the right-clicked row replaces it. With two or more
                            ' rows selected, those rows are kept and the clicked row is added.
                            If e.RowIndex <> m_oldRow AndAlso PLGridView.SelectedRows.Count < 2 Then
                                ' m_oldRow can point past the last row, for example after rows
                                ' were removed, so it is range-checked before use.
                                If m_oldRow <= PLGridView.Rows.Count - 1 Then
                                    PLGridView.Rows(m_oldRow).Selected = False
                                End If
                                If e.RowIndex = -1 Then
                                    m_oldRow = 0
                                Else
                                    m_oldRow = e.RowIndex
                                End If
                            End If
                            PLGridView.Rows(e.RowIndex).Selected = True
                        End If
                    Case DataGridViewSelectionMode.FullColumnSelect
                        Try
                            ' This keeps the same rule for columns: a single selected column is
                            ' replaced by the clicked one, and a multi-column selection is
                            ' extended.
                            If e.ColumnIndex <> m_oldCol AndAlso PLGridView.SelectedColumns.Count < 2 Then
                                PLGridView.Columns(m_oldCol).Selected = False
                                m_oldCol = e.ColumnIndex
                            End If
                            If e.ColumnIndex > -1 Then
                                PLGridView.Columns(e.ColumnIndex).Selected = True
                            End If
                        Catch
                            ' If the earlier column index no longer exists, for example after a
                            ' column was removed, the handler gives up deselecting it and simply
                            ' selects the clicked column.
                            m_oldCol = e.ColumnIndex
                            PLGridView.Columns(e.ColumnIndex).Selected = True
                        End Try


                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Prepares the four shared cell styles. All four use the same selection colours and differ
    ''' only in background: group columns, frozen columns, normal cells, and duplicate Device IDs.
    ''' </summary>
    Private Sub SetGroupStyles()
        With GroupStyle
            .BackColor = Color.FromArgb(51, 153, 255)
            .SelectionBackColor = Color.FromArgb(251, 230, 148)
            .SelectionForeColor = Color.Black
        End With
        With FrozenStyle
            .BackColor = Color.Aqua
            .SelectionBackColor = Color.FromArgb(251, 230, 148)
            .SelectionForeColor = Color.Black
        End With
        With NormalStyle
            .BackColor = Color.White
            .SelectionBackColor = Color.FromArgb(251, 230, 148)
            .SelectionForeColor = Color.Black
        End With
        With DuplicateStyle
            ' CheckDupIDs applies this yellow style to both cells of each duplicate pair and gives
            ' every other Device ID cell NormalStyle.
            .BackColor = Color.Yellow
            .SelectionBackColor = Color.FromArgb(251, 230, 148)
            .SelectionForeColor = Color.Black
        End With
    End Sub

    ''' <summary>
    ''' Saves and closes. With no list path the save is skipped and the form goes straight to Close,
    ''' where the unsaved-changes prompt appears.
    ''' </summary>
    Private Sub btnDone_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        If m_sListPath <> "" Then
            ' The extension test ignores case, so "list.TPL" is accepted as it stands, while
            ' "list" becomes "list.tpl" in the Else branch.
            If m_sListPath.Substring(m_sListPath.Length - 4, 4).ToLower = ".tpl" Then
                ' The three checks run in order with Save = True, and each returns True when it
                ' finds a problem. The first failure leaves m_ChangesSaved False and exits, so the
                ' dialog stays open for correction.
                If Not CheckDupIDs(True) Then
                    If Not CheckValidVoteWeight(True) Then
                        If Not CheckValidPoints(True) Then
                            ' Writes the grid to the list file. Setting m_ChangesSaved afterwards
                            ' stops Closing from asking again.
                            DataMethods.ConvertToXml(Me.PLGridView, m_sListPath)
                            m_ChangesSaved = True
                        Else
                            m_ChangesSaved = False
                            Exit Sub
                        End If
                    Else
                        m_ChangesSaved = False
                        Exit Sub
                    End If
                Else
                    m_ChangesSaved = False
                    Exit Sub
                End If
            Else
                ' The added extension stays in m_sListPath even if a check below fails, so the
                ' next attempt takes the ".tpl" branch.
                m_sListPath = m_sListPath & ".tpl"
                If Not CheckDupIDs(True) Then
                    If Not CheckValidVoteWeight(True) Then
                        If Not CheckValidPoints(True) Then
                            DataMethods.ConvertToXml(Me.PLGridView, m_sListPath)
                            m_ChangesSaved = True
                        Else
                            m_ChangesSaved = False
                            Exit Sub
                        End If
                    Else
                        m_ChangesSaved = False
                        Exit Sub
                    End If
                Else
                    m_ChangesSaved = False
                    Exit Sub
                End If

            End If
        End If

        ' m_oHeadersHash is cleared before closing; Close then raises the Closing handler below.
        m_oHeadersHash.Clear()

        Me.Close()
    End Sub


    ''' <summary>
    ''' Writes 1-based position numbers into the row headers. For example, three rows get "1", "2"
    ''' and "3" from top to bottom.
    ''' </summary>
    Private Sub UpdateRowNumbers()
        ' update the row header numbers
        Dim i As Integer

        For i = 0 To PLGridView.Rows.Count - 1
            PLGridView.Rows(i).HeaderCell.Value = (CStr(i + 1))
        Next i
        ' The header column is then resized to the widest number, so moving from 9 to 10 rows
        ' still shows two digits.
        PLGridView.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)
    End Sub

    ''' <summary>
    ''' Any committed change marks the list as edited and unsaved. Note that the cleanup below reads
    ''' CurrentCell, not the cell given by e.
    ''' </summary>
    Private Sub PLGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PLGridView.CellValueChanged

        _Edited = True
        m_ChangesSaved = False

        If e.ColumnIndex >= 0 Then
            If PLGridView.CurrentCell.Value IsNot Nothing Then
                ' A cell left holding only the left-to-right mark from CellBeginEdit is treated as
                ' empty and cleared.
                If PLGridView.CurrentCell.Value.ToString = CStr(ChrW(8206)) Then
                    PLGridView.CurrentCell.Value = ""
                End If
            End If

            ' Only the column that changed is rechecked, with Save = False, so duplicates are
            ' coloured but no warning box appears while typing.
            Select Case PLGridView.Columns(e.ColumnIndex).Name
                Case "fld-Device ID"
                    CheckDupIDs(False)
                Case "fld-Voting Weight"
                    CheckValidVoteWeight(False)
                Case "fld-Initial Points"
                    CheckValidPoints(False)
            End Select

        End If
        ' cEnglishKey is reset after every change, so a later edit does not append a stale key.
        cEnglishKey = ChrW(0)
    End Sub

    ''' <summary>
    ''' Runs whenever the form closes, whether through btnDone, the title bar or other code. The
    ''' pending cell edit is committed first so it counts as a change.
    ''' </summary>
    Private Sub TPPartInfoDialog_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        'Remove focus from current cell so cell value is committed
        PLGridView.EndEdit()

        ' The prompt appears only when changes are unsaved; after a successful save in
        ' btnDone_Click the form closes silently.
        If Not m_ChangesSaved Then
            Dim res As DialogResult = DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-MsgSaveChanges")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Console.WriteLine(res)

            Select Case res
                ' Answering No discards the edits: _Edited is cleared and the close goes ahead.
                Case DialogResult.No
                    _Edited = False
                    Exit Sub
                Case DialogResult.Yes
                    If PLGridView.IsCurrentCellInEditMode Then
                        PLGridView.EndEdit()
                    End If

                    ' Without a list path there is nowhere to save, so the close is cancelled and
                    ' the dialog stays open.
                    If m_sListPath = "" Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' This is the same extension handling and check order as in btnDone_Click.
                    ' Each check shows its own message because Save is True.
                    If m_sListPath.Substring(m_sListPath.Length - 4, 4).ToLower = ".tpl" Then
                        If Not CheckDupIDs(True) Then
                            If Not CheckValidVoteWeight(True) Then
                                If Not CheckValidPoints(True) Then
                                    DataMethods.ConvertToXml(Me.PLGridView, m_sListPath)
                                    m_ChangesSaved = True
                                Else
                                    m_ChangesSaved = False
                                End If
                            Else
                                m_ChangesSaved = False
                            End If
                        Else
                            m_ChangesSaved = False
                        End If

                    Else
                        m_sListPath = m_sListPath & ".tpl"
                        If Not CheckDupIDs(True) Then
                            If Not CheckValidVoteWeight(True) Then
                                If Not CheckValidPoints(True) Then
                                    DataMethods.ConvertToXml(PLGridView, m_sListPath)
                                    m_ChangesSaved = True
                                Else
                                    m_ChangesSaved = False
                                End If
                            Else
                                m_ChangesSaved = False
                            End If
                        Else
                            m_ChangesSaved = False
                        End If

                    End If

                    ' On success the user is told the list was saved and the form closes; on any
                    ' failed check the close is cancelled.
                    If m_ChangesSaved Then
                        DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-Saved")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        e.Cancel = True
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns True when at least one pair of rows shares a normalised Device ID, and also sets
    ''' m_DupIDsFound. IDs are compared after trimming, removing inner spaces, upper-casing and
    ''' LTrimZeros.
    ''' </summary>
    Private Function CheckDupIDs(ByRef Save As Boolean) As Boolean
        ' Check for duplicate device ID numbers
        If Not PLGridView.Columns.Contains("fld-Device ID") Then
            ' A grid without a Device ID column counts as having no duplicates, so saving can go
            ' ahead.
            Return False
        End If
        Dim bDupF As Boolean
        Dim iCtr As Integer
        Dim sIDArray As String()
        Dim sCurID As String

        Try
            m_DupIDsFound = False
            ' The array runs parallel to the rows. Each slot holds the normalised ID of its row,
            ' or a marker, so later rows can be looked up against earlier ones.
            ReDim sIDArray(PLGridView.Rows.Count - 1)

            'Check each row's ID field for Dup values
            For iCtr = 0 To PLGridView.Rows.Count - 1

                'First remove leading and trailing spaces
                If Trim(CStr(PLGridView.Item("fld-Device ID", iCtr).Value)) <> "" Then
                    ' Trimming is written back into the cell, so saved IDs lose their outer
                    ' spaces. Inner spaces are only removed from the compared copy.
                    PLGridView.Item("fld-Device ID", iCtr).Value = Trim(CStr(PLGridView.Item("fld-Device ID", iCtr).Value))
                End If

                sCurID = CStr(PLGridView.Item("fld-Device ID", iCtr).Value)

                ' remove all spaces from string before checking for duplicate values
                If Not sCurID Is Nothing Then
                    sCurID = sCurID.Replace(" ", "")
                End If

                If Not sCurID Is Nothing Then
                    'Take out leading zeros
                    sCurID = DataMethods.LTrimZeros(sCurID.ToUpper())

                    ' Real IDs are stored upper-case and blank markers are mixed-case, such as
                    ' "3Blank", so a marker never equals a real ID and blanks are never reported
                    ' as duplicates.
                    If Array.IndexOf(sIDArray, sCurID.ToUpper()) = -1 Then
                        'no duplicate found
                        PLGridView.Rows(iCtr).Cells("fld-Device ID").Style = Me.NormalStyle

                        If sCurID = vbNullString Or sCurID = "" Then
                            sIDArray(iCtr) = CStr(iCtr) + "Blank"
                        Else
                            sIDArray(iCtr) = sCurID.ToUpper
                        End If
                    Else
                        'Found a duplicate or found a blank
                        If sCurID = "" Or sCurID = vbNullString Then
                            'Blank ID
                            PLGridView.Rows(iCtr).Cells("fld-Device ID").Style = Me.NormalStyle
                            sIDArray(iCtr) = CStr(iCtr) + "Blank"
                        Else
                            'we have a dup
                            PLGridView.Rows(iCtr).Cells("fld-Device ID").Style = DuplicateStyle
                            ' Both cells turn yellow, the earlier match and the current row, which
                            ' the lookup finds by the first slot still holding the ID.
                            PLGridView.Rows(Array.IndexOf(sIDArray, sCurID.ToUpper)).Cells("fld-Device ID").Style = DuplicateStyle
                            ' The current slot gets a "Dup-first-current" marker, so the first row
                            ' stays the only match. Example: if rows 0, 1 and 2 all normalise to
                            ' "12", slot 0 keeps "12", slot 1 becomes "Dup-0-1" and slot 2 becomes
                            ' "Dup-0-2", and all three cells turn yellow.
                            sIDArray(iCtr) = "Dup-" & CStr(Array.IndexOf(sIDArray, sCurID.ToUpper)) & "-" & CStr(iCtr)

                            'dup found
                            bDupF = True
                            m_DupIDsFound = True
                        End If
                    End If
                Else
                    PLGridView.Rows(iCtr).Cells("fld-Device ID").Style = Me.NormalStyle
                End If
            Next iCtr

            ' Force the grid to update to show the styles
            PLGridView.Update()

            If Save Then    ' Duplicates warning message is only displayed when the list is Saved
                If bDupF = True Then
                    DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-DupsFound1") & vbCrLf & vbCrLf & Language.DISPLAYTEXT("InfoDlg-DupsFound2")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
        End Try
        ' Any exception in the loop is swallowed, so the result reflects only the duplicates found
        ' before it occurred.
        Return bDupF
    End Function

End Class
