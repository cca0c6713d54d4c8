Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System.Collections

Partial Public Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form

#Region " private vars "

#End Region

#Region " command event handlers "

#Region " cut paste copy undo "

    Private Sub mnuCopy_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles _
    mnuCopy.Click, _
    CellMnuCopy.Click, _
    ColMnuCopy.Click, _
    RowMnuCopy.Click

        If Me.PLGridView.EditingControl IsNot Nothing Then
            Try
                'Get a handle to the textbox editing control
                Dim tb As DataGridViewTextBoxEditingControl = _
                        CType(Me.PLGridView.EditingControl, DataGridViewTextBoxEditingControl)
                'Call the textbox's copy method
                tb.Copy()
            Catch ex As Exception
                'Exception should be caused by the DataGridViewTextBoxEditingControl not 
                'having focus, thus the system clipboard is being handled by the datagrid.
                'Therefore, handle copying data from a datagridview.
                If Me.PLGridView.GetClipboardContent Is Nothing Then Exit Sub
                ' Passing True keeps the data on the clipboard after this application exits.
                Clipboard.SetDataObject(Me.PLGridView.GetClipboardContent, True)
            End Try
        Else
            'Handle copying data from a datagridview
            If Me.PLGridView.GetClipboardContent Is Nothing Then Exit Sub
            Clipboard.SetDataObject(Me.PLGridView.GetClipboardContent, True)
        End If
    End Sub

    Private Sub mnuPaste_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles _
        mnuPaste.Click, _
        CellMnuPaste.Click, _
        RowMnuPaste.Click, _
        ColMnuPaste.Click

        ' There is nothing to paste into without a row and a selected cell.
        If Me.PLGridView.RowCount < 1 Then Exit Sub
        If Me.PLGridView.SelectedCells.Count < 1 Then Exit Sub


        Dim data As IDataObject = Clipboard.GetDataObject()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim g As Integer

        g = Me.PLGridView.Rows.Count()
        Dim lastcol As Integer
        Dim tb As DataGridViewTextBoxEditingControl
        Dim hColDisplayIndex As New Hashtable
        Dim ColName As String = ""
        Dim buffer As String = Nothing
        Dim aColdata() As String
        Dim iK As Integer
        Dim iM As Integer

        If Me.PLGridView.EditingControl IsNot Nothing Then
            Try
                'Get a handle to the textbox editing control
                'Attempting to set the DataGridViewTextBoxEditingControl clipboard text
                'overwrites the data in the system clipboard. Therefore, handle pasting
                'data into the DataGridViewTextBoxEditingControl from a datagridview.
                tb = CType(Me.PLGridView.EditingControl, DataGridViewTextBoxEditingControl)
                'Call the textbox's paste method
                tb.Paste()
                ' Exit after the editing control pastes, so the same text is not also pasted into
                ' the selected cells.
                Exit Sub
            Catch ex As Exception
                'The editing control could not paste, therefore handle pasting data into the datagrid.
            End Try
        End If

        'Handle Pasting Data into a Datagrid
        'Check if at least one cell is selected in a datagrid
        If Me.PLGridView.SelectedCells.Count < 1 Then Me.PLGridView.Item(0, 0).Selected = True


        'Check if clipboard has text - meaning clipboard contains our data.
        If data.GetDataPresent(Type.GetType("System.String")) Then
            'set buffer to the text in our clipboard
            buffer = CType(data.GetData(Type.GetType("System.String")), String)
        Else
            'no text on the clipboard, so there is nothing to paste
            Exit Sub
        End If

        'determine start index of paste 
        'first split our buffer into an array of rows
        ' Mono's grid copies rows ended by LF alone, Windows' by CrLf.
        Dim aRows() As String = Split(Replace(buffer, vbCrLf, vbLf), vbLf)
        ' Maps display index to column name so pasted values follow the on-screen column order,
        ' not the order of the Columns collection.
        For j = 0 To Me.PLGridView.Columns.Count - 1
            hColDisplayIndex.Add(Me.PLGridView.Columns(j).DisplayIndex, Me.PLGridView.Columns(j).Name)
        Next

        'we need to find the current location to start the paste
        'all rows of copy data will be placed relative to current location
        'when pasting:
        '   Clipboard.GetContent() returns a divider at end of the text. 
        '   Upon split, this translates to a blank string at end of string array.
        '   Therefore, paste should not paste a blank string at end of string array and consider 
        '   the paste complete without doing so.
        '
        'Find top most row (Row closest to index 0)
        If Me.PLGridView.SelectedCells.Count > 1 Then
            ' The paste starts at the topmost selected row. SelectedCells is not in row order, so
            ' every entry is checked.
            k = Me.PLGridView.SelectedCells(0).RowIndex
            For j = 1 To Me.PLGridView.SelectedCells.Count - 1
                If k > Me.PLGridView.SelectedCells(j).RowIndex Then
                    k = Me.PLGridView.SelectedCells(j).RowIndex
                End If
            Next
        ElseIf Me.PLGridView.SelectedCells.Count = 1 Then
            m_iRow = Me.PLGridView.SelectedCells(0).RowIndex
            If m_iRow < 0 Then
                k = 0
            Else
                k = m_iRow
            End If
        Else
            If m_iRow < 0 Then
                k = 0
            Else
                k = m_iRow
            End If
        End If
        'find left most column of selected column(s) (Column closest to index 0)
        If Not aRows Is Nothing Then
            ' A single value with no tab is written into every selected cell, instead of being
            ' pasted as a block from the top-left.
            If aRows.Length <= 1 _
            AndAlso Not aRows(0).Contains(vbTab) _
            AndAlso Not aRows(0).Contains(vbCrLf) Then
                'if only one column and one row&|row == 1 then set value of selected cells to value of string, aRows(0)
                For j = 0 To Me.PLGridView.SelectedCells.Count - 1
                    ' Check-box cells only take "TRUE" or "FALSE", in any case. Other text leaves
                    ' the cell unchanged.
                    If Me.PLGridView.SelectedCells(j).GetType() Is GetType(DataGridViewCheckBoxCell) Then
                        If aRows(0).ToUpper = "TRUE" _
                        OrElse aRows(0).ToUpper = "FALSE" Then
                            Me.PLGridView.SelectedCells(j).Value = aRows(0)
                        End If
                    Else
                        Me.PLGridView.SelectedCells(j).Value = aRows(0)
                    End If
                Next j
            Else
                ' Starts above any real display index so the first selected cell always replaces
                ' it. It stops early at 0 because no column can sit further left. Only cells in
                ' row k are examined.
                i = Integer.MaxValue
                For iK = 0 To Me.PLGridView.Rows(k).Cells.Count - 1
                    If Me.PLGridView.Item(iK, k).Selected = True Then
                        If Me.PLGridView.Columns(iK).DisplayIndex <= i Then
                            i = Me.PLGridView.Columns(iK).DisplayIndex
                            If i = 0 Then
                                Exit For
                            End If
                        End If
                    End If
                Next iK
                lastcol = i
                'now execute the paste
                For iM = 0 To aRows.Length - 1
                    'set range, presumes pasting within existing space on grid, 
                    'therefore, leaving header paste alternative for later exploration
                    aColdata = Split(aRows(iM), vbTab)
                    ' Split leaves an empty element after a trailing CrLf. That last empty element
                    ' is skipped rather than pasted as a blank row. For example,
                    ' "a<tab>b<CrLf>c<tab>d<CrLf>" gives three elements, and the third is ignored.
                    If Not (iM = UBound(aRows) AndAlso aRows(iM) = vbNullString) Then
                        'begin pasting data into existing row
                        'Restart with column of selelected cell
                        i = lastcol
                        ' Once the paste runs past the last row, a new row is added for each
                        ' remaining line of the clipboard text.
                        If k <= Me.PLGridView.Rows.Count - 1 Then
                            For iK = 0 To aColdata.Length - 1
                                'make assignment is integer i is within existing column count
                                If i <= Me.PLGridView.Columns.Count - 1 Then
                                    ColName = hColDisplayIndex.Item(i).ToString
                                    If Me.PLGridView.Item(ColName, k).GetType() Is GetType(DataGridViewCheckBoxCell) Then
                                        If aColdata(iK).ToUpper = "TRUE" _
                                        OrElse aColdata(iK).ToUpper = "FALSE" Then
                                            Me.PLGridView.Item(ColName, k).Value = aColdata(iK)
                                        End If
                                    Else
                                        Me.PLGridView.Item(ColName, k).Value = aColdata(iK)
                                    End If
                                End If
                                'add one to column integer to increment after each row of data has been pasted
                                i += 1
                            Next
                            k += 1
                        Else
                            'Add a new row
                            i = lastcol
                            Me.PLGridView.Rows.Add()
                            ' A new row gets the row header menu, the same as rows added through
                            ' AddRow_Click.
                            Me.PLGridView.Rows(Me.PLGridView.Rows.Count - 1).HeaderCell.ContextMenuStrip = Me.RowMenu
                            ColName = hColDisplayIndex.Item(i).ToString
                            'begin pasting data into row
                            For iK = 0 To aColdata.Length - 1
                                'make assignment is integer i is within existing column count
                                If i <= Me.PLGridView.Columns.Count - 1 Then
                                    ColName = hColDisplayIndex.Item(i).ToString
                                    If Me.PLGridView.Item(ColName, k).GetType() Is GetType(DataGridViewCheckBoxCell) Then
                                        If aColdata(iK).ToUpper = "TRUE" _
                                        OrElse aColdata(iK).ToUpper = "FALSE" Then
                                            Me.PLGridView.Item(ColName, k).Value = aColdata(iK)
                                        End If
                                    Else
                                        Me.PLGridView.Item(ColName, k).Value = aColdata(iK)
                                    End If
                                End If
                                'add one to column integer to increment after each row of data has been pasted
                                i += 1
                            Next
                            k += 1
                        End If
                    End If
                Next

            End If
        End If
    End Sub

    Private Sub mnuGetDelimtedText_Click( _
    ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles mnuGetDelText.Click

        'Get Text from file and load to grid
        DataMethods.Text2TPP(Me.PLGridView)
        Me.PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
        If DataMethods.m_sText <> Nothing Then
            ' Loaded text replaces the grid contents rather than adding to them.
            Me.PLGridView.Rows.Clear()

            Dim i As Integer
            If Me.PLGridView.SelectedCells.Count > 0 Then
                For i = 0 To Me.PLGridView.SelectedCells.Count - 1 Step -1
                    Me.PLGridView.SelectedCells(i).Selected = False
                Next i
            End If
            If Not Me.PLGridView.EditingControl Is Nothing Then
                Me.PLGridView.EditingPanel.Enabled = False
                Me.PLGridView.EditingPanel.Enabled = True
            End If

            ' At least one row must exist so the cell at row 0 below can be selected and the paste
            ' does not exit at its row count check.
            If Me.PLGridView.RowCount = 0 Then
                'If no rows in grid then add a row
                Me.PLGridView.Rows.Add()
            End If

            'set current cell to top-most selectable cell
            For i = 0 To Me.PLGridView.Columns.Count - 1
                ' Selects the cell of the leftmost displayed column in row 0, so the paste starts
                ' at the top-left.
                If Me.PLGridView.Columns(i).DisplayIndex = 0 Then
                    Me.PLGridView.Item(i, 0).Selected = True
                End If
            Next i
            'Make grid raise CellMouseDown event on first selected row.
            Dim pt As Point = Me.PLGridView.CurrentCellAddress
            Dim MouseEArgs As New System.Windows.Forms.MouseEventArgs( _
                    MouseButtons.Left, 1, pt.X, pt.Y, 0)
            Dim gridCellMouseEArgs As New System.Windows.Forms.DataGridViewCellMouseEventArgs( _
                    0, Me.PLGridView.Rows.Count - 1, pt.X, pt.Y, MouseEArgs)
            ' The mouse-down handler is called directly, as if the user had clicked the first
            ' selected cell.
            Me.plGridView_CellMouseDown(sender, gridCellMouseEArgs)
            'make sure we are starting from the top
            m_iRow = 0
            pt = Nothing
            MouseEArgs = Nothing
            gridCellMouseEArgs = Nothing

            ' mnuPaste_Click reads from the clipboard, not from m_sText.
            Call Me.mnuPaste_Click(sender, New System.EventArgs)
            ' Cleared so a later call without new text does not repeat the load.
            DataMethods.m_sText = Nothing
        End If
    End Sub

#End Region

    Private Sub SelectAll_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles _
        mnuSelectAll.Click, _
        CellMnuAll.Click, _
        RowMnuAll.Click, _
        ColMnuAll.Click

        Me.PLGridView.SelectAll()

    End Sub

    'Handles all Clear Selection Clicks now
    Private Sub ClearSelection(ByVal sender As Object, ByVal e As System.EventArgs) _
       Handles mnuClear.Click, CellMnuClear.Click, ColMnuClear.Click, RowMnuClear.Click
        Dim i As Integer

        If Me.PLGridView.EditingControl IsNot Nothing Then
            Try
                'Get a handle to the textbox editing control
                Dim tb As DataGridViewTextBoxEditingControl = _
                        CType(Me.PLGridView.EditingControl, DataGridViewTextBoxEditingControl)
                ' With nothing selected in the text box, one character at the caret is selected so
                ' the next line deletes it, like the Delete key.
                If tb.SelectedText = "" Then tb.SelectionLength = 1
                tb.SelectedText = ""
                ' The text box edit is complete, so the selected cells are not cleared as well.
                Exit Sub
            Catch ex As Exception
                'The editing control could not be cleared, therefore clear the selected cells.
            End Try
        End If

        ' Layout is held until every cell is cleared.
        Me.PLGridView.SuspendLayout()
        For i = 0 To Me.PLGridView.SelectedCells.Count - 1
            ' Only cells with a valid column index are cleared.
            If Me.PLGridView.SelectedCells(i).ColumnIndex >= 0 Then
                Me.PLGridView.SelectedCells(i).Value = Nothing
            End If
        Next i
        Me.PLGridView.ResumeLayout()

    End Sub


    Private Sub AddRow_Click( _
       ByVal sender As System.Object, _
       ByVal e As System.EventArgs) _
       Handles _
       mnuAddRow.Click, _
       RowMnuAdd.Click

        Dim oNewRow As DataGridViewRow

        ' A new row goes below the last entry of SelectedRows, unless that row is already the
        ' final row. In that case, and when no row is selected, the row is appended.
        If Me.PLGridView.SelectedRows.Count > 0 _
        AndAlso Me.PLGridView.SelectedRows(Me.PLGridView.SelectedRows.Count - 1).Index _
                < Me.PLGridView.Rows.Count - 1 Then
            Dim iInsertAtRow As Integer
            oNewRow = New DataGridViewRow()
            iInsertAtRow = Me.PLGridView.SelectedRows(Me.PLGridView.SelectedRows.Count - 1).Index
            Me.PLGridView.Rows.Insert(iInsertAtRow + 1, oNewRow)
            Me.PLGridView.Rows(iInsertAtRow + 1).HeaderCell.ContextMenuStrip = Me.RowMenu
        Else
            Me.PLGridView.Rows.Add()
            Me.PLGridView.Rows(Me.PLGridView.Rows.Count - 1).HeaderCell.ContextMenuStrip = Me.RowMenu
        End If
        'Make the datagridview_Edited Propery true
        _Edited = True

    End Sub

    Private Sub AddFieldOrGrp_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles _
    mnuAddField.Click, _
    mnuAddGrp.Click, _
    ColMnuAddField.Click, _
    ColMnuAddGroup.Click


        'If only one field has been selected to be added,
        'Then allow heading to be edited.
        'The following dialog allows multiple additions of fields.
        Dim oDlgAddField As frmAddFieldGroup
        Dim aNewHeaders As Hashtable
        Dim bFrozen As Boolean
        Dim iIndex As Integer
        Dim iNewInsertAt As Integer
        Dim i As Integer
        Dim oGroupCol As DataGridViewCheckBoxColumn
        Dim oFldColumn As DataGridViewTextBoxColumn
        Dim aHeaderOrder As ArrayList
        Dim oGrpHash As Hashtable

        'insert wherever selected
        iIndex = m_iCol
        ' m_iCol of 0 or more means a column was clicked, and new field columns go at that index.
        ' Otherwise they are appended after the last column.
        If iIndex >= 0 Then
            'User clicked on a column
            If Me.PLGridView.Columns(iIndex).Frozen = True Then
                'if frozen, then new column also frozen
                bFrozen = True
            End If
        Else
            'User right-clicked elsewhere in form
            iIndex = Me.PLGridView.ColumnCount
        End If

        ' The clicked menu item's name decides between adding fields and adding groups. Item names
        ' must contain "Field"/"Fld" or "Group"/"Grp".
        If sender.name.contains("Field") _
        OrElse sender.name.contains("Fld") Then
            'adding a field
            'create an instance of the form
            oDlgAddField = New frmAddFieldGroup(m_oHeadersHash, _
                                       DataMethods.m_aCheckedGroups, "field")
            'show the form
            oDlgAddField.ShowDialog()
            aNewHeaders = oDlgAddField.ReturnNewHeaders
            aHeaderOrder = oDlgAddField.ReturnHeaderOrder
            oDlgAddField = Nothing
            'determining that a cancel occured by checking
            'that no new rows were returned from form.
            If aNewHeaders IsNot Nothing AndAlso aNewHeaders.Keys.Count > 0 Then
                'AddFields
                Me._Edited = True
                m_ChangesSaved = False
                'add new headers to class field value
                iNewInsertAt = aHeaderOrder.Count - 1
                ' The new columns all go in at the same index, so they are inserted from the last
                ' header to the first. Each insert pushes the earlier ones right, and the final
                ' order matches aHeaderOrder. For example, with A, B, C at index 3: C goes in,
                ' then B pushes C to 4, then A lands at 3, giving A, B, C.
                For i = 0 To aHeaderOrder.Count - 1
                    'adding the new header to the existing headers returns 
                    'an error if a header of the same name is not unique.
                    'Adding new headers to the end of the list
                    'can result in the UI moving the new column to a completely
                    'diffeent location than what the user wanted.
                    'therefore, inserting new header to the position
                    'determined by the user.
                    'then must insert the corresponding column.
                    'the aHeaderOrder dictates the order in which these new fields
                    'were in the ui.

                    'set hash index corresponding to the next header to be added.
                    iNewInsertAt = aHeaderOrder.Count - 1 - i
                    'Insert the new header into the m_oHeadersHash
                    m_oHeadersHash.Add( _
                                aHeaderOrder(iNewInsertAt), _
                                aNewHeaders(aHeaderOrder(iNewInsertAt)))
                    'insert the corresponding new column into the data grid.
                    oFldColumn = New DataGridViewTextBoxColumn
                    With oFldColumn
                        .HeaderText = m_oHeadersHash(aHeaderOrder(iNewInsertAt))
                        ' The "fld-" and "grp-" prefixes are how columns are told apart.
                        ' RemoveColumn_Click relies on the exact name "fld-Device ID".
                        .Name = "fld-" & m_oHeadersHash(aHeaderOrder(iNewInsertAt))
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .CellTemplate.Style = Me.NormalStyle
                        .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                        .HeaderCell.ContextMenuStrip = Me.ColumnMenu
                        ' A field added next to a frozen column is frozen too, so it stays with
                        ' the frozen block.
                        .Frozen = bFrozen
                    End With
                    Me.PLGridView.Columns.Insert(iIndex, oFldColumn)
                Next
            End If
        ElseIf sender.name.contains("Group") _
        OrElse sender.name.contains("Grp") Then
            'adding groups
            oDlgAddField = New frmAddFieldGroup(m_oHeadersHash, _
                                       DataMethods.m_aCheckedGroups, "group")
            oDlgAddField.ShowDialog()
            oGrpHash = oDlgAddField.ReturnNewHeaders
            aHeaderOrder = oDlgAddField.ReturnHeaderOrder
            oDlgAddField = Nothing
            'determining that a cancel occured by checking
            'that no new rows were returned from form.
            If oGrpHash IsNot Nothing AndAlso oGrpHash.Keys.Count > 0 Then
                'AddFields
                Me._Edited = True
                m_ChangesSaved = False
                ' Group columns are always appended at the end, whatever column was clicked.
                For i = 0 To aHeaderOrder.Count - 1
                    Me.m_oHeadersHash.Add( _
                        aHeaderOrder(i).ToString, _
                        oGrpHash(aHeaderOrder(i)))
                    ' Stored upper-cased because RemoveColumn_Click removes entries by the
                    ' upper-cased header text.
                    DataMethods.m_oGroupNames.Add(oGrpHash(aHeaderOrder(i)).ToString.ToUpper)

                    oGroupCol = New DataGridViewCheckBoxColumn
                    With oGroupCol
                        .HeaderText = m_oHeadersHash(aHeaderOrder(i))
                        .Name = "grp-" & m_oHeadersHash(aHeaderOrder(i))
                        .CellTemplate.Style = Me.GroupStyle
                        .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                        .HeaderCell.ContextMenuStrip = Me.ColumnMenu
                    End With

                    'Add column to end of grid
                    Me.PLGridView.Columns.Add(oGroupCol)

                    Me.PLGridView.Columns(Me.PLGridView.Columns.Count - 1).ContextMenuStrip = Me.ColumnMenu
                Next
            End If
        End If
        ' Afterwards the first cell of the insert column is selected, but only when that index is
        ' still a real column and a row exists.
        DeselectAllCells()
        If Me.PLGridView.RowCount > 0 _
        AndAlso iIndex >= 0 _
        AndAlso iIndex < Me.PLGridView.ColumnCount Then
            Me.PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            Me.PLGridView.Item(iIndex, 0).Selected = True
        End If
    End Sub

    Private Sub RemoveColumn_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles mnuRemoveField.Click, ColMnuRemoveCol.Click

        If Me.PLGridView.SelectedColumns.Count = 0 Then
            DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-RemoveSelZeroColMsg")), _
            CStr(Language.DISPLAYTEXT("InfoDlg-RemoveSelZeroColMsgTitle")), _
            Windows.Forms.MessageBoxButtons.OK, _
            Windows.Forms.MessageBoxIcon.Information, _
            Windows.Forms.MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        ' Device ID is checked before anything is removed, so a selection that includes it removes
        ' nothing at all.
        If Me.PLGridView.SelectedColumns.Count > 0 _
        AndAlso Me.PLGridView.Columns("fld-Device ID").Selected = True Then
            DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-DevIDRemoveMsg")), _
            CStr(Language.DISPLAYTEXT("InfoDlg-DevIDMsgTitle")), _
            Windows.Forms.MessageBoxButtons.OK, _
            Windows.Forms.MessageBoxIcon.Information, _
            Windows.Forms.MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        With Me.PLGridView
            ' The loop runs once per column selected at the start and always takes item 0, because
            ' each removal shrinks SelectedColumns.
            For i As Integer = 1 To .SelectedColumns.Count
                If PLGridView.SelectedColumns.Item(0).Name = "fld-Device ID" Then
                    'device id cannot be removed
                    DataMethods.TPMessageBox(CStr(Language.DISPLAYTEXT("InfoDlg-DevIDRemoveMsg")), _
                        CStr(Language.DISPLAYTEXT("InfoDlg-DevIDMsgTitle")), _
                        Windows.Forms.MessageBoxButtons.OK, _
                        Windows.Forms.MessageBoxIcon.Information, _
                        Windows.Forms.MessageBoxDefaultButton.Button1)
                Else
                    'remove header from hashtable 

                    m_oHeadersHash.Remove(.SelectedColumns(0).HeaderText.ToUpper)
                    ' A group column's name is removed from the group name list as well as from
                    ' the header table.
                    DataMethods.m_oGroupNames.Remove(.SelectedColumns(0).HeaderText.ToUpper)

                    'have to remove column headers one at a time!
                    .Columns.Remove(.SelectedColumns.Item(0))
                    Me._Edited = True
                End If
            Next

            'change the selection property back to cell select
            .SelectionMode = DataGridViewSelectionMode.CellSelect
        End With
        ' Keeps m_iCol a valid column index. With no columns left it becomes -1, which
        ' AddFieldOrGrp_Click treats as "append".
        If m_iCol > Me.PLGridView.ColumnCount - 1 Then
            'if the remaining column count exceeds max array index
            m_iCol = Me.PLGridView.ColumnCount - 1
        End If

    End Sub

#End Region

End Class
