' Builds a tree of categories and standards from XML TOPIC elements, lets the user copy standards
' into a selection list, and on Done writes that selection into PowerPoint "TPStandards" tags on
' the presentation, its slides or one slide. RecurseStandTree gives each tree node an ImageIndex
' (0 for a category, 1 for a standard) and a Tag string ("Category", or "Standard" followed by an
' id). The add, double-click, select and edit handlers read those values back. Selection list
' items hold the standard name as text and the id or "NA" as their Tag, and btnDone_Click joins
' them with DEL3 and DEL1 into the tag value. bModified is shared by the edit, new and done
' handlers to decide when to offer saving the tree through WriteToXml.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.IO
Imports system.math

Imports System.ComponentModel
Imports TurningPoint
Imports System.Windows.Forms

Namespace TurningPoint
Partial Public Class frmStandards
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only TOPIC elements create tree nodes. Any other element that has children is passed through
    ''' with the same parent, so wrapper elements add no level to the tree. An exception inside one
    ''' topic is shown in a message box and stops only that topic, because the Try sits inside this
    ''' call and sibling calls still run.
    ''' </summary>
    Private Sub RecurseStandTree(ByRef oTreeNode As TreeNode, ByVal oNode As XmlNode)
        If oNode.Name.ToUpper = "TOPIC" Then
            Try
                If oNode.HasChildNodes Then
                    Dim i As Integer = 0
                    ' This placeholder is used if no CDATA child is found. In that case the
                    ' topic's descendants are attached to this detached node and do not appear
                    ' under oTreeNode.
                    Dim oIdentNode As TreeNode = New TreeNode

                    For i = 0 To oNode.ChildNodes.Count - 1
                        ' The label comes from the first child whose name contains "CDATA", which
                        ' matches a CDATA section's "#cdata-section" name. Exit For keeps any
                        ' later CDATA children from adding more nodes.
                        If oNode.ChildNodes(i).Name.ToUpper.IndexOf("CDATA") >= 0 Then
                            Dim stateNum As String = ""
                            ' When state_num is present it prefixes the label, so a state_num of
                            ' "4" and the text "Fractions" give "4 - Fractions".
                            If (Not oNode.Attributes("state_num") Is Nothing) Then
                                stateNum = oNode.Attributes("state_num").Value + " - "
                            Else
                                stateNum = ""
                            End If

                            ' Only topics marked linkable "Y" have their text passed through
                            ' DES.Decrypt. If that call throws, the raw text is used, so both
                            ' encrypted and plain files load.
                            If (Not oNode.Attributes("linkable") Is Nothing) Then
                                If oNode.Attributes("linkable").Value.ToUpper = "Y" Then
                                    Try
                                        oIdentNode = oTreeNode.Nodes.Add(stateNum + DES.Decrypt(oNode.ChildNodes(i).InnerText))
                                    Catch ex As Exception
                                        oIdentNode = oTreeNode.Nodes.Add(stateNum + oNode.ChildNodes(i).InnerText)
                                    End Try
                                Else
                                    oIdentNode = oTreeNode.Nodes.Add(stateNum + oNode.ChildNodes(i).InnerText)
                                End If
                            Else
                                oIdentNode = oTreeNode.Nodes.Add(stateNum + oNode.ChildNodes(i).InnerText)
                            End If
                            Exit For
                        End If
                    Next
                    Dim oChildNode As XmlNode = Nothing
                    ' Every child is recursed with the new node as parent, including the CDATA
                    ' child itself, which is neither a TOPIC nor has children and so adds nothing.
                    For Each oChildNode In oNode.ChildNodes
                        Me.RecurseStandTree(oIdentNode, oChildNode)
                    Next
                    ' The linkable flag decides the node kind. "Y" gives Tag "Standard" plus the
                    ' id (decrypted when possible) and image 1, and anything else gives "Category"
                    ' and image 0. Other handlers test exactly these values.
                    If (Not oNode.Attributes("linkable") Is Nothing) Then
                        If oNode.Attributes("linkable").Value.ToUpper = "Y" Then
                            Try
                                oIdentNode.Tag = "Standard" + DES.Decrypt(CType(oNode.Attributes("id").Value, String)).ToString()
                            Catch ex1 As Exception
                                oIdentNode.Tag = "Standard" + oNode.Attributes("id").Value.ToString()
                            End Try
                            oIdentNode.ImageIndex = 1
                            oIdentNode.SelectedImageIndex = 1
                        Else
                            oIdentNode.Tag = "Category"
                            oIdentNode.ImageIndex = 0
                            oIdentNode.SelectedImageIndex = 0
                        End If
                    Else
                        oIdentNode.Tag = "Category"
                        oIdentNode.ImageIndex = 0
                        oIdentNode.SelectedImageIndex = 0
                    End If
                    ' EnsureVisible expands every ancestor, so the loaded tree opens fully
                    ' expanded.
                    oIdentNode.EnsureVisible()
                End If
            Catch ex2 As Exception
                TPMessageBox(ex2.ToString(), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        ElseIf oNode.HasChildNodes Then
            For Each oChildNode As XmlNode In oNode.ChildNodes
                Me.RecurseStandTree(oTreeNode, oChildNode)
            Next
        End If
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Dim curTreeText As String
        Dim formerTreeText As String

        ' The save prompt appears only when the tree was changed and a real file (not the "None"
        ' entry) is selected. Answering No closes without writing the tree.
        If bModified Then
            If Not (cbxFilLst.SelectedItem.Equals(DISPLAYTEXT("None"))) AndAlso TPMessageBox(DISPLAYTEXT("Standards-mnuStandard") & " " & cbxFilLst.SelectedItem & " " & DISPLAYTEXT("Standards-MsgModified"), "TurningPoint - " & DISPLAYTEXT("Standards-Standards"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                WriteToXml(tvwStans, sFilePath & "\" & cbxFilLst.SelectedItem)
            End If
        End If

        Dim x As Integer
        ' Builds the tag value from the selection list as Text DEL3 Tag entries joined by DEL1.
        ' For example, items "A" with "NA" and "B" with "42" give "A" DEL3 "NA" DEL1 "B" DEL3
        ' "42". If the list is empty the string stays Nothing, which compares equal to "".
        For x = 0 To StanView.Items.Count - 1
            If formerTreeText = "" Then
                formerTreeText = StanView.Items(x).Text + m_oSettings.DEL3 + StanView.Items(x).Tag.ToString
            Else
                formerTreeText = formerTreeText + m_oSettings.DEL1 + StanView.Items(x).Text + m_oSettings.DEL3 + StanView.Items(x).Tag.ToString
            End If
        Next x
        If cbxSldLst.SelectedItem IsNot Nothing AndAlso Not cbxSldLst.SelectedItem.Equals("") Then
            ' The "Presentation" entry writes the whole selection to the presentation tag and
            ' merges it into every slide's tag. Any other entry writes it to one slide only.
            If cbxSldLst.SelectedItem.Equals(DISPLAYTEXT("Standards-Presentation")) Then
                'Still need to set the tag even if there is no standard checked under presentation
                Try
                    ' Each tag call is wrapped on its own so a failed Delete or Add does not stop
                    ' the next step. The old tag is removed before Add so the new value replaces
                    ' it.
                    PPApp.ActivePresentation.Tags.Delete("TPStandards")
                Catch ex1 As Exception
                End Try
                Try
                    PPApp.ActivePresentation.Tags.Add("TPStandards", formerTreeText)
                Catch ex2 As Exception
                End Try
                ' PowerPoint's Slides collection is 1-based, unlike the 0-based ListView items
                ' used in the inner loop.
                For x = 1 To PPApp.ActivePresentation.Slides.Count
                    curTreeText = ""
                    Dim tagVal As String = ""
                    ' A slide without a readable tag is treated as having an empty one.
                    Try
                        tagVal = PPApp.ActivePresentation.Slides.Item(x).Tags("TPStandards")
                    Catch ex3 As Exception
                        tagVal = ""
                    End Try
                    Dim y As Integer
                    For y = 0 To StanView.Items.Count - 1
                        ' An entry counts as already present only when its whole name (the part
                        ' before DEL3) equals the standard's text.
                        If Not SlideHasStandard(tagVal, StanView.Items(y).Text) Then
                            If curTreeText = "" Then
                                curTreeText = StanView.Items(y).Text + m_oSettings.DEL3 + StanView.Items(y).Tag.ToString
                            Else
                                curTreeText = curTreeText + m_oSettings.DEL1 + StanView.Items(y).Text + m_oSettings.DEL3 + StanView.Items(y).Tag.ToString
                            End If
                        End If
                    Next y
                    ' Existing slide entries are kept first and only missing standards are
                    ' appended after DEL1. A slide whose tag already lists every selected standard
                    ' keeps its tag unchanged, and a slide with no tag gets only the new entries,
                    ' which may be empty.
                    If tagVal <> "" And curTreeText <> "" Then
                        curTreeText = tagVal + m_oSettings.DEL1 + curTreeText
                    ElseIf tagVal <> "" Then
                        curTreeText = tagVal
                    End If
                    Try
                        PPApp.ActivePresentation.Slides.Item(x).Tags.Delete("TPStandards")
                    Catch ex4 As Exception
                    End Try
                    Try
                        PPApp.ActivePresentation.Slides.Item(x).Tags.Add("TPStandards", curTreeText)
                    Catch ex5 As Exception
                    End Try
                Next x
            Else
                ' The slide number is cut from the item text between the first space after
                ' position 1 and the colon, and is converted to Integer under Option Strict Off.
                ' For "Slide 3: Intro", IndexOf(" ", 1) is 5 and IndexOf(":") is 7, so
                ' Substring(6, 1) gives "3".
                Dim i As Integer = cbxSldLst.SelectedItem.Substring(cbxSldLst.SelectedItem.indexof(" ", 1) + 1, cbxSldLst.SelectedItem.IndexOf(":") - (cbxSldLst.SelectedItem.indexof(" ", 1) + 1))
                Try
                    PPApp.ActivePresentation.Slides.Item(i).Tags.Delete("TPStandards")
                Catch ex1 As Exception
                End Try
                Try
                    ' For a single slide the selection replaces the slide's tag outright, with no
                    ' merging.
                    PPApp.ActivePresentation.Slides.Item(i).Tags.Add("TPStandards", formerTreeText)
                Catch ex2 As Exception
                End Try
            End If
        End If

        bClosing = True
        Me.Close()
    End Sub

    Private Sub tbrAddRemove_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrAddRemove.ButtonClick
        Dim oLViewItem As ListViewItem
        Dim OKtoAdd As Boolean
        Dim sDateTime As String
        sDateTime = ""

        ' The button is identified by its position in the toolbar: 0 adds and 1 removes.
        Select Case tbrAddRemove.Buttons.IndexOf(e.Button)
            Case 0 'If add button has been selected

                If Not tvwStans.SelectedNode Is Nothing Then
                    ' Only standards (image 1) can be added, and a node whose text equals the
                    ' localized "Standards" caption is excluded.
                    If tvwStans.SelectedNode.ImageIndex = 1 And tvwStans.SelectedNode.Text <> DISPLAYTEXT("Standards-Standards") Then
                        OKtoAdd = True
                        ' Duplicates are detected by display text only, so two standards with the
                        ' same name cannot both be selected.
                        For Each oLViewItem In StanView.Items
                            If tvwStans.SelectedNode.Text.Equals(oLViewItem.Text) Then
                                'can't have duplicates so don't add anything
                                OKtoAdd = False
                            End If
                        Next
                        If OKtoAdd Then
                            Try
                                StanView.BeginUpdate()

                                ' A Tag of exactly "Standard" means the standard had no id, and
                                ' "NA" is stored. Otherwise Substring(8) strips the
                                ' eight-character "Standard" prefix, so "Standard42" yields "42".
                                If tvwStans.SelectedNode.Tag.ToString = "Standard" Then
                                    sDateTime = "NA"
                                Else
                                    sDateTime = tvwStans.SelectedNode.Tag.ToString.Substring(8)
                                End If
                                StanView.Items.Add(tvwStans.SelectedNode.Text, 1).Tag = sDateTime

                                StanView.EndUpdate()
                                StanView.Refresh()
                            Catch
                            End Try

                        End If
                    End If
                End If

            Case 1  'If delete button has been selected
                Try
                    If StanView.SelectedItems.Count > 0 Then
                        StanView.BeginUpdate()
                        Dim iDel As Integer
                        ' Removal runs from the last selected item to the first because each
                        ' Remove shrinks SelectedItems. With three selected items this removes
                        ' indices 2, 1 and 0, and no remaining index shifts.
                        For iDel = StanView.SelectedItems.Count To 1 Step -1
                            StanView.SelectedItems.Item(iDel - 1).Remove()
                        Next
                        StanView.EndUpdate()
                        StanView.Refresh()
                    End If
                Catch
                End Try
                StanView.Refresh()
        End Select
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim tempListName As String
        Dim stans() As String

        If cbxFilLst.Items.Count > 0 Then
            ' The offer to save the current file happens before the new name is asked for.
            ' bModified is cleared whatever the answer, so a declined save is discarded.
            If bModified And Not (curFile = "") Then
                If TPMessageBox(DISPLAYTEXT("Standards-mnuStandard") & " " & curFile & " " & _
                        DISPLAYTEXT("Standards-MsgModified"), _
                        "TurningPoint - " & _
                        DISPLAYTEXT("Standards-Standards"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                    WriteToXml(tvwStans, sFilePath & "\" & curFile)
                End If

                bModified = False
            End If
        End If

        tempListName = TPInputBox.ShowForm("TurningPoint", _
                    DISPLAYTEXT("Standards-InputNewStandList"), _
                    DISPLAYTEXT("Standards-NewList"), False)
        ' A blank or whitespace-only name cancels. The loop re-prompts with the previous text for
        ' as long as HasInvalidChars reports a problem, and blanking the box there also cancels.
        If Trim$(tempListName) = "" Then
            Exit Sub
        End If
        tempListName = Trim$(tempListName)
        Do While HasInvalidChars(tempListName)
            tempListName = TPInputBox.ShowForm("TurningPoint", _
                                DISPLAYTEXT("Standards-InputNewStandList"), _
                                tempListName, False)
            If Trim$(tempListName) = "" Then
                Exit Sub
            End If
        Loop
        If Not (tempListName.Equals("")) Then
            If System.IO.File.Exists(sFilePath & "\" & tempListName & ".tps") = True Then
                ' Only Yes overwrites an existing list. No and Cancel leave everything unchanged.
                If TPMessageBox(DISPLAYTEXT("Standards-MsgFileExists"), _
                "TurningPoint", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, _
                MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then

                    bModified = False
                    'just going to consider it a new file and delete the old one


                    Dim iStans As Integer
                    Dim oNewTreeNode As TreeNode
                    cbxFilLst.BeginUpdate()
                    cbxFilLst.Items.Clear()
                    ' The old file is deleted before the directory is listed, so its name is not
                    ' added a second time below.
                    If System.IO.File.Exists(sFilePath & "\" & tempListName & ".tps") Then
                        System.IO.File.Delete(sFilePath & "\" & tempListName + ".tps")
                    End If
                    stans = System.IO.Directory.GetFiles(sFilePath)

                    tvwStans.BeginUpdate()
                    tvwStans.Nodes.Clear()
                    ' A new list starts as a single root category named after the list, and it is
                    ' saved immediately so the file exists on disk.
                    oNewTreeNode = tvwStans.Nodes.Add(tempListName)
                    oNewTreeNode.Tag = "Category"
                    oNewTreeNode.ImageIndex = 0
                    oNewTreeNode.SelectedImageIndex = 0
                    tvwStans.EndUpdate()

                    ' The new name is added before the directory listing so it sits at index 0 and
                    ' becomes the selected item.
                    cbxFilLst.Items.Add(tempListName & ".tps")

                    WriteToXml(tvwStans, sFilePath & "\" & tempListName & ".tps")

                    ' Any path containing ".tps" is listed. Substring(sFilePath.Length + 1) drops
                    ' the directory and its backslash, leaving the bare file name.
                    For iStans = 0 To stans.Length - 1
                        If stans(iStans).IndexOf(".tps") >= 0 Then
                            cbxFilLst.Items.Add(stans(iStans).Substring(sFilePath.Length + 1))
                        End If
                    Next

                    ' The editing buttons are enabled only while at least one list exists.
                    ' bModified is cleared before the selection changes and set again at the end.
                    If cbxFilLst.Items.Count > 0 Then
                        bModified = False
                        cbxFilLst.SelectedIndex = 0
                        btnAddCategory.Enabled = True
                        btnAddStandard.Enabled = True
                        btnRemove.Enabled = True
                        btnEdit.Enabled = True
                    Else
                        btnAddCategory.Enabled = False
                        btnAddStandard.Enabled = False
                        btnRemove.Enabled = False
                        btnEdit.Enabled = False
                    End If

                    cbxFilLst.EndUpdate()
                    cbxFilLst.Refresh()
                    bModified = True
                End If
            Else
                Dim iStans As Integer
                Dim oNewTreeNode As TreeNode
                cbxFilLst.BeginUpdate()
                cbxFilLst.Items.Clear()
                ' The new file does not exist yet and is only written below, so this listing
                ' cannot contain it and the explicit Add gives no duplicate.
                stans = System.IO.Directory.GetFiles(sFilePath)

                tvwStans.BeginUpdate()
                tvwStans.Nodes.Clear()
                oNewTreeNode = tvwStans.Nodes.Add(tempListName)
                oNewTreeNode.Tag = "Category"
                oNewTreeNode.ImageIndex = 0
                oNewTreeNode.SelectedImageIndex = 0
                tvwStans.EndUpdate()

                cbxFilLst.Items.Add(tempListName & ".tps")

                WriteToXml(tvwStans, sFilePath & "\" & tempListName & ".tps")

                For iStans = 0 To stans.Length - 1
                    If stans(iStans).IndexOf(".tps") >= 0 Then
                        cbxFilLst.Items.Add(stans(iStans).Substring(sFilePath.Length + 1))
                    End If
                Next

                If cbxFilLst.Items.Count > 0 Then
                    bModified = False
                    cbxFilLst.SelectedIndex = 0
                    btnAddCategory.Enabled = True
                    btnAddStandard.Enabled = True
                    btnRemove.Enabled = True
                    btnEdit.Enabled = True
                Else
                    btnAddCategory.Enabled = False
                    btnAddStandard.Enabled = False
                    btnRemove.Enabled = False
                    btnEdit.Enabled = False
                End If

                cbxFilLst.EndUpdate()
                cbxFilLst.Refresh()
                bModified = True
            End If
        End If

    End Sub

    Private Sub tvwStans_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwStans.BeforeSelect
        ' Runs before the selection completes. The label prefix is chosen by ImageIndex, where 0
        ' means category and any other value means standard.
        lblDisplay.Text = IIf(e.Node.ImageIndex = 0, DISPLAYTEXT("Standards-mnuCategory-Colon") & "  ", DISPLAYTEXT("Standards-mnuStandard-Colon") & "  ") & e.Node.Text
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click, menuEdit.Click
        Dim tempListName As String
        ' Editing is blocked while the "None" list is selected.
        If cbxFilLst.SelectedItem.Equals(DISPLAYTEXT("None")) Then
            Exit Sub
        End If
        If Not tvwStans.SelectedNode Is Nothing Then
            ' The prompt wording depends on whether the Tag is "Category". Standards, whose Tag
            ' starts with "Standard", get the standard prompt, and either prompt starts from the
            ' current text.
            If tvwStans.SelectedNode.Tag = "Category" Then

                tempListName = TPInputBox.ShowForm("TurningPoint", _
                            DISPLAYTEXT("Standards-InputEntNewCat"), _
                            tvwStans.SelectedNode.Text, False)
            Else
                tempListName = TPInputBox.ShowForm("TurningPoint", _
                            DISPLAYTEXT("Standards-InputEntNewStand"), _
                            tvwStans.SelectedNode.Text, False)
            End If
            tempListName = tempListName.Trim
            ' A rename happens only when the trimmed text is non-empty and different. A name that
            ' CheckContains reports shows a warning and leaves the node unchanged.
            If Not tempListName.Equals("") And Not tempListName.Equals(tvwStans.SelectedNode.Text) Then
                If CheckContains(tempListName) Then
                    TPMessageBox(DISPLAYTEXT("Standards-MsgStandNameExists"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                tvwStans.SelectedNode.Text = tempListName
                bModified = True
            End If
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If StanView.Items.Count = 0 Then
            Exit Sub
        End If

        ' Only Yes clears. The list is emptied and the TPStandards tag is removed from the
        ' presentation and from every slide, each removal failing silently on its own.
        If TPMessageBox(DISPLAYTEXT("Standards-MsgClearStand"), "TurningPoint", _
            MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, _
            MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
            StanView.Items.Clear()
            Dim x As Integer
            Try
                PPApp.ActivePresentation.Tags.Delete("TPStandards")
            Catch ex As Exception

            End Try
            For x = 1 To PPApp.ActivePresentation.Slides.Count
                Try
                    PPApp.ActivePresentation.Slides.Item(x).Tags.Delete("TPStandards")
                Catch ex1 As Exception
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking applies the same rules as the toolbar add button: standards only, no
    ''' duplicate names, and the id or "NA" stored as the item Tag.
    ''' </summary>
    Private Sub tvwStans_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwStans.DoubleClick
        Dim sDateTime As String
        sDateTime = ""
        If Not tvwStans.SelectedNode Is Nothing Then
            If tvwStans.SelectedNode.ImageIndex = 1 And tvwStans.SelectedNode.Text <> DISPLAYTEXT("Standards-Standards") Then
                Dim OKtoAdd As Boolean = True
                Dim oLViewItem As ListViewItem
                For Each oLViewItem In StanView.Items
                    If tvwStans.SelectedNode.Text.Equals(oLViewItem.Text) Then
                        OKtoAdd = False
                    End If
                Next
                If OKtoAdd Then
                    Try
                        StanView.BeginUpdate()

                        If tvwStans.SelectedNode.Tag.ToString = "Standard" Then
                            sDateTime = "NA"
                        Else
                            ' Substring(8) removes the "Standard" prefix, leaving only the id for
                            ' the list item's Tag.
                            sDateTime = tvwStans.SelectedNode.Tag.ToString.Substring(8)
                        End If
                        StanView.Items.Add(tvwStans.SelectedNode.Text, 1).Tag = sDateTime

                        StanView.EndUpdate()
                        StanView.Refresh()
                    Catch
                    End Try
                End If
            End If
        End If
    End Sub
End Class
End Namespace
