' Reorders the entries of the DataView list view while keeping its join entries (Tag "J") in
' allowed positions among the R, Q and A entries. The Alt-key handler and the toolbar handler both
' take the first selected entry, refuse some join moves with a message, and pass its index with a
' direction code (0 up, 1 down, 2 top, 3 bottom) to MoveItem. MoveItem may delete a neighbouring
' join, or stop with a message instead of moving. Up and down moves go through SwapItems; top and
' bottom moves shift Text, Tag and ForeColor between the existing rows. After a move attempt, each
' handler calls BuildExport(True) if m_bDataLoaded is set.
Imports System.Security.Cryptography

Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

#Region " Code to Move Items "
    '* Direction : 0=Up , 1 = Down , 2 = Top , 3 = Bottom 
    Private Sub MoveItem(ByVal Direction As Integer, ByVal ItemIndex As Integer)
        ' Out-of-range indexes are clamped into the list, so -1 becomes 0 and an index past the
        ' end becomes the last row. With an empty list the second clamp gives -1, and the count
        ' check below then keeps that value away from any item access.
        If ItemIndex < 0 Then ItemIndex = 0
        If ItemIndex > DataView.Items.Count - 1 Then ItemIndex = DataView.Items.Count - 1

        ' A list of zero or one entries has nothing to reorder, so every direction does nothing.
        If DataView.Items.Count > 1 Then
            Dim bPartialMove As Boolean
            Dim i As Integer
            Dim OldIndex As Integer
            Dim ItemName As String
            Dim ItemValue As String
            Dim LVItem As ListViewItem
            Dim ItemFore As Color

            '**************************************************************************
            '*&* Control Array for Item Move
            '**************************************************************************
            Select Case Direction
            '* Move Up
            Case 0
                bPartialMove = True
                ' If the row being moved up is the last row and is itself a join, that trailing
                ' join is deleted. bPartialMove turns False, so nothing else happens.
                If (Me.DataView.Items.Count - 1 = ItemIndex) AndAlso (Me.DataView.Items.Item(Me.DataView.Items.Count - 1).Tag.ToString = "J") Then
                    LVItem = Me.DataView.Items(Me.DataView.Items.Count - 1)
                    Me.DataView.Items.Remove(LVItem)
                    bPartialMove = False
                End If

                If bPartialMove Then
                    ' Row 0 cannot go higher, so the request simply returns.
                    If ItemIndex = 0 Then Exit Sub
                    ' The test fails only for a join in row 1, because row 0 has already returned.
                    ' So a join is never moved up into the top row, and such a request ends
                    ' without a message.
                    If IsNumeric(Me.DataView.Items(ItemIndex).Tag) OrElse ((Me.DataView.Items(ItemIndex).Tag.ToString = "J") AndAlso (Me.DataView.Items(ItemIndex).Index > 1)) OrElse (Me.DataView.Items(ItemIndex).Tag.ToString <> "J") Then
                        ' Moving the last row up when a join sits directly above it deletes that
                        ' join instead of moving anything. For example, [Q, J, A] with ItemIndex 2
                        ' becomes [Q, A] and A stays where it was.
                        If (ItemIndex = Me.DataView.Items.Count - 1) AndAlso (Me.DataView.Items(ItemIndex - 1).Tag.ToString = "J") Then
                            '	No Join allowed on the very bottom of the list and a Move up and then down will remove it from the bottom too.
                            DataView.Items.RemoveAt(ItemIndex - 1)
                            TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        ElseIf (Me.DataView.Items.Item(ItemIndex).Tag.ToString = "J") AndAlso (ItemIndex - 2 >= 0) Then
                            '	Two Join levels may not be adjacent
                            Select Case Me.DataView.Items.Item(ItemIndex - 2).Tag.ToString
                            ' A join moving up would end next to the entry two rows above it. If
                            ' that entry is R, Q or A the can't-join message is shown; if it is
                            ' another join the can't-move-join message is shown. In both cases
                            ' nothing moves, while other tags, such as numeric ones, let the join
                            ' pass.
                            Case "R", "Q", "A", "J"
                                If Not (Me.DataView.Items.Item(ItemIndex - 2).Tag.ToString = "J") Then
                                    TPMessageBox(DISPLAYTEXT("TB2ClkCantJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                Else
                                    TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                            End Select
                        End If

                        '	Remove Parent JOIN
                        If ItemIndex > 1 Then
                            ' For an entry sandwiched between two joins, SwapItems is called with
                            ' offset -1 and the row then at ItemIndex is removed. One message is
                            ' shown and the routine ends without reaching the normal swap at the
                            ' end of this branch.
                            If (Me.DataView.Items.Item(ItemIndex - 1).Tag.ToString = "J") AndAlso (Me.DataView.Items.Item(ItemIndex + 1).Tag.ToString = "J") Then
                                SwapItems(ItemIndex, -1)
                                DataView.Items.RemoveAt(ItemIndex)
                                'Remove Child JOIN
                                TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If

                        '	Remove Consecutive duplicated joins

                        '	Look below the joins for non-join item
                        If (ItemIndex >= 1) AndAlso (ItemIndex + 1 < Me.DataView.Items.Count) Then
                            ' When the row above is a join and the row below is R, Q or A, the
                            ' join above is deleted and the entry stays put. For example, [R, J,
                            ' Q, A] moving Q (index 2) becomes [R, Q, A].
                            If Me.DataView.Items.Item(ItemIndex - 1).Tag.ToString = "J" Then
                                Select Case Me.DataView.Items.Item(ItemIndex + 1).Tag.ToString
                                Case "R", "Q", "A"
                                    DataView.Items.RemoveAt(ItemIndex - 1)
                                    TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End Select
                            End If
                        End If

                        '	Look above the joins for non-join item
                        If (ItemIndex) > 1 AndAlso ((ItemIndex + 1) <= (Me.DataView.Items.Count - 1)) Then
                            ' A join directly below, with R, Q or A directly above, is deleted.
                            ' Unlike the previous check, the routine carries on to the swap. The
                            ' removed row lies below ItemIndex, so the index still points at the
                            ' moving entry.
                            If (Me.DataView.Items.Item(ItemIndex + 1).Tag.ToString = "J") Then
                                Select Case Me.DataView.Items.Item(ItemIndex - 1).Tag.ToString
                                Case "R", "Q", "A"
                                    DataView.Items.RemoveAt(ItemIndex + 1)
                                    TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                End Select
                            End If
                        End If

                        ' From row 3 down, an R, Q or A entry with a join two rows above has that
                        ' join removed before the swap. ItemIndex drops by one because the removal
                        ' shifts the entry up a row. For example, [Q, J, R, A] moving A (3)
                        ' becomes [Q, R, A], and SwapItems is then called with index 2.
                        If ItemIndex - 2 >= 1 Then
                            If (Me.DataView.Items.Item(ItemIndex - 2).Tag.ToString = "J") AndAlso ("RQA".Contains(Me.DataView.Items.Item(ItemIndex).Tag.ToString.ToUpper)) Then
                                DataView.Items.RemoveAt(ItemIndex - 2)
                                ItemIndex -= 1
                                TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            End If
                        End If
                        '**************************************************************************
                        '*&* End of Control Array for Item Move Up
                        '**************************************************************************
                        SwapItems(ItemIndex, -1)
                    End If

                End If
                'End of Partial move

                '* Move Down
            Case 1
                ' The last row cannot move down, so only rows above it enter this branch.
                If Me.DataView.Items(ItemIndex).Index < (Me.DataView.Items.Count - 1) Then
                    bPartialMove = True
                    If (Me.DataView.Items.Count - 1 = ItemIndex) AndAlso (Not IsNumeric(Me.DataView.Items(2).Tag)) AndAlso (Me.DataView.Items(2).Tag = "J") Then
                        LVItem = Me.DataView.Items(2)
                        Me.DataView.Items.Remove(LVItem)
                        bPartialMove = False
                    End If

                    If bPartialMove AndAlso (((Me.DataView.Items.Item(ItemIndex).Tag.ToString = "J") And (Me.DataView.Items(ItemIndex).Index < Me.DataView.Items.Count - 1)) Or Not (Me.DataView.Items.Item(ItemIndex).Tag.ToString = "J")) Then

                        ' When the top row moves down over a join that is not the last row, the
                        ' join is deleted and the entry stays at the top. For example, [R, J, Q]
                        ' with ItemIndex 0 becomes [R, Q].
                        If (ItemIndex = 0) AndAlso ((ItemIndex + 1) < (Me.DataView.Items.Count - 1)) AndAlso (Me.DataView.Items.Item(ItemIndex + 1).Tag.ToString = "J") Then
                            'Remove the top item is a join
                            DataView.Items.RemoveAt(ItemIndex + 1)
                            TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        ElseIf (Me.DataView.Items.Item(ItemIndex).Tag.ToString = "J") AndAlso ((ItemIndex + 2) <= (Me.DataView.Items.Count - 1)) Then
                            ' This mirrors the upward rule: a join moving down would land next to
                            ' the row two below it. R, Q or A there gives the can't-join message,
                            ' a join gives the can't-move-join message, and the move is abandoned.
                            ' A join in the second-last row skips this test because there is no
                            ' row two below it.
                            Select Case Me.DataView.Items.Item(ItemIndex + 2).Tag.ToString
                            Case "R", "Q", "A", "J"
                                '	Two Join levels may not be adjacent
                                If Not (Me.DataView.Items.Item(ItemIndex + 2).Tag.ToString = "J") Then
                                    TPMessageBox(DISPLAYTEXT("TB2ClkCantJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                Else
                                    TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                            End Select
                        End If

                        ' This check needs a row above and at least two rows below. An entry
                        ' between two joins is passed to SwapItems with offset 1, the row then at
                        ' ItemIndex is removed, and the routine ends after one message.
                        If (ItemIndex > 0) AndAlso (ItemIndex <= (Me.DataView.Items.Count - 3)) Then
                            '	Delete Parent JOIN
                            If (Me.DataView.Items.Item(ItemIndex - 1).Tag.ToString = "J") AndAlso (Me.DataView.Items.Item(ItemIndex + 1).Tag.ToString = "J") Then
                                '   Remove a Parent and its ONE child JOIN
                                SwapItems(ItemIndex, 1)
                                DataView.Items.RemoveAt(ItemIndex)
                                'Remove Child JOIN
                                TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If

                        '	Remove Consecutive duplicated joins

                        If (ItemIndex >= 1) AndAlso (ItemIndex <= (Me.DataView.Items.Count - 2)) Then
                            ' A join directly below, with R, Q or A directly above, is deleted and
                            ' the routine ends with the entry unmoved. For example, [A, R, J, Q]
                            ' moving R (1) becomes [A, R, Q].
                            If (Me.DataView.Items.Item(ItemIndex + 1).Tag.ToString = "J") Then
                                Select Case Me.DataView.Items.Item(ItemIndex - 1).Tag.ToString
                                Case "R", "Q", "A"
                                    DataView.Items.RemoveAt(ItemIndex + 1)
                                    TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End Select
                            End If
                        End If

                        ' A join two rows below an R, Q or A entry is removed before the swap.
                        ' ItemIndex needs no change since the deleted row lies below it.
                        If ((ItemIndex + 2) <= (Me.DataView.Items.Count - 1)) Then
                            If (Me.DataView.Items.Item(ItemIndex + 2).Tag.ToString = "J") AndAlso ("RQA".Contains(Me.DataView.Items.Item(ItemIndex).Tag.ToString.ToUpper)) Then
                                DataView.Items.RemoveAt(ItemIndex + 2)
                                TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            End If
                        End If
                        '**************************************************************************
                        '*&* End of Control Array for Item Move Down
                        '**************************************************************************

                        SwapItems(ItemIndex, 1) 'down a Join is OK
                    End If

                End If
                '* Move To Top
            Case 2
                If ItemIndex = 0 Then Exit Sub
                If (Me.DataView.Items(ItemIndex).Index <> 0) And (Me.DataView.Items.Count - 1 > 0) Then
                    ' Text, Tag and ForeColor are saved because the move copies these three values
                    ' between existing rows rather than moving the ListViewItem, so any other row
                    ' data stays where it is. The Tag is saved as a String, so a numeric Tag comes
                    ' back in its string form.
                    OldIndex = Me.DataView.Items(ItemIndex).Index
                    ItemName = Me.DataView.Items(ItemIndex).Text
                    ItemValue = CType(Me.DataView.Items(ItemIndex).Tag, String)
                    ItemFore = Me.DataView.Items(ItemIndex).ForeColor
                    ' A join directly below the entry is deleted when the row above is R, Q, A or
                    ' a join. OldIndex needs no change because the removed row is below it.
                    If (OldIndex + 1 <= (Me.DataView.Items.Count - 1)) AndAlso (Me.DataView.Items.Item(OldIndex + 1).Tag.ToString = "J") Then
                        '	Delete Parent JOIN
                        Select Case Me.DataView.Items.Item(OldIndex - 1).Tag.ToString
                        Case "R", "Q", "A", "J"
                            '	Remove a Parent and its ONE child JOIN
                            DataView.Items.RemoveAt(OldIndex + 1)
                            TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        End Select
                    ElseIf (OldIndex - 1 >= 0) AndAlso (Me.DataView.Items(OldIndex - 1).Tag.ToString = "J") Then
                        '	Removing an item after a join
                        If (OldIndex + 1 <= (Me.DataView.Items.Count - 1)) Then
                            ' With a join directly above and R, Q or A directly below, the join
                            ' above is deleted and OldIndex drops by one to follow the entry.
                            Select Case Me.DataView.Items(OldIndex + 1).Tag.ToString
                            Case "R", "Q", "A"
                                DataView.Items.RemoveAt(OldIndex - 1)
                                OldIndex -= 1
                                TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            End Select
                        Else
                            '	Removing an item after a join
                            DataView.Items.RemoveAt(OldIndex - 1)
                            ' When the entry is the last row, the join above is always deleted.
                            ' Both OldIndex and ItemIndex drop by one so they keep pointing at the
                            ' entry.
                            OldIndex -= 1
                            ItemIndex -= 1
                            TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        End If
                    End If

                    ' Each row from OldIndex toward row 1 takes the values of the row above it, so
                    ' no value is overwritten before it is copied; row 0 then gets the saved
                    ' values. For example, [Q, R, A] with OldIndex 2 becomes [A, Q, R].
                    For i = OldIndex To 1 Step -1
                        Me.DataView.Items(i).Text = Me.DataView.Items(i - 1).Text
                        Me.DataView.Items(i).Tag = Me.DataView.Items(i - 1).Tag
                        Me.DataView.Items(i).ForeColor = Me.DataView.Items(i - 1).ForeColor
                    Next i
                    Me.DataView.Items(0).Text = ItemName
                    Me.DataView.Items(0).Tag = ItemValue
                    Me.DataView.Items(0).ForeColor = ItemFore
                    ' Selection belongs to the row, not to the copied values, so the old rows are
                    ' cleared before row 0 is selected.
                    Me.DataView.Items(ItemIndex).Selected = False
                    Me.DataView.Items(OldIndex).Selected = False
                    Me.DataView.Items(0).Selected = True

                End If

                '* Move To Bottom
            Case 3
                If ItemIndex = (Me.DataView.Items.Count - 1) Then Exit Sub
                If (Me.DataView.Items(ItemIndex).Index <> Me.DataView.Items.Count) AndAlso (Me.DataView.Items.Count - 1 > 0) Then
                    ' As in the move to the top, only Text, Tag (saved as a String) and ForeColor
                    ' travel; the rows themselves stay in place.
                    OldIndex = Me.DataView.Items(ItemIndex).Index
                    ItemName = Me.DataView.Items(ItemIndex).Text
                    ItemValue = CType(Me.DataView.Items(ItemIndex).Tag, String)
                    ItemFore = Me.DataView.Items(ItemIndex).ForeColor

                    ' A join directly below the entry is deleted when the entry is the top row or
                    ' the row above is R, Q, A or a join.
                    If (OldIndex + 1 <= (Me.DataView.Items.Count - 1)) AndAlso (Me.DataView.Items.Item(OldIndex + 1).Tag.ToString = "J") Then
                        '	Removing a Join and a Parent
                        If (OldIndex - 1 >= 0) Then
                            Select Case Me.DataView.Items.Item(OldIndex - 1).Tag.ToString
                            Case "R", "Q", "A", "J"
                                '   Remove a Parent and its ONE child JOIN
                                DataView.Items.RemoveAt(OldIndex + 1)
                                TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            End Select
                        Else
                            '   Remove a At Top Parent and its ONE child JOIN
                            DataView.Items.RemoveAt(OldIndex + 1)
                            TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        End If
                    ElseIf (OldIndex - 1 >= 0) AndAlso (Me.DataView.Items.Item(OldIndex - 1).Tag.ToString = "J") Then
                        '	Removing an item after a join
                        Select Case Me.DataView.Items.Item(OldIndex + 1).Tag.ToString
                        ' A join directly above is deleted only when the row below is R, Q or A,
                        ' and OldIndex then follows the entry up one row. A row below always
                        ' exists here, because the last row returned earlier.
                        Case "R", "Q", "A"
                            DataView.Items.RemoveAt(OldIndex - 1)
                            OldIndex -= 1
                            TPMessageBox(DISPLAYTEXT("TB2JoinRemoved"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        End Select
                    End If

                    ' Count is read after any removal. Each row from OldIndex to the second-last
                    ' takes the values of the row below it, and the last row gets the saved
                    ' values. For example, [A, Q, R] with OldIndex 0 becomes [Q, R, A].
                    For i = OldIndex To Me.DataView.Items.Count - 2 Step 1
                        Me.DataView.Items(i).Text = Me.DataView.Items(i + 1).Text
                        Me.DataView.Items(i).Tag = Me.DataView.Items(i + 1).Tag
                        Me.DataView.Items(i).ForeColor = Me.DataView.Items(i + 1).ForeColor
                    Next i
                    Me.DataView.Items(Me.DataView.Items.Count - 1).Text = ItemName
                    Me.DataView.Items(Me.DataView.Items.Count - 1).Tag = ItemValue
                    Me.DataView.Items(Me.DataView.Items.Count - 1).ForeColor = ItemFore
                    Me.DataView.Items(OldIndex).Selected = False
                    Me.DataView.Items(Me.DataView.Items.Count - 1).Selected = True

                End If

            End Select

        End If

    End Sub

#End Region 'Code to move Items

    Private Sub DataView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataView.KeyDown
        'Alt plus up, down, pgup, pgdn move items.

        If (e.Alt) AndAlso (Me.DataView.SelectedItems.Count > 0) Then
            Dim bKeyUsed As Boolean
            Select Case e.KeyCode
            Case Keys.Up
                ' bKeyUsed is set whenever MoveItem is called, whether or not MoveItem ends up
                ' changing the list.
                bKeyUsed = True
                ' Alt+Up, Alt+Down, Alt+PageUp and Alt+PageDown map to directions 0 to 3. Only the
                ' first selected entry moves. As with the toolbar, the join checks are made
                ' before calling MoveItem.
                MoveItem(0, DataView.SelectedItems.Item(0).Index)
            Case Keys.Down
                ' A join in the second-last row would become the last row, which MoveItem's
                ' downward rules do not catch, so the move is refused here with a message.
                If (CType(DataView.SelectedItems.Item(0).Tag, String) = "J") AndAlso (DataView.SelectedItems.Item(0).Index = DataView.Items.Count - 2) Then
                    TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Else
                    bKeyUsed = True
                    MoveItem(1, DataView.SelectedItems.Item(0).Index)
                End If
            Case Keys.PageUp
                ' Joins are never sent to the top or bottom: PageUp and PageDown refuse them
                ' outright.
                If CType(DataView.SelectedItems.Item(0).Tag, String) = "J" Then
                    TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Else
                    bKeyUsed = True
                    MoveItem(2, DataView.SelectedItems.Item(0).Index)
                End If
            Case Keys.PageDown
                If CType(DataView.SelectedItems.Item(0).Tag, String) = "J" Then
                    TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Else
                    bKeyUsed = True
                    MoveItem(3, DataView.SelectedItems.Item(0).Index)
                End If
            End Select
            ' Only after a move attempt, and only once data has been loaded, is the export
            ' rebuilt. DoEvents then processes pending window messages.
            If (m_bDataLoaded) And (bKeyUsed) Then
                BuildExport(True)
                Application.DoEvents()
            End If

        End If
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Every button acts on the first selected entry, so with nothing selected the user is
        ' prompted and nothing runs.
        If Me.DataView.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("TB1ClkSelItem"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Dim bMoved As Boolean
        '**************************************************************************
        '*&* Control Array for ToolBar Clicks
        '**************************************************************************
        Select Case Me.ToolBar1.Buttons.IndexOf(e.Button)

        ' Buttons are identified by their position in ToolBar1.Buttons: 0 top, 1 up, 2 down and 3
        ' bottom, mapped to MoveItem directions 2, 0, 1 and 3. A join cannot be sent to the top.
        Case 0
            If CType(Me.DataView.SelectedItems.Item(0).Tag, String) = "J" Then
                TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Else
                bMoved = True
                MoveItem(2, Me.DataView.SelectedItems.Item(0).Index)
            End If
        Case 1
            ' A join in row 1 would become the top row, so it is refused with a message instead of
            ' reaching MoveItem.
            If (CType(Me.DataView.SelectedItems.Item(0).Tag, String) = "J") AndAlso (Me.DataView.SelectedItems.Item(0).Index = 1) Then
                TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Else
                bMoved = True
                MoveItem(0, Me.DataView.SelectedItems.Item(0).Index)
            End If
        Case 2
            ' The same rule as Alt+Down applies: a join in the second-last row may not move to the
            ' bottom.
            If (CType(Me.DataView.SelectedItems.Item(0).Tag, String) = "J") AndAlso (Me.DataView.SelectedItems.Item(0).Index = Me.DataView.Items.Count - 2) Then
                TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Else
                bMoved = True
                MoveItem(1, Me.DataView.SelectedItems.Item(0).Index)
            End If
        Case 3
            ' Joins are never moved to the bottom.
            If CType(Me.DataView.SelectedItems.Item(0).Tag, String) = "J" Then
                TPMessageBox(DISPLAYTEXT("TB2CantMoveJoin"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Else
                bMoved = True
                MoveItem(3, Me.DataView.SelectedItems.Item(0).Index)
            End If
        End Select

        '**************************************************************************
        '*&* End of Control Array for ToolBar Clicks
        '**************************************************************************

        If (m_bDataLoaded) And (bMoved) Then
            ' bMoved is set only when MoveItem was called, so refused moves and unmatched buttons
            ' skip the export rebuild.
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

End Class
End Namespace
