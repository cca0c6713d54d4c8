' Manages the standards editor's tree and lists. It loads a standards XML file into a tree of
' categories and standards, lets the user add and remove nodes, and writes the tree back to XML.
' It also records which standards apply to the whole presentation or to one slide, using
' "TPStandards" tags in PowerPoint. The tree node's Tag string ("Category" or "Standard") and its
' image index (0 or 1) mark the node kind. AddTreeViewChildNodes and RecurseTree read and write
' the same Category/Standard element shape. The handlers share bModified, curFile and curSlide,
' which hold the unsaved-change flag, the loaded file and the scope shown in StanView.
Imports System.Xml

Namespace TurningPoint
Partial Public Class frmStandards
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recursively mirrors the XML under xml_node into parent_nodes. A Standard element becomes a
    ''' leaf whose text is its inner text; a Category element becomes a node named by its "name"
    ''' attribute, and its children are added beneath it.
    ''' </summary>
    Private Sub AddTreeViewChildNodes(ByVal parent_nodes As TreeNodeCollection, ByVal xml_node As XmlNode)
        Dim node As XmlNode
        Dim new_parent As TreeNode
        Dim att As XmlAttribute
        For Each node In xml_node.ChildNodes
            ' Standards get image 1 and categories image 0. The add handler uses image index 0 to
            ' decide whether a node may take children.
            If node.Name = "Standard" Then
                new_parent = parent_nodes.Add(node.InnerText)
                new_parent.Tag = "Standard"
                new_parent.ImageIndex = 1
                new_parent.SelectedImageIndex = 1
            ElseIf node.Name = "Category" Then
                ' Only the "name" attribute is used for the node text; any other attribute is
                ' ignored.
                Dim attributes As XmlAttributeCollection = node.Attributes
                If Not attributes Is Nothing Then
                    For Each att In attributes
                        If att.Name = "name" Then
                            new_parent = parent_nodes.Add(att.Value)
                            new_parent.Tag = "Category"
                            new_parent.ImageIndex = 0
                            new_parent.SelectedImageIndex = 0
                        End If
                    Next
                End If
                ' Recursing into the new category node makes the tree depth follow the XML nesting
                ' depth.
                AddTreeViewChildNodes(new_parent.Nodes, node)
            End If
            new_parent.EnsureVisible()
        Next
    End Sub

    ''' <summary>
    ''' Serves both add buttons. The sender's name picks both the prompt text and the kind of node
    ''' created.
    ''' </summary>
    Private Sub btnAddCategory_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnAddCategory.Click, btnAddStandard.Click
        ' With "None" chosen in the file list there is no loaded tree to add to.
        If cbxFilLst.SelectedItem.Equals(DISPLAYTEXT.Item("None")) Then Exit Sub
        'ensure a node in the treeview is selected
        If tvwStans.SelectedNode Is Nothing Then
            TPMessageBox(DISPLAYTEXT.Item("Standards-MsgSelCat"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        ElseIf Not tvwStans.SelectedNode Is Nothing And tvwStans.SelectedNode.Tag.Equals("Standard") Then
            TPMessageBox(DISPLAYTEXT.Item("Standards-MsgCannotAddStand"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        Else
            Try
                'Get new category text
                Dim sTitle As String
                ' The name is read late-bound from the sender object, so it must match the button
                ' names exactly.
                If sender.name = "btnAddCategory" Then
                    sTitle = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT.Item("Standards-InputNewCat"), "", False)
                Else
                    sTitle = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT.Item("Standards-InputNewStand"), "", False)
                End If
                ' Trimming turns whitespace-only input into an empty string, which the check below
                ' rejects. That check also rejects "Standards" in any letter case.
                sTitle = sTitle.Trim
                'ensure that category doesn't exist in the currently selected node.
                If CheckContains(sTitle) Then
                    'tell user this category exists
                    TPMessageBox(DISPLAYTEXT.Item("Standards-MsgStandNameExists"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                'add only if category was entered and cancel was not pressed on npt box.
                If sTitle.Equals("") = False And sTitle.ToUpper <> "STANDARDS" Then
                    'add a category to the standards listed on the list of existing standards
                    'ensure that a node is always selected before attempting to add a category 
                    If tvwStans.SelectedNode Is Nothing Then
                        tvwStans.SelectedNode = tvwStans.Nodes(0)
                    End If
                    ' Only category nodes (image 0) take children, so a new category or standard
                    ' always sits under a category.
                    If tvwStans.SelectedNode.ImageIndex = 0 Then 'if it's a category
                        tvwStans.BeginUpdate()
                        Dim newNode As TreeNode
                        newNode = tvwStans.SelectedNode.Nodes.Add(sTitle)
                        If sender.name = "btnAddCategory" Then
                            newNode.Tag = "Category"
                            newNode.ImageIndex = 0
                            newNode.SelectedImageIndex = 0
                        Else
                            newNode.Tag = "Standard"
                            newNode.ImageIndex = 1
                            newNode.SelectedImageIndex = 1
                        End If
                        newNode.EnsureVisible()
                        ' The file-list handler reads this flag to offer a save before it replaces
                        ' the tree.
                        bModified = True
                        tvwStans.EndUpdate()
                    End If
                End If
            Catch ex As Exception
                ' Any failure while prompting or adding is shown as the full exception text, and
                ' nothing further is done.
                TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Switching files first offers to save the edited tree to the old file, and only then loads
    ''' the new one. In the other order, the loaded content would overwrite the edits before they
    ''' could be saved.
    ''' </summary>
    Private Sub cbxFilLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxFilLst.SelectedIndexChanged
        If Not cbxFilLst.SelectedItem Is Nothing AndAlso Not cbxFilLst.SelectedItem.Equals(DISPLAYTEXT.Item("None")) Then
            ' The prompt appears only when a file was already loaded. Answering No discards the
            ' edits, because the flag is cleared either way.
            If bModified And Not curFile = "" Then     'if changes were made to current standards
                If TPMessageBox(DISPLAYTEXT.Item("Standards-mnuStandard") & " " & curFile & " " & DISPLAYTEXT.Item("Standards-MsgModified"), "TurningPoint - " & DISPLAYTEXT.Item("Standards-Standards"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    'if user saves changes, then save the standards file
                    WriteToXml(tvwStans, sFilePath + "\" + curFile)
                End If
                bModified = False
            End If
            If Not cbxFilLst.SelectedItem Is Nothing Then
                tvwStans.BeginUpdate()
                'loading categories and standards from file
                LoadTreeViewFromXmlFile(sFilePath + "\\" & cbxFilLst.SelectedItem, tvwStans)
                EnableFormButtonsAndMenuItems(True)
                tvwStans.EndUpdate()
                'category combo box changed, set changes made to false
                bModified = False
            End If
            ' Remembering the loaded file lets the next switch know where to save pending changes.
            curFile = cbxFilLst.SelectedItem
            Try
                ' Selecting the root gives the add buttons a default target. The empty Catch
                ' covers a file that produced no nodes.
                tvwStans.SelectedNode = tvwStans.Nodes(0)
            Catch
            End Try
        Else
            ' With no selection or "None", the tree is emptied and editing is turned off, so no
            ' file is current.
            tvwStans.Nodes.Clear()
            EnableFormButtonsAndMenuItems(False)
            lblDisplay.Text = ""
            curFile = ""
        End If
        tvwStans.Refresh()
    End Sub

    ''' <summary>
    ''' Sets all eight editing buttons and menu items to the same state, so they change together
    ''' when a file is loaded or cleared.
    ''' </summary>
    Private Sub EnableFormButtonsAndMenuItems(ByVal enable As Boolean)
        menuEdit.Enabled = enable
        MenuItem1.Enabled = enable
        menuCate.Enabled = enable
        menuRemove.Enabled = enable
        btnAddCategory.Enabled = enable
        btnEdit.Enabled = enable
        btnAddStandard.Enabled = enable
        btnRemove.Enabled = enable
    End Sub

    ''' <summary>
    ''' Runs in two phases. First it writes the StanView items back to the tags of the scope being
    ''' left (curSlide); then it switches scope and refills StanView from the new scope's tag.
    ''' </summary>
    Private Sub cbxSldLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSldLst.SelectedIndexChanged
        ' curSlide is empty before the first selection, so there is nothing to save yet.
        If curSlide.Equals("") = False Then
            Dim orgSID As String = ""
            'assign the original inserted standards to the original variable
            For j As Integer = 0 To StanView.Items.Count - 1
                If orgSID = "" Then
                    ' Each item becomes text DEL3 tag, and items are joined by DEL1. For example,
                    ' items A (x) and B (y) give A DEL3 x DEL1 B DEL3 y.
                    orgSID = StanView.Items.Item(j).Text + m_oSettings.DEL3 + StanView.Items.Item(j).Tag.ToString
                Else
                    orgSID = orgSID + m_oSettings.DEL1 + StanView.Items.Item(j).Text + m_oSettings.DEL3 + StanView.Items.Item(j).Tag.ToString
                End If
            Next
            'Save the selected items to the object's Tags and save them to StanView.
            If curSlide.Equals(DISPLAYTEXT.Item("Standards-Presentation")) Then ' does it apply to the entire presentation only??
                ' The tag is deleted before it is added so the new value fully replaces the old
                ' one. Both calls sit in empty Try blocks so a missing tag does not stop the save.
                Try
                    PPApp.ActivePresentation.Tags.Delete("TPStandards")
                Catch exDel As Exception
                End Try
                Try
                    PPApp.ActivePresentation.Tags.Add("TPStandards", orgSID)
                Catch exAdd As Exception
                End Try
                ' Presentation-level standards are also merged into every slide's tag. PowerPoint
                ' slide indexes start at 1.
                For i As Integer = 1 To PPApp.ActivePresentation.Slides.Count
                    Dim oldSID As String = ""
                    Dim revSlide As String = ""
                    Try
                        ' A slide with no readable tag is treated as having no standards.
                        revSlide = PPApp.ActivePresentation.Slides(i).Tags.Item("TPStandards")
                    Catch
                        revSlide = ""
                    End Try
                    For j As Integer = 0 To StanView.Items.Count - 1
                        ' A standard is appended only when its name is not already on the slide,
                        ' so repeated saves do not duplicate entries.
                        If Not SlideHasStandard(revSlide, StanView.Items(j).Text) Then
                            If oldSID = "" Then
                                oldSID = StanView.Items.Item(j).Text + m_oSettings.DEL3 + StanView.Items.Item(j).Tag.ToString
                            Else
                                oldSID = oldSID + m_oSettings.DEL1 + StanView.Items.Item(j).Text + m_oSettings.DEL3 + StanView.Items.Item(j).Tag.ToString
                            End If
                        End If
                    Next
                    ' Existing slide entries come first and new ones follow. If either part is
                    ' empty, no stray DEL1 is added.
                    If revSlide <> "" And oldSID <> "" Then
                        oldSID = revSlide + m_oSettings.DEL1 + oldSID
                    ElseIf revSlide <> "" Then
                        oldSID = revSlide
                    End If
                    Try
                        PPApp.ActivePresentation.Slides(i).Tags.Delete("TPStandards")
                    Catch
                    End Try
                    Try
                        PPApp.ActivePresentation.Slides(i).Tags.Add("TPStandards", oldSID)
                    Catch
                    End Try
                Next
            Else 'the applies to slide only option was selected
                ' Takes the number between the first space after index 0 and the colon. For "Slide
                ' 3: Intro", IndexOf(" ", 1) is 5, so the start is 6; IndexOf(":") is 7, so the
                ' length is 1, giving "3".
                Dim strPageNumber As String = curSlide.Substring(curSlide.IndexOf(" ", 1) + 1, curSlide.IndexOf(":") - (curSlide.IndexOf(" ", 1) + 1))
                Dim index As Integer = CInt(strPageNumber)
                Try
                    PPApp.ActivePresentation.Slides(index).Tags.Delete("TPStandards")
                Catch
                End Try
                Try
                    PPApp.ActivePresentation.Slides(index).Tags.Add("TPStandards", orgSID)
                Catch
                End Try
            End If
        End If
        ' The new scope becomes current before StanView is cleared, so the next change saves these
        ' items to the right place.
        curSlide = cbxSldLst.SelectedItem
        StanView.BeginUpdate()
        StanView.Items.Clear()
        StanView.EndUpdate()

        'Fill the listview with current applied standards for the selected slide
        If cbxSldLst.SelectedItem.Equals("") = False Then
            ' The whole-presentation entry reads the presentation's own tag; any other entry reads
            ' a single slide's tag.
            If cbxSldLst.SelectedItem.Equals(DISPLAYTEXT.Item("Standards-Presentation")) Then
                Try
                    Dim tag As String = PPApp.ActivePresentation.Tags.Item("TPStandards")
                    StanView.BeginUpdate()
                    ' Each pass consumes one entry up to the next DEL1. The entry after the last
                    ' DEL1 is handled after the loop. An entry without DEL3 gets the tag "NA", so
                    ' A DEL3 x DEL1 B lists A (x) and B (NA).
                    While tag.IndexOf(m_oSettings.DEL1) >= 0
                        If tag.Substring(0, tag.IndexOf(m_oSettings.DEL1)).Contains(m_oSettings.DEL3) = True Then
                            Dim arrArr As String()
                            arrArr = Split(tag.Substring(0, tag.IndexOf(m_oSettings.DEL1)), m_oSettings.DEL3)
                            ' Only the parts before and after the first DEL3 are used. Any further
                            ' DEL3-separated parts of an entry are ignored.
                            StanView.Items.Add(arrArr(0), 1).Tag = arrArr(1)
                            tag = tag.Substring(tag.IndexOf(m_oSettings.DEL1) + m_oSettings.DEL1.Length)
                        Else
                            StanView.Items.Add(tag.Substring(0, tag.IndexOf(m_oSettings.DEL1)), 1).Tag = "NA"
                            tag = tag.Substring(tag.IndexOf(m_oSettings.DEL1) + m_oSettings.DEL1.Length)
                        End If
                    End While
                    If tag.Equals("") = False Then
                        If tag.Contains(m_oSettings.DEL3) = True Then
                            Dim arrArr1 As String() = Split(tag, m_oSettings.DEL3)
                            StanView.Items.Add(arrArr1(0), 1).Tag = arrArr1(1)
                        Else
                            StanView.Items.Add(tag, 1).Tag = "NA"
                        End If
                    End If
                    StanView.EndUpdate()
                Catch
                End Try
            Else
                ' The slide number is parsed the same way as when saving, so "Slide 3: Intro"
                ' reads slide 3.
                Dim index As Integer = CInt(cbxSldLst.SelectedItem.Substring(cbxSldLst.SelectedItem.indexof(" ", 1) + 1, cbxSldLst.SelectedItem.IndexOf(":") - (cbxSldLst.SelectedItem.indexof(" ", 1) + 1)))
                Try
                    Dim tag As String = PPApp.ActivePresentation.Slides(index).Tags.Item("TPStandards")
                    StanView.BeginUpdate()
                    ' The parsing matches the presentation branch above. Any error, such as a
                    ' missing tag, is swallowed and leaves whatever was listed so far.
                    While tag.IndexOf(m_oSettings.DEL1) >= 0
                        If tag.Substring(0, tag.IndexOf(m_oSettings.DEL1)).Contains(m_oSettings.DEL3) = True Then
                            Dim arrArr As String() = Split(tag.Substring(0, tag.IndexOf(m_oSettings.DEL1)), m_oSettings.DEL3)
                            StanView.Items.Add(arrArr(0), 1).Tag = arrArr(1)
                            tag = tag.Substring(tag.IndexOf(m_oSettings.DEL1) + m_oSettings.DEL1.Length)
                        Else
                            StanView.Items.Add(tag.Substring(0, tag.IndexOf(m_oSettings.DEL1)), 1).Tag = "NA"
                            tag = tag.Substring(tag.IndexOf(m_oSettings.DEL1) + m_oSettings.DEL1.Length)
                        End If
                    End While
                    If tag.Equals("") = False Then
                        If tag.Contains(m_oSettings.DEL3) = True Then
                            Dim arrArr1 As String() = Split(tag, m_oSettings.DEL3)
                            StanView.Items.Add(arrArr1(0), 1).Tag = arrArr1(1)
                        Else
                            StanView.Items.Add(tag, 1).Tag = "NA"
                        End If
                    End If
                    StanView.EndUpdate()
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Serves both the Remove button and the Remove menu item. With no selection, the null
    ''' SelectedNode raises an exception that the empty Catch absorbs.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click, menuRemove.Click
        If cbxFilLst.SelectedItem.Equals(DISPLAYTEXT.Item("None")) = True Then
            Exit Sub
        End If
        Try
            ' Only non-root nodes are removed here. The root node is passed to the delete handler
            ' instead.
            If tvwStans.SelectedNode.Parent IsNot Nothing Then
                ' The true argument counts all descendants, so a category with grandchildren also
                ' needs confirmation.
                If tvwStans.SelectedNode.GetNodeCount(True) = 0 Then
                    tvwStans.BeginUpdate()
                    tvwStans.SelectedNode.Remove()
                    tvwStans.EndUpdate()
                    bModified = True
                Else
                    ' Only Yes removes the category and its whole subtree; No and Cancel both
                    ' leave the tree unchanged.
                    If TPMessageBox(DISPLAYTEXT.Item("Standards-MsgDelCategory"), "TurningPoint", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        tvwStans.BeginUpdate()
                        tvwStans.SelectedNode.Remove()
                        tvwStans.EndUpdate()
                        bModified = True
                    End If
                End If
            Else
                If tvwStans.SelectedNode.Text <> "" Then
                    ' The root holds the whole file's content, so removing it goes through the
                    ' delete handler.
                    btnDelete_Click(btnDelete, e)
                End If
            End If
        Catch ex As Exception
        End Try
        ' Once the tree is empty, the label no longer describes any node and is cleared.
        If tvwStans.Nodes.Count = 0 Then
            lblDisplay.Text = ""
        End If
        StanView.Refresh()
    End Sub

    ''' <summary>
    ''' Serializes the tree under a StandardsList root. Only the first top-level node and its
    ''' subtree are written, through RecurseTree. Callers can check m_bBadStandardFilename
    ''' afterwards to see whether the save was truncated or failed.
    ''' </summary>
    Private Sub WriteToXml(ByVal trv As TreeView, ByVal outfile As String)
        Dim m_xmld As XmlDocument = New XmlDocument()
        Dim docF As XmlDocumentFragment = m_xmld.CreateDocumentFragment()
        Dim newElem As XmlElement
        Dim newChild As XmlElement
        Dim m_node As XmlElement

        'Create the XML Declaration, and append it to XML document
        Try
            ' The flag is reset on each call and set again only on truncation or an error.
            m_bBadStandardFilename = False

            newElem = m_xmld.CreateElement("StandardsList")
            m_xmld.AppendChild(newElem)
            ' RecurseTree returns a single element for the root, so the document always has
            ' exactly one child under StandardsList.
            m_xmld.DocumentElement.AppendChild(RecurseTree(trv.Nodes(0), m_xmld))

            'save the output to a file
            If outfile.LastIndexOf("\") < 248 Then
                ' The save runs only when the last backslash comes before position 248. A full
                ' path over 260 characters is cut to 255 characters plus ".tps": a 300-character
                ' path becomes 259 characters.
                If outfile.Length > 260 Then
                    TPMessageBox(DISPLAYTEXT.Item("Standards-FileTrunc"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    m_bBadStandardFilename = True
                    outfile = outfile.Substring(0, 255) + ".tps"
                End If
                ' Writing to a temporary file first means an error during serialization leaves the
                ' existing standards file untouched.
                Dim tmpfile As String = System.IO.Path.GetTempFileName()
                Dim xmlstandards As XmlTextWriter = New XmlTextWriter(tmpfile, Nothing)
                ' No indentation is written, so the file holds the XML on a single line.
                xmlstandards.Formatting = Formatting.None
                m_xmld.Save(xmlstandards)
                xmlstandards.WriteEndDocument()
                xmlstandards.Close()
                xmlstandards = Nothing
                ' An existing file is deleted once the new document is written so it fully replaces it.
                If System.IO.File.Exists(outfile) Then
                    System.IO.File.Delete(outfile)
                End If
                System.IO.File.Move(tmpfile, outfile)
            End If
        Catch ex As System.IO.PathTooLongException
            ' A path-length failure reports the truncation message; any other error shows the full
            ' exception text.
            TPMessageBox(DISPLAYTEXT.Item("Standards-FileTrunc"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            m_bBadStandardFilename = True
        Catch ex As Exception
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            m_bBadStandardFilename = True
        End Try
        m_xmld = Nothing
        docF = Nothing
        newElem = Nothing
        newChild = Nothing
        m_node = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when any DEL1-separated entry in the tag has text before its first DEL3 equal
    ''' to sStandard. An entry without DEL3 is compared whole, so A DEL3 x DEL1 B matches both "A"
    ''' and "B".
    ''' </summary>
    Private Function SlideHasStandard(ByVal sStandardsTag As String, ByVal sStandard As String) As Boolean
        If sStandardsTag = "" Then Return False
        For Each entry As String In Split(sStandardsTag, m_oSettings.DEL1)
            If Split(entry, m_oSettings.DEL3)(0) = sStandard Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds the XML for a node and its subtree. This is the inverse of AddTreeViewChildNodes, so
    ''' a saved file reloads into the same tree.
    ''' </summary>
    Private Function RecurseTree(ByVal parent_node As TreeNode, ByVal oDoc As XmlDocument) As XmlElement
        ' Any Tag other than "Standard" is written as a Category. Category children are written
        ' recursively, in tree order.
        If parent_node.Tag = "Standard" Then 'standard
            Dim newStandard As XmlElement
            newStandard = oDoc.CreateElement("Standard")
            newStandard.InnerText = parent_node.Text
            Return newStandard
        Else 'category
            Dim newCategory As XmlElement
            newCategory = oDoc.CreateElement("Category")
            newCategory.SetAttribute("name", parent_node.Text)

            ' Each category name written is also echoed to the console output.
            Console.WriteLine(parent_node.Text)
            For Each oNode As TreeNode In parent_node.Nodes
                newCategory.AppendChild(RecurseTree(oNode, oDoc))
            Next
            Return newCategory
        End If
    End Function

End Class
End Namespace
