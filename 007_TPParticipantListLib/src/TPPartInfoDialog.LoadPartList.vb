' Reads a participant list XML file into the PLGridView grid, or falls back to the open command
' when the file cannot be read. The headeritems section builds the columns: items typed "field"
' become text columns and items typed "group" become checkbox columns. Each kept header's 1-based
' column position is recorded in oHeaders, and its upper-cased name is recorded in m_oHeadersHash.
' The participants section then turns each participant node into a row, routing every child
' element to the column whose header matches it. After that a Device ID column is ensured, the
' rows are added, and the selection, menus and saved/edited flags are reset. Dispose releases the
' designer's components container.
Partial Public Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub LoadPartList(ByVal Path As String)

        Dim oDoc As New Xml.XmlDocument
        Dim oChild As Xml.XmlElement
        Dim aRows() As DataGridViewRow
        Dim oDeviceCol As DataGridViewColumn
        Dim oCol As DataGridViewCheckBoxColumn
        Dim iHeadIdx As Integer
        Dim oHeaders As New Hashtable
        Dim oAttr As Xml.XmlAttribute
        Dim oSubChild As Xml.XmlElement
        Dim oField As Xml.XmlElement
        Dim sHead As String
        Dim bGroup As Boolean
        Dim bReselectPartID As Boolean

        bGroup = False
        oCol = New DataGridViewCheckBoxColumn
        ' Checked groups are rebuilt from the file's "checked" attributes on every load, so the
        ' list is emptied first.
        DataMethods.m_aCheckedGroups.Clear()
        ' The grid is hidden and the wait label is shown, and DoEvents lets the form repaint
        ' before the potentially slow parse starts.
        Me.PLGridView.Visible = False
        Me.lblWait.Visible = True
        Application.DoEvents()

        oHeaders.Clear()
        m_oHeadersHash.Clear()
        PLGridView.Rows.Clear()
        PLGridView.Columns.Clear()

        ' Row auto-sizing is turned off so that adding many rows does not trigger a resize pass
        ' for each row.
        PLGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

        If PLGridView.Rows.Count >= 1 Then
            PLGridView.RowCount = 0
        End If

        Try
            ' An empty Path skips Load, so oDoc stays an unloaded document rather than Nothing.
            If Not Path = "" Then
                ' Clearing the resolver stops Load from fetching external DTDs or entities that
                ' the file references.
                oDoc.XmlResolver = Nothing
                oDoc.Load(Path)
            End If
        Catch
            ' Setting oDoc to Nothing routes control to the Else branch at the end, which clears
            ' the stored path and reopens the file dialog.
            oDoc = Nothing
            DataMethods.TPMessageBox(DISPLAYTEXT("InfoDlg-InvalidListMsg"), DISPLAYTEXT("InfoDlg-InvalidListTitle"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try

        If oDoc IsNot Nothing Then
            For Each oChild In oDoc.DocumentElement.ChildNodes
                Select Case oChild.Name
                    Case "headeritems"
                        ' Header positions are 1-based, so the column for position n is Columns(n
                        ' - 1). The position only advances when an item actually produced a
                        ' column.
                        iHeadIdx = 1
                        For Each oSubChild In oChild.ChildNodes
                            Select Case oSubChild.Name
                                Case "item"
                                    ' Hashtable.Add throws if the same item text appears twice in
                                    ' headeritems.
                                    oHeaders.Add(oSubChild.InnerText, iHeadIdx)
                                    If (Not m_oHeadersHash.ContainsKey(oSubChild.InnerText.ToUpper)) Then
                                        m_oHeadersHash.Add(oSubChild.InnerText.ToUpper, oSubChild.InnerText)
                                    End If

                                    For Each oAttr In oSubChild.Attributes
                                        Select Case oAttr.Name
                                            Case "type"
                                                If oAttr.Value = "field" Then
                                                    ' In Visual Basic, comparing a string with Nothing
                                                    ' is also true for an empty string, so a missing or
                                                    ' empty translation falls back to the raw item text
                                                    ' as the header.
                                                    If Not DISPLAYTEXT(oSubChild.InnerText) = Nothing Then
                                                        PLGridView.Columns.Add("fld-" & oSubChild.InnerText, DISPLAYTEXT(oSubChild.InnerText))
                                                    Else
                                                        PLGridView.Columns.Add("fld-" & oSubChild.InnerText, oSubChild.InnerText)
                                                    End If
                                                    ' The newly added column is the last one, and its
                                                    ' index equals iHeadIdx - 1 while every earlier item
                                                    ' added exactly one column.
                                                    PLGridView.Columns(iHeadIdx - 1).CellTemplate.Style = NormalStyle
                                                    PLGridView.Columns(iHeadIdx - 1).SortMode = DataGridViewColumnSortMode.Programmatic
                                                ElseIf oAttr.Value = "group" Then
                                                    ' Group names are stored upper-cased so that later
                                                    ' lookups ignore case.
                                                    DataMethods.m_oGroupNames.Add(oSubChild.InnerText.ToUpper)
                                                    oCol = New DataGridViewCheckBoxColumn
                                                    oCol.HeaderText = oSubChild.InnerText
                                                    PLGridView.Columns.Insert(PLGridView.Columns.Count, oCol)
                                                    PLGridView.Columns(iHeadIdx - 1).CellTemplate.Style = GroupStyle
                                                    PLGridView.Columns(iHeadIdx - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                                                    PLGridView.Columns(iHeadIdx - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
                                                    PLGridView.Columns(iHeadIdx - 1).Name = "grp-" & oSubChild.InnerText
                                                End If
                                            Case "checked"
                                                ' CBool accepts "True" or "False" in any case; any
                                                ' other text in this attribute throws.
                                                If CBool(oAttr.Value) Then
                                                    DataMethods.m_aCheckedGroups.Add(oSubChild.InnerText.ToUpper)
                                                End If
                                        End Select
                                    Next
                                    ' When no column was added, for example because the item had
                                    ' no type attribute or had an unknown type, the count stays at
                                    ' iHeadIdx - 1. For example, with items A (field), B (no type)
                                    ' and C (field): A takes position 1, B is dropped, and C also
                                    ' gets position 2, so positions stay contiguous.
                                    If PLGridView.Columns.Count = iHeadIdx Then
                                        PLGridView.Columns(iHeadIdx - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                                        PLGridView.Columns(iHeadIdx - 1).HeaderCell.ContextMenuStrip = ColumnMenu
                                        iHeadIdx += 1
                                    Else
                                        oHeaders.Remove(oSubChild.InnerText)
                                        ' The upper-cased entry is removed only if it was stored
                                        ' for this exact text, so an earlier item that differs
                                        ' only in case keeps its entry.
                                        If CStr(m_oHeadersHash(oSubChild.InnerText.ToUpper)) = oSubChild.InnerText Then
                                            m_oHeadersHash.Remove(oSubChild.InnerText.ToUpper)
                                        End If
                                    End If
                            End Select
                        Next
                    Case "participants"
                        For Each oAttr In oChild.Attributes
                            Select Case oAttr.Name
                                Case "count"
                                    ' The count attribute's value is not used. The array is sized
                                    ' from the participant nodes actually present, which requires
                                    ' the root element to be "participantlist". Without this
                                    ' attribute, aRows is sized after this loop from the element's
                                    ' participant nodes.
                                    Dim oParticipants As Xml.XmlNodeList = oDoc.SelectNodes("/participantlist/participants/participant")

                                    If Not oParticipants Is Nothing Then
                                        ' With zero participant nodes, ReDim to -1 gives a
                                        ' zero-length array, which later leads to the single blank
                                        ' row.
                                        ReDim aRows(oParticipants.Count - 1)
                                    Else
                                        ReDim aRows(0)
                                    End If
                                    Exit For
                            End Select
                        Next
                        ' aRows is still Nothing here only when the participants element had no
                        ' count attribute.
                        If aRows Is Nothing Then
                            ReDim aRows(oChild.SelectNodes("participant").Count - 1)
                        End If
                        ' From here iHeadIdx counts rows, not headers. It advances once per
                        ' participant node.
                        iHeadIdx = 0

                        For Each oSubChild In oChild.SelectNodes("participant")
                            aRows(iHeadIdx) = New DataGridViewRow
                            ' CreateCells gives the row one cell per grid column as it exists now.
                            ' Cells are later filled by header position minus one.
                            aRows(iHeadIdx).CreateCells(PLGridView)

                            Select Case oSubChild.Name
                                Case "participant"
                                    If oHeaders.Contains("Device ID") Then
                                        If oSubChild.HasAttribute("id") Then
                                            ' The device ID comes from the participant element's
                                            ' id attribute, not from a child element.
                                            aRows(iHeadIdx).Cells.Item(oHeaders("Device ID") - 1).Value = oSubChild.GetAttribute("id")
                                        Else
                                            aRows(iHeadIdx).Cells.Item(oHeaders("Device ID") - 1).Value = ""
                                        End If
                                    End If

                                    ' Each known element name is translated to its header text. A
                                    ' value is kept only if that header exists in oHeaders; for
                                    ' example, a <lastname> element is placed in the cell at
                                    ' position("Last Name") - 1.
                                    For Each oField In oSubChild
                                        sHead = ""
                                        bGroup = False
                                        Select Case oField.Name
                                            Case "initialpoints"
                                                sHead = "Initial Points"
                                            Case "firstname"
                                                sHead = "First Name"
                                            Case "lastname"
                                                sHead = "Last Name"
                                            Case "weight"
                                                sHead = "Voting Weight"
                                            Case "address1"
                                                sHead = "Address 1"
                                            Case "address2"
                                                sHead = "Address 2"
                                            Case "city"
                                                sHead = "City"
                                            Case "stateprovince"
                                                sHead = "State/Province"
                                            Case "zippostalcode"
                                                sHead = "Zip/Postal Code"
                                            Case "country"
                                                sHead = "Country"
                                            Case "phone"
                                                sHead = "Phone"
                                            Case "mobile"
                                                sHead = "Mobile"
                                            Case "fax"
                                                sHead = "Fax"
                                            Case "company"
                                                sHead = "Company"
                                            Case "title"
                                                sHead = "Title"
                                            Case "email"
                                                sHead = "Email"
                                            Case "department"
                                                sHead = "Department"
                                            Case "id", "studentid"
                                                sHead = "Student ID"
                                                If oField.Name = "id" Then
                                                    ' An "id" child element is read as Student ID, and
                                                    ' the flag makes the end of this method save the
                                                    ' list again.
                                                    bReselectPartID = True
                                                End If
                                            Case "userdata"
                                                sHead = "User ID"
                                            Case "custom", "group"
                                                'Get the name of the custom field attribute
                                                'Do not return message box as it may be an older list 
                                                'or a custom list
                                                If oField.Name = "group" Then
                                                    bGroup = True
                                                End If
                                                For Each oAttr In oField.Attributes
                                                    Select Case oAttr.Name
                                                        Case "name"
                                                            ' For custom and group elements the header text
                                                            ' comes from the name attribute. Without that
                                                            ' attribute sHead stays empty, which normally
                                                            ' matches no header, so the value is dropped.
                                                            sHead = oAttr.Value
                                                    End Select
                                                Next
                                        End Select

                                        If oHeaders.Contains(sHead) Then
                                            If bGroup = False Then
                                                aRows(iHeadIdx).Cells.Item(oHeaders(sHead) - 1).Value = oField.InnerText
                                            Else
                                                ' For group columns only the text "TRUE", in any
                                                ' case, checks the box. Any other text, including
                                                ' empty, leaves it unchecked.
                                                If oField.InnerText.ToUpper = "TRUE" Then
                                                    aRows(iHeadIdx).Cells.Item(oHeaders(sHead) - 1).Value = True
                                                Else
                                                    aRows(iHeadIdx).Cells.Item(oHeaders(sHead) - 1).Value = False
                                                End If
                                            End If
                                        End If
                                    Next

                                    aRows(iHeadIdx).HeaderCell.ContextMenuStrip = RowMenu
                            End Select
                            ' This advances once for every participant node, keeping each node
                            ' paired with its own array slot.
                            iHeadIdx += 1
                        Next
                End Select
            Next

            'Add Device ID Column if not Included
            If Not m_oHeadersHash.Contains("DEVICE ID") Then
                oDeviceCol = New DataGridViewColumn
                With oDeviceCol
                    .SortMode = DataGridViewColumnSortMode.Programmatic
                    .HeaderCell.ContextMenuStrip = ColumnMenu
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .Name = "fld-Device ID"
                    .HeaderText = DISPLAYTEXT("Device ID")
                End With
                ' Inserting at index 0 shifts every existing column right by one. Header positions
                ' in oHeaders no longer match grid column indexes after this, so each row built
                ' above gets an empty first cell to stay aligned.
                PLGridView.Columns.Insert(0, oDeviceCol)
                ' aRows is Nothing when the file had no participants section.
                If aRows IsNot Nothing Then
                    For Each oRow As DataGridViewRow In aRows
                        oRow.Cells.Insert(0, New DataGridViewTextBoxCell)
                    Next
                End If
                oDeviceCol = Nothing
            End If

            ' An empty list still gets one blank row. This guarantees that Rows(0) exists for the
            ' selection at the end of this block.
            If aRows IsNot Nothing AndAlso aRows.Length > 0 Then
                PLGridView.Rows.AddRange(aRows)
            Else
                PLGridView.Rows.Add()
                PLGridView.Rows(0).HeaderCell.ContextMenuStrip = RowMenu
            End If


            PLGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
            ' UpdateRowNumbers is called after the rows are added so that it sees the final row
            ' set.
            UpdateRowNumbers()


            Me.PLGridView.Visible = True
            Me.PLGridView.Focus()

            If PLGridView.Rows.Count > 0 AndAlso PLGridView.Columns.Count > 0 Then
                ' Cell (0, 0) is selected only when the grid has at least one row and one column.
                PLGridView.Item(0, 0).Selected = True
            End If


            ' These menus are enabled only after a successful load.
            MnuImport.Enabled = True
            MnuEdit.Enabled = True
            mnuSave.Enabled = True

            ' A freshly loaded list matches the file on disk, so it counts as saved.
            m_ChangesSaved = True

            PLGridView.Rows(0).Selected = True

            ' The duplicate check runs only when a caller armed m_bCheckDuplicates before this
            ' load. The flag is cleared below, so it applies to one load only.
            If m_bCheckDuplicates Then
                CheckDupIDs(False)
            End If
        Else
            ' Clearing the path means no stale file name survives a failed load before the open
            ' handler runs.
            m_sListPath = ""
            mnuOpen_Click(mnuOpen, New EventArgs)
        End If

        m_bCheckDuplicates = False
        ' Filling cells during the load may have raised edit events, so the edited flag is reset
        ' afterwards.
        _Edited = False
        If bReselectPartID Then
            ' This runs on both the success and failure paths, but the flag can only be True if a
            ' file was parsed and contained an "id" element.
            SaveParticipantList(bReselectPartID)
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The standard Windows Forms dispose pattern is used: managed components are released only
        ' on an explicit Dispose and not during finalization, and the base class always runs.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
