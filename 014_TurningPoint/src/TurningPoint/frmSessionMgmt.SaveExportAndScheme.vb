' Drives the export tab of the session management form. It lets the user edit the export layout
' list, preview participant fields, save the finished export text to a .txt file, and save the
' current export settings as an XML scheme (.tpx). Items in DataView are told apart by their Tag:
' numeric tags are data fields, "B" is a blank spacer, "J" is a join marker, and "A", "Q" and "R"
' are option items. Every edit that changes DataView calls BuildExport(True) once m_bDataLoaded is
' set. SaveScheme reads the shared m_tExport and m_tScale settings together with the option
' buttons, Partview and HeadersGrid.
#Region "Imports"

Imports System.xml
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Imports System.Math
Imports System.IO

Imports TP4Utilities.AdvancedSelect.utilities
Imports Microsoft.Office.Interop

Imports System.WIndows.Forms

Imports TurningPoint.ListSort
#End Region

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

#Region "Export"
#Region "Event Handlers"

    ''' <summary>
    ''' Dispatches on the button's position in ToolBar2. Position 0 inserts a blank, 1 inserts a
    ''' join marker, 2 does nothing, and 3 deletes the selected item. Actions 0, 1 and 3 show a
    ''' message and do nothing when no DataView item is selected.
    ''' </summary>
    Private Sub ToolBar2_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar2.ButtonClick
        Dim nInsert As Integer
        Dim objItem As ListViewItem
        Select Case ToolBar2.Buttons.IndexOf(e.Button)
            Case 0 'Insert Blank Space
                If DataView.SelectedItems.Count = 0 Then
                    TPMessageBox(DISPLAYTEXT("TB2ClkBlank"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    If (Not DataView.SelectedItems Is Nothing) Then
                        ' The blank takes the selected item's index, so it lands above the
                        ' selection. For example, with index 3 selected, the blank becomes item 3
                        ' and the old item moves to 4.
                        nInsert = DataView.SelectedItems.Item(0).Index
                    Else        'If there are no items or none selected
                        nInsert = DataView.Items.Count + 1
                    End If
                    ' Image index 14 and Tag "B" mark the row as a blank, which the join and
                    ' delete branches below check for.
                    objItem = DataView.Items.Insert(nInsert, DISPLAYTEXT("ColDataBlank"), 14)
                    objItem.Tag = "B"
                    objItem.ForeColor = Color.Red
                    objItem.EnsureVisible()
                    ' The preview is only rebuilt after data has been loaded. DoEvents lets the
                    ' form repaint before the handler returns.
                    If m_bDataLoaded Then
                        BuildExport(True)
                        Application.DoEvents()
                    End If
                    objItem = Nothing
                End If
            Case 1               'Join
                If DataView.SelectedItems.Count = 0 Then
                    TPMessageBox(DISPLAYTEXT("TB2ClkBJoin").ToString, DISPLAYTEXT("TP-Reps").ToString, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    If (Not DataView.SelectedItems Is Nothing) Then
                        'We allow joining of items as long we aren't
                        'joining one of the options fields (Response, Score, etc)
                        If DataView.Items.Count >= 1 And DataView.SelectedItems.Item(0).Index < DataView.Items.Count - 1 Then
                            ' Refuses the join if either the selected item or the item directly
                            ' below it has an option tag (A, Q or R).
                            If DataView.SelectedItems.Item(0).Tag <> "A" And DataView.SelectedItems.Item(0).Tag <> "Q" And DataView.SelectedItems.Item(0).Tag <> "R" And DataView.Items.Item(DataView.SelectedItems.Item(0).Index + 1).Tag <> "A" And DataView.Items.Item(DataView.SelectedItems.Item(0).Index + 1).Tag <> "Q" And DataView.Items.Item(DataView.SelectedItems.Item(0).Index + 1).Tag <> "R" Then
                                ' Refuses the join if the selected item or the next item is
                                ' already a join marker, so no two "J" rows can be created side by
                                ' side.
                                If DataView.Items.Item((DataView.SelectedItems.Item(0).Index + 1)).Tag <> "J" And DataView.SelectedItems.Item(0).Tag <> "J" Then
                                    'Insert appropriate join delimiter.
                                    nInsert = (DataView.SelectedItems.Item(0).Index + 1)
                                    ' The marker goes directly after the selection, between the
                                    ' two items it joins. For example, with items X(2) and Y(3)
                                    ' and X selected, the result is X(2), +(3), Y(4).
                                    objItem = DataView.Items.Insert(nInsert, "  +", 14)
                                    objItem.Tag = "J"
                                    objItem.ForeColor = Color.Gray
                                    objItem.EnsureVisible()
                                Else
                                    TPMessageBox(DISPLAYTEXT("TB2ClkJoined"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If
                            Else
                                TPMessageBox(DISPLAYTEXT("TB2ClkCantJoin"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End If
                        Else
                            ' Reached when the selected item is the last row, because there is
                            ' nothing below it to join to.
                            TPMessageBox(DISPLAYTEXT("TB2ClkInsert"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If
                    End If
                    ' Runs whether or not a marker was inserted, so a refused join still rebuilds
                    ' the preview.
                    If m_bDataLoaded Then
                        BuildExport(True)
                        Application.DoEvents()
                    End If
                    objItem = Nothing
                End If
            Case 2               'FilePrint (Export Code Only)
            Case 3 'Delete Selected Item
                Dim nSelIndex As Integer
                If DataView.SelectedItems.Count = 0 Then
                    TPMessageBox(DISPLAYTEXT("TB2ClkDel"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    ' The original index is kept so the item that moves into this slot can be
                    ' selected after removal.
                    nSelIndex = DataView.SelectedItems.Item(0).Index
                    'We allow the user to delete any data here although we will have to remove them afterwards
                    'If it is not numeric - it is an option
                    If IsNumeric(DataView.SelectedItems.Item(0).Tag) = False Then
                        ' Only blanks and join markers are removed here. Numeric field items and
                        ' option items pass through these checks without being deleted.
                        If DataView.SelectedItems.Item(0).Tag = "B" Or DataView.SelectedItems.Item(0).Tag = "J" Then
                            'If a join delimiter is deleted check if there are joins 
                            'above and below the selected item and delete the additional one
                            If DataView.SelectedItems.Item(0).Tag = "B" Then
                                ' A blank at the top loses the join marker directly below it,
                                ' because that marker would otherwise start the list joined to
                                ' nothing.
                                If nSelIndex = 0 Then
                                    If (nSelIndex + 1) < DataView.Items.Count Then
                                        If DataView.Items.Item((nSelIndex + 1)).Tag = "J" Then '+
                                            'Remove the join delimiter below the deleted item.
                                            DataView.Items.RemoveAt(nSelIndex + 1)
                                        End If
                                    End If
                                Else
                                    'If the item following the selected item belongs to join delimiter it retain it.
                                    If (DataView.SelectedItems.Item(0).Index - 1 >= 0 AndAlso DataView.SelectedItems.Item(0).Index + 1 <= DataView.Items.Count - 1) AndAlso _
                                    DataView.Items.Item(nSelIndex - 1).Tag.ToString = "J" AndAlso _
                                    DataView.Items.Item(nSelIndex + 1).Tag.ToString = "J" Then
                                        'Remove the join delimiter below the deleted item.
                                        DataView.Items.RemoveAt(nSelIndex + 1)
                                    End If
                                End If
                            End If


                            'If the first item in the dataview after a join char is an option - delete the join char      
                            If (nSelIndex + 1) < DataView.Items.Count Then
                                ' If an option follows the deleted item, a join marker directly
                                ' above would join onto an option, so it is removed too. For
                                ' example, with X(0), J(1), B(2), R(3) and B deleted, J goes,
                                ' nSelIndex drops to 1, and after B is removed R is at index 1 and
                                ' becomes selected.
                                Select Case DataView.Items.Item(DataView.SelectedItems.Item(0).Index + 1).Tag.ToString
                                    Case "R", "Q", "A" 'An option follows the deleted item.
                                        If (DataView.SelectedItems.Item(0).Index - 1 >= 0) AndAlso DataView.Items.Item((DataView.SelectedItems.Item(0).Index - 1)).Tag.ToString = "J" Then
                                            'Remove the join delimiter above the deleted item.
                                            DataView.Items.RemoveAt(DataView.SelectedItems.Item(0).Index - 1)
                                            nSelIndex = nSelIndex - 1
                                        End If
                                End Select
                            End If
                            ' Removes by item reference rather than by nSelIndex, because the
                            ' removals above may have shifted indices.
                            DataView.Items.Remove(DataView.SelectedItems.Item(0))
                            'Select the item below the deleted item on the DataView.
                            'Make sure it is not selecting one beyond the end
                            If DataView.Items.Count > 0 AndAlso nSelIndex < DataView.Items.Count Then DataView.Items.Item(nSelIndex).Selected = True
                            If m_bDataLoaded Then
                                BuildExport(True)
                                Application.DoEvents()
                            End If
                        End If
                    End If
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Handles double-clicks on both the session list and the backup list. It triggers the first
    ''' applicable visible action: Next (only while it still shows its normal caption), then the
    ''' PPP, session XML and participant list extract buttons, in that order.
    ''' </summary>
    Private Sub SessionView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionView.DoubleClick, BackupView.DoubleClick
        If btnNext.Text = DISPLAYTEXT("btnNext") AndAlso btnNext.Visible Then
            btnNext_Click(btnNext, e)
        ElseIf BtnExtractPPP.Visible Then
            BtnExtractPPP_Click(BtnExtractPPP, e)
        ElseIf BtnExtractSessionXML.Visible Then
            BtnExtractSessionXML_Click(BtnExtractSessionXML, e)
        ElseIf BtnExtractPartList.Visible Then
            btnExtractPartList_Click(BtnExtractPartList, e)
        End If
    End Sub
#End Region
    'Split answer values using category 
    Private Sub RefreshExportPartInfo()
        ' Rebuilds the IndView preview with one column per checked Partview item and one row per
        ' participant. The view is hidden while it is refilled.
        Cursor.Current = Cursors.WaitCursor
        IndView.Visible = False
        IndView.Items.Clear()
        IndView.Columns.Clear()

        ' nFillRows first counts the checked columns. It is then reused inside the participant
        ' loop as the position of the current column in the row.
        Dim nFieldIndex() As Integer
        Dim nFillRows As Integer = 0
        Dim nPartListField As Integer = 0
        For nPartListField = 0 To Partview.Items.Count - 1
            If Partview.Items.Item(nPartListField).Checked Then
                ReDim Preserve nFieldIndex(nFillRows)
                ' Val turns the item's Tag into a number; a Tag that does not start with digits
                ' yields 0.
                nFieldIndex(nFillRows) = Val(Partview.Items.Item(nPartListField).Tag)
                IndView.Columns.Add(Partview.Items.Item(nPartListField).Text, 120, HorizontalAlignment.Left)
                nFillRows = nFillRows + 1
            End If
        Next
        ' Rows are only built when at least one column exists. Otherwise the view is left with no
        ' columns and no items.
        If nFillRows > 0 Then
            Dim nRowNum As Integer = 0
            If Not m_tCurPartList.Participant Is Nothing Then
                ' The bound comes from UBound, so the Participant array is expected to be filled
                ' from index 0 with no gaps.
                For nParticipant As Integer = 0 To UBound(m_tCurPartList.Participant)
                    nFillRows = 0
                    For nListField As Integer = 0 To Partview.Items.Count - 1
                        If Partview.Items.Item(nListField).Checked Then
                            Dim sValue As String = ""
                            Select Case Partview.Items.Item(nListField).Text
                                Case DISPLAYTEXT("DevID").ToString
                                    ' The device ID column reads the participant's ID directly.
                                    ' Every other column goes through HeaderNameHash, which maps
                                    ' the column's display text to an index in Pfields.
                                    sValue = m_tCurPartList.Participant(nParticipant).ID

                                Case Else
                                    sValue = m_tCurPartList.Participant(nParticipant).Pfields(m_tCurPartList.HeaderNameHash(Partview.Items.Item(nListField).Text))

                            End Select
                            ' The first checked field creates the row, and later fields add
                            ' subitems to it. Rows are added in participant order, so nRowNum
                            ' always matches the new row's index.
                            If nFillRows = 0 Then
                                IndView.Items.Add(sValue)
                            Else
                                IndView.Items.Item(nRowNum).SubItems.Add(sValue)
                            End If
                            nFillRows = nFillRows + 1

                        End If
                    Next
                    nRowNum = nRowNum + 1
                Next
            End If

        End If
        IndView.Refresh()
        Cursor.Current = Cursors.Default
        IndView.Visible = True

    End Sub

    Private Sub PartListRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartListRefresh.Click
        RefreshExportPartInfo()
    End Sub

    Private Sub optHorizontal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optHorizontal.CheckedChanged
        ' FillResults runs before the orientation flag is stored in the shared m_tExport settings.
        FillResults()
        TPSessionManagementOther.m_tExport.HorizontalResults = True
    End Sub

    Private Sub optVertical_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optVertical.CheckedChanged
        ' Mirrors optHorizontal_CheckedChanged but stores False for vertical results.
        FillResults()
        TPSessionManagementOther.m_tExport.HorizontalResults = False


    End Sub

#End Region

    ''' <summary>
    ''' Writes the current contents of txtExport to a user-chosen text file, and refuses when there
    ''' is nothing to save.
    ''' </summary>
    Public Sub SaveExport()
        Dim objFileStream As StreamWriter
        If txtExport.Text = "" Then
            TPMessageBox(DISPLAYTEXT("EmptySessWarn"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim sFileName As String = Now.ToShortTimeString
        ' The default name is a localized prefix plus the current short time, with colons replaced
        ' by dots because Windows file names cannot contain colons. For example, "10:45 AM" gives
        ' a name ending in "10.45 AM.txt".
        sFileName = DISPLAYTEXT("SvExpTPExp") & " " & Replace(sFileName, ":", ".")
        SaveFileDialog1.Title = DISPLAYTEXT("SvExpData")
        SaveFileDialog1.FileName = sFileName & ".txt"
        SaveFileDialog1.DefaultExt = ".txt"
        SaveFileDialog1.Filter = DISPLAYTEXT("SvExpTxt") & " (*.txt)|*.txt"
        SaveFileDialog1.FilterIndex = 0
        SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ' m_bExportSaved records whether the user went ahead with the save: False on cancel, True
        ' otherwise.
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            m_bExportSaved = False
            Exit Sub
        Else
            m_bExportSaved = True
        End If
        ' File.CreateText overwrites any existing file. WriteLine adds a line break after the
        ' text.
        objFileStream = File.CreateText(SaveFileDialog1.FileName)
        objFileStream.WriteLine(txtExport.Text)
        objFileStream.Close()
        objFileStream = Nothing
        TPMessageBox("""" & SaveFileDialog1.FileName & """ " & DISPLAYTEXT("SvExpComp"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Builds one header line from HeadersGrid. Each non-empty cell except the last grid row is
    ''' wrapped in the qualifier and followed by the delimiter, and then the trailing delimiter is
    ''' cut off. For example, with qualifier " and delimiter ",", cells Name and Score give
    ''' "Name","Score" followed by CrLf.
    ''' </summary>
    Private Function ConvertGridToString() As String
        Dim tVal As String
        For i As Integer = 0 To HeadersGrid.Rows.Count - 1
            If HeadersGrid.Rows(i).Cells(0).Value <> "" AndAlso i < HeadersGrid.Rows.Count - 1 Then
                tVal += m_tExport.Qualifier & HeadersGrid.Rows(i).Cells(0).Value & m_tExport.Qualifier & m_tExport.Delimiter
            End If
        Next
        ' tVal stays Nothing when no cell contributed, and the function then returns an empty
        ' string with no line break.
        If Not tVal Is Nothing Then
            If m_tExport.Delimiter.Length = 0 Then
                Return tVal & vbCrLf
            Else
                ' Removes exactly the delimiter's length from the end, so delimiters of more than
                ' one character are handled. An empty delimiter skips the trim.
                Return tVal.Remove(tVal.Length - m_tExport.Delimiter.Length) & vbCrLf
            End If
        Else
            Return ""
        End If
    End Function

#Region "Xml Scheme"
    ''' <summary>
    ''' Writes every export setting into an XML file under the Export Schemes folder beneath
    ''' m_sMyDocs. The folder is created first if it does not exist.
    ''' </summary>
    Public Sub SaveScheme()

        SaveFileDialog1.Title = DISPLAYTEXT("SvSchemeExp")
        SaveFileDialog1.DefaultExt = ".tpx"
        SaveFileDialog1.Filter = DISPLAYTEXT("SvSchemeXML") & " (*.tpx)|*.tpx"
        SaveFileDialog1.FilterIndex = 0
        SaveFileDialog1.FileName = ""

        If Not Directory.Exists(m_sMyDocs & "\Export Schemes") Then
            Directory.CreateDirectory(m_sMyDocs & "\Export Schemes")
        End If
        SaveFileDialog1.InitialDirectory = m_sMyDocs & "\Export Schemes"

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Dim i As Integer
        Dim sFileName As String, sTesting As String
        sFileName = SaveFileDialog1.FileName
        ' Any existing file is deleted first. If it still exists afterwards, the save is abandoned
        ' with a message instead of writing over it.
        If System.IO.File.Exists(sFileName) Then
            System.IO.File.Delete(sFileName)
            Application.DoEvents()
            If System.IO.File.Exists(sFileName) Then
                TPMessageBox(DISPLAYTEXT("SvSchemeProb"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

        Dim elemContainer As XmlElement
        Dim node As XmlElement
        Dim elem As XmlElement
        Dim xDoc As New XmlDocument
        xDoc.PreserveWhitespace = False
        
        ' The root element exportscheme stores each on/off export option as an attribute with the
        ' value "1" or "0".
        elemContainer = xDoc.CreateElement("exportscheme")
        If m_tExport.Questions Then
            sTesting = "1"
        Else
            sTesting = "0"
        End If
        elemContainer.SetAttribute("questions", sTesting)
        If m_tExport.Participants Then
            sTesting = "1"
        Else
            sTesting = "0"
        End If
        elemContainer.SetAttribute("participants", sTesting)
        If m_tExport.Responses Then
            sTesting = "1"
        Else
            sTesting = "0"
        End If
        elemContainer.SetAttribute("responses", sTesting)
        If m_tExport.Scores Then
            sTesting = "1"
        Else
            sTesting = "0"
        End If
        elemContainer.SetAttribute("scores", sTesting)

        ' showanswers has three states: "2" when answers are not shown (JustCorrect is then
        ' ignored), "1" for only correct answers, and "0" otherwise.
        If m_tExport.ShowAnswers Then
            If m_tExport.JustCorrect Then
                sTesting = "1"
            Else
                sTesting = "0"
            End If
        Else
            sTesting = "2"
        End If
        elemContainer.SetAttribute("showanswers", sTesting)

        If m_tExport.IncludeHeaders Then
            ' The integer assigned to the string becomes "1" or "0", the same form as the other
            ' flags.
            sTesting = 1
        Else
            sTesting = 0
        End If
        elemContainer.SetAttribute("headers", sTesting)

        If m_tExport.HorizontalResults Then
            sTesting = "1"
        Else
            sTesting = "0"
        End If
        elemContainer.SetAttribute("horizontal", sTesting)

        ' participantinfo lists checked Partview items in display order. When the text is a key in
        ' m_oHeaderFieldDefs, field="true" is set and the mapped value is stored instead of the
        ' display text.
        elem = xDoc.CreateElement("participantinfo")
        elemContainer.AppendChild(elem)
        sTesting = ""
        For i = 0 To Partview.Items.Count - 1
            If Partview.Items(i).Checked Then
                node = xDoc.CreateElement("header")
                If m_oHeaderFieldDefs.Contains(Partview.Items(i).Text) Then
                    node.SetAttribute("field", "true")
                    node.InnerText = m_oHeaderFieldDefs.Item(Partview.Items(i).Text)
                Else
                    node.SetAttribute("field", "false")
                    node.InnerText = Partview.Items(i).Text
                End If
                elem.AppendChild(node)
            End If
        Next i
        If Len(sTesting) > 0 Then
            sTesting = sTesting.Substring(0, Len(sTesting) - 1)
        End If

        'reorder answer, qustion, options
        'saving index of item as well and using them to reorder when importing
        elem = xDoc.CreateElement("exportorder")
        'save index of item 
        elemContainer.AppendChild(elem)
        sTesting = ""
        ' exportorder records every DataView item, including blanks, joins and options, with its
        ' index so the layout can be rebuilt in the same order. Non-numeric items store their tag
        ' letter as the text, not their caption.
        For i = 0 To DataView.Items.Count - 1
            'if datatitem is param theen save with parameter
            If IsNumeric(DataView.Items(i).Tag) Then
                node = xDoc.CreateElement("header")
                If m_oHeaderFieldDefs.Contains(DataView.Items(i).Text) Then
                    node.SetAttribute("field", "true")
                    node.SetAttribute("index", DataView.Items(i).Index)
                    node.InnerText = m_oHeaderFieldDefs.Item(DataView.Items(i).Text)
                Else
                    node.SetAttribute("field", "false")
                    node.SetAttribute("index", DataView.Items(i).Index)
                    node.InnerText = DataView.Items(i).Text
                End If
                elem.AppendChild(node)
            Else

                node = xDoc.CreateElement("header")
                node.SetAttribute("field", "false")
                node.SetAttribute("index", DataView.Items(i).Index)
                node.InnerText = DataView.Items(i).Tag
                elem.AppendChild(node)

            End If
        Next i
        If Len(sTesting) > 0 Then
            sTesting = sTesting.Substring(0, Len(sTesting) - 1)
        End If

        elem = xDoc.CreateElement("exportheaders")

        elemContainer.AppendChild(elem)
        
        ' Header captions are only saved when headers are included. Cells that are blank after
        ' trimming are skipped.
        If m_tExport.IncludeHeaders Then
            For i = 0 To HeadersGrid.RowCount - 1
                node = xDoc.CreateElement("header")
                If Trim(HeadersGrid.Rows(i).Cells(0).Value) <> "" Then
                    node.InnerText = Trim(HeadersGrid.Rows(i).Cells(0).Value)
                    elem.AppendChild(node)
                End If
            Next i
        End If
        elem = xDoc.CreateElement("delimiter-fixed")
        sTesting = ""
        ' The text is the number of the checked button in either the delimiter group or the fixed
        ' group, chosen by DelimiterFormat. It stays empty if none is checked, and the last
        ' checked button wins if several are.
        If m_tExport.DelimiterFormat Then
            If optDelimiter0.Checked Then sTesting = "0"
            If optDelimiter1.Checked Then sTesting = "1"
            If optDelimiter2.Checked Then sTesting = "2"
            If optDelimiter3.Checked Then sTesting = "3"
            If optDelimiter4.Checked Then sTesting = "4"
        Else
            If optFixed0.Checked Then sTesting = "0"
            If optFixed1.Checked Then sTesting = "1"
            If optFixed2.Checked Then sTesting = "2"
            If optFixed3.Checked Then sTesting = "3"
            If optFixed4.Checked Then sTesting = "4"
        End If
        elem.InnerText = sTesting
        ' The delimiter string itself is stored alongside the button number, and delimiterformat
        ' records which of the two groups the number refers to.
        elem.SetAttribute("delimiter", m_tExport.Delimiter)
        sTesting = ""
        If m_tExport.DelimiterFormat Then
            sTesting = "1"
        Else
            sTesting = "0"
        End If
        elem.SetAttribute("delimiterformat", sTesting)
        elemContainer.AppendChild(elem)

        elem = xDoc.CreateElement("join")
        sTesting = ""
        ' The join setting follows the same pattern: the checked join option's number goes in the
        ' text, and the join delimiter string goes in an attribute.
        If optJoin0.Checked Then sTesting = "0"
        If optJoin1.Checked Then sTesting = "1"
        If optJoin2.Checked Then sTesting = "2"
        If optJoin3.Checked Then sTesting = "3"
        If optJoin4.Checked Then sTesting = "4"
        elem.InnerText = sTesting
        elem.SetAttribute("joindelimiter", m_tExport.JoinDelimiter)
        elemContainer.AppendChild(elem)

        elem = xDoc.CreateElement("qualifier")
        elem.InnerText = m_tExport.Qualifier
        elemContainer.AppendChild(elem)

        ' Stores the score format together with the grade scale thresholds (ALow to DLow) and the
        ' maximum from m_tScale.
        elem = xDoc.CreateElement("scoreformat")
        elem.InnerText = m_tExport.ScoreFormat
        elem.SetAttribute("alow", m_tScale.ALow)
        elem.SetAttribute("blow", m_tScale.BLow)
        elem.SetAttribute("clow", m_tScale.CLow)
        elem.SetAttribute("dlow", m_tScale.DLow)
        elem.SetAttribute("max", m_tScale.Max)
        elemContainer.AppendChild(elem)

        ' These root attributes are set after the child elements are built but before the root is
        ' attached to the document, so they still appear on the root element.
        elemContainer.SetAttribute("calctype", m_tExport.CalculateType)
        elemContainer.SetAttribute("totpoints", m_tScale.TotalPoints)
        elemContainer.SetAttribute("isalpha", IIf(m_tExport.UseAlphaChars, "1", "0"))
        xDoc.AppendChild(elemContainer)

        ' Formatting.None writes the whole scheme without indentation or line breaks.
        Dim Writer As New XmlTextWriter(sFileName, Nothing)
        Writer.Formatting = Formatting.None
        xDoc.Save(Writer)
        Writer.WriteEndDocument()
        Writer.Close()
        Writer = Nothing
        ReleaseCOMObjects(elemContainer)
        ReleaseCOMObjects(elem)
        ReleaseCOMObjects(node)
        ReleaseCOMObjects(xDoc)
        elemContainer = Nothing
        elem = Nothing
        node = Nothing
        xDoc = Nothing
        TPMessageBox(DISPLAYTEXT("SvSchemeSvd"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

    End Sub

#End Region

    Private Sub ToolBar4_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar4.ButtonClick

        ' Buttons are matched by their Tag text, not their position, so the Tag strings must stay
        ' exactly "Save Export" and "Save".
        Select Case e.Button.Tag.ToString
            Case "Save Export"
                SaveExport()
            Case "Save"
                SaveScheme()
        End Select

    End Sub

#Region "xscale"
    'Validation for Scale Key Down Event
    Private Sub Grade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtScale0.KeyDown, txtScale1.KeyDown, txtScale2.KeyDown, txtScale3.KeyDown, txtScale4.KeyDown, txtScale5.KeyDown
        'If shift, alt or control pressed, cancel out
        If e.Shift Or e.Alt Or e.Control Then
            ' Any key pressed with Shift, Alt or Control is suppressed, which blocks shifted
            ' digits such as symbols and shortcut combinations in the scale boxes.
            e.SuppressKeyPress = True
        Else
            ' Backspace and Delete always get through so the user can erase digits.
            If e.KeyCode() = Keys.Back OrElse e.KeyCode = Keys.Delete Then
                e.SuppressKeyPress = False
            Else
                'Make sure only numbers entered.
                e.SuppressKeyPress = Not IsKeyPressANumber(e.KeyCode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Relies on Keys.D0 to D9 and NumPad0 to NumPad9 each being contiguous ranges in the Keys
    ''' enumeration, so two range checks cover all twenty digit keys.
    ''' </summary>
    Private Function IsKeyPressANumber(ByVal KeyCode As Keys) As Boolean
        ' Digits on the top row and on the number pad.
        If KeyCode >= Keys.D0 AndAlso KeyCode <= Keys.D9 Then Return True
        If KeyCode >= Keys.NumPad0 AndAlso KeyCode <= Keys.NumPad9 Then Return True
        Return False
    End Function

#End Region

End Class
End Namespace
