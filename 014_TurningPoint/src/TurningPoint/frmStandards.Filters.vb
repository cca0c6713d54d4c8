Namespace TurningPoint
Partial Public Class frmStandards
    Inherits System.Windows.Forms.Form

    'Declared as flag to determine if ComboBox subrtn can be called from code or only when user manually selects an item from dropdown

    Class TypeLevel
        Public sName As String
        Public oFiles As ArrayList
    End Class

    Class GradeLevel
        Public sGL As String
        Public oNode As Xml.XmlNode
    End Class

    ''' <summary>
    ''' Redraws the tree for the chosen grade. The combo index is used as the index into oGrades,
    ''' because both lists are filled in the same order.
    ''' </summary>
    Private Sub cboGrade_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGrade.SelectedIndexChanged
        'Display the Standards based on the selected Grade for this Topic
        If m_bLoadingStandards Then Exit Sub
        If cboGrade.SelectedItem = "" Then Exit Sub
        If oGrades.Count < cboGrade.SelectedIndex Then Exit Sub
        If oGrades(cboGrade.SelectedIndex) Is Nothing Then Exit Sub

        Application.DoEvents()
        tvwStans.BeginUpdate()
        tvwStans.Nodes.Clear()
        Application.DoEvents()

        ' The root node is labelled with the grade text, and RecurseStandTree fills in the
        ' standards under it.
        Dim oNodeTr As TreeNode = tvwStans.Nodes.Add(cboGrade.SelectedItem)
        Dim oGL As GradeLevel = oGrades(cboGrade.SelectedIndex)
        RecurseStandTree(oNodeTr, oGL.oNode)
        tvwStans.EndUpdate()
    End Sub

    ''' <summary>
    ''' bStartSt lets code change the state selection without reloading topics.
    ''' </summary>
    Private Sub cboState_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboState.SelectedIndexChanged
        If bStartSt = True Or cboState.SelectedItem = "" Then Exit Sub

        ' While the topic list is rebuilt, bStartTop blocks the cboTopic handler. It is cleared
        ' before index 0 is selected, so that selection loads the subjects.
        bStartTop = True
        Try

        'Display Topics for the selected State
        Dim filePaths As String() = IO.Directory.GetFiles(DefStands)
        Dim i As Integer = 0
        Dim oDoc As New Xml.XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities named in the standards
        ' files.
        oDoc.XmlResolver = Nothing
        Dim iTLs As Integer
        Dim sTitle As String
        Dim oTL As TypeLevel
        Dim oTLNew As TypeLevel
        Dim bFound As Boolean

        cboTopic.BeginUpdate()
        cboTopic.Items.Clear()

        oStateTypes = New ArrayList
        'Look for Topics matching selected state
        For i = 0 To filePaths.Length - 1

            ' A file belongs to the state when the first two characters of its file name match the
            ' first two characters of the state item. The state item must therefore be at least
            ' two characters long.
            If cboState.SelectedItem.ToString.Substring(0, 2) = IO.Path.GetFileName(filePaths(i)).Substring(0, 2) Then
                oDoc.Load(filePaths(i))
                'Pull out the Type/Topic
                sTitle = ExtractType(oDoc.DocumentElement)

                'Add it to the Topic combo along with its file path
                iTLs = 0
                bFound = False
                ' Files with no title are skipped. Files with the same title share one TypeLevel,
                ' so each topic appears once and its combo index matches its index in oStateTypes.
                If sTitle <> "" Then
                    For iTLs = 0 To oStateTypes.Count - 1
                        oTL = oStateTypes(iTLs)
                        If sTitle = oTL.sName Then
                            oTL.oFiles.Add(filePaths(i))
                            oStateTypes(iTLs) = oTL
                            bFound = True
                            Exit For
                        End If
                    Next
                    If bFound = False Then
                        oTLNew = New TypeLevel
                        oTLNew.oFiles = New ArrayList
                        oTLNew.oFiles.Add(filePaths(i))
                        oTLNew.sName = sTitle
                        oStateTypes.Add(oTLNew)
                        cboTopic.Items.Add(sTitle)
                    End If
                End If
            End If
        Next

        cboTopic.EndUpdate()
        Finally
            bStartTop = False
        End Try
        'Select the First Topic in the Combo
        Try
            ' On an empty topic list, this throws and is swallowed, so nothing is selected.
            cboTopic.SelectedIndex = 0
        Catch ex As Exception

        End Try
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Overwrites Standards.xml in the user data folder with a settings root that holds only
    ''' DefaultState, taken from the state combo text.
    ''' </summary>
    Public Sub UpdateStandardsSettings()
        Dim oPar As Xml.XmlElement
        Dim oChild As Xml.XmlElement
        Dim oChild2 As Xml.XmlElement
        Dim oWriter As Xml.XmlTextWriter
        Dim oDoc As New Xml.XmlDocument
        oDoc.PreserveWhitespace = False
        oChild = oDoc.CreateElement("settings")
        oDoc.AppendChild(oChild)

        oDoc = New Xml.XmlDocument
        oDoc.PreserveWhitespace = False

        'Root node
        oPar = oDoc.CreateElement("settings")
        oDoc.AppendChild(oPar)

        oChild2 = oDoc.CreateElement("DefaultState")
        oChild2.InnerText = cboState.Text
        oPar.AppendChild(oChild2)

        ' Passing Nothing as the encoding makes the writer use UTF-8.
        oWriter = New Xml.XmlTextWriter(USERAPPDATA & "\Standards.xml", Nothing)
        oWriter.Formatting = Xml.Formatting.None
        oDoc.Save(oWriter)
        oWriter.WriteEndDocument()
        oWriter.Close()

        oWriter = Nothing
        oChild = Nothing
        oChild2 = Nothing
        oPar = Nothing
    End Sub


    ''' <summary>
    ''' Searches depth first and joins every SUBJECT match as "code - text", in document order. It
    ''' returns "" when there is none. Each SUBJECT element needs a code attribute.
    ''' </summary>
    Public Function ExtractSubject(ByVal oNode As Xml.XmlNode) As String
        'Find the Subject Title nested under Title
        Dim oNodeC As Xml.XmlNode
        Dim retStr As String

        If oNode.Name.ToUpper = "SUBJECT" Then
            Return oNode.Attributes("code").Value & " - " & oNode.InnerText
        End If

        If oNode.HasChildNodes Then
            retStr = ""
            For Each oNodeC In oNode.ChildNodes
                retStr += ExtractSubject(oNodeC)
            Next
            Return retStr
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Joins the inner text of every TITLE element in document order. It returns "" when there is
    ''' none.
    ''' </summary>
    Public Function ExtractType(ByVal oNode As Xml.XmlNode) As String
        'Find the Title that names the Type/Topic
        Dim oNodeC As Xml.XmlNode
        Dim retStr As String

        If oNode.Name.ToUpper = "TITLE" Then
            Return oNode.InnerText
        End If

        If oNode.HasChildNodes Then
            retStr = ""
            For Each oNodeC In oNode.ChildNodes
                retStr += ExtractType(oNodeC)
            Next
            Return retStr
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Joins the inner text of every YEAR element in document order. It returns "" when there is
    ''' none.
    ''' </summary>
    Public Function ExtractYear(ByVal oNode As Xml.XmlNode) As String
        'Find the Year
        Dim oNodeC As Xml.XmlNode
        Dim retStr As String

        If oNode.Name.ToUpper = "YEAR" Then
            Return oNode.InnerText
        End If

        If oNode.HasChildNodes Then
            retStr = ""
            For Each oNodeC In oNode.ChildNodes
                retStr += ExtractYear(oNodeC)
            Next
            Return retStr
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Adds one GradeLevel for each STANDARD element, using that element's first GRADE child.
    ''' Standards with no GRADE are skipped, and the search does not go below a STANDARD. Entries go
    ''' to the oGrades field; the only caller passes that same list as oGLs.
    ''' </summary>
    Private Sub ExtractGrades(ByVal oNode As Xml.XmlNode, ByRef oGLs As ArrayList)
        'Find the Grade of each Standard
        Dim oNodeC As Xml.XmlNode
        Dim oGL As GradeLevel

        If oNode.Name.ToUpper = "STANDARD" Then
            If oNode.HasChildNodes Then
                For Each oNodeC In oNode.ChildNodes
                    If oNodeC.Name.ToUpper = "GRADE" Then
                        oGL = New GradeLevel
                        ' Each GRADE element needs a code attribute.
                        oGL.sGL = oNodeC.Attributes("code").Value & " - " & oNodeC.InnerText
                        oGL.oNode = oNode
                        oGrades.Add(oGL)
                        Exit For
                    End If
                Next
            End If
        Else
            If oNode.HasChildNodes Then
                For Each oNodeC In oNode.ChildNodes
                    ExtractGrades(oNodeC, oGLs)
                Next
            End If
        End If
    End Sub


    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        'Find the standards based on the selection of the cboSubject which is the Subject for the topic
        Dim oDoc As New Xml.XmlDocument
        oDoc.XmlResolver = Nothing
        Dim i As Integer
        Dim oGL As GradeLevel

        ' bStartSub stops a reload while the subject list is being rebuilt or while a load is
        ' already in progress.
        If bStartSub = True Or cboSubject.SelectedItem = "" Then Exit Sub
        bStartSub = True
        Try
        'Find the Grades to show in cboGrade
        If IO.File.Exists(sStateFiles(cboSubject.SelectedIndex)) Then
            oDoc.Load(sStateFiles(cboSubject.SelectedIndex))
            'Find all Grades in this Standards Document
            oGrades = New ArrayList
            ExtractGrades(oDoc.DocumentElement, oGrades)
            'Display all the grades for this document
            cboGrade.BeginUpdate()
            cboGrade.Items.Clear()
            For i = 0 To oGrades.Count - 1
                oGL = oGrades(i)
                cboGrade.Items.Add(oGL.sGL)
            Next
            cboGrade.EndUpdate()

            Try
                ' Selecting the first grade runs the grade handler, which draws the tree. On an
                ' empty list, the exception is swallowed.
                cboGrade.SelectedIndex = 0
            Catch ex As Exception

            End Try
        End If

        Finally
            bStartSub = False
        End Try
    End Sub

    Private Sub cboTopic_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTopic.SelectedIndexChanged
        'Find the Available Subject Files for this topic
        Dim i As Integer = 0
        Dim oDoc As New Xml.XmlDocument
        oDoc.XmlResolver = Nothing
        Dim sTitleGr As String
        Dim oTL As TypeLevel

        If bStartTop = True Or cboTopic.SelectedItem = "" Then Exit Sub
        ' This keeps the cboSubject handler from loading while the items are cleared and added.
        bStartSub = True
        Try

        'Look for Subjects/Grades matching the selected Type/Topic
        cboSubject.BeginUpdate()
        cboSubject.Items.Clear()

        sStateFiles = New ArrayList
        ' This guards against a topic index that has no matching TypeLevel.
        If oStateTypes.Count > cboTopic.SelectedIndex Then
            oTL = oStateTypes(cboTopic.SelectedIndex)
            For i = 0 To oTL.oFiles.Count - 1
                If IO.File.Exists(oTL.oFiles(i)) Then
                    oDoc.Load(oTL.oFiles(i))
                    'Pull out the Subject/Grade
                    sTitleGr = ExtractSubject(oDoc.DocumentElement) & " " & ExtractYear(oDoc.DocumentElement)
                    'Add it to the Subject combo along with its file path
                    If sTitleGr.Trim <> "" Then
                        sStateFiles.Add(oTL.oFiles(i))
                        cboSubject.Items.Add(sTitleGr)
                    End If
                End If
            Next
        End If
        cboSubject.EndUpdate()

        Finally
            bStartSub = False
        End Try
        'Select the First Subject in the Combo
        'This will cause the cboSubject_SelectedIndexChanged subroutine to be called which will find and display the appropriate grades
        Try
            ' With bStartSub now cleared, this selection runs the subject handler, which fills the
            ' grades.
            cboSubject.SelectedIndex = 0
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnSetAsDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetAsDefault.Click
    End Sub

    ''' <summary>
    ''' Tab 0 is view only. Other tabs show the edit buttons and the context menu.
    ''' </summary>
    Private Sub TabControl1_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabStandardType.SelectedIndexChanged
        'Is it the first (default) tab for "Standards Statement"? 
        If tabStandardType.SelectedIndex = 0 Then
            ' The prompt is shown once; bModified is reset whether or not the user saves.
            If bModified And curFile <> "" Then
                If TPMessageBox(DISPLAYTEXT("Standards-mnuStandard") & " " & curFile & " " & DISPLAYTEXT("Standards-MsgModified"), "TurningPoint - " & DISPLAYTEXT("Standards-Standards"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    WriteToXml(tvwStans, sFilePath & "\" & curFile)
                End If
                bModified = False
            End If

            btnAddCategory.Visible = False
            btnEdit.Visible = False
            btnAddStandard.Visible = False
            btnRemove.Visible = False

            tvwStans.Nodes.Clear()
            lblDisplay.Text = ""
            tvwStans.ContextMenu = Nothing
            ' The grade handler is called directly so the tree is redrawn for the grade that is
            ' still selected.
            cboGrade_SelectedIndexChanged(cboGrade, New EventArgs)
        Else
            btnAddCategory.Visible = True
            btnEdit.Visible = True
            btnAddStandard.Visible = True
            btnRemove.Visible = True
            tvwStans.ContextMenu = menuTree
            cbxFilLst_SelectedIndexChanged(cbxFilLst, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Saves the current state as the default on every close.
    ''' </summary>
    Private Sub frmStandards_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UpdateStandardsSettings()
    End Sub

    Private Sub tvwStans_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwStans.MouseMove
        Dim oNode As TreeNode

        If tabStandardType.SelectedIndex = 0 Then
            ttStandard.Active = True
        Else
            ttStandard.Active = False
        End If

        'It is necessary to use the mouse position to work out which item in a treeview or listview the cursor is over.
        oNode = tvwStans.GetNodeAt(e.X, e.Y)
        If Not oNode Is Nothing Then
            Dim intNodeIndex As Integer = oNode.Index

            ' Index is the position among siblings. Moving to a node with the same position under
            ' another parent keeps the current tooltip.
            If intNodeIndex <> oldNodeIndex Then
                'If there is a new node hovered over then store it's index and show a tooltip containing the node text. 

                oldNodeIndex = intNodeIndex

                'Tooltips only appear if the 'Active' property is true. This should only be set to true when the mouse hovers over a node which actually contains text.
                If Not ttStandard Is Nothing And ttStandard.Active = True Then ttStandard.Active = False
                ttStandard.SetToolTip(tvwStans, oNode.Text)
                ' Text longer than 75 characters is passed through SplitToolTip before it is
                ' shown.
                If oNode.Text <> Nothing AndAlso oNode.Text.Length > 75 Then
                    ttStandard.SetToolTip(tvwStans, ControlModule.SplitToolTip(oNode.Text))
                End If
                ttStandard.Active = True
            End If
        End If
    End Sub

    Private Sub lnkAddRemove_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAddRemove.LinkClicked
        Dim oSS As StandardsSelection

        oSS = New StandardsSelection
        oSS.ShowDialog()
        oSS = Nothing

        ' The selection dialog may change which standards are available, so the standards menu is
        ' rebuilt.
        InitializeStands() ' to populate Standards menu
    End Sub


End Class
End Namespace
