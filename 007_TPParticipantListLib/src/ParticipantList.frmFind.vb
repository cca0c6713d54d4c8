' Provides a find-and-replace dialog over a DataGridView that the caller hands to the constructor,
' along with two ArrayLists of earlier search and replace texts. Load copies those histories into
' the combo boxes, and each button click that uses a new text adds it to the same list objects, so
' the caller keeps the history after the dialog closes. Find and single Replace go through
' FindOrReplaceValue, which matches whole cell text without regard to case, skips check-box and
' empty cells, and moves the grid's selection to the hit. Replace All walks the grid itself. The
' Find tab uses cboFind and the Replace tab uses cboFind2, and each handler keeps both in step.
#Region "Imports"

#End Region

Public Class frmFind

#Region "Variable declarations"
    ''' <summary>
    ''' This grid is only a placeholder. The constructor replaces it with the caller's grid, so
    ''' every search and edit acts on that grid.
    ''' </summary>
    Private PLGridView As New DataGridView
    ''' <summary>
    ''' The constructor replaces this with the caller's list, so additions made here go into the
    ''' caller's history.
    ''' </summary>
    Private m_SearchList As New ArrayList
    Private m_ReplaceList As New ArrayList
#End Region

    ''' <summary>
    ''' Sets the captions from the Language lookup. It is called from Load, after
    ''' InitializeComponent has created the controls. The Find tab and the form title share one key.
    ''' </summary>
    Private Sub FillFormText()
        Me.btnFind.Text = Language.DISPLAYTEXT("frmFind-FindNext")
        Me.btnFind2.Text = Language.DISPLAYTEXT("frmFind-FindNext")
        Me.btnReplace.Text = Language.DISPLAYTEXT("frmFind-Replace")
        Me.btnReplaceAll.Text = Language.DISPLAYTEXT("frmFind-ReplaceAll")
        Me.lblFind1.Text = Language.DISPLAYTEXT("frmFind-lblFind")
        Me.lblFind2.Text = Language.DISPLAYTEXT("frmFind-lblFind")
        Me.lblReplace.Text = Language.DISPLAYTEXT("frmFind-lblReplace")
        Me.tabFind.Text = Language.DISPLAYTEXT("InfoDlg-btnFind")
        Me.tabReplace.Text = Language.DISPLAYTEXT("frmFind-Replace")
        Me.Text = Language.DISPLAYTEXT("InfoDlg-btnFind")
    End Sub

#Region "Replacing"
    ''' <summary>
    ''' Replaces one match. In replace mode, FindOrReplaceValue checks the selected cell itself
    ''' first, so after Find Next has landed on a match, this click changes that cell. If the
    ''' selected cell is not a match, the next match found is changed at once.
    ''' </summary>
    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click

        ' Purpose:   find the next match and replace it

        If PLGridView.Rows.Count < 1 Then Exit Sub

        If cboFind2.Text = "" Then Exit Sub
        ' An empty replacement text is refused, so this dialog cannot blank out cells.
        If cboReplace.Text = "" Then Exit Sub

        Call FindOrReplaceValue(cboFind2.Text, True)

        ' History is checked against cboFind2 only. A new text goes into both find combos and the
        ' shared list, so the two tabs stay in step.
        If Not cboFind2.Items.Contains(cboFind2.Text) Then
            cboFind2.Items.Add(cboFind2.Text)
            cboFind.Items.Add(cboFind2.Text)
            m_SearchList.Add(cboFind2.Text)
        End If

        If Not cboReplace.Items.Contains(cboReplace.Text) Then
            cboReplace.Items.Add(cboReplace.Text)
            m_ReplaceList.Add(cboReplace.Text)
        End If

    End Sub

    ''' <summary>
    ''' Changes every non-check-box cell whose whole text equals the search text, ignoring case. For
    ''' example, searching "ab" rewrites "AB" and "ab" but leaves "abc". It neither starts from nor
    ''' depends on the current selection.
    ''' </summary>
    Private Sub btnReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplaceAll.Click

        ' Purpose:   replace all matches in the grid

        If PLGridView.Rows.Count < 1 Then Exit Sub

        Dim lRow As Integer
        Dim iCol As Integer

        If cboFind2.Text <> "" AndAlso cboReplace.Text <> "" Then
            For lRow = 0 To PLGridView.RowCount - 1
                For iCol = 0 To PLGridView.ColumnCount - 1
                    If PLGridView(iCol, lRow).GetType Is GetType(DataGridViewCheckBoxCell) Then
                        'skip check boxes
                    ElseIf CStr(PLGridView(iCol, lRow).Value) = "" Then
                        'do nothing
                    ElseIf PLGridView(iCol, lRow).Value.ToString.ToUpper = cboFind2.Text.ToUpper Then
                        PLGridView(iCol, lRow).Value = cboReplace.Text
                    End If
                Next
            Next

            If Not cboFind2.Items.Contains(cboFind2.Text) Then
                cboFind2.Items.Add(cboFind2.Text)
                cboFind.Items.Add(cboFind2.Text)
                m_SearchList.Add(cboFind2.Text)
            End If

            If Not cboReplace.Items.Contains(cboReplace.Text) Then
                cboReplace.Items.Add(cboReplace.Text)
                m_ReplaceList.Add(cboReplace.Text)
            End If
        End If

        ' This line runs even when either combo was empty and nothing was replaced, and it selects
        ' cell (0,0).
        PLGridView(0, 0).Selected = True
    End Sub
#End Region

#Region "Finding"
    ''' <summary>
    ''' Starts at the first selected cell and scans rightward, then down row by row, then wraps to
    ''' the top and stops just before the start cell. For example, in a 3-row, 4-column grid with
    ''' row 1, column 2 selected, a find checks row 1 column 3, all of row 2, all of row 0, then row
    ''' 1 columns 0 and 1. The first match found is selected, and when Replace is True it is also
    ''' set to cboReplace.Text. If nothing matches, the start cell stays selected.
    ''' </summary>
    Private Sub FindOrReplaceValue(ByVal sVal As String, ByVal Replace As Boolean)
        ' Purpose:   find a certain value and set the pointer to it

        Dim lRow As Integer
        Dim iCol As Integer
        Dim yRow As Integer
        Dim yCol As Integer

        If PLGridView.SelectedCells.Count > 0 Then
            yRow = PLGridView.SelectedCells.Item(0).RowIndex
            yCol = PLGridView.SelectedCells.Item(0).ColumnIndex
            ' Switching SelectionMode clears the current selection, so only the start cell,
            ' reselected next, remains selected. The same switch comes before each hit is
            ' selected.
            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            PLGridView(yCol, yRow).Selected = True

            For lRow = yRow To PLGridView.RowCount - 1
                If lRow = yRow Then
                    ' In find mode the start cell is skipped, so Find Next moves past the current
                    ' match. In replace mode the start cell is checked first.
                    If Not Replace Then yCol = yCol + 1
                    For iCol = yCol To PLGridView.ColumnCount - 1
                        If PLGridView(iCol, lRow).GetType Is GetType(DataGridViewCheckBoxCell) Then
                            'skip check boxes
                        ElseIf CStr(PLGridView(iCol, lRow).Value) = "" Then
                            'do nothing
                        ElseIf PLGridView(iCol, lRow).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                            If Replace Then PLGridView(iCol, lRow).Value = cboReplace.Text
                            PLGridView(iCol, lRow).Selected = True
                            Exit Sub
                        End If
                    Next
                Else
                    For iCol = 0 To PLGridView.ColumnCount - 1
                        If PLGridView(iCol, lRow).GetType Is GetType(DataGridViewCheckBoxCell) Then
                            'skip check boxes
                        ElseIf CStr(PLGridView(iCol, lRow).Value) = "" Then
                            'do nothing
                        ElseIf PLGridView(iCol, lRow).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                            If Replace Then PLGridView(iCol, lRow).Value = cboReplace.Text
                            PLGridView(iCol, lRow).Selected = True
                            Exit Sub
                        End If
                    Next
                End If
            Next

            ' Restores the start column, which find mode advanced by one. The start cell is still
            ' the selection here, because the forward pass found nothing.
            yCol = PLGridView.SelectedCells.Item(0).ColumnIndex
            ' When the start is (0,0), the forward pass has already covered the whole grid, so
            ' there is nothing to wrap to.
            If yRow > 0 OrElse yCol > 0 Then
                For lRow = 0 To yRow
                    If lRow = yRow Then
                        ' Only columns left of the start cell are checked here. The start cell
                        ' itself was either skipped on purpose or already checked in the forward
                        ' pass.
                        For iCol = 0 To yCol - 1
                            If PLGridView(iCol, lRow).GetType Is GetType(DataGridViewCheckBoxCell) Then
                                'skip check boxes
                            ElseIf CStr(PLGridView(iCol, lRow).Value) = "" Then
                                'do nothing
                            ElseIf PLGridView(iCol, lRow).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                                PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                                PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                                If Replace Then PLGridView(iCol, lRow).Value = cboReplace.Text
                                PLGridView(iCol, lRow).Selected = True
                                Exit Sub
                            End If
                        Next
                    Else
                        For iCol = 0 To PLGridView.ColumnCount - 1
                            If PLGridView(iCol, lRow).GetType Is GetType(DataGridViewCheckBoxCell) Then
                                'skip check boxes
                            ElseIf CStr(PLGridView(iCol, lRow).Value) = "" Then
                                'do nothing
                            ElseIf PLGridView(iCol, lRow).Value.ToString.ToUpper = sVal.ToString.ToUpper Then
                                PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                                PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                                If Replace Then PLGridView(iCol, lRow).Value = cboReplace.Text
                                PLGridView(iCol, lRow).Selected = True
                                Exit Sub
                            End If
                        Next
                    End If
                Next
            End If
        Else
            ' With nothing selected, the scan begins at (0,0) and covers the grid once without
            ' wrapping.
            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            PLGridView(0, 0).Selected = True

            For lRow = 0 To PLGridView.RowCount - 1
                For iCol = 0 To PLGridView.ColumnCount - 1
                    ' In this branch check boxes are recognised by column type, rather than by
                    ' cell type as in the branch above.
                    If PLGridView.Columns.Item(iCol).GetType IsNot GetType(DataGridViewCheckBoxColumn) Then
                        If CStr(PLGridView(iCol, lRow).Value) = "" Then
                            'do nothing
                        ElseIf PLGridView(iCol, lRow).Value.ToString.ToUpper() = sVal.ToString.ToUpper Then
                            PLGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                            If Replace Then PLGridView(iCol, lRow).Value = cboReplace.Text
                            PLGridView(iCol, lRow).Selected = True
                            Exit Sub
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Handles both Find Next buttons and tells them apart by the sender's Name through a
    ''' late-bound call. btnFind reads the Find tab's combo; any other sender uses the Replace tab's
    ''' combo.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click, btnFind2.Click
        If PLGridView.Rows.Count < 1 Then Exit Sub

        If sender.name = "btnFind" Then
            ' Purpose:   find the next match of the search text

            If cboFind.Text = "" Then Exit Sub

            Call FindOrReplaceValue(cboFind.Text, False)

            ' Bookkeeping
            If Not cboFind.Items.Contains(cboFind.Text) Then
                cboFind.Items.Add(cboFind.Text)
                cboFind2.Items.Add(cboFind.Text)
                m_SearchList.Add(cboFind.Text)
            End If
        Else
            ' Purpose:   find the next match of the search text

            If cboFind2.Text = "" Then Exit Sub

            Call FindOrReplaceValue(cboFind2.Text, False)

            ' Bookkeeping
            If Not cboFind2.Items.Contains(cboFind2.Text) Then
                cboFind.Items.Add(cboFind2.Text)
                cboFind2.Items.Add(cboFind2.Text)
                m_SearchList.Add(cboFind2.Text)
            End If
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Stores the caller's grid and history lists before InitializeComponent runs; Load reads the
    ''' lists later. Because ArrayList is a reference type, the dialog shares these objects with the
    ''' caller instead of copying them. RTLAlignForm runs after InitializeComponent, once the
    ''' controls exist.
    ''' </summary>
    Public Sub New(ByRef Grid As DataGridView, ByRef SearchList As ArrayList, ByVal ReplaceList As ArrayList)
        MyBase.New()

        m_SearchList = SearchList
        m_ReplaceList = ReplaceList
        PLGridView = Grid

        InitializeComponent()
        Language.RTLAlignForm(Me)

    End Sub

    ''' <summary>
    ''' Resizes the form for each tab: 150 for the first tab and 196 for any other. The 150 value
    ''' matches the height Load sets at start.
    ''' </summary>
    Private Sub tabctrlFind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabctrlFind.SelectedIndexChanged
        If sender.selectedindex = 0 Then
            Me.Height = 150
        Else
            Me.Height = 196
        End If
    End Sub

    Private Sub frmFind_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub frmFind_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        cboFind.Focus()
        Dim i As Integer = 0

        ' Copies the caller's search history into both find combos and the replace history into
        ' cboReplace, so earlier texts appear in the drop-downs.
        If m_SearchList.Count > 0 Then
            For i = 0 To m_SearchList.Count - 1
                cboFind.Items.Add(m_SearchList.Item(i))
                cboFind2.Items.Add(m_SearchList.Item(i))
            Next
        End If
        If m_ReplaceList.Count > 0 Then
            For i = 0 To m_ReplaceList.Count - 1
                cboReplace.Items.Add(m_ReplaceList.Item(i))
            Next
        End If

        Me.Height = 150

        FillFormText()

    End Sub

End Class
