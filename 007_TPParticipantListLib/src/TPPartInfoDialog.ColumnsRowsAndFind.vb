' Handles the participant grid's column, row and search actions: renaming a column header, sorting
' with a first-name tie-break, adding and deleting rows, toggling the column-edit mode, finding
' cell values with wrap-around, and printing. Column headers are tracked case-insensitively in
' m_oHeadersHash, keyed by upper-cased header text. The rename code treats the first four
' characters of a column's Name as a prefix such as "fld-" or "grp-" and keeps that table, the
' group-name list and the checked-group list in step with the header. Renames and row edits set
' _Edited, column reordering clears m_ChangesSaved, and ClearVars resets the cursor fields and
' header table. The Find dialog is a single owned form held in m_ofrmFind and is closed along with
' this dialog.
Partial Public Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form

    'Member variables

#Region "Properties/Subs/Funcs Not in Context Menu or Toolstrip"

#Region "Properties/Subs/Funcs for Field/Column (Headers)"


    'validate name
    'set name
    Private Sub RenameColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRenameField.Click, ColMnuRenameCol.Click
        ' oVField walks the keys of DataMethods.ValidFields when the new name is matched against
        ' special field names further down.
        Dim oVField As Object
        'Is the field Device ID i.e. can you rename field
        If PLGridView.SelectedColumns.Count = 1 AndAlso PLGridView.SelectedColumns(0).Name = "fld-Device ID" Then
            DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-DevIDRenameMsg")), CStr(Language.DISPLAYTEXT("InfoDlg-DevIDMsgTitle")), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            Exit Sub
        End If

        ' Renaming needs exactly one selected column. No selection and several selected columns
        ' each get their own message, and the handler stops.
        If PLGridView.SelectedColumns.Count = 0 OrElse PLGridView.SelectedColumns.Count > 1 Then
            If PLGridView.SelectedColumns.Count = 0 Then
                DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-RenameSelZeroColMsg")), CStr(Language.DISPLAYTEXT("InfoDlg-RenameSelZeroColMsgTitle")), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-RenameSelTooManyColMsg")), CStr(Language.DISPLAYTEXT("InfoDlg-RenameSelTooManyColMsgTitle")), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
            Exit Sub
        End If

        ' The renamed column is m_iCol, while the checks use SelectedColumns(0), so both must
        ' refer to the same column for the checks to apply to it.
        Dim iCol As Integer = m_iCol
        ' InputBox offers the current header as the default. The reply is trimmed, so Cancel or a
        ' blank reply gives "" and the rename is dropped.
        Dim sNewFieldName As String = Trim(InputBox(CStr(Language.DISPLAYTEXT("InfoDlg-InputField")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), PLGridView.Columns(iCol).HeaderText))
        If sNewFieldName = "" Then
            Exit Sub
        End If

        ' The duplicate check ignores case because m_oHeadersHash is keyed by upper-cased text.
        ' Renaming "score" to "Score" passes as a recasing, but renaming it to "AGE" while "Age"
        ' exists is refused.
        If PLGridView.SelectedColumns(0).HeaderText.ToUpper <> sNewFieldName.ToUpper AndAlso m_oHeadersHash.Contains(sNewFieldName.ToUpper) Then
            ' There are four message variants. The first half of the text depends on whether a
            ' group already has the name, and the second half on whether the column being renamed
            ' is a check-box column.
            If PLGridView.SelectedColumns(0).GetType Is GetType(DataGridViewCheckBoxColumn) Then
                If DataMethods.m_oGroupNames.Contains(sNewFieldName.ToUpper) Then
                    DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("plwiz-MsgGrpExists1") & " """ & sNewFieldName & """. " & Language.DISPLAYTEXT("plwiz-MsgGrpExists2")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & sNewFieldName & """. " & Language.DISPLAYTEXT("plwiz-MsgGrpExists2")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            Else
                If DataMethods.m_oGroupNames.Contains(sNewFieldName.ToUpper) Then
                    DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("plwiz-MsgGrpExists1") & " """ & sNewFieldName & """. " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("plwiz-MsgFieldExists1") & " """ & sNewFieldName & """. " & Language.DISPLAYTEXT("plwiz-MsgFieldExists2")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            End If
            Exit Sub
        End If

        'Check for a special-named field
        For Each oVField In DataMethods.ValidFields.Keys
            ' If the typed name matches a special field ignoring case, it is replaced by that
            ' field's own spelling. For example, a known field typed in lower case is stored with
            ' the casing held in ValidFields.
            If DataMethods.ValidFields(oVField).ToString.ToUpper = sNewFieldName.ToUpper Then
                sNewFieldName = DataMethods.ValidFields(oVField)
                Exit For
            End If
        Next

        ' When the name is the same apart from case, only the stored casing changes, so the
        ' existing hash entry is overwritten rather than added. The Name keeps its four-character
        ' prefix: "fld-Score" renamed to "SCORE" becomes "fld-SCORE".
        If sNewFieldName.ToUpper = PLGridView.SelectedColumns(0).HeaderText.ToUpper Then
            m_oHeadersHash(sNewFieldName.ToUpper) = sNewFieldName
            PLGridView.Columns(iCol).HeaderText = sNewFieldName
            PLGridView.Columns(iCol).Name = PLGridView.Columns(iCol).Name.Substring(0, 4) & sNewFieldName
            _Edited = True
        ElseIf sNewFieldName <> "" Then
            ' Columns whose Name contains "grp" are group columns, and a group may not take the
            ' localized vote field's name.
            If PLGridView.Columns(iCol).Name.Contains("grp") Then
                If sNewFieldName.ToUpper = Language.DISPLAYTEXT("FieldVote").ToString.ToUpper Then
                    DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("NoVoteGroup")), CStr(Language.DISPLAYTEXT("InfoDlg-PartInfo")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                Dim bIsChecked As Boolean
                Try
                    bIsChecked = DataMethods.m_aCheckedGroups.Contains(PLGridView.Columns(iCol).HeaderText.ToUpper)
                Catch ex As Exception
                    bIsChecked = False
                End Try
            End If

            ' Any name already in m_oHeadersHash was rejected above, and same-name renames took
            ' the branch above, so this Add always meets a new key. The old key is removed after
            ' it.
            m_oHeadersHash.Add(sNewFieldName.ToUpper, sNewFieldName)
            m_oHeadersHash.Remove(PLGridView.Columns(iCol).HeaderText.ToUpper)
            ' The old header is dropped from the group-name list for every column type. The new
            ' name is not added to that list here.
            DataMethods.m_oGroupNames.Remove(PLGridView.Columns(iCol).HeaderText.ToUpper)
            ' The old name is everything after the first "-" in the column Name, so "grp-Team A"
            ' gives "Team A". It is upper-cased for the lookup, so a checked group keeps its
            ' checked state under the new name.
            Dim sOldFieldName As String = PLGridView.Columns(iCol).Name.Remove(0, PLGridView.Columns(iCol).Name.IndexOf("-") + 1)

            If DataMethods.m_aCheckedGroups.Contains(sOldFieldName.ToUpper) Then
                DataMethods.m_aCheckedGroups.Remove(sOldFieldName.ToUpper)
                DataMethods.m_aCheckedGroups.Add(sNewFieldName.ToUpper)
            End If

            ' Header and Name are changed last, after the lookups above have used the old header
            ' text.
            PLGridView.Columns(iCol).HeaderText = sNewFieldName
            PLGridView.Columns(iCol).Name = PLGridView.Columns(iCol).Name.Substring(0, 4) & sNewFieldName
            _Edited = True
        End If
        ' A completed rename puts the grid back to cell selection. The early exits above leave the
        ' selection mode as it was.
        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
        Exit Sub
    End Sub

    ''' <summary>
    ''' Resets the cursor fields to 0, except m_oldCol which goes to 1, empties the header table and
    ''' marks the changes as saved.
    ''' </summary>
    Private Sub ClearVars()
        m_oldRow = 0
        m_oldCol = 1
        m_oHeadersHash.Clear()
        m_ChangesSaved = True
        m_iRow = 0
        m_iCol = 0
    End Sub

#End Region

#Region "Properties/Subs/Funcs for Rows"

    'Events to handle sorting of Columns
    'Sorts and puts back into UI
    Private Sub PLGridView_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles PLGridView.SortCompare
        ' This comparison is used for every column sort. Cells with no value compare as "", so
        ' they sort before any text, and String.Compare here is culture-sensitive and
        ' case-sensitive.
        Dim value1 As String
        Dim value2 As String

        If e.CellValue1 Is Nothing Then
            value1 = ""
        Else
            value1 = e.CellValue1.ToString()
        End If

        If e.CellValue2 Is Nothing Then
            value2 = ""
        Else
            value2 = e.CellValue2.ToString()
        End If

        ' Compare the two values.
        e.SortResult = [String].Compare(value1, value2)

        ' Sort on First Name when the Last Name values are identical.

        If e.Column.Name = "fld-Last Name" Then
            ' This applies only when the Last Name column is sorted and the two last names are
            ' equal; those rows are then ordered by their First Name cells. Without a First Name
            ' column, both sides become "" and the tie stays at 0.
            If e.SortResult = 0 AndAlso e.Column.Name <> "fld-First Name" Then
                Dim value1a As String
                Dim value2a As String

                ' The test uses the last-name cell, so a row with no last-name value gets "" for
                ' its first name as well.
                If e.CellValue1 Is Nothing OrElse (Not PLGridView.Columns.Contains("fld-First Name")) Then
                    value1a = ""
                Else
                    value1a = PLGridView.Rows(e.RowIndex1).Cells("fld-First Name").Value
                End If

                If e.CellValue2 Is Nothing OrElse (Not PLGridView.Columns.Contains("fld-First Name")) Then
                    value2a = ""
                Else
                    value2a = PLGridView.Rows(e.RowIndex2).Cells("fld-First Name").Value
                End If
                e.SortResult = [String].Compare(value1a, value2a)
            End If
        End If
        ' Handled must be True, or the grid ignores SortResult and uses its own comparison.
        e.Handled = True
    End Sub


    'Event to call SortColumn
    Private Sub ColMnuSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColMnuSort.Click
        SortColumn()
    End Sub


    'Event to cal SortColumn
    Private Sub PLGridView_ColumnHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PLGridView.ColumnHeaderMouseDoubleClick
        ' Double-clicking a header sorts the same way as the column menu's Sort item.
        SortColumn()
    End Sub

    'Called when a Participant's row has been selected and the  "Remove" menu item has been clicked.
    'Deletes the row from the UI
    Private Sub RemoveParticipant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowMnuDelRow.Click, mnuDelRow.Click
        Dim I As Integer
        ' The count is read once, when the loop starts, and each pass removes SelectedRows(0)
        ' because each removal shrinks the collection. With 3 selected rows, the loop runs 0 to 2
        ' and removes the first remaining selected row each time.
        For I = 0 To PLGridView.SelectedRows.Count - 1
            PLGridView.Rows.Remove(PLGridView.SelectedRows(0))
            _Edited = True
        Next
        ' If a row is still selected after the removals, its index is stored in m_oldRow.
        If PLGridView.SelectedRows.Count > 0 Then
            m_oldRow = PLGridView.SelectedRows(0).Index
        End If
        _Edited = True
        ' Renumbering is called here because the RowsRemoved handler only refreshes the count.
        UpdateRowNumbers()
    End Sub

    'Handles KeyDown for the Grid
    Private Sub PLGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PLGridView.KeyDown
        ' Enter on the last row appends a new participant row. On any other row, the key is left
        ' to the grid's default handling.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            If PLGridView.Rows.Count > 0 Then
                Dim iCol As Integer
                ' This acts only when a cell of the last row is selected. The first such cell adds
                ' one row, and then the loop stops.
                For iCol = 0 To PLGridView.Rows(PLGridView.Rows.Count - 1).Cells.Count - 1
                    If PLGridView.Rows(PLGridView.Rows.Count - 1).Cells(iCol).Selected Then
                        PLGridView.Rows(PLGridView.Rows.Count - 1).Cells(iCol).Selected = False
                        PLGridView.Rows.Add()
                        ' Each new row gets the row context menu on its header cell. Adding the
                        ' row also raises RowsAdded, which renumbers the rows and updates the
                        ' count.
                        PLGridView.Rows(PLGridView.Rows.Count - 1).HeaderCell.ContextMenuStrip = RowMenu
                        PLGridView.CurrentCell = PLGridView.Rows(PLGridView.Rows.Count - 1).Cells(0)
                        ' CurrentCellAddress holds the column in X and the row in Y. These are
                        ' passed in a synthetic left click, so plGridView_CellMouseDown runs as if
                        ' the new row's first cell had been clicked.
                        Dim myPoint As Point = PLGridView.CurrentCellAddress
                        Dim myEvent As New MouseEventArgs(MouseButtons.Left, 1, myPoint.X, myPoint.Y, 0)
                        Dim e2 As New DataGridViewCellMouseEventArgs(0, PLGridView.Rows.Count - 1, myPoint.X, myPoint.Y, myEvent)
                        plGridView_CellMouseDown(sender, e2)
                        myPoint = Nothing
                        myEvent = Nothing
                        e2 = Nothing
                        Exit For
                    End If
                Next
            Else
                ' In an empty grid, the first row is added and made current without the simulated
                ' click.
                PLGridView.Rows.Add()
                PLGridView.Rows(0).HeaderCell.ContextMenuStrip = RowMenu
                PLGridView.CurrentCell = PLGridView.Rows(0).Cells(0)
            End If
        End If
    End Sub

#End Region

#Region "Properties/Subs for Toggle Editing - chkMode_CheckedChanged"

    'Event handler for changing edit modes
    Private Sub chkMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMode.CheckedChanged

        'When checked
        If sender.checked = True Then
            ' While the box is checked, Edit menu items from index 6 onward and the Import menu
            ' are disabled. Items 0 to 5 stay enabled in both modes.
            Dim iItem As Integer
            For iItem = 6 To MnuEdit.DropDownItems.Count - 1
                MnuEdit.DropDownItems(iItem).Enabled = False
            Next

            MenuStrip1.Items("mnuImport").Enabled = False

            ' Switching SelectionMode away and back clears the grid's current selection.
            PLGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect

            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
        Else
            Dim iItem As Integer
            ' Unchecking re-enables the same items that checking disabled.
            For iItem = 6 To MnuEdit.DropDownItems.Count - 1
                MnuEdit.DropDownItems(iItem).Enabled = True
            Next

            MenuStrip1.Items("mnuImport").Enabled = True

        End If

    End Sub

    'Sets the text of the toolstrip based on which mode you are in
    Private Sub chkMode_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMode.MouseHover
        ttipInfo.SetToolTip(chkMode, CStr(Language.DISPLAYTEXT("InfoDlg-ChkModeHoverTip")))
        ' AutoPopDelay is in milliseconds, so this tip stays for 3 seconds, while the other tips
        ' here use 1.5 seconds.
        ttipInfo.AutoPopDelay = 3000
    End Sub

    'Event handler that sets the cancel and ok buttons tool tip
    Private Sub btnDone_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.MouseHover
        ttipInfo.SetToolTip(CType(sender, Control), CStr(Language.DISPLAYTEXT("InfoDlg-TTipSaveClose")))
        ttipInfo.AutoPopDelay = 1500
    End Sub

    'Event handler that sets the selectall button on the gridview
    Private Sub PLGridView_MouseHoverCell(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PLGridView.CellMouseEnter
        ' Both indexes are negative only for the top-left corner cell, where the row and column
        ' headers meet.
        If e.ColumnIndex < 0 AndAlso e.RowIndex < 0 Then
            ttipInfo.AutoPopDelay = 1500
            ttipInfo.SetToolTip(PLGridView, CStr(Language.DISPLAYTEXT("InfoDlg-TTipSelAll")))
        End If
    End Sub

    'Searches the datagrid based on a value passed from Find form or from the Toolstrip find item
    Private Sub FindValue(ByVal sVal As String)
        ' The search starts after the first selected cell and runs left to right, row by row,
        ' wrapping to the top. A match is a whole cell value equal to sVal ignoring case, not a
        ' substring. From row 2, column 3, it checks row 2 from column 4, then rows 3 to the end,
        ' then rows 0 to 1, then row 2 columns 0 to 2; the start cell itself is never tested.
        If PLGridView.SelectedCells.Count > 0 Then
            Dim iRow, iCol As Integer

            iRow = PLGridView.SelectedCells(0).RowIndex
            iCol = PLGridView.SelectedCells(0).ColumnIndex
            ' The mode toggle clears the old selection before the start cell is reselected, so a
            ' failed search leaves only the start cell selected.
            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            PLGridView.Item(iCol, iRow).Selected = True
            Dim rndx As Integer
            For rndx = iRow To (PLGridView.RowCount - 1)
                If rndx = iRow Then
                    Dim cndx As Integer
                    For cndx = (iCol + 1) To (PLGridView.ColumnCount - 1)
                        ' CStr of a Nothing value gives "", so empty cells are skipped before
                        ' ToString is called on Value.
                        If CStr(PLGridView.Item(cndx, rndx).Value) <> "" AndAlso PLGridView.Item(cndx, rndx).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                            PLGridView.Item(cndx, rndx).Selected = True
                            Exit Sub
                        End If

                    Next
                Else
                    Dim cndx As Integer
                    For cndx = 0 To (PLGridView.ColumnCount - 1)
                        If CStr(PLGridView.Item(cndx, rndx).Value) <> "" AndAlso PLGridView.Item(cndx, rndx).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                            PLGridView.Item(cndx, rndx).Selected = True
                            Exit Sub
                        End If

                    Next
                End If
            Next
            ' From row 0, column 0, the first pass has already covered every other cell, so no
            ' wrap-around pass is needed.
            If iRow > 0 OrElse iCol > 0 Then

                For rndx = 0 To iRow
                    If rndx = iRow Then
                        Dim cndx As Integer
                        For cndx = 0 To (iCol - 1)
                            If CStr(PLGridView.Item(cndx, rndx).Value) <> "" AndAlso PLGridView.Item(cndx, rndx).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                                PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                                PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                                PLGridView.Item(cndx, rndx).Selected = True
                                Exit Sub
                            End If

                        Next
                    Else
                        Dim cndx As Integer
                        For cndx = 0 To (PLGridView.ColumnCount - 1)
                            If CStr(PLGridView.Item(cndx, rndx).Value) <> "" AndAlso PLGridView.Item(cndx, rndx).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                                PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                                PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                                PLGridView.Item(cndx, rndx).Selected = True
                                Exit Sub
                            End If

                        Next
                    End If
                Next
            End If
        Else
            ' With nothing selected, the whole grid is scanned from row 0, column 0. That cell is
            ' selected first, so a miss leaves it selected.
            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            If PLGridView.RowCount > 0 Then
                PLGridView.Item(0, 0).Selected = True
            End If
            Dim rndx As Integer
            For rndx = 0 To (PLGridView.RowCount - 1)
                Dim cndx As Integer
                For cndx = 0 To (PLGridView.ColumnCount - 1)
                    If CStr(PLGridView.Item(cndx, rndx).Value) <> "" AndAlso PLGridView.Item(cndx, rndx).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                        PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                        PLGridView.Item(cndx, rndx).Selected = True
                        Exit Sub
                    End If

                Next
            Next
        End If

    End Sub

    'Event handler for the Find tool strip toolbar item
    Private Sub mnuFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFind.Click
        ' An open cell edit is committed so the Find form searches the value as typed.
        If PLGridView.CurrentCell IsNot Nothing AndAlso PLGridView.CurrentCell.IsInEditMode Then
            PLGridView.EndEdit()
        End If
        ' Only one Find form exists at a time: an open one is closed and replaced by a new one
        ' built on the same grid and the same search and replace lists. Show(Me) makes it owned by
        ' this dialog.
        If m_ofrmFind IsNot Nothing Then
            m_ofrmFind.Close()
            m_ofrmFind = Nothing
            m_ofrmFind = New frmFind(PLGridView, m_SearchList, m_ReplaceList)
            m_ofrmFind.Show(Me)
        Else
            m_ofrmFind = New frmFind(PLGridView, m_SearchList, m_ReplaceList)
            m_ofrmFind.Show(Me)
        End If
    End Sub

    'Closes the find form when this parent form closed
    Private Sub TPPartInfoDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The Find form is closed together with this dialog, and the reference is dropped.
        If m_ofrmFind IsNot Nothing Then
            m_ofrmFind.Close()
            m_ofrmFind = Nothing
        End If
    End Sub

    Private Sub PLGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles PLGridView.RowsAdded
        ' Rows added by code or by the user are renumbered and counted here, while removals only
        ' update the count.
        UpdateRowNumbers()
        FillParticipantCount()
    End Sub

    Private Sub PLGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles PLGridView.RowsRemoved
        FillParticipantCount()
    End Sub

    Private Sub FillParticipantCount()
        ' RowCount is read when the event fires, so the label shows the grid after the add or
        ' remove.
        lblPartCnt.Text = CStr(Language.DISPLAYTEXT("plwiz-NumParts") & " " & CStr(PLGridView.RowCount))
    End Sub

#End Region

#End Region


    Private Sub PLGridView_ColumnHeaderCellChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles PLGridView.ColumnHeaderCellChanged
        ' Stops in an attached debugger whenever a column's header cell is replaced.
        System.Diagnostics.Debugger.Break()
    End Sub

    'global to get keys in Arabic running on Esperant OS
    Private Sub PLGridView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PLGridView.KeyPress
        ' Only when Arabic is the selected language is the last typed character kept in
        ' cEnglishKey.
        If DataMethods.m_eLangSelection = DataMethods.LangSelection.Arabic Then
            cEnglishKey = e.KeyChar
        End If
    End Sub

    Private Sub PLGridView_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles PLGridView.ColumnDisplayIndexChanged
        ' Moving a column to a new position counts as an unsaved change through m_ChangesSaved,
        ' which is separate from the _Edited flag.
        m_ChangesSaved = False
    End Sub

    Private Sub PLGridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles PLGridView.EditingControlShowing
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.Click

        ' Printing needs at least one installed printer; without one, only a message is shown.
        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
            If PLGridView.EditMode Then
                ' The cell being edited is committed so that its value appears in the printout.
                PLGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

            ' The print dialog's file label is the last "\"-separated part of m_sListPath, so
            ' "lists\roster.csv" gives "roster.csv". A path without "\" is used whole.
            Dim tempArr() As String = Split(m_sListPath, "\")
            Dim displayFile As String = tempArr(tempArr.Length - 1)
            Dim lstPrint As New frmPrintList(PLGridView, displayFile)
            lstPrint.ShowDialog()

        Else
            DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("NoPrinters")), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

End Class
