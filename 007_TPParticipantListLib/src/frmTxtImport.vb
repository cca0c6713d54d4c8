''' <summary>
''' Shows delimited text or spreadsheet text in a 50-column preview grid so the user can choose the
''' delimiter, text qualifier and starting row and column before importing. The constructor
''' normalizes line breaks, sizes the grid from the line count and fills the row and column pickers.
''' It then sets m_bInitialized so that ChangeFormat, which the option handlers call, starts
''' working. ChangeFormat rewrites the stored text as tab-separated lines and puts it on the
''' clipboard, and Paste2Grid reads it back into the cells. Import copies the grid content back
''' through the clipboard into m_sText and closes the form.
''' </summary>
Friend Class frmTxtImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Input text with line breaks normalized in the constructor; ChangeFormat derives each grid
    ''' layout from it without modifying it.
    ''' </summary>
    Private m_sInput As String
    ''' <summary>
    ''' Stays False until the constructor has built the grid and pickers, so ChangeFormat ignores
    ''' option events raised earlier.
    ''' </summary>
    Private m_bInitialized As Boolean = False
    ''' <summary>
    ''' Row numbers from 1 to the line count, each followed by a CR.
    ''' </summary>
    Private m_sRowNums As String

#Region " Windows Form Designer generated code "

    Public Sub New(ByRef FileText As String, ByVal FileType As String)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Language.RTLAlignForm(Me)
        SetFormText()

        ' For .xls and .xlsx paths the delimiter buttons are disabled, and comma, checked below,
        ' stays in effect.
        If FileType.Substring(FileType.Length - 4) = ".xls" Or FileType.Substring(FileType.Length - 4) = "xlsx" Then
            radTab.Enabled = False
            radComma.Enabled = False
            radOther.Enabled = False

            ' The title shows only the file name, the last piece after splitting the path on
            ' backslashes.
            Dim arstrTemp() As String = Split(FileType, "\", , CompareMethod.Binary)

            Text = Language.DISPLAYTEXT("txtimport-ExcelImp") & " - " & arstrTemp(arstrTemp.Length - 1)
        Else
            Dim arstrTemp() As String = Split(FileType, "\", , CompareMethod.Binary)
            Text = Language.DISPLAYTEXT("txtimport-TxtImp") & " - " & arstrTemp(arstrTemp.Length - 1)
        End If

        m_sInput = FileText
        ' LF-only text is converted to CRLF so that the CR split below and the CRLF split in
        ' Paste2Grid both find the lines.
        If Not m_sInput.Contains(vbCr) Then
            m_sInput = m_sInput.Replace(vbLf, vbCrLf)
        End If

        ' A final line break is appended if missing, so the CR split always yields one trailing
        ' piece after the last line.
        If Not m_sInput.EndsWith(vbCr) And Not m_sInput.EndsWith(vbLf) And Not m_sInput.EndsWith(vbCrLf) Then
            m_sInput = m_sInput & vbCrLf
        End If

        ' Pieces after the first start with the LF of their CRLF, which Paste2Grid strips.
        ' Example: "a,b" CRLF "c,d" CRLF gives three pieces, the last one empty, so the grid gets
        ' two rows.
        Dim sLines() As String = Split(m_sInput, vbCr, , CompareMethod.Binary)

        If (sLines.Length <= 1) Then
            sLines = Split(m_sInput, vbVerticalTab, , CompareMethod.Binary)
            If (sLines.Length > 1) Then
                TPMessageBox(Language.DISPLAYTEXT("txtimport-MsgReadErr1") & vbCrLf & Language.DISPLAYTEXT("txtimport-MsgReadErr2"), Language.DISPLAYTEXT("ImpTxt"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            End If
        End If

        ' Fields beyond 50 columns and lines beyond this row count are dropped by Paste2Grid.
        PVGridView.ColumnCount = 50
        PVGridView.RowCount = sLines.Length - 1

        Dim i As Integer
        ' Row picker items are 1-based line numbers; item i sits at index i-1, which the row
        ' handler uses as the first visible row.
        For i = 1 To sLines.Length - 1
            cbxRow.Items.Add(i)
            m_sRowNums = m_sRowNums & CStr(i) & vbCr
        Next

        For i = 1 To 50
            cbxCol.Items.Add(i)
        Next
        Call System.Windows.Forms.Application.DoEvents()

        ' Set before the option defaults below so that ChangeFormat actually fills the grid when
        ' called here.
        m_bInitialized = True
        radTab.Checked = False
        radComma.Checked = True
        radOther.Checked = False
        Call ChangeFormat()
        cbxRow.SelectedIndex = 0
        cbxCol.SelectedIndex = 0

        System.Windows.Forms.Application.DoEvents()

    End Sub

#End Region

    Private Sub SetFormText()
        radTab.Text = Language.DISPLAYTEXT("txtimport-TabDel")
        radComma.Text = Language.DISPLAYTEXT("txtimport-CommaDel")
        GroupBox1.Text = Language.DISPLAYTEXT("txtimport-Options")
        lblCol.Text = Language.DISPLAYTEXT("txtimport-StartCol")
        lblRow.Text = Language.DISPLAYTEXT("txtimport-StartRow")
        Label4.Text = Language.DISPLAYTEXT("txtimport-TxtQual")
        cboTQ.Text = Language.DISPLAYTEXT("txtimport-None")
        radOther.Text = Language.DISPLAYTEXT("txtimport-Other")
        btnImport.Text = Language.DISPLAYTEXT("txtimport-Import")
        btnCancel.Text = Language.DISPLAYTEXT("Cancel")
    End Sub

    ''' <summary>
    ''' Hides every row before the selected index and scrolls to that row. The first loop also hides
    ''' the selected row, and the second loop shows it again. Example: index 2 (item 3) leaves rows
    ''' 0 and 1 hidden and row 2 at the top.
    ''' </summary>
    Private Sub cbxRow_change(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxRow.SelectedIndexChanged
        Dim Row As Integer
        Dim i As Integer
        Row = Val(cbxRow.SelectedIndex())
        PVGridView.Visible = False
        For i = 0 To Row Step 1
            PVGridView.Rows(i).Visible = False
        Next
        For i = Row To PVGridView.Rows.Count - 1 Step 1
            PVGridView.Rows(i).Visible = True
        Next
        PVGridView.FirstDisplayedScrollingRowIndex() = Row

        PVGridView.Visible = True
    End Sub

    ''' <summary>
    ''' Uses the same scheme for columns: columns before the selected index are hidden and the view
    ''' scrolls to the selected one.
    ''' </summary>
    Private Sub cbxCol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxCol.SelectedIndexChanged
        Dim Col As Integer
        Dim i As Integer

        Col = Val(cbxCol.SelectedIndex())
        PVGridView.Visible = False
        For i = 0 To Col Step 1
            PVGridView.Columns(i).Visible = False
        Next
        For i = Col To PVGridView.Columns.Count - 1 Step 1
            PVGridView.Columns(i).Visible = True
        Next
        PVGridView.FirstDisplayedScrollingColumnIndex() = Col

        PVGridView.Visible = True
    End Sub

    ''' <summary>
    ''' A radio change raises this for both the button turned off and the one turned on, but only
    ''' the checked sender acts. If Other is chosen while its box is empty, the box is enabled and
    ''' focused instead of reformatting, and typing in it then reformats.
    ''' </summary>
    Private Sub GenericCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radTab.CheckedChanged, radOther.CheckedChanged, radComma.CheckedChanged
        If sender.checked Then
            If txtOther.Text = "" And radOther.Checked Then
                Me.txtOther.Enabled = True
                txtOther.Focus()
                Exit Sub
            End If
            Call ChangeFormat()
        End If
    End Sub

    Private Sub ChangeFormat()
        Dim DelChar As String
        Dim TextQual As String
        Dim RowCount As Integer
        Dim Results As String

        Cursor = Cursors.WaitCursor
        If m_bInitialized = True Then
            If radTab.Checked Then
                DelChar = vbTab
            ElseIf radComma.Checked Then
                DelChar = ","
            Else
                DelChar = txtOther.Text
            End If

            ' Index 0 is a double quote, 1 a single quote and 2 none. When a picker's index
            ' actually changes, resetting it to 0 runs its handler, which shows every row or
            ' column again.
            Select Case cboTQ.SelectedIndex
                Case 0
                    'doubleqoute char
                    TextQual = Chr(34)
                    cbxCol.SelectedIndex = 0
                    cbxRow.SelectedIndex = 0

                Case 1
                    'single qoute char
                    TextQual = "'"
                    cbxCol.SelectedIndex = 0
                    cbxRow.SelectedIndex = 0

                Case 2
                    'none
                    TextQual = ""
                    cbxCol.SelectedIndex = 0
                    cbxRow.SelectedIndex = 0
            End Select

            ' Clearing the grid drops the cell values and the hidden flags; it is then rebuilt
            ' with the same row count and 50 columns.
            RowCount = PVGridView.RowCount
            PVGridView.Rows.Clear()
            PVGridView.Columns.Clear()
            PVGridView.ColumnCount = 50
            PVGridView.RowCount = RowCount

            ' Each qualifier-delimiter-qualifier run becomes a tab, and any remaining qualifiers
            ' are then removed. Example with a double quote and comma: "a","b" becomes "a<tab>b"
            ' and then a<tab>b. With a qualifier chosen, bare delimiters between unquoted fields
            ' are left unsplit.
            If m_sInput.IndexOf(TextQual & DelChar & TextQual) > -1 Then    '- sleeker than regex
                Results = m_sInput.Replace(TextQual & DelChar & TextQual, vbTab)
            Else
                Results = m_sInput
            End If

            If TextQual <> "" Then Results = Results.Replace(TextQual, "")

            ' Replaces the system clipboard contents, which are not kept after the application
            ' exits; Paste2Grid reads them straight back.
            Call Clipboard.SetDataObject(Results, False)

            Paste2Grid()

            Cursor = Cursors.Default
            Call System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Only non-empty text reformats, so clearing the box leaves the grid as it was.
    ''' </summary>
    Private Sub txtOther_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOther.TextChanged
        If txtOther.Text.Length > 0 Then
            Call ChangeFormat()
        End If
    End Sub

    Private Sub cboTQ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTQ.SelectedIndexChanged
        Call ChangeFormat()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' After confirmation, every grid cell is selected and copied through the clipboard as
    ''' tab-separated text, and that string is left in m_sText before the form closes.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim Row As Integer
        Dim Col As Integer

        If TPMessageBox(Language.DISPLAYTEXT("txtimport-ImportWarn"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            Row = Val(cbxRow.SelectedItem())
            Col = Val(cbxCol.SelectedItem())

            PVGridView.Visible = False

            PVGridView.SelectAll()
            Clipboard.SetDataObject(PVGridView.GetClipboardContent(), False)
            m_sText = Clipboard.GetDataObject.GetData(System.Type.GetType("System.String"))

            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Lines are split on CRLF and fields on tab, and stray CR or LF characters are stripped from
    ''' each field. Example: a&lt;tab&gt;b CRLF c CRLF gives three lines, and the last, empty one
    ''' lies past the two grid rows, so it is skipped.
    ''' </summary>
    Private Sub Paste2Grid()

        Dim sData As String
        Dim rowcount As Integer
        Dim colcount As Integer
        Dim i As Integer
        Dim j As Integer
        Dim pasteobj As IDataObject

        Dim Rowlines() As String
        Dim cols() As String

        pasteobj = Clipboard.GetDataObject()


        If pasteobj.GetDataPresent(System.Type.GetType("System.String")) Then
            sData = pasteobj.GetData(System.Type.GetType("System.String"))
        End If

        Rowlines = Split(sData, vbCrLf, , CompareMethod.Binary)
        rowcount = 0

        For i = 0 To Rowlines.Length - 1 Step 1
            If (i <= PVGridView.Rows.Count - 1) Then

                colcount = 0
                cols = Split(Rowlines(i), vbTab, , CompareMethod.Binary)
                For j = 0 To cols.Length - 1 Step 1
                    If colcount <= PVGridView.Columns.Count - 1 Then
                        PVGridView.Rows(rowcount).Cells(colcount).Value = Replace(Replace(cols(j), vbCr, ""), vbLf, "")
                    End If
                    colcount = colcount + 1
                Next
            End If
            rowcount = rowcount + 1
        Next

    End Sub

    ''' <summary>
    ''' Any error from FormatFormButtons is swallowed so the form still loads.
    ''' </summary>
    Private Sub frmTxtImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FormatFormButtons(Me)
        Catch
        End Try
    End Sub
End Class
