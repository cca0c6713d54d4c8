' Handles the standards editor form's menus, keys and buttons. The form shows a tree of categories
' and standards: nodes added here get Tag "Category" and image 0, or Tag "Standard" and image 1.
' It also shows a list view of standards chosen for the presentation. The context menu and the
' Delete key edit the tree and list, and tree edits set bModified, which the closing handler
' checks before offering to save the tree to the file selected in cbxFilLst. The delete and load
' buttons remove or copy .tps files in sFilePath, rebuild the file list and reset curFile and the
' edit buttons. On closing, the chosen standards are joined with m_oSettings.DEL1 and written as
' "TPStandards" tags on the PowerPoint presentation, on every slide, or on one slide.
Imports System.IO
Imports System.Xml

Namespace TurningPoint
Partial Public Class frmStandards
    Inherits System.Windows.Forms.Form

#Region "menu buttons in FROM1 of TPS mode"
    Private Sub menuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuAdd.Click

        Dim sStan As String = ""
        ' When the file list shows the localized "None" entry the handler does nothing; the
        ' add-category, add-standard and delete handlers use the same guard.
        If cbxFilLst.SelectedItem IsNot Nothing AndAlso cbxFilLst.SelectedItem.Equals(DISPLAYTEXT("None")) = True Then
            Exit Sub
        End If
        ' Only nodes with the standard icon (image 1) may be added, and never the node whose text
        ' is the localized "Standards" heading.
        If Not tvwStans.SelectedNode Is Nothing AndAlso (Me.tvwStans.SelectedNode.ImageIndex = 1 And tvwStans.SelectedNode.Text <> DISPLAYTEXT("Standards-Standards")) Then
            Dim bAdd As Boolean = True
            ' The duplicate check compares exact, case-sensitive display text, and a match
            ' anywhere in the list blocks the add.
            For Each vStand As ListViewItem In StanView.Items
                If tvwStans.SelectedNode.Text.Equals(vStand.Text) = True Then
                    bAdd = False
                End If
            Next
            If bAdd = True Then
                Try
                    StanView.BeginUpdate()

                    ' The list item's Tag keeps an identifier: nodes tagged "Standard" get "NA",
                    ' while any other tag loses its first eight characters. A tag shorter than
                    ' eight characters makes Substring throw, and the empty Catch then leaves the
                    ' list unchanged.
                    If tvwStans.SelectedNode.Tag.ToString = "Standard" Then
                        sStan = "NA"
                    Else
                        sStan = tvwStans.SelectedNode.Tag.ToString.Substring(8)
                    End If
                    Dim li As ListViewItem = StanView.Items.Add(tvwStans.SelectedNode.Text, 1)
                    li.Tag = sStan
                    StanView.EndUpdate()
                    StanView.Refresh()
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Private Sub menuCate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuCate.Click
        If cbxFilLst.SelectedItem IsNot Nothing Then
            If cbxFilLst.SelectedItem.Equals(DISPLAYTEXT("None")) = True Then
                Exit Sub
            End If
            If tvwStans.SelectedNode Is Nothing Then
                TPMessageBox(DISPLAYTEXT("Standards-MsgSelCat"))
            Else
                ' A standard is a leaf, so a new category can only go under a node that is not
                ' tagged "Standard".
                If Not tvwStans.SelectedNode Is Nothing And tvwStans.SelectedNode.Tag.Equals("Standard") Then
                    TPMessageBox(DISPLAYTEXT("Standards-MsgCannotAddStand"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Try
                        Dim category As String
                        category = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("Standards-InputNewCat"), "", False)

                        ' An empty answer, or "standards" in any casing, is ignored without a
                        ' message.
                        If category.Equals("") = False And category.ToUpper() <> "STANDARDS" Then
                            If tvwStans.SelectedNode Is Nothing Then
                                tvwStans.SelectedNode = tvwStans.Nodes(0)
                            End If
                            ' Names must be unique across the whole tree, categories and standards
                            ' alike, ignoring case; adding "Algebra" fails if a standard "ALGEBRA"
                            ' exists anywhere.
                            If CheckContains(category) = True Then
                                TPMessageBox(DISPLAYTEXT("Standards-MsgCatNameExists"))
                                Exit Sub
                            End If

                            ' The node is only added when the selection shows the category icon
                            ' (image 0); otherwise nothing happens and bModified is left as it
                            ' was.
                            If Me.tvwStans.SelectedNode.ImageIndex = 0 Then
                                tvwStans.BeginUpdate()
                                Dim tn As TreeNode
                                tn = tvwStans.SelectedNode.Nodes.Add(category)
                                tn.Tag = "Category"
                                tn.ImageIndex = 0
                                tn.SelectedImageIndex = 0
                                tn.EnsureVisible()
                                ' Marks the tree dirty so that closing the form offers to save it.
                                bModified = True
                                tvwStans.EndUpdate()
                            End If
                        End If
                    Catch ex As Exception
                        TPMessageBox(ex.ToString, , , MessageBoxIcon.Information)
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub menuStan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuStan.Click
        If cbxFilLst.SelectedItem IsNot Nothing Then
            If cbxFilLst.SelectedItem.Equals(DISPLAYTEXT("None")) = True Then
                Exit Sub
            End If
            If tvwStans.SelectedNode Is Nothing Then
                TPMessageBox(DISPLAYTEXT("Standards-MsgSelCat"))
            Else
                ' Standards cannot have children, so a new standard needs a parent that is not
                ' tagged "Standard".
                If Not tvwStans.SelectedNode Is Nothing And tvwStans.SelectedNode.Tag.Equals("Standard") Then
                    TPMessageBox(DISPLAYTEXT("Standards-MsgCannotAddStand"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Try
                        Dim standard As String
                        standard = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("Standards-InputNewStand"), "", False)

                        If standard.Equals("") = False And standard.ToUpper() <> "STANDARDS" Then
                            If tvwStans.SelectedNode Is Nothing Then
                                tvwStans.SelectedNode = tvwStans.Nodes(0)
                            End If
                            ' This uses the same case-insensitive, tree-wide name check as
                            ' categories; only the message differs.
                            If CheckContains(standard) = True Then
                                TPMessageBox(DISPLAYTEXT("Standards-MsgStandNameExists"))
                                Exit Sub
                            End If

                            If Me.tvwStans.SelectedNode.ImageIndex = 0 Then
                                tvwStans.BeginUpdate()
                                Dim tn As TreeNode
                                tn = tvwStans.SelectedNode.Nodes.Add(standard)
                                ' Tag "Standard" makes menuAdd store "NA" as the list tag, and
                                ' image 1 is what menuAdd requires before it copies a node into
                                ' the list.
                                tn.Tag = "Standard"
                                tn.ImageIndex = 1
                                tn.SelectedImageIndex = 1
                                tn.EnsureVisible()
                                bModified = True
                                tvwStans.EndUpdate()
                            End If
                        End If
                    Catch ex As Exception
                        TPMessageBox(ex.ToString, , , MessageBoxIcon.Information)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' chkNode returns False on a match, so this inverts it. True means the name already exists,
    ''' e.g. "math" when a node "MATH" exists. Categories and standards share one namespace, and
    ''' every root node and its descendants are searched.
    ''' </summary>
    Private Function CheckContains(ByVal sT As String) As Boolean
        ' Starts as True and is ANDed with each root's result, so one False (a match) sticks. With
        ' an empty tree no root is searched and the function reports no match.
        Dim bResult As Boolean = True

        For Each oRoot As TreeNode In tvwStans.Nodes
            bResult = bResult And chkNode(oRoot, sT)
        Next
        If bResult = True Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function chkNode(ByVal node As TreeNode, ByVal st As String) As Boolean
        ' Both sides are uppercased, so "math" matches "Math", and a match at this node ends the
        ' search below it.
        If st.ToUpper() = node.Text.ToUpper() Then
            Return False
        End If

        Dim bR As Boolean = True
        ' GetNodeCount(False) counts only direct children, and the recursion covers deeper levels.
        ' Example: for root "Grade 5" with child "Math" and st "MATH", the child returns False, so
        ' bR and the root's result become False.
        For intCount As Integer = 0 To node.GetNodeCount(False) - 1
            bR = bR And chkNode(node.Nodes(intCount), st)
        Next

        Return bR
    End Function

    Private Sub tvwStans_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwStans.MouseDown
        'Right click - show the menu for choosing to add category or standard
        Dim oTreeNode As TreeNode
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Right-click first selects the node under the pointer, so the menu handlers act on
            ' that node. Clicking empty space clears the selection and leaves menu item visibility
            ' as it was.
            tvwStans.SelectedNode = tvwStans.GetNodeAt(e.X, e.Y)
            oTreeNode = tvwStans.SelectedNode
            If oTreeNode IsNot Nothing Then
                ' Category nodes offer the add-category and add-standard items together with
                ' MenuItem1. Any other node offers only menuAdd, which copies a standard into the
                ' list.
                If tvwStans.SelectedNode.Tag = "Category" Then
                    menuAdd.Visible = False
                    MenuItem1.Visible = True
                    menuCate.Visible = True
                    menuStan.Visible = True
                Else
                    Me.menuAdd.Visible = True
                    MenuItem1.Visible = False
                    menuCate.Visible = False
                    menuStan.Visible = False
                End If
            End If
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        'This code removes a file from the list box and the window

        Dim Response As New DialogResult
        ' With no files listed the handler does nothing at all, including the empty-tree check at
        ' the end.
        If cbxFilLst.Items.Count = 0 Then
        Else
            If cbxFilLst.SelectedItem IsNot Nothing AndAlso cbxFilLst.SelectedItem.Equals(DISPLAYTEXT("None")) = True Then
                Exit Sub
            End If
            If Not cbxFilLst.SelectedItem Is Nothing Then
                If Not cbxFilLst.SelectedItem.Equals("") Then

                    ' Deletion needs a Yes. The file is removed from disk before the combo entry,
                    ' so a failed delete leaves the list unchanged.
                    Response = TPMessageBox(DISPLAYTEXT("Standards-MsgContinueDel"), , _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                    If Response = DialogResult.Yes Then
                        ' Clearing bModified discards unsaved tree edits, so closing will not try
                        ' to save them into the deleted file.
                        bModified = False
                        ' If the file is already gone from disk, its entry stays in the list and
                        ' the tree is not cleared.
                        If File.Exists(sFilePath & "\" & cbxFilLst.SelectedItem) = True Then

                            Try
                                File.Delete(sFilePath & "\" & cbxFilLst.SelectedItem)
                            Catch ex As Exception
                                TPMessageBox(ex.Message, , , MessageBoxIcon.Information)
                                Exit Sub
                            End Try
                            cbxFilLst.Items.Remove(cbxFilLst.SelectedItem)

                            tvwStans.Nodes.Clear()
                            ' After a delete the first remaining file becomes current and the edit
                            ' buttons stay enabled; with no files left they are disabled.
                            If cbxFilLst.Items.Count > 0 Then
                                cbxFilLst.SelectedIndex = 0
                                curFile = cbxFilLst.SelectedItem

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
                        End If
                        bModified = False
                    End If

                End If
            Else
                TPMessageBox(DISPLAYTEXT("Standards-MsgNeedListToDel"), , _
                MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If


            ' Also runs when the user declined or nothing was selected; an empty tree clears the
            ' label and disables the form's buttons and menu items.
            If tvwStans.Nodes.Count = 0 Then
                lblDisplay.Text = ""
                EnableFormButtonsAndMenuItems(False)
            End If
        End If
    End Sub

    Private Sub StanView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles StanView.KeyDown
        If e.KeyCode = Keys.Delete Then
            StanView.BeginUpdate()
            ' Removes from the last selected item to the first because each Remove shrinks
            ' SelectedItems. With three selected it removes indexes 2, 1, then 0, whereas counting
            ' up would skip items and run past the end.
            For i As Integer = StanView.SelectedItems.Count To 1 Step -1
                StanView.SelectedItems(i - 1).Remove()
            Next
            StanView.EndUpdate()
        End If
    End Sub

    Private Sub tvwStans_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwStans.KeyDown
        ' Tree deletion only works on tab 1, the tab on which first activation shows the edit
        ' buttons and attaches the context menu.
        If tabStandardType.SelectedIndex = 1 Then
            If e.KeyCode = Keys.Delete Then
                Try
                    ' Root nodes are never deleted. With no selection, reading Parent throws and
                    ' the empty Catch ignores the key.
                    If Not tvwStans.SelectedNode.Parent Is Nothing Then
                        ' GetNodeCount(True) counts all descendants: a leaf is removed without
                        ' asking, and a node with children needs Yes, so both No and Cancel keep
                        ' it.
                        If tvwStans.SelectedNode.GetNodeCount(True) = 0 Then
                            tvwStans.BeginUpdate()
                            tvwStans.SelectedNode.Remove()
                            tvwStans.EndUpdate()
                            bModified = True

                        Else
                            If (TPMessageBox(DISPLAYTEXT("Standards-MsgDelCategory"), , _
                            MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information) = DialogResult.Yes) Then
                                tvwStans.BeginUpdate()
                                tvwStans.SelectedNode.Remove()
                                tvwStans.EndUpdate()
                                bModified = True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                StanView.Refresh()
            End If
        End If
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        'This code allows you to load a file from a different folder into the standard folder
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        ofd.Title = DISPLAYTEXT("Standards-OpenListTitle") ' "Open TurningPoint Standards List File"
        ofd.InitialDirectory = MYDOCS & "\TurningPoint\Standards"
        ofd.Filter = "TurningPoint " & DISPLAYTEXT("Standards-OpenListFilter") & " (*.tps)|*.tps" 'Standards List files (*.tps)|*.tps"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ofd.CheckFileExists = True
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim sFolder As String
            Dim sFile As String
            sFile = ofd.FileName
            ' Splits the chosen path at the last backslash: "C:\Lists\math.tps" gives sFolder
            ' "C:\Lists\", keeping its trailing backslash, and sFile "math.tps".
            sFolder = sFile.Substring(0, (sFile.LastIndexOf("\") + 1))
            sFile = sFile.Substring(sFile.LastIndexOf("\") + 1)
            ' A file is only taken when its name contains ".tps" anywhere and the folder string
            ' differs from sFilePath.
            If sFolder.Equals(sFilePath) = False And sFile.IndexOf(".tps") >= 0 Then
                ' An existing file of the same name is replaced only after Yes. No or Cancel skip
                ' the copy, but the list is still rebuilt and the existing file selected.
                If File.Exists(sFilePath & "\" & sFile) AndAlso (TPMessageBox(DISPLAYTEXT("Standards-MsgFileExists"), , MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information) = DialogResult.Yes) Then
                    'User said to overwrite file.
                    If (sFolder & sFile <> sFilePath & "\" & sFile) Then
                        ' Copying a file onto itself is avoided by comparing the full source and
                        ' destination paths.
                        File.Copy(sFolder & sFile, sFilePath & "\" & sFile, True)

                    End If
                ElseIf File.Exists(sFilePath & "\" & sFile) = False Then
                    File.Copy(sFolder & sFile, sFilePath & "\" & sFile, True)

                End If
                cbxFilLst.BeginUpdate()
                cbxFilLst.Items.Clear()
                ' The combo is rebuilt from disk so it includes the copied file; each entry is the
                ' file name after sFilePath and its separator.
                For Each sFiles As String In System.IO.Directory.GetFiles(sFilePath)
                    If sFiles.IndexOf(".tps") >= 0 Then
                        cbxFilLst.Items.Add(sFiles.Substring((sFilePath.Length + 1)))
                    End If
                Next
                If cbxFilLst.Items.Count > 0 Then
                    ' FindStringExact ignores case and returns -1 for an absent name, which leaves
                    ' no item selected and curFile Nothing.
                    cbxFilLst.SelectedIndex = cbxFilLst.FindStringExact(sFile)
                    curFile = cbxFilLst.SelectedItem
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
                ' The file-selection handler is invoked by hand after the rebuild, so its work
                ' follows the new selection and curFile whatever events the rebuild raised.
                cbxFilLst_SelectedIndexChanged(cbxFilLst, New EventArgs)
            End If
        End If
    End Sub

    Private Sub frmStandards_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires each time the form gains focus; the flag limits this setup,
        ' InitializeStands included, to the first time.
        If m_bFirstActivation = True Then

            InitializeStands()

            ' Tab 0 is a read-only view: the editing buttons are hidden and the tree has no
            ' context menu. Tab 1 shows the buttons and attaches menuTree.
            If tabStandardType.SelectedIndex = 0 Then
                btnAddCategory.Visible = False
                btnEdit.Visible = False
                btnAddStandard.Visible = False
                btnRemove.Visible = False
                tvwStans.ContextMenu = Nothing
                If File.Exists(TPSessionManagementOther.USERAPPDATA & "\Standards.xml") Then
                    ' The saved default state is restored only if Standards.xml exists and the
                    ' state is one of cboState's items. A missing setting returns Nothing, which
                    ' VB compares as equal to "".
                    Dim sState As String = GetStandardsSetting("DefaultState")
                    If sState <> "" Then
                        Dim iIndex As Integer
                        iIndex = cboState.Items.IndexOf(sState)
                        If iIndex <> -1 Then
                            cboState.SelectedIndex = iIndex
                            ' DoEvents lets messages queued by the selection change be processed
                            ' before setup continues.
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End If
                End If
            Else
                btnAddCategory.Visible = True
                btnEdit.Visible = True
                btnAddStandard.Visible = True
                btnRemove.Visible = True
                tvwStans.ContextMenu = menuTree
            End If
            m_bFirstActivation = False
        End If

    End Sub
#End Region

    Public Function GetStandardsSetting(ByVal SettingName As String) As String
        'This function reads the value of the named setting from the Standards XML file.

        Dim objDoc As New XmlDocument
        Dim objCurrentNode As XmlElement
        Dim objCurAttribute As XmlAttribute
        Dim objChild As XmlElement
        Dim sFile As String = ""
        Dim bFound As Boolean = False
        Dim sResult As String

        ' A missing file ends the function early, so it returns Nothing.
        If File.Exists(TPSessionManagementOther.USERAPPDATA & "\Standards.xml") Then
            sFile = TPSessionManagementOther.USERAPPDATA & "\Standards.xml"
        End If
        If sFile = "" Then
            Exit Function
        End If
        Try
            objDoc.Load(sFile)
            ' Only direct children of the root element are checked. The child whose name equals
            ' SettingName (case-sensitive) supplies its inner text, and if the name repeats the
            ' last one wins. On a load or parse error the message is shown and whatever was found
            ' before the error is returned, or Nothing.
            For Each objChild In objDoc.DocumentElement.ChildNodes
                Select Case objChild.Name
                    Case SettingName
                        sResult = objChild.InnerText
                End Select
            Next
        Catch ex As Exception
            TPMessageBox(ex.ToString, , , MessageBoxIcon.Information)
        End Try
        objDoc = Nothing
        objChild = Nothing
        objCurrentNode = Nothing
        objCurAttribute = Nothing
        Return sResult

    End Function

    Private Sub frmStandards_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' When bClosing is set the handler does nothing: there is no save prompt and no tag
        ' writing.
        If bClosing Then
            Exit Sub
        End If

        Dim Response As New DialogResult
        Dim sMStans As String

        ' The prompt names curFile, but saving writes the tree to the file currently selected in
        ' cbxFilLst.
        If bModified Then
            Response = TPMessageBox(DISPLAYTEXT("Standards-mnuStandard") & " " & curFile & " " & DISPLAYTEXT("Standards-MsgModified"), "TurningPoint - " & DISPLAYTEXT("Standards-Standards"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If (Response = DialogResult.Yes) Then
                'save
                WriteToXml(tvwStans, sFilePath & "\" & cbxFilLst.SelectedItem)
            End If
        End If

        Dim iCount As Integer
        ' Joins the list texts with DEL1 by prefixing each one, then cutting the first delimiter:
        ' items A and B give DEL1+A+DEL1+B, which becomes A+DEL1+B. With an empty list sMStans
        ' stays Nothing and the cut is skipped.
        For iCount = 0 To StanView.Items.Count - 1
            sMStans = sMStans & m_oSettings.DEL1 & StanView.Items(iCount).Text
        Next
        If Not sMStans Is Nothing Then
            sMStans = sMStans.Substring(m_oSettings.DEL1.Length)
        End If

        If cbxSldLst.SelectedItem IsNot Nothing AndAlso cbxSldLst.SelectedItem.Equals("") = False Then
            ' For the whole presentation, the presentation-level tag is replaced by the full list,
            ' then each slide's tag is extended rather than replaced. Delete and Add each sit in
            ' their own Try, so a missing tag does not stop the Add.
            If cbxSldLst.SelectedItem.Equals(DISPLAYTEXT("Standards-Presentation")) = True Then
                Try
                    PPApp.ActivePresentation.Tags.Delete("TPStandards")
                Catch ex As Exception
                End Try

                Try
                    PPApp.ActivePresentation.Tags.Add("TPStandards", sMStans)
                Catch ex As Exception
                End Try
                Dim sNewTag As String
                Dim sOldTag As String
                ' PowerPoint slides are indexed from 1.
                For iCount = 1 To PPApp.ActivePresentation.Slides.Count

                    sNewTag = ""
                    sOldTag = ""

                    Try
                        sOldTag = PPApp.ActivePresentation.Slides.Item(iCount).Tags("TPStandards")
                    Catch ex As Exception
                        sOldTag = ""
                    End Try

                    ' Collects only the standards the slide lacks, so repeated saves do not
                    ' duplicate entries; on this path standards are only ever added to slides,
                    ' never removed.
                    For intCount As Integer = 0 To StanView.Items.Count - 1
                        ' A standard already counts as present only if its text matches the name
                        ' (the part before DEL3) of a whole entry of the slide's existing tag.
                        If Not SlideHasStandard(sOldTag, StanView.Items(intCount).Text) Then
                            sNewTag = sNewTag & m_oSettings.DEL1 & StanView.Items(intCount).Text
                        End If
                    Next
                    If sNewTag <> "" Then
                        sNewTag = sNewTag.Substring(1, sNewTag.Length - 1)
                    End If
                    ' Old entries come first and new ones follow, joined by DEL1. With no new
                    ' entries the old tag is rewritten unchanged, and with no old tag only the new
                    ' entries are written, possibly an empty string.
                    If sOldTag <> "" And sNewTag <> "" Then
                        sNewTag = sOldTag & m_oSettings.DEL1 & sNewTag
                    ElseIf sOldTag <> "" Then
                        sNewTag = sOldTag
                    End If
                    ' The slide tag is deleted and re-added even when its value is unchanged.
                    Try
                        PPApp.ActivePresentation.Slides.Item(iCount).Tags.Delete("TPStandards")
                    Catch ex As Exception
                    End Try
                    Try
                        PPApp.ActivePresentation.Slides.Item(iCount).Tags.Add("TPStandards", sNewTag)
                    Catch ex As Exception
                    End Try

                Next
            Else
                ' Parses the slide number from the label text between the first space after
                ' position 0 and the first colon. For "Slide 3: Intro", IndexOf(" ",1)=5 and
                ' IndexOf(":")=7, so Substring(6, 1) gives "3", which is converted to 3.
                Dim iSlide As Integer = cbxSldLst.SelectedItem.Substring(cbxSldLst.SelectedItem.IndexOf(" ", 1) + 1, cbxSldLst.SelectedItem.IndexOf(":") - (cbxSldLst.SelectedItem.indexof(" ", 1) + 1))
                Try
                    ' For a single slide, the tag is replaced by the full list instead of being
                    ' merged with what the slide already had.
                    PPApp.ActivePresentation.Slides(iSlide).Tags.Delete("TPStandards")
                Catch ex As Exception
                End Try
                Try
                    PPApp.ActivePresentation.Slides(iSlide).Tags.Add("TPStandards", sMStans)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub Panel3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint

    End Sub
End Class
End Namespace
