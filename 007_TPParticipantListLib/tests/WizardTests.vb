Public Class WizardTests

    Private Shared ReadOnly PartDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TurningPoint", "Participants")

    ''' <summary>Runs the wizard through its four steps with the corporate template.</summary>
    Private Shared Function RunWizard(ByVal listName As String, ByVal templateName As String) As TPParticipantListLib.frmPList
        Dim f As New TPParticipantListLib.frmPList
        f.Show()
        Ui.Pump()
        ' Step 1: corporate template.
        Ui.Ctl(Of RadioButton)(f, "btnCorp").Checked = True
        Ui.Click(f, "btnNext_Click")
        ' Step 2: one field from the available list and a custom one.
        Dim lstFields As ListBox = Ui.Ctl(Of ListBox)(f, "lstFields")
        lstFields.SelectedItem = "Country"
        Dim tbr As ToolBar = Ui.Ctl(Of ToolBar)(f, "tbrAddRemove")
        Ui.Invoke(f, "tbrAddRemove_ButtonClick", tbr, New ToolBarButtonClickEventArgs(tbr.Buttons(0)))
        Ui.Ctl(Of TextBox)(f, "txtMyField").Text = "Shoe Size"
        Ui.Click(f, "btnAddField_Click")
        Ui.Click(f, "btnNext_Click")
        ' Step 3: a group in team competition.
        Ui.Ctl(Of TextBox)(f, "txtGroup").Text = "Team A"
        Ui.Click(f, "btnAddGroup_Click")
        Ui.Ctl(Of ListView)(f, "GroupsView").Items(0).Checked = True
        Ui.Click(f, "btnNext_Click")
        ' Step 4: a name with a reserved character is refused and the wizard stays open.
        Ui.Ctl(Of TextBox)(f, "txtNamePlist").Text = "Class 1/2"
        Ui.Click(f, "btnNext_Click")
        Assert.Contains(Ui.Messages, Function(m) m.StartsWith("A filename cannot contain"))
        Assert.True(f.Visible)
        ' Finish with a good name; the changed template is saved under templateName.
        Ui.Ctl(Of TextBox)(f, "txtNamePlist").Text = listName
        Ui.Answer = Function(frm)
                        If frm.GetType.Name <> "TPInputBox" Then Return False
                        Ui.Ctl(Of TextBox)(frm, "txtInput").Text = templateName
                        Ui.Ctl(Of Button)(frm, "btnOk").PerformClick()
                        Return True
                    End Function
        Ui.Click(f, "btnNext_Click")
        Return f
    End Function

    <Fact>
    Public Sub WizardWritesListAndTemplate()
        Dim sName As String = "T007 List " & Guid.NewGuid.ToString("N").Substring(0, 6)
        Ui.Run(Sub()
                   Dim f As TPParticipantListLib.frmPList = RunWizard(sName, sName & " tpl")
                   Assert.Equal(Path.Combine(PartDir, sName & ".tpl"), f.ParticipantListName.Replace("\", "/"))
               End Sub)
        ' The saved template is offered on step 1 and brings its fields and groups.
        Ui.Run(Sub()
                   Dim f As New TPParticipantListLib.frmPList
                   f.Show()
                   Ui.Pump()
                   Ui.Ctl(Of RadioButton)(f, "btnCustom").Checked = True
                   Dim item As ListViewItem = Ui.Ctl(Of ListView)(f, "TempView").Items.Cast(Of ListViewItem).Single(Function(i) i.Text = sName & " tpl")
                   item.Selected = True
                   Ui.Click(f, "btnNext_Click")
                   Assert.Contains("Shoe Size", Ui.Ctl(Of ListBox)(f, "lstFieldsAdded").Items.Cast(Of String))
                   Dim grp As ListViewItem = Ui.Ctl(Of ListView)(f, "GroupsView").Items(0)
                   Assert.Equal("Team A", grp.Text)
                   Assert.True(grp.Checked)
                   f.Close()
               End Sub)
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(PartDir, sName & ".tpl"))
        Dim items As String = String.Join(",", doc.SelectNodes("/participantlist/headeritems/item").Cast(Of XmlElement).Select(Function(x) x.InnerText & ":" & x.GetAttribute("type")))
        Assert.Equal("Device ID:field,Last Name:field,First Name:field,Title:field,Company:field,Department:field,Address 1:field,Address 2:field,City:field,State/Province:field,Zip/Postal Code:field,Phone:field,Mobile:field,Fax:field,Email:field,Country:field,Shoe Size:field,Team A:group", items)
        Assert.Equal("True", CType(doc.SelectSingleNode("//item[@type='group']"), XmlElement).GetAttribute("checked"))
        Dim tpl As New XmlDocument
        tpl.Load(Path.Combine(PartDir, "Templates", sName & " tpl.tpc"))
        Assert.Equal("Shoe Size", tpl.SelectNodes("/template/field")(15).InnerText)
        File.Delete(Path.Combine(PartDir, sName & ".tpl"))
        File.Delete(Path.Combine(PartDir, "Templates", sName & " tpl.tpc"))
    End Sub

End Class
