' Sets up the standards dialog of a PowerPoint add-in: localized captions, a slide picker, the
' standards stored on the presentation or a slide, custom standards files, and built-in state
' lists. ShowWizard drives the setup. It fills cbxSldLst from the active presentation, parses the
' TPStandards tag of the first entry into StanView, lists .tps files under MYDOCS into cbxFilLst,
' loads the selected one into tvwStans through LoadTreeViewFromXmlFile, and only then opens the
' form modally. InitializeStands fills cboState from XML file names in DefStands, using
' StateNameFromAbbrev for the display names. Form-level fields curSlide, curFile, sFilePath and
' m_bBadStandardFilename carry state between these methods.
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.IO

Namespace TurningPoint
Partial Public Class frmStandards
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every caption comes from DISPLAYTEXT by key, so the same key can serve several controls,
    ''' such as "Remove" for both the button and the menu item.
    ''' </summary>
    Private Sub SetFormText()
        Me.btnRemove.Text = DISPLAYTEXT("Remove")
        Me.btnAddCategory.Text = DISPLAYTEXT("Standards-AddCat")
        Me.MenuItem1.Text = DISPLAYTEXT("Standards-mnuNew")
        Me.menuCate.Text = DISPLAYTEXT("Standards-mnuCategory")
        Me.menuStan.Text = DISPLAYTEXT("Standards-mnuStandard")
        Me.menuAdd.Text = DISPLAYTEXT("Add")
        Me.menuRemove.Text = DISPLAYTEXT("Remove")
        Me.menuEdit.Text = DISPLAYTEXT("Standards-mnuEditField")
        Me.btnDone.Text = DISPLAYTEXT("Done")
        Me.lblSlides.Text = DISPLAYTEXT("Standards-CurSel")
        Me.ColumnHeader1.Text = DISPLAYTEXT("Standards-StandCurSel")
        Me.btnLoad.Text = DISPLAYTEXT("Standards-Load")
        Me.btnDelete.Text = DISPLAYTEXT("Standards-Delete")
        Me.btnClear.Text = DISPLAYTEXT("Standards-ClearAll")
        Me.btnEdit.Text = DISPLAYTEXT("Standards-mnuEditField")
        Me.btnAddStandard.Text = DISPLAYTEXT("Standards-AddStand")
        ToolBarButton5.ToolTipText = DISPLAYTEXT("Standards-AddSelStand")
        ToolBarButton6.ToolTipText = DISPLAYTEXT("Standards-RemoveSelStand")
        Me.btnNew.Text = DISPLAYTEXT("Standards-mnuNew")
        Me.Label1.Text = DISPLAYTEXT("Standards-CurStandList")
        ' The window title keeps a fixed "TurningPoint - " prefix ahead of the localized word.
        Me.Text = "TurningPoint - " & DISPLAYTEXT("Standards-Standards")
        Me.tabBuiltIn.Text = DISPLAYTEXT("Standards-BuiltIn")
        Me.tabCustom.Text = DISPLAYTEXT("Standards-Custom")
        Me.Label2.Text = DISPLAYTEXT("Standards-SelectState")
        Me.Label3.Text = DISPLAYTEXT("Standards-SelectSubject")
        Me.Label4.Text = DISPLAYTEXT("Standards-SelectGrade")
        Me.btnSetAsDefault.Text = DISPLAYTEXT("Standards-SetDefault")
        Me.Label5.Text = DISPLAYTEXT("Standards-SelectTopic")
        Me.lnkAddRemove.Text = DISPLAYTEXT("Standards-AddRemove")
    End Sub

    ''' <summary>
    ''' Runs all setup and then blocks in ShowDialog, so it returns only after the user closes the
    ''' form.
    ''' </summary>
    Sub ShowWizard()
        Dim count As Integer = 0

        Try
            ' EndUpdate is called after this Try rather than inside it, so an error caught by the
            ' outer handler still ends the combo's update.
            cbxSldLst.BeginUpdate()

            '------------------------------------
            'CREATE LIST OF PRESENTATION AND SLIDES TO COMBO BOX
            '------------------------------------
            If PPApp.Presentations.Count > 0 Then
                ' Index 0 always stands for the whole presentation; the slide entries follow it.
                cbxSldLst.Items.Add(DISPLAYTEXT("Standards-Presentation"))
                For count = 1 To PPApp.ActivePresentation.Slides.Count
                    Try
                        ' Only slides with a non-empty SlideGUID tag are listed. A slide whose tag
                        ' or TPQuestion shape can't be read is skipped by the inner Catch. An
                        ' entry looks like " Slide 3 : question text", with vertical tabs in the
                        ' question turned into spaces.
                        If PPApp.ActivePresentation.Slides(count).Tags("SlideGUID").Equals("") = False Then
                            cbxSldLst.Items.Add(" " & DISPLAYTEXT("Standards-Slide") & " " & count & " : " & PPApp.ActivePresentation.Slides(count).Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " "))
                        End If
                    Catch ex As Exception
                        'ERROR READING IN QUESTION TEXT
                    End Try
                Next
                ' The presentation entry is the default selection, and curSlide records it.
                cbxSldLst.SelectedIndex = 0
                curSlide = cbxSldLst.SelectedItem
            Else
                ' With no presentation open the form closes and setup stops at once.
                TPMessageBox(DISPLAYTEXT("Standards-msgOpenPres"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            ' Any other failure is shown with the full exception text, and setup carries on.
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try

        cbxSldLst.EndUpdate()
        cbxSldLst.Refresh()

        StanView.BeginUpdate()
        StanView.Items.Clear()
        StanView.EndUpdate()

        'READ CURRENT STANDARDS AND ADD TO LISTVIEW
        If cbxSldLst.SelectedItem IsNot Nothing AndAlso cbxSldLst.SelectedItem.Equals("") = False Then
            Dim strStandards As String, arrStans() As String
            ' The selected text is compared with the same localized string that was added at index
            ' 0.
            If cbxSldLst.SelectedItem.Equals(DISPLAYTEXT("Standards-Presentation")) Then
                Try
                    strStandards = PPApp.ActivePresentation.Tags("TPStandards")
                    StanView.BeginUpdate()
                    ' The tag holds entries separated by DEL1, each either "text DEL3 tag" or
                    ' plain text. Suppose DEL1 were ";" and DEL3 "#": then "A#1;B" gives item A
                    ' tagged "1" and item B tagged "NA". Only the first two DEL3 fields are used.
                    While strStandards.IndexOf(m_oSettings.DEL1) >= 0
                        If strStandards.Substring(0, strStandards.IndexOf(m_oSettings.DEL1)).Contains(m_oSettings.DEL3) Then
                            arrStans = Split(strStandards.Substring(0, strStandards.IndexOf(m_oSettings.DEL1)), m_oSettings.DEL3)
                            ' Image index 1 marks a standard. The second field becomes the item's
                            ' Tag.
                            StanView.Items.Add(arrStans(0), 1).Tag = arrStans(1)
                            strStandards = strStandards.Substring(strStandards.IndexOf(m_oSettings.DEL1) + m_oSettings.DEL1.Length)
                        Else
                            ' Entries without DEL3 are tagged "NA" here, which sets them apart
                            ' from the slide branch below.
                            Dim itm As ListViewItem = StanView.Items.Add(strStandards.Substring(0, strStandards.IndexOf(m_oSettings.DEL1)), 1)
                            itm.Tag = "NA"
                            strStandards = strStandards.Substring(strStandards.IndexOf(m_oSettings.DEL1) + m_oSettings.DEL1.Length)
                        End If
                    End While
                    ' The text left after the loop is the last entry, which has no trailing DEL1.
                    ' If the tag ends with DEL1 or is empty, nothing more is added.
                    If strStandards.Equals("") = False Then
                        If strStandards.Contains(m_oSettings.DEL3) Then
                            arrStans = Split(strStandards, m_oSettings.DEL3)
                            StanView.Items.Add(arrStans(0), 1).Tag = arrStans(1)
                        Else
                            Dim itm As ListViewItem = StanView.Items.Add(strStandards, 1)
                            itm.Tag = "NA"
                        End If
                    End If
                    StanView.EndUpdate()
                Catch ex As Exception
                End Try
            Else
                ' Recovers the slide number from the entry text, between the first space after
                ' position 0 and the first colon. For " Slide 3 : Q", the space is at 6 and the
                ' colon at 9, so "3 " is taken and converted to 3. This requires the localized
                ' slide word to contain no space or colon.
                Dim intSlide As Integer = cbxSldLst.SelectedItem.Substring(cbxSldLst.SelectedItem.indexof(" ", 1) + 1, cbxSldLst.SelectedItem.IndexOf(":") - (cbxSldLst.SelectedItem.indexof(" ", 1) + 1))
                Try
                    ' Each slide keeps its own TPStandards tag in the same DEL1/DEL3 format as the
                    ' presentation tag.
                    strStandards = PPApp.ActivePresentation.Slides(intSlide).Tags("TPStandards")
                    StanView.BeginUpdate()
                    While strStandards.IndexOf(m_oSettings.DEL1) >= 0
                        If strStandards.Substring(0, strStandards.IndexOf(m_oSettings.DEL1)).Contains(m_oSettings.DEL3) Then
                            arrStans = Split(strStandards.Substring(0, strStandards.IndexOf(m_oSettings.DEL1)), m_oSettings.DEL3)
                            StanView.Items.Add(arrStans(0), 1).Tag = arrStans(1)
                            strStandards = strStandards.Substring(strStandards.IndexOf(m_oSettings.DEL1) + m_oSettings.DEL1.Length)
                        Else
                            ' In this slide branch, entries without DEL3 get no Tag.
                            StanView.Items.Add(strStandards.Substring(0, strStandards.IndexOf(m_oSettings.DEL1)), 1)
                            strStandards = strStandards.Substring(strStandards.IndexOf(m_oSettings.DEL1) + m_oSettings.DEL1.Length)
                        End If
                    End While
                    If strStandards.Equals("") = False Then
                        If strStandards.Contains(m_oSettings.DEL3) Then
                            arrStans = Split(strStandards, m_oSettings.DEL3)
                            StanView.Items.Add(arrStans(0), 1).Tag = arrStans(1)
                        Else
                            StanView.Items.Add(strStandards, 1)
                        End If
                    End If
                    StanView.EndUpdate()
                Catch ex As Exception
                    'ERROR ACCESSING STANDARDS
                End Try
            End If
        End If

        ' Custom standards files live in TurningPoint\Standards under MYDOCS. The folder is
        ' created if missing so that GetFiles below has a folder to read.
        sFilePath = MYDOCS & "\TurningPoint\Standards"
        If Directory.Exists(sFilePath) = False Then
            Directory.CreateDirectory(sFilePath)
        End If

        cbxFilLst.BeginUpdate()
        cbxFilLst.Items.Clear()

        Dim files() As String = Directory.GetFiles(sFilePath)
        ' The "None" entry always occupies index 0, ahead of any files.
        cbxFilLst.Items.Add(DISPLAYTEXT("None"))

        For count = 0 To files.Length - 1
            ' The ".tps" test matches anywhere in the path, not only at the end. The folder prefix
            ' and its separator are cut off, so only the file name is listed.
            If files(count).IndexOf(".tps") >= 0 Then
                cbxFilLst.Items.Add(files(count).Substring(sFilePath.Length + 1))
            End If
        Next

        ' More than one item means at least one file besides "None". Index 0 is still what gets
        ' selected, and the editing buttons are enabled only in this case.
        If cbxFilLst.Items.Count > 1 Then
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
        cbxFilLst.EndUpdate()

        ' When no file exists, SelectedItem was never set, so the tree is left unloaded.
        If Not cbxFilLst.SelectedItem Is Nothing Then
            tvwStans.BeginUpdate()
            LoadTreeViewFromXmlFile(sFilePath & "\\" & cbxFilLst.SelectedItem, tvwStans)
            tvwStans.EndUpdate()
        End If
        tvwStans.Refresh()
        Me.ShowDialog()
    End Sub
    ''' <summary>
    ''' When the first tab is active, the tree and label are cleared first. The state list is then
    ''' rebuilt from the first two characters of each XML file name in DefStands.
    ''' </summary>
    Sub InitializeStands()

        If tabStandardType.SelectedIndex = 0 Then
            tvwStans.Nodes.Clear()
            lblDisplay.Text = ""
        End If

        Dim state As String = ""

        If Directory.Exists(DefStands) Then
            Dim files() As String = Directory.GetFiles(DefStands)
            Dim count As Integer = 0
            Dim states As New ArrayList
            For count = 0 To files.Length - 1
                ' The extension is compared case-insensitively on the last three characters, so
                ' both "TX.XML" and "a.xml" count.
                If files(count).Substring(files(count).Length - 3).ToLower = "xml" Then
                    ' Example: "tx_math.xml" yields "tx", which is listed as "tx - Texas".
                    ' Duplicate prefixes are added once.
                    Dim sTempState As String = IO.Path.GetFileName(files(count)).Substring(0, 2)
                    If states.Contains(sTempState) = False Then
                        states.Add(sTempState)
                    End If
                End If
            Next
            ' The current selection is captured before the list is cleared, so it can be restored
            ' if it still exists.
            state = cboState.SelectedItem

            states.Sort()

            cboState.BeginUpdate()
            cboState.Items.Clear()

            For count = 0 To states.Count - 1
                cboState.Items.Add(states(count) & " - " & StateNameFromAbbrev(states(count)))
            Next

            cboState.EndUpdate()

            ' The topic, subject and grade combos are cleared whenever the previous state can't be
            ' reselected: no states, no prior selection, or a state that has disappeared.
            If cboState.Items.Count = 0 Then
                cboTopic.Items.Clear()
                cboTopic.Refresh()
                cboSubject.Items.Clear()
                cboSubject.Refresh()
                cboGrade.Items.Clear()
                cboGrade.Refresh()
            Else
                If state <> "" Then
                    If cboState.Items.Contains(state) = True Then

                        Try
                            ' Errors raised while setting the selection are swallowed.
                            cboState.SelectedItem = state
                        Catch ex As Exception
                        End Try
                    Else
                        cboTopic.Items.Clear()
                        cboTopic.Refresh()
                        cboSubject.Items.Clear()
                        cboSubject.Refresh()
                        cboGrade.Items.Clear()
                        cboGrade.Refresh()
                    End If
                Else
                    cboTopic.Items.Clear()
                    cboTopic.Refresh()
                    cboSubject.Items.Clear()
                    cboSubject.Refresh()
                    cboGrade.Items.Clear()
                    cboGrade.Refresh()
                End If
            End If

        Else
            ' A missing folder is created, and the combos are left as they were.
            Directory.CreateDirectory(DefStands)
        End If

    End Sub
    ''' <summary>
    ''' The lookup is case-insensitive. Unknown codes return an empty string, so their entry reads
    ''' "xx - ".
    ''' </summary>
    Function StateNameFromAbbrev(ByVal abbrev As String) As String
        Select Case abbrev.ToLower
            Case "cc"
                Return "Common Core"
            Case "al"
                Return "Alabama"
            Case "ak"
                Return "Alaska"
            Case "az"
                Return "Arizona"
            Case "ar"
                Return "Arkansas"
            Case "ca"
                Return "California"
            Case "co"
                Return "Colorado"
            Case "ct"
                Return "Connecticut"
            Case "de"
                Return "Delaware"
            Case "dc"
                Return "District of Columbia"
            Case "fl"
                Return "Florida"
            Case "ga"
                Return "Georgia"
            Case "hi"
                Return "Hawaii"
            Case "id"
                Return "Idaho"
            Case "il"
                Return "Illinois"
            Case "in"
                Return "Indiana"
            Case "ia"
                Return "Iowa"
            Case "ks"
                Return "Kansas"
            Case "ky"
                Return "Kentucky"
            Case "la"
                Return "Louisiana"
            Case "me"
                Return "Maine"
            Case "md"
                Return "Maryland"
            Case "ma"
                Return "Massachusetts"
            Case "mi"
                Return "Michigan"
            Case "mn"
                Return "Minnesota"
            Case "ms"
                Return "Mississippi"
            Case "mo"
                Return "Missouri"
            Case "mt"
                Return "Montana"
            Case "ne"
                Return "Nebraska"
            Case "nv"
                Return "Nevada"
            Case "nh"
                Return "New Hampshire"
            Case "nj"
                Return "New Jersey"
            Case "nm"
                Return "New Mexico"
            Case "ny"
                Return "New York"
            Case "nc"
                Return "North Carolina"
            Case "nd"
                Return "North Dakota"
            Case "oh"
                Return "Ohio"
            Case "ok"
                Return "Oklahoma"
            Case "or"
                Return "Oregon"
            Case "pa"
                Return "Pennsylvania"
            Case "pr"
                Return "Puerto Rico"
            Case "ri"
                Return "Rhode Island"
            Case "sc"
                Return "South Carolina"
            Case "sd"
                Return "South Dakota"
            Case "tn"
                Return "Tennessee"
            Case "tx"
                Return "Texas"
            Case "ut"
                Return "Utah"
            Case "vt"
                Return "Vermont"
            Case "va"
                Return "Virginia"
            Case "wa"
                Return "Washington"
            Case "wv"
                Return "West Virginia"
            Case "wi"
                Return "Wisconsin"
            Case "wy"
                Return "Wyoming"
            Case "au"
                Return "Australia"
            Case "cn"
                Return "Canada"
            Case "ie"
                Return "Ireland"
            Case "uk"
                Return "United Kingdom"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Checks nine forbidden characters one at a time and returns True on the first problem after
    ''' showing a message. An empty or blank name fails on the first pass through the blank test.
    ''' Example: "a:b" is caught when ':' comes up, on the third pass. InStr returns a position, and
    ''' any nonzero position counts as True.
    ''' </summary>
    Private Function HasInvalidChars(ByVal CurString As String) As Boolean
        Dim intCount As Short
        For intCount = 1 To Len("/\:*?<>|""")
            If InStr(CurString, Mid("/\:*?<>|""", intCount, 1)) Then
                TPMessageBox(DISPLAYTEXT("Standards-MsgInvalidChars") & vbCrLf & vbTab & vbTab & "/\:*?<>|""", "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return True
            ElseIf Trim(CurString) = "" Then
                TPMessageBox(DISPLAYTEXT("Standards-MsgFileBlank"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return True
            End If
        Next

        Return False
    End Function
    Private Sub LoadTreeViewFromXmlFile(ByVal file_name As String, ByVal trv As TreeView)
        ' The load is skipped while m_bBadStandardFilename is set.
        If m_bBadStandardFilename Then Return

        Dim file_stream As New FileStream _
            (file_name, FileMode.OpenOrCreate, _
        FileAccess.Read, FileShare.Read)
        Dim xml_doc As New XmlDocument
        ' With no resolver, the document does not fetch external DTDs or entities.
        xml_doc.XmlResolver = Nothing
        Try
            ' Load the XmlDocument from the stream.
            xml_doc.Load(file_stream)

            ' Make the TreeView display the data 
            ' in the XmlDocument.

            trv.Nodes.Clear()
            ' AddTreeViewChildNodes receives the root element and fills the tree from it. If Load
            ' throws, the tree keeps its old nodes, because Clear is never reached. The Catch
            ' hides the error, and Finally always closes the stream.
            AddTreeViewChildNodes(trv.Nodes, xml_doc.DocumentElement)
            xml_doc = Nothing
        Catch ex As Exception
        Finally
            ' Close the stream.
            file_stream.Close()
        End Try
    End Sub

End Class
End Namespace
