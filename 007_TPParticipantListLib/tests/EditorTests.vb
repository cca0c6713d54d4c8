Public Class EditorTests

    Private Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath, "t007-editor")

    Friend Shared Function WriteList(ByVal name As String, ByVal rows As Integer) As String
        Directory.CreateDirectory(Dir)
        Dim sPath As String = Path.Combine(Dir, name)
        Dim sb As New Text.StringBuilder
        sb.Append("<participantlist plistversion=""2008""><headeritems count=""5"">")
        sb.Append("<item type=""field"">Device ID</item><item type=""field"">Last Name</item><item type=""field"">First Name</item>")
        sb.Append("<item type=""field"">Voting Weight</item><item type=""group"" checked=""True"">Team A</item></headeritems>")
        sb.Append("<participants count=""" & rows & """>")
        For i As Integer = 1 To rows
            sb.Append("<participant id=""" & i & "A""><lastname>Name" & i & "</lastname><firstname>First" & i & "</firstname><weight>1</weight><group name=""Team A"">" & (i Mod 2 = 0).ToString & "</group></participant>")
        Next
        sb.Append("</participants></participantlist>")
        File.WriteAllText(sPath, sb.ToString)
        Return sPath
    End Function

    ''' <summary>Opens the editor on a list and waits for its timer to load the grid.</summary>
    Friend Shared Function OpenEditor(ByVal sPath As String) As TPParticipantListLib.TPPartInfoDialog
        Dim dlg As New TPParticipantListLib.TPPartInfoDialog(True, sPath)
        dlg.Show()
        Ui.Pump(300)
        Return dlg
    End Function

    ''' <summary>A right click on a column header, as the user picks a column for the column menu.</summary>
    Private Shared Sub RightClickHeader(ByVal dlg As Form, ByVal grid As DataGridView, ByVal name As String)
        Dim col As Integer = grid.Columns(name).Index
        Ui.Invoke(dlg, "plGridView_CellMouseDown", grid, New DataGridViewCellMouseEventArgs(col, -1, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
    End Sub

    Private Shared Sub SetCell(ByVal grid As DataGridView, ByVal col As String, ByVal row As Integer, ByVal value As Object)
        grid.CurrentCell = grid(col, row)
        grid(col, row).Value = value
    End Sub

    <Fact>
    Public Sub EditorEditsAndSavesList()
        Dim sPath As String = WriteList("Edit " & Guid.NewGuid.ToString("N").Substring(0, 6) & ".tpl", 2)
        Ui.Run(Sub()
                   Dim dlg As TPParticipantListLib.TPPartInfoDialog = OpenEditor(sPath)
                   Dim grid As DataGridView = Ui.Ctl(Of DataGridView)(dlg, "PLGridView")
                   Assert.Equal(2, grid.Rows.Count)
                   Assert.Equal("Name2", grid("fld-Last Name", 1).Value)

                   ' A new participant whose device ID repeats another (in other case) is refused on save.
                   Ui.Click(dlg, "AddRow_Click")
                   SetCell(grid, "fld-Device ID", 2, "1a")
                   SetCell(grid, "fld-Last Name", 2, "Brown")
                   SetCell(grid, "fld-First Name", 2, "Cy")
                   Ui.Click(dlg, "mnuSave_Click")
                   Assert.Contains(Ui.Messages, Function(m) m.StartsWith("Duplicate device IDs"))
                   Assert.Equal(Color.Yellow, grid("fld-Device ID", 2).Style.BackColor)
                   Assert.DoesNotContain("Brown", File.ReadAllText(sPath))
                   SetCell(grid, "fld-Device ID", 2, "3C")

                   ' Add a field and a group (in team competition) through their dialog; a name
                   ' the list already has is refused.
                   Dim sAdd As String = "Shoe Size"
                   Ui.Answer = Function(frm)
                                   If frm.GetType.Name <> "frmAddFieldGroup" Then Return False
                                   frm.BeginInvoke(New Action(Sub()
                                                                  Ui.Ctl(Of ComboBox)(frm, "cboName").Text = "last name"
                                                                  Ui.Ctl(Of Button)(frm, "btnAdd").PerformClick()
                                                                  Ui.Ctl(Of ComboBox)(frm, "cboName").Text = sAdd
                                                                  Ui.Ctl(Of Button)(frm, "btnAdd").PerformClick()
                                                                  Ui.Ctl(Of ListView)(frm, "lvNew").Items(0).Checked = True
                                                                  Ui.Ctl(Of Button)(frm, "btnOk").PerformClick()
                                                              End Sub))
                                   Return True
                               End Function
                   RightClickHeader(dlg, grid, "fld-First Name")
                   Ui.Click(dlg, "AddFieldOrGrp_Click", Ui.GetValue(dlg, "ColMnuAddField"))
                   sAdd = "Team B"
                   Ui.Click(dlg, "AddFieldOrGrp_Click", Ui.GetValue(dlg, "ColMnuAddGroup"))
                   Assert.Contains(Ui.Messages, Function(m) m = "There is already a field named ""Last Name"". Please modify your field name to be unique.")
                   SetCell(grid, "fld-Shoe Size", 0, "42")
                   SetCell(grid, "grp-Team B", 2, True)

                   ' Rename a column, remove another (Device ID cannot go), sort, replace all.
                   Ui.Answer = Function(frm) Ui.TypeInput(frm, "Given Name")
                   RightClickHeader(dlg, grid, "fld-First Name")
                   Ui.Click(dlg, "RenameColumn_Click")
                   Assert.Equal("Given Name", grid.Columns("fld-Given Name").HeaderText)
                   RightClickHeader(dlg, grid, "fld-Device ID")
                   Ui.Click(dlg, "RemoveColumn_Click")
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Device ID"))
                   RightClickHeader(dlg, grid, "fld-Voting Weight")
                   Ui.Click(dlg, "RemoveColumn_Click")
                   Assert.False(grid.Columns.Contains("fld-Voting Weight"))
                   RightClickHeader(dlg, grid, "fld-Last Name")
                   Ui.Click(dlg, "ColMnuSort_Click")
                   Assert.Equal("Brown", grid("fld-Last Name", 0).Value)
                   Ui.Click(dlg, "mnuFind_Click")
                   Dim find As Form = Ui.GetValue(dlg, "m_ofrmFind")
                   Ui.Ctl(Of ComboBox)(find, "cboFind2").Text = "name2"
                   Ui.Ctl(Of ComboBox)(find, "cboReplace").Text = "Newman"
                   Ui.Click(find, "btnReplaceAll_Click")

                   ' Save and Done.
                   Ui.Click(dlg, "mnuSave_Click")
                   Assert.Contains(Ui.Messages, Function(m) m = "Participant Information has been saved.")
                   Assert.True(dlg.Edited)
                   Ui.Click(dlg, "btnDone_Click")
                   Assert.False(dlg.Visible)
               End Sub)
        Dim doc As New XmlDocument
        doc.Load(sPath)
        Dim items As String = String.Join(",", doc.SelectNodes("/participantlist/headeritems/item").Cast(Of XmlElement).Select(Function(x) x.InnerText & ":" & x.GetAttribute("type") & x.GetAttribute("checked")))
        Assert.Equal("Device ID:field,Last Name:field,Shoe Size:field,Given Name:field,Team A:groupTrue,Team B:groupTrue", items)
        Dim rows As String = String.Join("|", doc.SelectNodes("/participantlist/participants/participant").Cast(Of XmlElement).Select(Function(x) x.GetAttribute("id") & ":" & String.Join(",", x.ChildNodes.Cast(Of XmlElement).Select(Function(c) c.Name & "=" & c.InnerText))))
        Assert.Equal("3C:lastname=Brown,custom=,custom=Cy,group=True|1A:lastname=Name1,custom=42,custom=First1|2A:lastname=Newman,custom=,custom=First2,group=True", rows)
    End Sub

    <Fact>
    Public Sub EditorOpensOldListAsConvertedCopy()
        ' A 2006 list: no Device ID column, receivers by location.
        Directory.CreateDirectory(Dir)
        Dim sName As String = "Old " & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim sTpp As String = Path.Combine(Dir, sName & ".tpp")
        File.WriteAllText(sTpp, "<participantlist><headeritems count=""3""><item type=""field"">Last Name</item><item type=""field"">First Name</item><item type=""field"">Location</item></headeritems>" &
                          "<participants count=""2""><participant location=""USB1"" unitid=""1""><lastname>Ames</lastname><firstname>Al</firstname></participant>" &
                          "<participant location=""USB1"" unitid=""2""><lastname>Burr</lastname><firstname>Bea</firstname></participant></participants></participantlist>")
        Dim bEdited As Boolean = True
        Ui.Run(Sub()
                   ' With no list given the editor asks for one; once it shows the list, Done closes it.
                   Ui.Answer = Function(frm)
                                   If Ui.PickFile(frm, sTpp) Then Return True
                                   If TypeOf frm Is TPParticipantListLib.TPPartInfoDialog AndAlso frm.Text.EndsWith(".tpl") Then
                                       Assert.Equal(2, Ui.Ctl(Of DataGridView)(frm, "PLGridView").Rows.Count)
                                       Ui.Click(frm, "btnDone_Click")
                                       Return True
                                   End If
                                   Return False
                               End Function
                   Dim dlg As New TPParticipantListLib.TPPartInfoDialog(False, "")
                   dlg.ShowPartInfoDialog("")
                   bEdited = dlg.Edited
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("extension"))
               End Sub)
        Assert.False(bEdited)
        Assert.False(File.Exists(sTpp))
        Assert.True(File.Exists(sTpp & "_2006"))
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(Dir, sName & ".tpl"))
        Assert.Equal("Device ID,Last Name,First Name", String.Join(",", doc.SelectNodes("//headeritems/item").Cast(Of XmlElement).Select(Function(x) x.InnerText)))
        Assert.Equal("1,2", String.Join(",", doc.SelectNodes("//participant").Cast(Of XmlElement).Select(Function(x) x.GetAttribute("id"))))
    End Sub

    <Fact>
    Public Sub EditorAddsDeviceIdColumnBeforeTheListsValues()
        ' A list whose header items have no Device ID: the editor puts the column first, and each
        ' value stays under its own header, on screen and in the saved file.
        Directory.CreateDirectory(Dir)
        Dim sPath As String = Path.Combine(Dir, "NoIds " & Guid.NewGuid.ToString("N").Substring(0, 6) & ".tpl")
        File.WriteAllText(sPath, "<participantlist plistversion=""2008""><headeritems count=""2""><item type=""field"">Last Name</item><item type=""field"">First Name</item></headeritems>" &
                          "<participants count=""2""><participant><lastname>Ames</lastname><firstname>Al</firstname></participant>" &
                          "<participant><lastname>Burr</lastname><firstname>Bea</firstname></participant></participants></participantlist>")
        Ui.Run(Sub()
                   Dim dlg As TPParticipantListLib.TPPartInfoDialog = OpenEditor(sPath)
                   Dim grid As DataGridView = Ui.Ctl(Of DataGridView)(dlg, "PLGridView")
                   Assert.Equal(0, grid.Columns("fld-Device ID").Index)
                   Assert.True(String.IsNullOrEmpty(CStr(grid("fld-Device ID", 1).Value)))
                   Assert.Equal("Burr", grid("fld-Last Name", 1).Value)
                   Assert.Equal("Bea", grid("fld-First Name", 1).Value)
                   SetCell(grid, "fld-Device ID", 0, "5E")
                   SetCell(grid, "fld-Device ID", 1, "6F")
                   Ui.Click(dlg, "mnuSave_Click")
               End Sub)
        Dim doc As New XmlDocument
        doc.Load(sPath)
        Dim rows As String = String.Join("|", doc.SelectNodes("/participantlist/participants/participant").Cast(Of XmlElement).Select(Function(x) x.GetAttribute("id") & ":" & String.Join(",", x.ChildNodes.Cast(Of XmlElement).Select(Function(c) c.Name & "=" & c.InnerText))))
        Assert.Equal("5E:lastname=Ames,firstname=Al|6F:lastname=Burr,firstname=Bea", rows)
    End Sub

    ''' <summary>The same three participants as a comma-separated text file (.csv with CRLF line
    ''' ends, .txt with LF alone) or an Excel workbook.</summary>
    Private Shared Function WriteImportFile(ByVal ext As String) As String
        Dim rows()() As String = {New String() {"7G", "Gray", "Gil", "2", "TRUE"}, New String() {"8H", "Hill", "Hal", "1", "FALSE"}, New String() {"9J", "Ives", "Ian", "3", "TRUE"}}
        Dim sFile As String = Path.Combine(Dir, "import." & ext)
        If ext = "csv" Then
            File.WriteAllText(sFile, String.Join("", rows.Select(Function(r) String.Join(",", r) & vbCrLf)))
        ElseIf ext = "txt" Then
            File.WriteAllText(sFile, String.Join("", rows.Select(Function(r) String.Join(",", r) & vbLf)))
        Else
            Using wb As New ClosedXML.Excel.XLWorkbook
                Dim ws = wb.AddWorksheet("Sheet1")
                For r As Integer = 0 To rows.Length - 1
                    For c As Integer = 0 To rows(r).Length - 1
                        ws.Cell(r + 1, c + 1).Value = rows(r)(c)
                    Next
                Next
                wb.SaveAs(sFile)
            End Using
        End If
        Return sFile
    End Function

    <Theory>
    <InlineData("csv")>
    <InlineData("txt")>
    <InlineData("xlsx")>
    Public Sub ImportReplacesRows(ByVal ext As String)
        Dim sPath As String = WriteList("Import " & Guid.NewGuid.ToString("N").Substring(0, 6) & ".tpl", 2)
        Dim sImport As String = WriteImportFile(ext)
        Ui.Run(Sub()
                   Dim dlg As TPParticipantListLib.TPPartInfoDialog = OpenEditor(sPath)
                   Dim grid As DataGridView = Ui.Ctl(Of DataGridView)(dlg, "PLGridView")
                   Dim preview As String = Nothing
                   Ui.Answer = Function(frm)
                                   If Ui.PickFile(frm, sImport) Then Return True
                                   If frm.GetType.Name <> "frmTxtImport" Then Return False
                                   preview = CStr(Ui.Ctl(Of DataGridView)(frm, "PVGridView")(1, 2).Value)
                                   frm.BeginInvoke(New Action(Sub() Ui.Click(frm, "btnImport_Click")))
                                   Return True
                               End Function
                   Ui.Click(dlg, "mnuGetDelimtedText_Click")
                   Assert.Equal("Ives", preview)
                   Assert.Equal(3, grid.Rows.Count)
                   Ui.Click(dlg, "mnuSave_Click")
               End Sub)
        Dim doc As New XmlDocument
        doc.Load(sPath)
        Dim rows As String = String.Join("|", doc.SelectNodes("/participantlist/participants/participant").Cast(Of XmlElement).Select(Function(x) x.GetAttribute("id") & ":" & String.Join(",", x.ChildNodes.Cast(Of XmlElement).Select(Function(c) c.InnerText))))
        Assert.Equal("7G:Gray,Gil,2,True|8H:Hill,Hal,1|9J:Ives,Ian,3,True", rows)
    End Sub

End Class
