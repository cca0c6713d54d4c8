Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports ContextTaskPane
Imports TPParticipantListLib.DataGridPrinter

Public Class frmPrintList

  Private mPrintDocument As New PrintDocument()
  Private mDataGridViewPrinter As DataGridViewPrinter
  Private mGrid As DataGridView
  Private mGridPrinter As DataGridPrinter
  Private mListName As String

  Public Shared Landscape As Boolean

  Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

    mGridPrinter = New DataGridPrinter(ReturnGridForPrinting, mListName)
    With mGridPrinter
      .Print(PrintAction.PrintToPrinter)
    End With

    mGridPrinter = Nothing

  End Sub

  Private Sub mPrintDocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

    ' Print the content of the DataGridView
    If mDataGridViewPrinter.DrawDataGridView(e.Graphics) Then

      ' If on return value is True, it means that there are more pages to print.
      ' Because printing is done in a loop, then the HasMorePages should be true.
      e.HasMorePages = True
    End If

  End Sub

  Public Sub SetFormText()

    Me.Text = CType(Language.DISPLAYTEXT.Item("PrintList"), String)
    lblTitle.Text = CType(Language.DISPLAYTEXT.Item("SelectFieldsPrint"), String)
    btnPrint.Text = CType(Language.DISPLAYTEXT.Item("Print"), String)
    btnChkAll.Text = CType(Language.DISPLAYTEXT.Item("ChkAll"), String)
    btnClose.Text = CType(Language.DISPLAYTEXT.Item("Close"), String)
    btnPreview.Text = CType(Language.DISPLAYTEXT.Item("Preview"), String)
    cboPage.Items.Add(Language.DISPLAYTEXT.Item("Portrait"))
    cboPage.Items.Add(Language.DISPLAYTEXT.Item("Landscape"))
    lblOrientation.Text = CType(Language.DISPLAYTEXT.Item("Orientation"), String)

  End Sub

  Private Sub btnChkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChkAll.Click

    For i As Integer = 0 To lvFields.Items.Count - 1

      lvFields.Items.Item(i).Checked = True

    Next

  End Sub

  Public Sub New(ByVal grid As DataGridView, ByVal listname As String)

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    SetFormText()

    ' This needs the items that SetFormText adds. It fires SelectedIndexChanged, which resets the
    ' shared Landscape to portrait each time the dialog opens.
    cboPage.SelectedIndex = 0

    mGrid = grid
    ' Drops everything from the last dot, so "Members.xml" becomes "Members". A name with no dot
    ' is kept whole.
    If listname.LastIndexOf(".") >= 0 Then
      mListName = listname.Remove(listname.LastIndexOf("."))
    Else
      mListName = listname
    End If

    FillList()

  End Sub

  Public Sub FillList()

    lvFields.BeginUpdate()

    Dim int As Integer
    Dim DispIndex As Integer

    'Quick First Table.
    Dim ITemList(mGrid.ColumnCount - 1) As ListViewItem

    For int = 0 To mGrid.ColumnCount - 1

      'Which index are we in.
      DispIndex = mGrid.Columns.Item(int).DisplayIndex

      ' Slotting by DisplayIndex lists the fields in on-screen order. Tag keeps the column Name
      ' for the removal in ReturnGridForPrinting.
      ITemList(DispIndex) = New ListViewItem(mGrid.Columns.Item(int).HeaderText)
      ITemList(DispIndex).Tag = mGrid.Columns.Item(int).Name

    Next

    lvFields.Items.AddRange(ITemList)

    'First Four.
    For int = 0 To 3

      ' Guards lists with fewer than four columns.
      If Not lvFields.Items.Count <= int Then
        lvFields.Items.Item(int).Checked = True
      End If

    Next

    lvFields.EndUpdate()

  End Sub

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Me.Close()
  End Sub

  Private Function ReturnGridForPrinting() As DataGridView

    Dim GridView As DataGridView
    Dim DataList() As DataGridViewColumn
    Dim int As Integer
    Dim DispIndex As Integer

    GridView = New DataGridView With {.AllowUserToAddRows = False}
    ReDim DataList(mGrid.Columns.Count - 1)
    Dim InArray(mGrid.Rows.Count - 1) As DataGridViewRow
    mGrid.Rows.CopyTo(InArray, 0)

    For int = 0 To DataList.Length - 1

      DispIndex = mGrid.Columns.Item(int).DisplayIndex

      ' Only the exact text box type stays text. Any other column type, subclasses included,
      ' becomes a check box column.
      If mGrid.Columns.Item(int).GetType Is GetType(DataGridViewTextBoxColumn) Then
        DataList(DispIndex) = New DataGridViewTextBoxColumn
      Else
        DataList(DispIndex) = New DataGridViewCheckBoxColumn
      End If

      DataList(DispIndex).HeaderText = mGrid.Columns.Item(int).HeaderText
      DataList(DispIndex).Name = mGrid.Columns.Item(int).Name

    Next

    GridView.Columns.AddRange(DataList)

    If Not InArray.Length < 1 Then

      ' One row per source row; the grid has no blank new row (under Mono values written into it
      ' are lost). Rows.Add needs a count of at least 1, hence the guard.
      GridView.Rows.Add(InArray.Length)

    End If

    For int = 0 To InArray.Length - 1

      For DispIndex = 0 To DataList.Length - 1

        ' DataList is in display order, not source order, so each cell is looked up by column
        ' name.
        GridView.Rows(int).Cells(DispIndex).Value = InArray(int).Cells.Item(DataList(DispIndex).Name).Value

      Next

    Next

    For int = 0 To lvFields.Items.Count - 1

      If Not lvFields.Items.Item(int).Checked Then

        ' Columns are removed only after all cells are filled, so the copy loop sees every column.
        GridView.Columns.Remove(lvFields.Items.Item(int).Tag.ToString)

      End If

    Next

    Return GridView

  End Function

  Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

    mGridPrinter = New DataGridPrinter(ReturnGridForPrinting, mListName)
    mGridPrinter.Print(PrintAction.PrintToPreview)

    mGridPrinter = Nothing

  End Sub

  Private Sub cboPage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPage.SelectedIndexChanged
    ' 0 is portrait, 1 is landscape
    Landscape = (cboPage.SelectedIndex <> 0)
  End Sub

End Class
