Imports System.Xml
Imports System.IO

Namespace TurningPoint
Public Class frmQuestionPoint
    Inherits System.Windows.Forms.Form

#Region "Class level fields..."
    ''' <summary>
    ''' File paths parallel to the cboSubject items, so item i of the combo is loaded from
    ''' sStateFiles(i). cboTopic_SelectedIndexChanged rebuilds it, and
    ''' cboSubject_SelectedIndexChanged reads it by SelectedIndex.
    ''' </summary>
    Private sStateFiles As ArrayList
    ''' <summary>
    ''' Folder of standards XML files. InitializeStands and cboState_SelectedIndexChanged take the
    ''' first two characters of each file name as its state abbreviation.
    ''' </summary>
    Private DefStands As String = m_oSettings.GetPath(Settings.TurningPointPaths.Standards)
    ''' <summary>
    ''' Folder of per-state alignment files named "&lt;abbrev&gt;.xml". InitializeStands lists them,
    ''' and LoadContentFile loads one into m_oAlignmentXML.
    ''' </summary>
    Public DefQuesPoint As String = m_oSettings.GetPath(Settings.TurningPointPaths.QuestionPoint)
    ''' <summary>
    ''' cboState_SelectedIndexChanged does its work only while this is False.
    ''' </summary>
    Private bStartSt As Boolean = False
    ''' <summary>
    ''' Set True while the subject combo is being refilled, so the cboSubject handler ignores the
    ''' SelectedIndexChanged events that the refill raises.
    ''' </summary>
    Private bStartSub As Boolean = False
    ''' <summary>
    ''' GradeLevel entries in the same order as the cboGrade items, filled by ExtractGrades, so
    ''' cboGrade.SelectedIndex indexes straight into this list.
    ''' </summary>
    Private oGrades As ArrayList
    ''' <summary>
    ''' While True, cboGrade_SelectedIndexChanged does nothing, so the standards tree is not
    ''' rebuilt.
    ''' </summary>
    Public m_bLoadingStandards As Boolean = False
    ''' <summary>
    ''' Lets the Activated handler run SetFormText on the first activation only.
    ''' </summary>
    Public m_bFirstActivation As Boolean = True

    'Initialize the key and IV - need to be the same bc this is what is used to encrypt/decrypt
    Private ReadOnly bKey As Byte() = New Byte(7) {0, 0, 0, 0, 0, 0, 0, 0}
    ''' <summary>
    ''' Passed with bKey to DESEncryption. Every Decrypt call in this form goes through that one
    ''' instance, so standards text, ids, aliases and question text all rely on this pair.
    ''' </summary>
    Private ReadOnly bIV As Byte() = New Byte(7) {0, 0, 0, 0, 0, 0, 0, 0}

    ''' <summary>
    ''' Decrypts linkable standard text and ids in RecurseStandTree, and question and answer aliases
    ''' and text in ConvertNode.
    ''' </summary>
    Private DES As New DESEncryption(bKey, bIV)

    ''' <summary>
    ''' Question content read as a "questions" element whose children are named "Q" plus a question
    ''' id, each holding a "slide" element. ConvertNode rewrites nodes of this document in place and
    ''' builds its CDATA sections from it.
    ''' </summary>
    Public m_oContentXML As New XmlDocument()
    ''' <summary>
    ''' Alignment document with a "standards" root whose children carry a guid attribute and a
    ''' "qids" list. A null XmlResolver stops external entities and DTDs from being fetched while it
    ''' loads.
    ''' </summary>
    Private m_oAlignmentXML As New XmlDocument() With {.XmlResolver = Nothing}
    Private CurFontName As String = "Times New Roman"


    ''' <summary>
    ''' Per-slide scratch record that ClearCurInfo resets to empty values.
    ''' </summary>
    Private CurSlideInfo As New TPSlide
    Private fonts As ArrayList
    Private iTot As Integer
    Private m_iStart As Integer
    Private m_iStop As Integer

    ''' <summary>
    ''' Set True only by btnBuildSlides_Click, just before the form closes. It stays False when the
    ''' form closes through Cancel, so code holding the form can tell the two cases apart.
    ''' </summary>
    Public bBuildSlides As Boolean = False

#End Region

#Region "Class structures..."
    ''' <summary>
    ''' One slide's question fields, plus answer data held in separate ArrayLists (text, alias,
    ''' value, file name, inline data) with AnswerCount alongside.
    ''' </summary>
    Public Structure TPSlide
        Public QuesText As String
        Public QuesAlias As String
        Public QuesFileName As String
        Public QuesImagePos As String
        Public QID As String
        Public SType As String
        Public STopic As String
        Public STopicID As String
        Public MultiResponse As Integer
        Public AnswerCount As Integer
        Public AnsText As ArrayList
        Public AnsAlias As ArrayList
        Public AnsValue As ArrayList
        Public AnsFileName As ArrayList
        Public AnsInlineData As ArrayList
        Public StandardsString As String
    End Structure

    ''' <summary>
    ''' Groups standards files by the title text that ExtractType returns.
    ''' cboState_SelectedIndexChanged builds these and cboTopic_SelectedIndexChanged reads oFiles
    ''' back.
    ''' </summary>
    Public Class TypeLevel
        Public sName As String
        Public oFiles As ArrayList
    End Class

    ''' <summary>
    ''' A grade's combo label ("code - text") and the STANDARD element that contains it.
    ''' RecurseStandTree walks that element when the grade is chosen.
    ''' </summary>
    Public Class GradeLevel
        Public sGL As String
        Public oNode As XmlNode
    End Class
#End Region

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub ClearXMLFromMemory()
        m_oContentXML = Nothing
        m_oAlignmentXML = Nothing
    End Sub

#Region "Private routines..."
    ''' <summary>
    ''' Gives each answer list a new empty ArrayList and blanks the strings. MultiResponse is reset
    ''' to 1, not 0.
    ''' </summary>
    Private Sub ClearCurInfo()
        CurSlideInfo.AnsText = New ArrayList
        CurSlideInfo.AnsAlias = New ArrayList
        CurSlideInfo.AnsValue = New ArrayList
        CurSlideInfo.AnsFileName = New ArrayList
        CurSlideInfo.AnsInlineData = New ArrayList
        CurSlideInfo.AnswerCount = 0
        CurSlideInfo.QuesText = ""
        CurSlideInfo.QuesAlias = ""
        CurSlideInfo.QuesFileName = ""
        CurSlideInfo.QuesImagePos = ""
        CurSlideInfo.QID = ""
        CurSlideInfo.SType = ""
        CurSlideInfo.STopic = ""
        CurSlideInfo.STopicID = ""
        CurSlideInfo.MultiResponse = 1
        CurSlideInfo.StandardsString = ""
    End Sub

    ''' <summary>
    ''' Matching ignores case, so "TX" and "tx" both give "Texas". An unknown code returns an empty
    ''' string, which leaves a label such as "zz - " in cboState.
    ''' </summary>
    Public Function StateNameFromAbbrev(ByVal abbrev As String) As String
        Select Case abbrev.ToLower
            Case "al" : Return "Alabama"
            Case "ak" : Return "Alaska"
            Case "az" : Return "Arizona"
            Case "ar" : Return "Arkansas"
            Case "ca" : Return "California"
            Case "co" : Return "Colorado"
            Case "ct" : Return "Connecticut"
            Case "de" : Return "Delaware"
            Case "dc" : Return "District of Columbia"
            Case "fl" : Return "Florida"
            Case "ga" : Return "Georgia"
            Case "hi" : Return "Hawaii"
            Case "id" : Return "Idaho"
            Case "il" : Return "Illinois"
            Case "in" : Return "Indiana"
            Case "ia" : Return "Iowa"
            Case "ks" : Return "Kansas"
            Case "ky" : Return "Kentucky"
            Case "la" : Return "Louisiana"
            Case "me" : Return "Maine"
            Case "md" : Return "Maryland"
            Case "ma" : Return "Massachusetts"
            Case "mi" : Return "Michigan"
            Case "mn" : Return "Minnesota"
            Case "ms" : Return "Mississippi"
            Case "mo" : Return "Missouri"
            Case "mt" : Return "Montana"
            Case "ne" : Return "Nebraska"
            Case "nv" : Return "Nevada"
            Case "nh" : Return "New Hampshire"
            Case "nj" : Return "New Jersey"
            Case "nm" : Return "New Mexico"
            Case "ny" : Return "New York"
            Case "nc" : Return "North Carolina"
            Case "nd" : Return "North Dakota"
            Case "oh" : Return "Ohio"
            Case "ok" : Return "Oklahoma"
            Case "or" : Return "Oregon"
            Case "pa" : Return "Pennsylvania"
            Case "pr" : Return "Puerto Rico"
            Case "ri" : Return "Rhode Island"
            Case "sc" : Return "South Carolina"
            Case "sd" : Return "South Dakota"
            Case "tn" : Return "Tennessee"
            Case "tx" : Return "Texas"
            Case "ut" : Return "Utah"
            Case "vt" : Return "Vermont"
            Case "va" : Return "Virginia"
            Case "wa" : Return "Washington"
            Case "wv" : Return "West Virginia"
            Case "wi" : Return "Wisconsin"
            Case "wy" : Return "Wyoming"

            Case "au" : Return "Australia"
            Case "cn" : Return "Canada"
            Case "ie" : Return "Ireland"
            Case "uk" : Return "United Kingdom"

            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Fills cboState with only those abbreviations that have both an alignment file in
    ''' DefQuesPoint and a standards file in DefStands. Both lists are sorted and free of
    ''' duplicates. When either folder is missing, it creates DefStands and leaves the combo as it
    ''' was.
    ''' </summary>
    Public Sub InitializeStands()

        If (IO.Directory.Exists(DefStands) AndAlso IO.Directory.Exists(DefQuesPoint)) Then

            Dim files() As String = IO.Directory.GetFiles(Me.DefQuesPoint)
            Dim i As Integer = 0
            Dim oStanFiles, sStates As ArrayList
            Dim sState, sSTate2 As String

            sStates = New ArrayList
            For i = 0 To files.Length - 1
                ' LSQExport.xml sits in the same folder but is not a state alignment file, so it
                ' must not add an abbreviation.
                If Not files(i).Contains("LSQExport.xml") Then
                    ' Tests only the last three characters, ignoring case, so "tx.XML" passes. A
                    ' name that ends in "xml" without a dot would pass too.
                    If files(i).Substring(files(i).Length - 3).ToLower = "xml" Then
                        ' Takes the two characters after the last backslash, so "...\tx_math.xml"
                        ' gives "tx". File names therefore need at least two characters.
                        sState = files(i).Substring(files(i).LastIndexOf("\") + 1, 2)
                        If Not sStates.Contains(sState) Then
                            sStates.Add(sState)
                        End If
                    End If
                End If
            Next

            sStates.Sort()

            files = IO.Directory.GetFiles(Me.DefStands)
            i = 0
            oStanFiles = New ArrayList
            For i = 0 To files.Length - 1
                If files(i).Substring(files(i).Length - 3).ToLower = "xml" Then
                    sSTate2 = files(i).Substring(files(i).LastIndexOf("\") + 1, 2)
                    ' Keeps a standards abbreviation only if an alignment file exists for it, so
                    ' every state offered can later load content in LoadContentFile.
                    If sStates.Contains(sSTate2) Then
                        If Not oStanFiles.Contains(sSTate2) Then
                            oStanFiles.Add(sSTate2)
                        End If
                    End If
                End If
            Next

            oStanFiles.Sort()

            cboState.BeginUpdate()
            cboState.Items.Clear()
            For i = 0 To oStanFiles.Count - 1
                ' Each item reads "abbrev - name", for example "tx - Texas". Later code takes its
                ' first two characters as the abbreviation.
                cboState.Items.Add(oStanFiles.Item(i) & " - " & StateNameFromAbbrev(oStanFiles.Item(i)))
            Next
            cboState.EndUpdate()
        Else
            ' Has no effect if DefStands already exists. DefQuesPoint is not created here.
            IO.Directory.CreateDirectory(DefStands)
        End If

    End Sub

    'check for invalid characters before adding state into folder name...
    Private Function HasInvalidChars(ByVal CurString As String) As Boolean
        Dim i As Short

        ' Walks the nine forbidden characters (the eight in the literal plus a double quote) one
        ' by one, using 1-based Mid.
        For i = 1 To Len("/\:*?<>|" & Chr(34))
            ' InStr returns the 1-based position, or 0 when absent. Any nonzero position converts
            ' to True, so the first forbidden character found shows the message and returns True.
            If InStr(CurString, Mid("/\:*?<>|" & Chr(34), i, 1)) Then
                TPMessageBox(DISPLAYTEXT("Standards-MsgInvalidChars") & vbCrLf & vbTab & vbTab & "/\:*?<>|" & Chr(34), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return True
            End If

            ' Sits inside the loop, so it runs on the first pass. A blank or all-space string
            ' reaches it because InStr finds nothing in it, and it returns True with the
            ' blank-name message.
            If Trim(CurString) = "" Then
                TPMessageBox(DISPLAYTEXT("Standards-MsgFileBlank"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return True
            End If
        Next i

        Return False

    End Function

    ''' <summary>
    ''' Adds one tree node under oTreeNode for each TOPIC element, labelled from its first CDATA
    ''' child. Other elements add nothing and pass their children to the same parent, so wrapper
    ''' elements leave no mark in the tree. Linkable topics get Tag "Standard"+id and ImageIndex 1;
    ''' all others get Tag "Category" and ImageIndex 0. The select handlers branch on these two
    ''' values.
    ''' </summary>
    Private Sub RecurseStandTree(ByRef oTreeNode As TreeNode, ByVal oNode As XmlNode)
        Dim i As Integer
        Dim oChild As XmlNode
        Dim oLast As TreeNode
        Dim sdisp As String

        If oNode.Name.ToUpper = "TOPIC" Then
            Try

                ' HC - only add standard content if aligned = true!
                If oNode.Attributes("aligned") Is Nothing OrElse _
                   oNode.Attributes("aligned").Value = "true" Then
                    If oNode.HasChildNodes Then
                        i = 0
                        ' Placeholder in case no CDATA child exists. The descendants then attach
                        ' to this detached node and never show up in the tree.
                        oLast = New TreeNode
                        For i = 0 To oNode.ChildNodes.Count - 1
                            ' XmlCDataSection.Name is "#cdata-section", so the uppercase name
                            ' contains "CDATA".
                            If oNode.ChildNodes(i).Name.ToUpper.IndexOf("CDATA") >= 0 Then
                                sdisp = ""
                                ' An optional state_num prefix gives labels such as "1.2 - text".
                                ' Without it the label is just the CDATA text.
                                If Not oNode.Attributes("state_num") Is Nothing Then
                                    sdisp = oNode.Attributes("state_num").Value & " - "
                                Else
                                    sdisp = ""
                                End If
                                ' The text of a linkable topic ("Y" in any case) is decrypted. If
                                ' Decrypt throws, the raw CDATA text is shown instead, so
                                ' unencrypted files still load.
                                If Not oNode.Attributes("linkable") Is Nothing AndAlso oNode.Attributes("linkable").Value.ToUpper = "Y" Then
                                    Try
                                        oLast = oTreeNode.Nodes.Add(sdisp & DES.Decrypt(oNode.ChildNodes(i).InnerText))
                                    Catch ex As Exception
                                        oLast = oTreeNode.Nodes.Add(sdisp & oNode.ChildNodes(i).InnerText)
                                    End Try
                                Else
                                    oLast = oTreeNode.Nodes.Add(sdisp & oNode.ChildNodes(i).InnerText)
                                End If
                                ' Leaves the loop after the first CDATA child, so only that child
                                ' supplies the label.
                                GoTo packageGo
                            End If
                        Next i
packageGo:
                        oChild = Nothing
                        ' Recurses into every child, the CDATA section included. That section is
                        ' not a TOPIC and has no children, so it adds nothing.
                        For Each oChild In oNode.ChildNodes
                            RecurseStandTree(oLast, oChild)
                        Next

                        If Not oNode.Attributes("linkable") Is Nothing AndAlso oNode.Attributes("linkable").Value.ToUpper = "Y" Then
                            Try
                                ' tvwStans_AfterSelect takes Substring(8) of this tag to drop the
                                ' eight-letter "Standard" prefix, leaving the guid that it matches
                                ' in the alignment document. Decrypt failure falls back to the raw
                                ' id, as with the label.
                                oLast.Tag = "Standard" & DES.Decrypt(oNode.Attributes("id").Value).ToString
                            Catch ex As Exception
                                oLast.Tag = "Standard" & oNode.Attributes("id").Value.ToString
                            End Try

                            oLast.ImageIndex = 1
                            oLast.SelectedImageIndex = 1
                        Else
                            oLast.Tag = "Category"
                            oLast.ImageIndex = 0
                            oLast.SelectedImageIndex = 0
                        End If
                        ' Expands every ancestor so each added node is visible after the rebuild.
                        oLast.EnsureVisible()

                    End If
                End If

            Catch ex As Exception
                ' Shows the error for this topic only. The caller's loop goes on with the sibling
                ' elements.
                TPMessageBox(ex.ToString(), "TurningPoint")
            End Try
        Else
            If oNode.HasChildNodes Then
                Dim oChild2 As XmlNode
                For Each oChild2 In oNode.ChildNodes
                    RecurseStandTree(oTreeNode, oChild2)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' For a standard node, it finds the alignment entry whose guid matches the node's tag, gathers
    ''' its question ids, and lists each type "Q" question with its answers in tvwContent. For any
    ''' other node it just clears tvwContent.
    ''' </summary>
    Private Sub tvwStans_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwStans.AfterSelect

        ' ImageIndex 1 marks a linkable standard set by RecurseStandTree. The text test excludes a
        ' node labelled with the "Standards-Standards" caption.
        If tvwStans.SelectedNode.ImageIndex = 1 And tvwStans.SelectedNode.Text <> DISPLAYTEXT("Standards-Standards") Then
            Dim oNode As XmlElement
            Dim oChild As XmlElement
            Dim oChild2 As XmlElement
            Dim oChild3 As XmlElement
            Dim oChild4 As XmlElement
            Dim oLast As TreeNode
            Dim oLast2 As TreeNode
            Dim aQIDs As New ArrayList
            Dim i As Integer
            Dim sID As String

            System.Windows.Forms.Application.DoEvents()

            tvwContent.BeginUpdate()
            tvwContent.Nodes.Clear()

            System.Windows.Forms.Application.DoEvents()

            ' Drops the "Standard" prefix that RecurseStandTree put on the tag, leaving the guid.
            Dim sGuid As String = tvwStans.SelectedNode.Tag.ToString.Substring(8)
            oNode = m_oAlignmentXML.SelectSingleNode("standards")
            ' Stops at the first element whose guid matches, so later duplicates are ignored.
            ' Empty qid entries are skipped.
            For Each oChild In oNode.ChildNodes
                If oChild.GetAttribute("guid") = sGuid Then

                    For Each oChild2 In CType(oChild.SelectSingleNode("qids"), XmlElement).ChildNodes
                        If oChild2.InnerText <> "" Then
                            aQIDs.Add(CType(oChild2, XmlElement).InnerText)
                        End If
                    Next
                    Exit For

                End If
            Next

            If Not aQIDs Is Nothing AndAlso aQIDs.Count > 0 Then
                oNode = Me.m_oContentXML.SelectSingleNode("questions")
                For i = 0 To aQIDs.Count - 1
                    sID = aQIDs.Item(i)

                    ' Question elements are named "Q" plus the id, so qid "123" selects "Q123".
                    ' Ids with no matching element are skipped.
                    oChild = oNode.SelectSingleNode("Q" & sID)
                    If Not oChild Is Nothing Then

                        oChild2 = oChild.SelectSingleNode("slide")
                        ' Decrypts the aliases and text of question and answer elements in place
                        ' in m_oContentXML before the aliases are read for display.
                        ConvertNode(oChild2)
                        If oChild2.GetAttribute("type") = "Q" Then
                            oChild3 = oChild2.SelectSingleNode("question")
                            oLast = tvwContent.Nodes.Add(oChild3.GetAttribute("alias"))
                            oLast.ToolTipText = oChild3.GetAttribute("alias")
                            ' Packs the standard's label, then DEL3, then its "Standard"+guid tag,
                            ' then DEL1, then the qid. BuildXML splits this string back on DEL1
                            ' and then DEL3 to rebuild the standards element.
                            oLast.Tag = tvwStans.SelectedNode.Text & m_oSettings.DEL3 & tvwStans.SelectedNode.Tag & m_oSettings.DEL1 & sID
                            oChild3 = oChild2.SelectSingleNode("answers")
                            For Each oChild4 In oChild3
                                If oChild4.Name = "answer" Then
                                    oLast2 = tvwContent.Nodes(oLast.Index).Nodes.Add(oChild4.GetAttribute("alias"))
                                    ' The answer's value attribute becomes its tag. "Correct"
                                    ' answers are shaded green, and AddQuestion copies that rule.
                                    oLast2.Tag = oChild4.GetAttribute("value")
                                    If oLast2.Tag = "Correct" Then
                                        oLast2.BackColor = Color.FromKnownColor(KnownColor.DarkSeaGreen)
                                    End If
                                    oLast2.ToolTipText = oChild4.GetAttribute("alias")
                                    oLast2.EnsureVisible()
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            tvwContent.EndUpdate()

        Else
            System.Windows.Forms.Application.DoEvents()
            tvwContent.BeginUpdate()
            tvwContent.Nodes.Clear()
            System.Windows.Forms.Application.DoEvents()
            tvwContent.EndUpdate()

        End If
    End Sub

    Private Sub tvwStans_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwStans.BeforeSelect
        ' ImageIndex 0 (a category) gets the category caption and anything else gets the standard
        ' caption. tvwContent_AfterSelect later checks this prefix to decide whether to show the
        ' question label.
        Me.lblDisplay.Text = IIf(e.Node.ImageIndex = 0, DISPLAYTEXT("Standards-mnuCategory") & ":  ", DISPLAYTEXT("Standards-mnuStandard") & ":  ") & e.Node.Text
        Me.lblContent.Text = ""
    End Sub

    Private Function CheckContains(ByVal sT As String) As Boolean
        ' chkNode returns False on a match, so this is True when the text occurs somewhere under
        ' TopNode, ignoring case.
        Return chkNode(tvwStans.TopNode, sT) = False
    End Function

    ''' <summary>
    ''' Returns True when neither the node nor any descendant has the given text, ignoring case. The
    ''' children are combined with And, so one match anywhere makes the result False. The And does
    ''' not short-circuit, so the whole subtree is visited.
    ''' </summary>
    Private Function chkNode(ByVal node As TreeNode, ByVal st As String) As Boolean

        If st.ToUpper = node.Text.ToUpper Then
            Return False
        Else
            Dim ret As Boolean
            ret = True
            Dim i As Integer = 0
            For i = 0 To node.GetNodeCount(False) - 1
                ret = ret And chkNode(node.Nodes(i), st)
            Next
            Return ret
        End If

    End Function

    Private Sub cboGrade_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGrade.SelectedIndexChanged
        If Not m_bLoadingStandards AndAlso Not cboGrade.SelectedItem = "" Then
            ' cboGrade items were added from oGrades in the same order, so the selected index
            ' picks the matching GradeLevel.
            If oGrades.Count >= cboGrade.SelectedIndex Then
                If Not oGrades.Item(cboGrade.SelectedIndex) Is Nothing Then
                    System.Windows.Forms.Application.DoEvents()
                    tvwStans.BeginUpdate()
                    tvwStans.Nodes.Clear()
                    tvwContent.Nodes.Clear()
                    lblContent.Text = ""
                    lblDisplay.Text = ""
                    System.Windows.Forms.Application.DoEvents()
                    Dim oGrade As GradeLevel
                    oGrade = oGrades.Item(cboGrade.SelectedIndex)
                    ' The grade label becomes the single root node, and the grade's STANDARD
                    ' element supplies the topics beneath it.
                    RecurseStandTree(tvwStans.Nodes.Add(cboGrade.SelectedItem), oGrade.oNode)
                    tvwStans.EndUpdate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Groups the selected state's standards files by type title into oStateTypes, lists one
    ''' cboTopic item per title, loads the state's alignment file, and then selects the first topic.
    ''' </summary>
    Private Sub cboState_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboState.SelectedIndexChanged
        If Not bStartSt AndAlso Not cboState.SelectedItem = "" Then
            ' Suppresses cboTopic_SelectedIndexChanged while the topic list is rebuilt. It is
            ' cleared again before index 0 is set, so that selection does fire the handler.
            bStartTop = True
            Dim files() As String = IO.Directory.GetFiles(Me.DefStands)
            Dim i As Integer = 0
            Dim oDoc As New XmlDocument With {.XmlResolver = Nothing}
            Dim oLvl As TypeLevel
            Dim oNew As TypeLevel
            Dim bFound As Boolean
            Dim j As Integer
            Dim sType As String

            cboTopic.BeginUpdate()
            cboTopic.Items.Clear()
            oStateTypes = New ArrayList
            For i = 0 To files.Length - 1
                ' Compares the item's first two characters ("tx" from "tx - Texas") with the first
                ' two characters of each file name, case-sensitively.
                If cboState.SelectedItem.ToString.Substring(0, 2) = files(i).Substring(files(i).LastIndexOf("\") + 1, 2) Then
                    oDoc.Load(files(i))
                    ' A file whose root has aligned set to anything but "true" is skipped. A file
                    ' with no aligned attribute is taken through the else branch, which groups it
                    ' the same way.
                    If oDoc.DocumentElement.HasAttribute("aligned") Then
                        If oDoc.DocumentElement.Attributes("aligned").Value = "true" Then
                            ' Concatenates every TITLE text in the document. A file with no title
                            ' gives "" and is left out.
                            sType = ExtractType(oDoc.DocumentElement)
                            j = 0
                            bFound = False
                            If sType <> "" Then
                                ' TypeLevel is a class, so adding to oLvl.oFiles changes the
                                ' stored entry directly. Writing it back stores the same
                                ' reference.
                                For j = 0 To oStateTypes.Count - 1
                                    oLvl = CType(oStateTypes.Item(j), TypeLevel)
                                    If sType = oLvl.sName Then
                                        oLvl.oFiles.Add(files(i))
                                        oStateTypes.Item(j) = oLvl
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                                If bFound = False Then
                                    oNew = New TypeLevel
                                    oNew.oFiles = New ArrayList
                                    oNew.oFiles.Add(files(i))
                                    oNew.sName = sType
                                    oStateTypes.Add(oNew)
                                    cboTopic.Items.Add(sType)
                                End If
                            End If
                        End If
                    Else
                        sType = ExtractType(oDoc.DocumentElement)
                        j = 0
                        bFound = False
                        If sType <> "" Then
                            For j = 0 To oStateTypes.Count - 1
                                oLvl = CType(oStateTypes.Item(j), TypeLevel)
                                If sType = oLvl.sName Then
                                    oLvl.oFiles.Add(files(i))
                                    oStateTypes.Item(j) = oLvl
                                    bFound = True
                                    Exit For
                                End If
                            Next
                            If bFound = False Then
                                oNew = New TypeLevel
                                oNew.oFiles = New ArrayList
                                oNew.oFiles.Add(files(i))
                                oNew.sName = sType
                                oStateTypes.Add(oNew)
                                cboTopic.Items.Add(sType)
                            End If
                        End If
                    End If
                End If
            Next

            ' Uses the two-letter abbreviation. If that state has no alignment file,
            ' m_oAlignmentXML keeps whatever it last loaded.
            LoadContentFile(cboState.SelectedItem.ToString.Substring(0, 2))

            cboTopic.EndUpdate()

            bStartTop = False

            Try
                ' Setting index 0 fires cboTopic_SelectedIndexChanged. When no topics were found,
                ' the ArgumentOutOfRangeException is swallowed and the lower combos stay as they
                ' were.
                cboTopic.SelectedIndex = 0
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub LoadContentFile(ByVal state As String)
        ' The path is DefQuesPoint plus "\tx.xml" for state "tx".
        If File.Exists(DefQuesPoint & "\" & state & ".xml") Then
            m_oAlignmentXML.Load(DefQuesPoint & "\" & state & ".xml")
        End If

    End Sub

    ''' <summary>
    ''' Returns "code - text" for a SUBJECT element without looking inside it. Otherwise it
    ''' concatenates the results for all children with no separator, so two SUBJECT elements run
    ''' together and none gives "".
    ''' </summary>
    Public Function ExtractSubject(ByVal oNode As XmlNode) As String
        If oNode.Name.ToUpper = "SUBJECT" Then
            Return oNode.Attributes("code").Value & " - " & oNode.InnerText
        Else
            If oNode.HasChildNodes Then
                Dim oChild As XmlNode
                Dim sThr As String = ""
                For Each oChild In oNode.ChildNodes
                    sThr &= ExtractSubject(oChild)
                Next
                Return sThr
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Same walk as ExtractSubject, but it returns the raw inner text of TITLE elements.
    ''' </summary>
    Public Function ExtractType(ByVal oNode As XmlNode) As String
        If oNode.Name.ToUpper = "TITLE" Then
            Return oNode.InnerText
        Else
            If oNode.HasChildNodes Then
                Dim oChild As XmlNode
                Dim sThr As String = ""
                For Each oChild In oNode.ChildNodes
                    sThr &= ExtractType(oChild)
                Next
                Return sThr
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Same walk, returning the inner text of YEAR elements. cboTopic_SelectedIndexChanged appends
    ''' the result to the subject label.
    ''' </summary>
    Public Function ExtractYear(ByVal oNode As XmlNode) As String
        If oNode.Name.ToUpper = "YEAR" Then
            Return oNode.InnerText
        Else
            If oNode.HasChildNodes Then
                Dim oChild As XmlNode
                Dim sThr As String = ""
                For Each oChild In oNode.ChildNodes
                    sThr &= ExtractYear(oChild)
                Next
                Return sThr
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Each STANDARD element adds at most one GradeLevel, based on its first GRADE child, and that
    ''' entry points back to the STANDARD element. Other elements are walked recursively. Entries
    ''' are added to the oGrades field; the only caller passes that same list as oGLs.
    ''' </summary>
    Private Sub ExtractGrades(ByVal oNode As XmlNode, ByRef oGLs As ArrayList)
        If oNode.Name.ToUpper = "STANDARD" Then
            If oNode.HasChildNodes Then
                For Each oChild As XmlNode In oNode.ChildNodes
                    If oChild.Name.ToUpper = "GRADE" Then
                        ' A GRADE with no aligned attribute is included. One that has the
                        ' attribute is included only when its value is exactly "true".
                        If Not oChild.Attributes("aligned") Is Nothing Then
                            If oChild.Attributes("aligned").Value = "true" Then
                                Dim oGL As New GradeLevel
                                oGL.sGL = oChild.Attributes("code").Value & " - " & oChild.InnerText
                                oGL.oNode = oNode
                                oGrades.Add(oGL)
                            End If
                        Else
                            Dim oGL As New GradeLevel
                            oGL.sGL = oChild.Attributes("code").Value & " - " & oChild.InnerText
                            oGL.oNode = oNode
                            oGrades.Add(oGL)
                        End If
                        ' Ends this STANDARD's scan after the first GRADE child, even when that
                        ' grade was skipped. Sibling STANDARD elements are still visited by the
                        ' caller's loop.
                        Exit Sub
                    End If
                Next
            End If
        Else
            If oNode.HasChildNodes Then
                For Each oChild As XmlNode In oNode.ChildNodes
                    ExtractGrades(oChild, oGLs)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the file matching the selected subject, collects its grade entries, fills cboGrade,
    ''' and selects the first grade so the standards tree gets built.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        If Not bStartSub And Not cboSubject.SelectedItem = "" Then
            ' Blocks reentry while the grade combo is refilled. Selecting a grade does not touch
            ' this flag.
            bStartSub = True
            tvwContent.Nodes.Clear()
            lblContent.Text = ""
            lblDisplay.Text = ""

            Dim oDoc As New XmlDocument With {.XmlResolver = Nothing}
            ' sStateFiles was filled in step with cboSubject's items, so SelectedIndex gives the
            ' file behind the chosen label.
            If File.Exists(CStr(sStateFiles.Item(cboSubject.SelectedIndex))) Then
                oDoc.Load(sStateFiles.Item(cboSubject.SelectedIndex))
                oGrades = New ArrayList
                ExtractGrades(oDoc.DocumentElement, oGrades)

                Dim i As Integer = 0

                cboGrade.BeginUpdate()
                cboGrade.Items.Clear()
                For i = 0 To oGrades.Count - 1
                    Dim oLevel As GradeLevel
                    oLevel = CType(oGrades.Item(i), GradeLevel)
                    cboGrade.Items.Add(oLevel.sGL)
                Next
                cboGrade.EndUpdate()

                Try
                    ' Fires cboGrade_SelectedIndexChanged, which builds tvwStans. When no grades
                    ' were found, the exception is swallowed.
                    cboGrade.SelectedIndex = 0
                Catch ex As Exception
                End Try
            End If
            bStartSub = False
        End If
    End Sub
    ''' <summary>
    ''' TypeLevel entries in the same order as the cboTopic items.
    ''' </summary>
    Private oStateTypes As ArrayList
    ''' <summary>
    ''' Suppresses cboTopic_SelectedIndexChanged while cboState's handler rebuilds the topic list.
    ''' </summary>
    Dim bStartTop As Boolean = False
    ''' <summary>
    ''' The node under the last mouse press or click. RemoveQuestionToolStripMenuItem_Click and the
    ''' Click handler overwrite it.
    ''' </summary>
    Private oClickedNode As TreeNode
    ''' <summary>
    ''' For the chosen type, loads each of its files and labels them "code - subject" plus a space
    ''' and the year text. The labels go into cboSubject and the paths into sStateFiles in the same
    ''' order. Files with aligned set to anything but "true" are skipped.
    ''' </summary>
    Private Sub cboTopic_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTopic.SelectedIndexChanged
        If Not bStartTop AndAlso Not cboTopic.SelectedItem = "" Then
            ' Keeps cboSubject's handler from running while its items are cleared and refilled. It
            ' is reset before index 0 is selected so that the selection is handled.
            bStartSub = True
            Dim i As Integer = 0
            Dim oDoc As New XmlDocument With {.XmlResolver = Nothing}
            Dim oLevel As TypeLevel
            Dim sSind As String
            Dim sTemp As String

            cboSubject.BeginUpdate()
            cboSubject.Items.Clear()
            sStateFiles = New ArrayList

            ' Guards the lookup so that an index past the end of oStateTypes only leaves the
            ' subject list empty.
            If oStateTypes.Count > cboTopic.SelectedIndex Then
                oLevel = CType(oStateTypes.Item(cboTopic.SelectedIndex), TypeLevel)
                For i = 0 To oLevel.oFiles.Count - 1
                    If File.Exists(CStr(oLevel.oFiles.Item(i))) Then
                        oDoc.Load(oLevel.oFiles.Item(i))
                        If oDoc.DocumentElement.HasAttribute("aligned") Then
                            If oDoc.DocumentElement.Attributes("aligned").Value = "true" Then
                                sSind = ExtractSubject(oDoc.DocumentElement) & " " & ExtractYear(oDoc.DocumentElement)
                                If sSind <> "" Then
                                    sStateFiles.Add(oLevel.oFiles.Item(i))
                                    cboSubject.Items.Add(sSind)
                                End If
                            End If
                        Else
                            sTemp = ExtractSubject(oDoc.DocumentElement) & " " & ExtractYear(oDoc.DocumentElement)
                            If sTemp <> "" Then
                                sStateFiles.Add(oLevel.oFiles.Item(i))
                                cboSubject.Items.Add(sTemp)
                            End If
                        End If
                    End If
                Next
            End If
            cboSubject.EndUpdate()

            bStartSub = False

            Try
                ' Fires cboSubject_SelectedIndexChanged for the first subject. An empty list
                ' throws, and the exception is swallowed.
                cboSubject.SelectedIndex = 0
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub frmQuestionPoint_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If m_bFirstActivation Then
            ' Done once, so localized captions are set and the combos filled a single time instead
            ' of on every activation.
            Me.SetFormText()
            m_bFirstActivation = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Shows "Ques: &lt;question alias&gt;" for the selected content node. When an answer is
    ''' selected its parent question is used, because tvwContent is only two levels deep.
    ''' </summary>
    Private Sub tvwContent_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwContent.AfterSelect
        Dim oParent As TreeNode

        If e.Node.Parent Is Nothing Then
            oParent = e.Node
        Else
            oParent = e.Node.Parent
        End If

        If tvwContent.Nodes.Count >= 1 Then
            If Not lblDisplay.Text Is Nothing AndAlso Not tvwStans.SelectedNode Is Nothing Then
                ' lblDisplay starts with the category caption when a category node is selected in
                ' tvwStans. In that case the label is left unchanged.
                If (Not lblDisplay.Text.Substring(0, DISPLAYTEXT("Standards-mnuCategory").ToString.Length) = DISPLAYTEXT("Standards-mnuCategory").ToString) And (Not tvwStans.SelectedNode.ImageIndex = -1) Then
                    If Not tvwContent.SelectedNode Is Nothing Then
                        Me.lblContent.Text = DISPLAYTEXT("Ques") & ": " & oParent.Text
                    Else
                        Me.lblContent.Text = ""
                    End If
                End If
            Else
                Me.lblContent.Text = ""
            End If
        Else
            Me.lblContent.Text = ""
        End If
    End Sub

    Private Sub tvwContent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwContent.Click
        ' Compares the sender's Name at run time to decide which tree's selected node to record.
        If sender.name = "tvwContent" Then
            oClickedNode = Me.tvwContent.SelectedNode
        Else
            oClickedNode = Me.tvwQuesToAdd.SelectedNode
        End If

    End Sub

    Private Sub tvwContent_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwContent.DoubleClick
        AddQuestion()
    End Sub

    ''' <summary>
    ''' Copies the selected question and its answers, with their tags, into tvwQuesToAdd. If an
    ''' answer is selected, it first moves the selection up to its question. Nothing checks for
    ''' duplicates, so adding the same question twice queues it twice.
    ''' </summary>
    Private Sub AddQuestion()
        If Not Me.tvwContent.SelectedNode Is Nothing AndAlso Me.tvwContent.SelectedNode.Index <> -1 Then
            If Not Me.tvwContent.SelectedNode.Parent Is Nothing Then
                ' The question is the top-level node at the parent's index, so this reselects the
                ' parent question.
                Me.tvwContent.SelectedNode = Me.tvwContent.Nodes(Me.tvwContent.SelectedNode.Parent.Index)
            End If

            Dim i As Integer
            Dim j As Integer
            Dim oLast As TreeNode
            Dim oLast2 As TreeNode
            oLast = Me.tvwQuesToAdd.Nodes.Add(Me.tvwContent.SelectedNode.Text)
            ' The tag carries the standard label, standard tag and qid that BuildXML needs.
            oLast.Tag = Me.tvwContent.SelectedNode.Tag
            i = oLast.Index
            For j = 0 To Me.tvwContent.SelectedNode.Nodes.Count - 1
                oLast2 = Me.tvwQuesToAdd.Nodes(i).Nodes.Add(Me.tvwContent.SelectedNode.Nodes(j).Text)
                oLast2.Tag = Me.tvwContent.SelectedNode.Nodes(j).Tag
                ' Keeps the green shading for correct answers that tvwStans_AfterSelect applied.
                If oLast2.Tag = "Correct" Then
                    oLast2.BackColor = Color.FromKnownColor(KnownColor.DarkSeaGreen)
                End If
            Next

            Me.tvwQuesToAdd.ExpandAll()
        End If
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    Private Sub tbrAddRemove_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrAddRemove.ButtonClick
        AddQuestion()
    End Sub

    Private Sub AddQuestionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddQuestionToolStripMenuItem.Click
        Me.oClickedNode = Me.tvwContent.SelectedNode
        AddQuestion()
    End Sub

    Private Sub AddAllQuestionsInViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAllQuestionsInViewToolStripMenuItem.Click
        If Me.tvwContent.Nodes.Count > 0 Then
            Me.tvwContent.BeginUpdate()
            Me.tvwQuesToAdd.BeginUpdate()
            ' Selects each top-level question in turn so that AddQuestion copies it. The selection
            ' ends on the last question.
            For i As Integer = 0 To Me.tvwContent.Nodes.Count - 1
                Me.tvwContent.SelectedNode = Me.tvwContent.Nodes(i)
                AddQuestion()
            Next
            Me.tvwContent.EndUpdate()
            Me.tvwQuesToAdd.EndUpdate()
        End If

    End Sub

    Private Sub RemoveQuestionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveQuestionToolStripMenuItem.Click
        Me.oClickedNode = Me.tvwQuesToAdd.SelectedNode
        ' Clicking an answer removes the whole question it belongs to. tvwQuesToAdd_MouseDown
        ' disables this item when the press hits no node.
        If Me.oClickedNode.Parent Is Nothing Then
            Me.oClickedNode.Remove()
        Else
            Me.oClickedNode.Parent.Remove()
        End If
    End Sub

    Private Sub RemoveAllQuestionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllQuestionsToolStripMenuItem.Click
        If Me.tvwQuesToAdd.Nodes.Count > 0 Then
            Me.tvwQuesToAdd.BeginUpdate()
            ' The loop bound is read once at the start, and the first node is removed each time,
            ' so the list ends empty.
            For i As Integer = 0 To Me.tvwQuesToAdd.Nodes.Count - 1
                Me.tvwQuesToAdd.Nodes(0).Remove()
            Next
            Me.tvwQuesToAdd.EndUpdate()
        End If
    End Sub

    Private Sub btnBuildSlides_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuildSlides.Click
        ' Building needs at least one queued question. Otherwise a message is shown and the form
        ' stays open.
        If Me.tvwQuesToAdd.Nodes.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("TPQuestionPoint-NoQuestions"), "TurningPoint")
        Else
            Me.bBuildSlides = True
            Me.Close()
        End If
    End Sub

    Private Function replaceChars(ByVal sStr As String) As String
        ' Replaces "&" first so that the ampersands in the entities added next are not escaped
        ' again. Only "<" and ">" beside a space, or the pair "<>", are escaped: "a < b & c"
        ' becomes "a &lt; b &amp; c", while "a<b" is unchanged.
        sStr = sStr.Replace("&", "&amp;")
        sStr = sStr.Replace(" >", " &gt;")
        sStr = sStr.Replace("< ", "&lt; ")
        sStr = sStr.Replace("<>", "&lt;&gt;")
        Return sStr
    End Function

    ''' <summary>
    ''' Adds a "slides" root to oDoc with one imported slide for each queued question, each followed
    ''' by a standards/standard element naming its source, and sets a count attribute. oDoc must
    ''' have no root element yet, because XmlDocument allows only one.
    ''' </summary>
    Public Sub BuildXML(ByRef oDoc As XmlDocument)
        Me.tvwQuesToAdd.BeginUpdate()


        'locate question for alias
        Dim iCnt As Integer
        Dim iTot As Integer = 0
        Dim oChild2, oChild3, oChild4, oChild5, oChild6 As XmlElement
        Dim oChild As XmlElement
        Dim oSlides As XmlElement = oDoc.CreateElement("slides")

        For iCnt = 0 To Me.tvwQuesToAdd.Nodes.Count - 1
            ' Undoes the tag packing from tvwStans_AfterSelect. sSplit(1) is the qid. The first
            ' part, split on DEL3, gives the standard's label in sS2(0) and its tag, "Standard"
            ' plus the guid, in sS2(1).
            Dim sSplit() As String = Split(Me.tvwQuesToAdd.Nodes(iCnt).Tag, m_oSettings.DEL1)
            Dim sS2() As String = Split(sSplit(0), m_oSettings.DEL3)

            oChild4 = CType(m_oContentXML.SelectSingleNode("questions"), XmlElement)
            ' Looks up "Q" plus the qid under "questions", the same naming that
            ' tvwStans_AfterSelect uses.
            oChild5 = oChild4.SelectSingleNode("Q" & sSplit(1))
            oChild2 = oChild5.SelectSingleNode("slide")
            ConvertNode(oChild2)
            ' ImportNode with deep=True copies the slide into oDoc, so appending the standards
            ' element changes the copy and not m_oContentXML.
            oChild = CType(oDoc.ImportNode(oChild2, True), XmlElement)
            If Not oChild Is Nothing Then
                oChild3 = oDoc.CreateElement("standards")
                oChild6 = oDoc.CreateElement("standard")
                oChild6.InnerText = sS2(0)
                ' The state comes from cboState as it stands when this runs, not from when the
                ' question was queued.
                oChild6.SetAttribute("state", Me.cboState.Text.Substring(0, 2))
                oChild6.SetAttribute("id", sS2(1))
                oChild3.AppendChild(oChild6)
                oChild.AppendChild(oChild3)
                oSlides.AppendChild(oChild)
                iTot = iTot + 1
            End If
        Next

        ' Counts only the slides that were actually appended.
        oSlides.SetAttribute("count", iTot)
        oDoc.AppendChild(oSlides)
        Me.tvwQuesToAdd.EndUpdate()

        oChild5 = Nothing
        oChild = Nothing
        oChild4 = Nothing
        oSlides = Nothing
        oChild2 = Nothing
        oChild3 = Nothing
        oChild6 = Nothing
    End Sub

    ''' <summary>
    ''' Holds the last value read by GetStandardsSetting and is also what that function returns.
    ''' </summary>
    Public sDefaultState As String
    ''' <summary>
    ''' Reads Standards.xml from the user's application data folder and stores the inner text of
    ''' each root child named SettingName, so the last match wins. If the file is missing or has no
    ''' such child, it returns the value sDefaultState already held. Load or parse errors are shown
    ''' in a message box.
    ''' </summary>
    Public Function GetStandardsSetting(ByVal SettingName As String) As String
        Dim oDoc As New XmlDocument With {.XmlResolver = Nothing}
        Dim oNode As XmlElement
        Dim oChild As XmlElement
        Dim oAtr As XmlAttribute
        Dim sStandardsLoadingPath As String = ""
        Dim isutil As Boolean = False

        If File.Exists(TPSessionManagementOther.USERAPPDATA & "\Standards.xml") Then
            sStandardsLoadingPath = TPSessionManagementOther.USERAPPDATA & "\Standards.xml"
        End If

        If sStandardsLoadingPath <> "" Then
            Try
                oDoc.Load(sStandardsLoadingPath)

                For Each oNode In oDoc.DocumentElement.ChildNodes
                    Select Case oNode.Name
                        Case SettingName
                            sDefaultState = oNode.InnerText
                    End Select
                Next
            Catch ex As Exception
                TPMessageBox(ex.ToString, "TurningPoint")
            End Try
        End If
        oDoc = Nothing
        oNode = Nothing
        oChild = Nothing
        oAtr = Nothing

        Return sDefaultState

    End Function

    ''' <summary>
    ''' Overwrites Standards.xml with a "settings" root holding one DefaultState element. That
    ''' element contains cboState's full label, such as "tx - Texas", which GetStandardsSetting
    ''' later reads back.
    ''' </summary>
    Public Sub UpdateStandardsSettings()

        Dim oDoc As New XmlDocument
        oDoc.PreserveWhitespace = False
        Dim oChild As XmlElement
        Dim oNode As XmlElement
        Dim oSub As XmlElement

        oChild = oDoc.CreateElement("settings")
        oDoc.AppendChild(oChild)

        oDoc = New XmlDocument
        oDoc.PreserveWhitespace = False
        oChild = oDoc.CreateElement("settings")
        oDoc.AppendChild(oChild)

        oNode = oDoc.CreateElement("DefaultState")
        ' Stores the whole combo text, not just the two-letter abbreviation.
        oNode.InnerText = cboState.Text
        oChild.AppendChild(oNode)


        ' Passing Nothing as the encoding gives UTF-8 output with no encoding attribute in the
        ' declaration.
        Dim oWrite As New XmlTextWriter(TPSessionManagementOther.USERAPPDATA & "\Standards.xml", Nothing)
        oWrite.Formatting = Formatting.None
        oDoc.Save(oWrite)

        oWrite.WriteEndDocument()
        oWrite.Close()
        oWrite = Nothing
        oChild = Nothing
        oNode = Nothing
        oSub = Nothing

    End Sub

    ''' <summary>
    ''' Walks an element tree in place. For each "question" or "answer" element (name compared
    ''' without case), it decrypts the alias attribute and replaces all content with one CDATA
    ''' section holding the decrypted inner text. It then recurses into children that are not CDATA
    ''' sections.
    ''' </summary>
    Private Sub ConvertNode(ByRef node As XmlElement)
        Dim c As XmlCDataSection
        If node.Name.ToUpper = "QUESTION" Or node.Name.ToUpper = "ANSWER" Then
            If node.HasAttribute("alias") Then
                node.Attributes("alias").Value = Me.DES.Decrypt(node.Attributes("alias").Value)
            End If
            If node.InnerText <> "" Then

                ' The CDATA section is created by m_oContentXML, so the node passed in must belong
                ' to that document. Both callers pass slide elements taken from it.
                c = m_oContentXML.CreateCDataSection(Me.DES.Decrypt(node.InnerText))
                ' Clearing InnerXml first leaves the new CDATA section as the element's only
                ' child.
                node.InnerXml = ""
                node.AppendChild(c)

            End If
        End If
        If node.HasChildNodes Then
            ' Any exception while walking the children ends the walk for this element without a
            ' message. Any remaining children stay as they were.
            Try
                For Each oNod As XmlNode In node.ChildNodes
                    If Not TypeOf (oNod) Is XmlCDataSection Then
                        ConvertNode(oNod)
                    End If
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Splitter2_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter2.LocationChanged
        ' Keeps the add/remove toolbar lined up with the splitter as the splitter moves.
        Me.tbrAddRemove.Left = Me.Splitter2.Left
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub frmQuestionPoint_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including Cancel and Build Slides, so the chosen state is always
        ' saved.
        UpdateStandardsSettings()
    End Sub

    ''' <summary>
    ''' Sets the localized captions through DISPLAYTEXT and fills the correct-answer and
    ''' chart-colour combos. The chart-colour items are fixed English strings, and the current
    ''' PresentationSettings.ChartColors value chooses which one is shown.
    ''' </summary>
    Private Sub SetFormText()
        Me.lblCorrectAnsInd.Text = DISPLAYTEXT("TBar-CAInd")
        Me.cboCorrectAnsInd.Items.Clear()
        Me.cboCorrectAnsInd.Items.Add(DISPLAYTEXT("None"))
        Me.cboCorrectAnsInd.Items.Add(DISPLAYTEXT("TBar-Checkmark"))
        Me.cboCorrectAnsInd.Items.Add(DISPLAYTEXT("TBar-SmileyFace"))
        Me.cboCorrectAnsInd.Items.Add(DISPLAYTEXT("TBar-Star"))
        Me.cboCorrectAnsInd.Items.Add(DISPLAYTEXT("TBar-Arrow"))
        Me.cboCorrectAnsInd.Text = DISPLAYTEXT("None")

        Me.lblChartColors.Text = DISPLAYTEXT("Colors-ChartColor")
        Me.cboChartColors.Items.Clear()
        Me.cboChartColors.Items.Add("Color Scheme")
        Me.cboChartColors.Items.Add("Correct Incorrect")
        Me.cboChartColors.Items.Add("User Defined")

        Select Case m_oSettings.PresentationSettings.ChartColors
            Case TPPresentationSettings.TPChartColors.ColorScheme
                Me.cboChartColors.Text = "Color Scheme"
            Case TPPresentationSettings.TPChartColors.CorrectIncorrect
                Me.cboChartColors.Text = "Correct Incorrect"
            Case TPPresentationSettings.TPChartColors.UserDefined
                Me.cboChartColors.Text = "User Defined"
        End Select

        Me.Label2.Text = DISPLAYTEXT("Standards-SelStateOnly")
        Me.Label5.Text = DISPLAYTEXT("Standards-SelectType")
        Me.Label3.Text = DISPLAYTEXT("Standards-SelectSubject")
        Me.Label4.Text = DISPLAYTEXT("Standards-SelectGradeLevel")
        Me.Label1.Text = DISPLAYTEXT("Standards-Standards")
        Me.btnBuildSlides.Text = DISPLAYTEXT("Standards-BuildSlides")
        Me.btnCancel.Text = DISPLAYTEXT("btnCancel")
        Me.btnUpdateParserTemplate.Text = DISPLAYTEXT("TBar-UpdateParser")
        Me.ToolBarButton5.ToolTipText = DISPLAYTEXT("Standards-AddSelQues")
        Me.AddQuestionToolStripMenuItem.Text = DISPLAYTEXT("Standards-AddQues")
        Me.AddAllQuestionsInViewToolStripMenuItem.Text = DISPLAYTEXT("Standards-AddAllQues")
        Me.RemoveQuestionToolStripMenuItem.Text = DISPLAYTEXT("Standards-RemQues")
        Me.RemoveAllQuestionsToolStripMenuItem.Text = DISPLAYTEXT("Standards-RemAllQues")
    End Sub


    Private Sub btnUpdateParserTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateParserTemplate.Click
        ' Disables Build Slides while the parser templates are regenerated. DoEvents lets the
        ' button repaint as disabled before the work starts.
        Me.btnBuildSlides.Enabled = False
        System.Windows.Forms.Application.DoEvents()

        Dim oParser As New Parser(True)
        oParser.CreateTemplates(True)
        oParser = Nothing

        Me.btnBuildSlides.Enabled = True
    End Sub

    Private Sub tvwQuesToAdd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwQuesToAdd.MouseDown
        ' Uses a hit test on the pressed point, so a right-click selects the node under the cursor
        ' before the menu opens. A press on empty space gives Nothing and disables Remove
        ' Question.
        oClickedNode = tvwQuesToAdd.HitTest(e.Location).Node

        If oClickedNode Is Nothing Then
            Me.RemoveQuestionToolStripMenuItem.Enabled = False
        Else
            Me.RemoveQuestionToolStripMenuItem.Enabled = True
            Me.tvwQuesToAdd.SelectedNode = oClickedNode
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.csmQues.Visible = True
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub tvwContent_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwContent.MouseDown
        ' Selects whatever node lies under the mouse, or clears the selection when the press hits
        ' empty space. This makes the context menu's Add Question act on the node that was
        ' clicked.
        oClickedNode = tvwContent.HitTest(e.Location).Node
        tvwContent.SelectedNode = oClickedNode

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.cmsContent.Visible = True
        End If
    End Sub

End Class
End Namespace
