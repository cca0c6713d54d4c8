' Edits the conditional branching rules stored on one PowerPoint question slide. The slide chosen
' in cboSlides is loaded from its "Branches" tag into m_acrtCurrent, with one CompoundRuleTemplate
' per row of lvCBRules. The rules are changed through clickable placeholders in m_llallone and in
' the compound editor, checked by ValidateRules and written back by saveData. Each click opens one
' of the modal pickers built in code, which return the chosen text or the string "Nothing".
' m_iLastRule ties the selected row, its m_acrtCurrent entry and the shown description together,
' m_iCurrentRule names the condition being edited, and edits are mirrored into row subitems that
' ValidateLastRule reads.
Imports Microsoft.Office.Interop

Namespace TurningPoint
Public Class frmBranchingRules
    ''' <summary>
    ''' One branching rule: the slide it belongs to, the two destination slides, its conditions in
    ''' oRule (the first iCount of them are used) and the description template that createLabel
    ''' turns into the links of m_llallone. iTemplateID is copied from subitem 8 of the rule's row
    ''' whenever that row becomes selected.
    ''' </summary>
    Public Structure CompoundRuleTemplate
        Public sName As String
        Public iConditionalSlideID As Integer
        Public iDestSlideID1 As Integer
        Public iDestSlideID2 As Integer
        ''' <summary>
        ''' Sized with ReDim when a slide's tag is loaded. saveData and ValidateRules index it from
        ''' 0 to iCount - 1, so iCount must never exceed its length.
        ''' </summary>
        Public oRule() As CompoundRule
        Public iCount As Integer
        Public sTemplate As String
        Public iTemplateID As Integer
        Public iAndOrCount As Integer
    End Structure
    ''' <summary>
    ''' One condition of a rule. sCompOp holds either a digit code "1" to "6", following the order
    ''' of the Branch-GT, -LT, -EQ, -NE, -GE and -LE rows in showComparison, or the operator's
    ''' display text; saveData accepts both forms and compoundCondition shows both.
    ''' </summary>
    Public Structure CompoundRule
        ''' <summary>
        ''' The defaults mark each part as unset: -1 for template ID, value and joiner, and an empty
        ''' string for answer and operator. compoundCondition keeps the placeholder text exactly for
        ''' these unset values.
        ''' </summary>
        Public Sub New(ByVal template As String, Optional ByVal templateid As Integer = -1, Optional ByVal ans As String = "", Optional ByVal val As Integer = -1, Optional ByVal comp As String = "", Optional ByVal log As Integer = -1)
            sTemplate = template
            iTemplateID = templateid
            sAnswer = ans
            iValue = val
            sCompOp = comp
            iLogOp = log
        End Sub
        Public sTemplate As String
        Public iTemplateID As Integer
        Public sAnswer As String
        Public iValue As Integer
        Public sCompOp As String
        ''' <summary>
        ''' Read from the first field of a saved record: 0 starts a rule, while 1 and 2 mark
        ''' conditions that the loader joins to the previous one with the CtlMod-and or the Setup-or
        ''' text.
        ''' </summary>
        Public iLogOp As Integer
    End Structure
    ''' <summary>
    ''' Entry of the fixed Templates table. sName is what a condition's link shows in the rule
    ''' description, and sTemplate is the placeholder text handed to compoundCondition.
    ''' </summary>
    Public Structure RuleTemplate
        Public sName As String
        Public iConditionalSlideID As Integer
        Public iDestSlideID1 As Integer
        Public iDestSlideID2 As Integer
        Public sTemplate As String
        Public iTemplateID As Integer
        Public sAnswer As String
        Public iValue As Integer
        Public sCompOp As String
        Public sLogOp As String
    End Structure
    ''' <summary>
    ''' Clickable description of the selected rule. It is created in Load and placed inside
    ''' rtbRuleDesc, and createLabel rebuilds its text and links from the current rule's template.
    ''' </summary>
    Public m_llallone As LinkLabel
    ''' <summary>
    ''' Three condition templates, indices 0 to 2, filled by setupTemplates; condition template IDs
    ''' index this array directly.
    ''' </summary>
    Dim Templates(2) As RuleTemplate
    ''' <summary>
    ''' Where the compound editor opens. compoundCondition uses it only when both coordinates are
    ''' nonzero, otherwise the editor is centred on its parent.
    ''' </summary>
    Private m_ccLocation As Point
    ''' <summary>
    ''' The cboSlides index whose rules are currently loaded, so that a failed validation can put
    ''' the combo back on it.
    ''' </summary>
    Dim m_iLastSlide As Integer
    ''' <summary>
    ''' Problems found by ValidateLastRule, collected one per line and shown in a single message.
    ''' </summary>
    Dim m_sInvalid As String
    ''' <summary>
    ''' Index of the rule being edited. It is shared by the row in lvCBRules and the entry in
    ''' m_acrtCurrent, and every editor in this class writes through it.
    ''' </summary>
    Dim m_iLastRule As Integer
    Dim m_blnDelete As Boolean = False
    ''' <summary>
    ''' Replaced by a fresh CompoundRule in Load and when the only rule is deleted.
    ''' </summary>
    Dim m_crCurrent As CompoundRule
    ''' <summary>
    ''' Rules of the slide picked in cboSlides, one entry per named row of lvCBRules. It becomes
    ''' Nothing when the last rule is deleted, which saveData and ValidateRules both handle.
    ''' </summary>
    Dim m_acrtCurrent(0) As CompoundRuleTemplate
    ''' <summary>
    ''' Condition index inside the current rule, set from the clicked link in m_llallone; it stays
    ''' -1 until a link has been clicked.
    ''' </summary>
    Dim m_iCurrentRule As Integer = -1
    ''' <summary>
    ''' Set True by the compound editor's OK just before it closes, so that the Closing handler
    ''' keeps a newly added condition.
    ''' </summary>
    Dim m_bClosing As Boolean = False
    ''' <summary>
    ''' True while the condition being edited still showed its placeholder when it was clicked;
    ''' closing the editor without OK then deletes it again.
    ''' </summary>
    Dim m_bNew As Boolean = False

    '*******************************************************************************************************
    '*                                    POPULATE THE SLIDES IN THE COMBO BOX                             *
    '*******************************************************************************************************
    Private Sub populateComboBox()

        Dim objSlide As PowerPoint.Slide

        ' Only slides tagged with a SlideGUID and a SlideType of Q, F or E are listed. Each entry
        ' is "index question", with line breaks and tabs turned into spaces; the leading index is
        ' what every Split(..., " ")(0) in this class reads back.
        For Each objSlide In ControlModule.PPApp.ActivePresentation.Slides
            Select Case objSlide.Tags("SlideGUID")
                Case ""
                    ' do nothing
                Case Else
                    Select Case objSlide.Tags("SlideType")
                        Case "Q", "F", "E"
                            Try
                                ' A slide whose TPQuestion shape cannot be read throws here and is
                                ' simply left out of the list.
                                cboSlides.Items.Add(objSlide.SlideIndex & " " & objSlide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " ").Replace(vbTab, " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                            Catch ex As Exception
                            End Try
                    End Select
            End Select
        Next
        objSlide = Nothing
    End Sub
    '*******************************************************************************************************
    '*                                      CREATE THE CHOOSE A SLIDE FORM                                 *
    '*******************************************************************************************************
    Public m_frmSlides As Form
    Public m_lvAllSlides As ListView
    Public m_lAllSlides As Label
    Public m_bSlideOK As Button
    Public m_bSlideCancel As Button
    ''' <summary>
    ''' Modal picker for a destination slide. Returns the picked row's text ("index text"), or the
    ''' string "Nothing" when no row is selected or Cancel blanked the selection. Callers test both
    ''' for that string and for an empty result.
    ''' </summary>
    Public Function showSlides() As String
        m_frmSlides = New Form

        m_frmSlides.Width = 400
        m_frmSlides.Height = 300
        m_frmSlides.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmSlides.Text = ControlModule.DISPLAYTEXT("Branch-SlideSelection")

        m_frmSlides.StartPosition = FormStartPosition.CenterParent

        m_frmSlides.MinimizeBox = False
        m_frmSlides.MaximizeBox = False
        m_frmSlides.ShowInTaskbar = False

        m_lAllSlides = New Label()
        m_lAllSlides.Text = ControlModule.DISPLAYTEXT("Branch-SourceSlide")
        m_lAllSlides.SetBounds(30, 10, 200, 20)

        m_lvAllSlides = New ListView()
        m_lvAllSlides.SetBounds(30, 30, 335, 190)
        m_lvAllSlides.Columns.Add(ControlModule.DISPLAYTEXT("Settings-HSlides"), m_lvAllSlides.Width - 20, HorizontalAlignment.Left)
        m_lvAllSlides.View = View.Details
        m_lvAllSlides.HeaderStyle = ColumnHeaderStyle.None
        m_lvAllSlides.Columns(0).Width = m_lvAllSlides.Width
        m_lvAllSlides.Visible = True
        ' Double-clicking a row presses OK, which closes the dialog with that row still selected,
        ' so the row is returned.
        AddHandler m_lvAllSlides.MouseDoubleClick, AddressOf m_lvAllSlides_MouseUp
        ' Filled only after the source slide has been chosen, because populateListView leaves out
        ' the slide that is picked in cboSlides.
        populateListView(m_lvAllSlides)

        m_bSlideOK = New Button()
        m_bSlideCancel = New Button()
        m_bSlideOK.Text = ControlModule.DISPLAYTEXT("OK")
        m_bSlideCancel.Text = ControlModule.DISPLAYTEXT("Cancel")
        m_bSlideOK.SetBounds(205, 235, 80, 24)
        m_bSlideCancel.SetBounds(290, 235, 80, 24)
        m_frmSlides.AcceptButton = m_bSlideOK
        m_frmSlides.CancelButton = m_bSlideCancel
        AddHandler m_bSlideOK.Click, AddressOf m_bSlideOK_Click
        AddHandler m_bSlideCancel.Click, AddressOf m_bSlideCancel_Click
        m_frmSlides.Controls.Add(m_lAllSlides)
        m_frmSlides.Controls.Add(m_lvAllSlides)
        m_frmSlides.Controls.Add(m_bSlideOK)
        m_frmSlides.Controls.Add(m_bSlideCancel)
        Language.RTLAlignForm(m_frmSlides)
        ' Blocks until the dialog is closed; the choice is read afterwards from the list view's
        ' selection.
        m_frmSlides.ShowDialog()
        m_frmSlides.Dispose()

        ' Cancel sets the selected row's text to Nothing, which falls through to the last branch
        ' and also yields "Nothing".
        If m_lvAllSlides.SelectedItems.Count = 0 Then
            Return "Nothing"
        ElseIf m_lvAllSlides.SelectedItems(0).Text <> Nothing Then
            Return (m_lvAllSlides.SelectedItems(0).Text)
        Else
            Return "Nothing"
        End If
    End Function

    '*******************************************************************************************************
    '*                                    POPULATE LISTVIEW                                                *
    '*******************************************************************************************************
    Private Sub populateListView(ByRef box As ListView)
        Dim objSlide As PowerPoint.Slide

        ' Slides without a SlideGUID are offered as "index" plus the Branch-Slide text. Tagged
        ' question slides (Q, F, E) are offered with their question text, except the source slide
        ' itself, so a rule cannot branch back to the slide it belongs to.
        For Each objSlide In ControlModule.PPApp.ActivePresentation.Slides
            Select Case objSlide.Tags("SlideGUID")
                Case ""
                    box.Items.Add(objSlide.SlideIndex & " " & ControlModule.DISPLAYTEXT("Branch-Slide"))
                Case Else
                    Select Case objSlide.Tags("SlideType")
                        Case "Q", "F", "E"
                            Try
                                ' The source slide number is the leading token of the combo entry.
                                ' Any exception here, including when no slide is picked, skips
                                ' that slide silently.
                                If objSlide.SlideIndex <> CInt(Split(cboSlides.SelectedItem.ToString, " ")(0)) Then
                                    box.Items.Add(objSlide.SlideIndex & " " & objSlide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " ").Replace(vbTab, " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                                End If
                            Catch ex As Exception

                            End Try
                    End Select
            End Select
        Next
        objSlide = Nothing
    End Sub

    '*******************************************************************************************************
    '*                                        OK,DOUBLE CLICK,AND CANCEL HANDLERS FOR CHOOSE A SLIDE FORM  *
    '*******************************************************************************************************
    Private Sub m_bSlideOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Closing leaves the selection intact, so showSlides can still read it after ShowDialog
        ' returns.
        m_frmSlides.Close()
    End Sub
    ''' <summary>
    ''' Wired to MouseDoubleClick. GetItemAt returns Nothing when the double-click lands outside a
    ''' row, and then no choice is made.
    ''' </summary>
    Private Sub m_lvAllSlides_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim listItem As ListViewItem
        listItem = m_lvAllSlides.GetItemAt(e.X, e.Y)
        If listItem Is Nothing Then Exit Sub

        If listItem.Text <> " " Or listItem.Text <> "" Then
            If m_lvAllSlides.SelectedItems.Count > 0 Then
                m_bSlideOK.PerformClick()
            End If
        End If
    End Sub
    Private Sub m_bSlideCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Blanking the selected row's text makes showSlides return "Nothing".
        If m_lvAllSlides.SelectedItems.Count > 0 Then m_lvAllSlides.SelectedItems(0).Text = Nothing
    End Sub

    '*******************************************************************************************************
    '*                                      CREATE THE ANSWER SELECTION FORM                               *
    '*******************************************************************************************************
    Public m_frmAnswers As Form
    Public m_lvAnswers As ListView
    Public m_lAnswers As Label
    Public m_bAnsOK As Button
    Public m_bAnsCancel As Button
    ''' <summary>
    ''' Modal picker for the answer a condition tests. The first row is the Branch-TotCor entry and
    ''' the others are "n answer" rows; m_llCompound_ClickAny stores the total entry as "0" and any
    ''' other pick as its leading n.
    ''' </summary>
    Public Function showAnswers() As String
        m_frmAnswers = New Form

        m_frmAnswers.Width = 200
        m_frmAnswers.Height = 270
        m_frmAnswers.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmAnswers.StartPosition = FormStartPosition.CenterParent
        m_frmAnswers.Text = ControlModule.DISPLAYTEXT("Branch-AnsSel")

        m_frmAnswers.MinimizeBox = False
        m_frmAnswers.MaximizeBox = False
        m_frmAnswers.ShowInTaskbar = False

        m_lAnswers = New Label()
        m_lAnswers.Text = ControlModule.DISPLAYTEXT("Settings-Answers")
        m_lAnswers.SetBounds(20, 10, 80, 20)

        m_lvAnswers = New ListView()
        ' The column width is taken from the list view's default size, since SetBounds only runs
        ' after the list has been filled.
        m_lvAnswers.Columns.Add(ControlModule.DISPLAYTEXT("AnsVal"), m_lvAnswers.Width - 20, HorizontalAlignment.Left)
        m_lvAnswers.View = View.Details
        m_lvAnswers.HeaderStyle = ColumnHeaderStyle.None
        m_lvAnswers.Columns(0).Width = m_lvAnswers.Width
        ' Same double-click shortcut as the slide picker: it presses OK for the row under the
        ' pointer.
        AddHandler m_lvAnswers.MouseDoubleClick, AddressOf m_lvAnswers_MouseClick

        populateAnswers()
        m_lvAnswers.SetBounds(15, 30, 165, 165)

        m_bAnsOK = New Button()
        m_bAnsCancel = New Button()
        m_bAnsOK.Text = ControlModule.DISPLAYTEXT("OK")
        m_bAnsCancel.Text = ControlModule.DISPLAYTEXT("Cancel")
        m_bAnsOK.SetBounds(15, 205, 80, 24)
        m_bAnsCancel.SetBounds(100, 205, 80, 24)
        AddHandler m_bAnsOK.Click, AddressOf m_bAnsOK_Click
        AddHandler m_bAnsCancel.Click, AddressOf m_bAnsCancel_Click
        m_frmAnswers.AcceptButton = m_bAnsOK
        m_frmAnswers.CancelButton = m_bAnsCancel
        m_frmAnswers.Controls.Add(m_lAnswers)
        m_frmAnswers.Controls.Add(m_lvAnswers)
        m_frmAnswers.Controls.Add(m_bAnsOK)
        m_frmAnswers.Controls.Add(m_bAnsCancel)
        Language.RTLAlignForm(m_frmAnswers)
        m_frmAnswers.ShowDialog()
        m_frmAnswers.Dispose()

        ' Same result convention as showSlides: the selected row's text, or "Nothing".
        If m_lvAnswers.SelectedItems.Count = 0 Then
            Return "Nothing"
        ElseIf m_lvAnswers.SelectedItems(0).Text <> Nothing Then
            Return (m_lvAnswers.SelectedItems(0).Text)
        Else
            Return "Nothing"
        End If
    End Function

    '*******************************************************************************************************
    '*                                    POPULATE THE ANSWER LIST VIEW                                    *
    '*******************************************************************************************************
    Private Sub populateAnswers()
        Dim iLoop As Integer
        Dim textRange As PowerPoint.TextRange
        Dim objSlide As PowerPoint.Slide
        Dim slideNum As Integer

        ' The answers always come from the source slide, the one picked in cboSlides.
        slideNum = CInt(Split(CStr(cboSlides.SelectedItem), " ")(0))


        ' The total-correct entry is always first, so F and E slides, which add no numbered
        ' answers below, still offer one choice.
        m_lvAnswers.Items.Add(ControlModule.DISPLAYTEXT("Branch-TotCor"))

        For Each objSlide In ControlModule.PPApp.ActivePresentation.Slides
            ' Only the first tagged slide with that index is used, and only a Q slide lists
            ' numbered answers before returning.
            If objSlide.SlideIndex = slideNum And objSlide.Tags("SlideGUID") <> "" Then
                Select Case objSlide.Tags("SlideType")
                    Case "Q"
                        iLoop = 1
                        'set the label for the listview to be the desired answers with their associated number
                        For Each textRange In objSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1)
                            ' Numbers start at 1, matching the numbers getAnswer and saveData use;
                            ' for example the third paragraph becomes "3 " plus its text.
                            m_lvAnswers.Items.Add(iLoop.ToString & " " & textRange.Text.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbVerticalTab, " "))
                            iLoop = iLoop + 1
                        Next textRange
                        Return
                End Select
            End If
        Next objSlide
    End Sub

    '*******************************************************************************************************
    '*                                               CLICK HANDLERS FOR ANSWER SELECTION FORM              *
    '*******************************************************************************************************
    Private Sub m_bAnsOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmAnswers.Close()
    End Sub
    Private Sub m_lvAnswers_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim listItem As ListViewItem
        listItem = m_lvAnswers.GetItemAt(e.X, e.Y)
        If listItem Is Nothing Then Exit Sub

        If listItem.Text <> " " Or listItem.Text <> "" Then
            If m_lvAnswers.SelectedItems.Count > 0 Then
                m_bAnsOK.PerformClick()
            End If
        End If
    End Sub
    Private Sub m_bAnsCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Makes showAnswers return "Nothing".
        If m_lvAnswers.SelectedItems.Count > 0 Then m_lvAnswers.SelectedItems(0).Text = Nothing
    End Sub

    '*******************************************************************************************************
    '*                                       CREATE THE COMPARISON FORM                                    *
    '*******************************************************************************************************
    Public m_frmComparison As Form
    Public m_lvOperators As ListView
    Public m_lOperators As Label
    Public m_bCompOK As Button
    Public m_bCompCancel As Button
    ''' <summary>
    ''' Modal picker for the comparison operator. The six rows are added in the order that
    ''' m_llCompound_ClickAny maps to the codes 1 to 6, so the order here and the order there must
    ''' stay the same.
    ''' </summary>
    Public Function showComparison() As String
        m_frmComparison = New Form

        m_frmComparison.Width = 195
        m_frmComparison.Height = 220
        m_frmComparison.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmComparison.Text = ControlModule.DISPLAYTEXT("Branch-lblCompOp")

        m_frmComparison.StartPosition = FormStartPosition.CenterParent
        m_frmComparison.ShowInTaskbar = False

        m_frmComparison.MinimizeBox = False
        m_frmComparison.MaximizeBox = False


        m_lvOperators = New ListView()
        m_lvOperators.View = View.List
        m_lvOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-GT"))
        m_lvOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-LT"))
        m_lvOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-EQ"))
        m_lvOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-NE"))
        m_lvOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-GE"))
        m_lvOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-LE"))
        m_lvOperators.SetBounds(30, 30, 130, 105)

        ' Double-clicking a row accepts it through the OK button.
        AddHandler m_lvOperators.MouseDoubleClick, AddressOf m_lvOperators_DoubleClick

        m_lOperators = New Label()
        m_lOperators.Text = ControlModule.DISPLAYTEXT("Branch-ChooseOp")
        m_lOperators.SetBounds(30, 10, 200, 20)

        m_bCompOK = New Button()
        m_bCompCancel = New Button()
        m_bCompOK.Text = ControlModule.DISPLAYTEXT("OK")
        m_bCompCancel.Text = ControlModule.DISPLAYTEXT("Cancel")
        m_bCompOK.SetBounds(13, 150, 80, 24)
        m_bCompCancel.SetBounds(98, 150, 80, 24)
        AddHandler m_bCompOK.Click, AddressOf m_bCompOK_Click
        AddHandler m_bCompCancel.Click, AddressOf m_bCompCancel_Click
        m_frmComparison.Controls.Add(m_bCompOK)
        m_frmComparison.Controls.Add(m_bCompCancel)
        m_frmComparison.AcceptButton = m_bCompOK
        m_frmComparison.CancelButton = m_bCompCancel
        m_frmComparison.Controls.Add(m_lOperators)
        m_frmComparison.Controls.Add(m_lvOperators)

        Language.RTLAlignForm(m_frmComparison)
        m_frmComparison.ShowDialog()
        m_frmComparison.Dispose()

        ' Returns the operator's display text, not its code; the caller converts it.
        If m_lvOperators.SelectedItems.Count = 0 Then
            Return "Nothing"
        ElseIf m_lvOperators.SelectedItems(0).Text <> Nothing Then
            Return (m_lvOperators.SelectedItems(0).Text)
        Else
            Return "Nothing"
        End If

    End Function

    '*******************************************************************************************************
    '*                                   COMPARISON FORM CLICK HANDLERS                                    *
    '*******************************************************************************************************
    Private Sub m_bCompOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmComparison.Close()
    End Sub
    Private Sub m_lvOperators_DoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim listItem As ListViewItem
        listItem = m_lvOperators.GetItemAt(e.X, e.Y)
        If listItem Is Nothing Then Exit Sub

        If listItem.Text <> " " Or listItem.Text <> "" Then
            If m_lvOperators.SelectedItems.Count > 0 Then
                m_bCompOK.PerformClick()
            End If
        End If
    End Sub
    Private Sub m_bCompCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_lvOperators.SelectedItems.Count > 0 Then m_lvOperators.SelectedItems(0).Text = Nothing
    End Sub

    '*******************************************************************************************************
    '*                                   CREATE LOGICAL FORM                                               *
    '*******************************************************************************************************
    Public m_frmLogical As Form
    Public m_lbLogicOperators As ListBox
    Public m_lLogOperators As Label
    Public m_bLogOK As Button
    Public m_bLogCancel As Button
    ''' <summary>
    ''' Modal picker offering the Branch-None, Branch-AND and Branch-OR entries. Returns the picked
    ''' text, or "Nothing" when nothing is selected.
    ''' </summary>
    Public Function showLogical() As String
        m_frmLogical = New Form
        m_frmLogical.Width = 160
        m_frmLogical.Height = 150
        m_frmLogical.Text = ControlModule.DISPLAYTEXT("Branch-LogOp")
        m_frmLogical.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmLogical.StartPosition = FormStartPosition.CenterParent
        m_frmLogical.MinimizeBox = False
        m_frmLogical.MaximizeBox = False
        m_frmLogical.ShowInTaskbar = False

        m_lLogOperators = New Label()
        m_lLogOperators.Text = ControlModule.DISPLAYTEXT("Branch-ChooseLogOp")
        m_lLogOperators.SetBounds(10, 10, 140, 20)

        m_lbLogicOperators = New ListBox()
        m_lbLogicOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-None"))
        m_lbLogicOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-AND"))
        m_lbLogicOperators.Items.Add(ControlModule.DISPLAYTEXT("Branch-OR"))
        m_lbLogicOperators.SetBounds(55, 35, 45, 50)

        AddHandler m_lbLogicOperators.DoubleClick, AddressOf m_lbLogicOperators_DoubleClick

        m_bLogOK = New Button()
        m_bLogCancel = New Button()
        m_bLogOK.Text = ControlModule.DISPLAYTEXT("OK")
        m_bLogCancel.Text = ControlModule.DISPLAYTEXT("Cancel")
        m_bLogOK.SetBounds(25, 90, 80, 24)
        m_bLogCancel.SetBounds(85, 90, 80, 24)
        AddHandler m_bLogOK.Click, AddressOf m_bLogOK_Click
        AddHandler m_bLogCancel.Click, AddressOf m_bLogCancel_Click

        m_frmLogical.AcceptButton = m_bLogOK
        m_frmLogical.CancelButton = m_bLogCancel
        m_frmLogical.Controls.Add(m_lLogOperators)
        m_frmLogical.Controls.Add(m_lbLogicOperators)
        m_frmLogical.Controls.Add(m_bLogOK)
        m_frmLogical.Controls.Add(m_bLogCancel)
        Language.RTLAlignForm(m_frmLogical)
        m_frmLogical.ShowDialog()
        m_frmLogical.Dispose()

        ' Cancel clears the selection, so it also yields "Nothing".
        If m_lbLogicOperators.SelectedItem = Nothing Then
            Return "Nothing"
        Else
            Return (m_lbLogicOperators.SelectedItem.ToString)
        End If

    End Function

    '*******************************************************************************************************
    '*                                      CLICK HANDLERS FOR LOGICAL FORM                                *
    '*******************************************************************************************************
    Private Sub m_bLogOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmLogical.Close()
    End Sub
    ''' <summary>
    ''' Double-clicking anywhere in the list presses OK; with nothing selected showLogical then
    ''' returns "Nothing".
    ''' </summary>
    Private Sub m_lbLogicOperators_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_bLogOK.PerformClick()
    End Sub
    Private Sub m_bLogCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_lbLogicOperators.SelectedItem = Nothing
    End Sub

    '*****************************************************************************************
    '*                                 ADD OPERATOR CLICK HANDLERS                           *
    '*****************************************************************************************
    Public m_lbAdd As ListBox
    Public m_lAdd As Label
    Public m_frmAdd As Form
    Public m_bAddOK As Button
    Public m_bAddCancel As Button
    ''' <summary>
    ''' Turns the last row of lvCBRules into a real rule: delete and rename are enabled, and subitem
    ''' 1 gets the source slide number from cboSlides.
    ''' </summary>
    Private Sub m_bAddOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If bDeleteRule.Enabled = False Then
            bDeleteRule.Enabled = True
            bRenameRule.Enabled = True
        End If
        ' The new rule is taken to be the last row, and its subitem 1 holds the source slide
        ' index.
        lvCBRules.Items(lvCBRules.Items.Count - 1).SubItems.Item(1).Text = Split(cboSlides.SelectedItem.ToString, " ")(0)
        m_frmAdd.Close()
    End Sub
    Private Sub m_lbAdd_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_bAddOK.PerformClick()
    End Sub
    Private Sub m_bAddCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_lbAdd.SelectedItem = Nothing
    End Sub

    '*******************************************************************************************************
    '*                                      SHOW VALUE FORM                                                *
    '*******************************************************************************************************
    Public m_frmValue As Form
    Public m_tbValue As TextBox
    Public m_lValue As Label
    Public m_bValueOK As Button
    Public m_bValueCancel As Button
    ''' <summary>
    ''' Modal prompt for a condition's number. which = 1 asks for a response count of up to six
    ''' characters, and which = 2 for a percentage of up to three characters in the range 1 to 100.
    ''' Returns the number, or 0 on Cancel, which m_llCompound_ClickAny treats as no change.
    ''' </summary>
    Private Function showValue(ByVal which As Integer) As Integer
        m_frmValue = New Form

        m_frmValue.Width = 240
        m_frmValue.Height = 160
        m_frmValue.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmValue.StartPosition = FormStartPosition.CenterParent
        m_frmValue.MinimizeBox = False
        m_frmValue.MaximizeBox = False
        m_frmValue.ShowInTaskbar = False

        m_lValue = New Label()
        m_lValue.SetBounds(20, 20, 200, 30)

        m_tbValue = New TextBox()
        If which = 1 Then
            m_tbValue.MaxLength = 6 ' Responses
        ElseIf which = 2 Then
            m_tbValue.MaxLength = 3 ' Percentage
        End If
        m_tbValue.SetBounds(20, 55, 200, 20)

        ' Prefills the box with the current condition's value when it is positive, selected so
        ' typing replaces it; the unset value -1 and 0 leave the box empty. m_iLastRule and
        ' m_iCurrentRule must point at an existing condition.
        If m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iValue > 0 Then
            m_tbValue.Text = m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iValue.ToString
            m_tbValue.Select(0, m_tbValue.Text.Length)
        End If

        m_bValueOK = New Button()
        m_bValueOK.Text = ControlModule.DISPLAYTEXT("OK")
        m_bValueOK.SetBounds(55, 85, 80, 24)
        AddHandler m_bValueOK.Click, AddressOf m_bValueOK_Click

        m_bValueCancel = New Button()
        m_bValueCancel.Text = ControlModule.DISPLAYTEXT("btnCancel")
        m_bValueCancel.SetBounds(140, 85, 80, 24)

        m_frmValue.Controls.Add(m_lValue)
        m_frmValue.Controls.Add(m_tbValue)
        m_frmValue.Controls.Add(m_bValueOK)
        m_frmValue.Controls.Add(m_bValueCancel)
        m_frmValue.AcceptButton = m_bValueOK
        ' These DialogResult values end ShowDialog with OK or Cancel, which is checked below; the
        ' cancel button has no click handler of its own.
        m_frmValue.AcceptButton.DialogResult = System.Windows.Forms.DialogResult.OK
        m_frmValue.CancelButton = m_bValueCancel
        m_frmValue.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If which = 1 Then
            m_frmValue.Text = ControlModule.DISPLAYTEXT("Branch-Responses")
            m_lValue.Text = ControlModule.DISPLAYTEXT("Branch-MsgEntResps")
        ElseIf which = 2 Then
            m_frmValue.Text = ControlModule.DISPLAYTEXT("Branch-Percentages")
            m_lValue.Text = ControlModule.DISPLAYTEXT("Branch-MsgEntPercent")
        End If
        Language.RTLAlignForm(m_frmValue)

        ' The Cancel button and the title-bar close button both end the dialog with Cancel.
        If m_frmValue.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            m_tbValue.Text = Nothing
            Return 0
        End If
        ' On bad input the message is shown and the dialog is opened again by a recursive call.
        ' That call replaces m_tbValue with its own box, so the code below reads the last entry
        ' made. For example, a percentage of 150 fails, the user then types 40, and this call
        ' returns 40 too; a Cancel in the repeated dialog leaves an empty box and this call
        ' returns 0.
        If m_tbValue.Text = Nothing Then
            If which = 2 Then
                ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-MsgContain2"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-MsgContain1"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
            showValue(which)
        ElseIf IsNumeric(m_tbValue.Text) Then
            If which = 2 Then
                If CInt(m_tbValue.Text) < 1 Or CInt(m_tbValue.Text) > 100 Then
                    ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-MsgContain2"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    showValue(which)
                End If
            ElseIf which = 1 Then
                If CInt(m_tbValue.Text) < 1 Then
                    ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-MsgContain1"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    showValue(which)
                End If
            End If
        Else
            If which = 2 Then
                ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-MsgContain2"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                showValue(which)
            ElseIf which = 1 Then
                ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-MsgContain1"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                showValue(which)
            End If
        End If

        ' The box is empty here only after a repeated dialog was cancelled, and that case becomes
        ' 0.
        If m_tbValue.Text = "" Then
            m_tbValue.Text = 0
        End If

        Return (CInt(m_tbValue.Text))
    End Function
    Private Sub m_bValueOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmValue.Close()
    End Sub

    '*****************************************************************************************
    '*                                 RENAME RULE                                           *
    '*****************************************************************************************
    Public m_frmRename As Form
    Public m_tbName As TextBox
    Public m_lName As Label
    Public m_bNameOK As Button
    Public m_bNameCancel As Button
    ''' <summary>
    ''' Modal rename of the selected rule. A new, non-blank name updates both the row text and the
    ''' entry's sName in m_acrtCurrent, which saveData writes as the rule's last field.
    ''' </summary>
    Private Sub showRename()
        m_frmRename = New Form
        m_frmRename.Width = 300
        m_frmRename.Height = 120
        m_frmRename.MinimizeBox = False
        m_frmRename.MaximizeBox = False
        m_frmRename.StartPosition = FormStartPosition.CenterParent
        m_frmRename.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmRename.Text = ControlModule.DISPLAYTEXT("Branch-RenameRule")
        m_frmRename.ShowInTaskbar = False

        m_lName = New Label()
        m_lName.Text = ControlModule.DISPLAYTEXT("Branch-NewName")
        m_lName.SetBounds(0, 5, 300, 20)

        m_tbName = New TextBox()
        ' Starts from the current row text, so pressing OK without typing leaves everything as it
        ' is.
        m_tbName.Text = Me.lvCBRules.Items(m_iLastRule).Text
        m_tbName.SetBounds(30, 30, 235, 20)
        m_tbName.Select()

        m_bNameOK = New Button()
        m_bNameCancel = New Button()
        m_bNameOK.Text = ControlModule.DISPLAYTEXT("OK")
        m_bNameCancel.Text = ControlModule.DISPLAYTEXT("Cancel")
        m_bNameOK.SetBounds(105, 60, 80, 24)
        m_bNameCancel.SetBounds(190, 60, 80, 24)
        m_frmRename.AcceptButton = m_bNameOK
        m_frmRename.CancelButton = m_bNameCancel
        AddHandler m_bNameOK.Click, AddressOf m_bNameOK_Click
        AddHandler m_bNameCancel.Click, AddressOf m_bNameCancel_Click

        m_frmRename.ControlBox = False
        m_frmRename.Controls.Add(m_lName)
        m_frmRename.Controls.Add(m_tbName)
        m_frmRename.Controls.Add(m_bNameOK)
        m_frmRename.Controls.Add(m_bNameCancel)
        Language.RTLAlignForm(m_frmRename)
        m_frmRename.ShowDialog()

        ' A blank or all-space name, including the empty box that Cancel leaves behind, shows the
        ' message and renames nothing.
        If LTrim(m_tbName.Text) = "" Then
            ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-RenameBlank"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return
        ElseIf m_tbName.Text <> Me.lvCBRules.Items(m_iLastRule).Text And m_tbName.Text <> "" Then
            Me.lvCBRules.Items(m_iLastRule).Text = m_tbName.Text
            m_acrtCurrent(m_iLastRule).sName = m_tbName.Text
        End If
    End Sub
    Private Sub m_bNameOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmRename.Close()
    End Sub
    Private Sub m_bNameCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_tbName.Text = ""
    End Sub

    '*******************************************************************************************************
    '*                                      COMPOUND CONDITION FORM                                        *
    '*******************************************************************************************************
    Public m_frmCompound As Form
    Public m_lCompound As Label
    Public m_llCompound As LinkLabel
    Public m_rtbCompound As RichTextBox
    Public m_bCompoundOK As Button
    Public m_bCompoundCancel As Button
    Public m_bCompoundDelete As Button
    Public m_bCompoundChange As Button
    Public m_iCondition As Integer
    ''' <summary>
    ''' Compound condition editor for condition item of the current rule. str is a template such as
    ''' Templates(n).sTemplate, where each "^ opens a placeholder that runs to the next double
    ''' quote. The placeholders become links in m_llCompound, showing the condition's stored
    ''' operator, value and answer wherever they are already set. Returns True once the modal form
    ''' has closed.
    ''' </summary>
    Private Function compoundCondition(ByVal str As String, ByVal item As Integer) As Boolean
        m_iCondition = item

        m_frmCompound = New Form
        m_frmCompound.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmCompound.StartPosition = FormStartPosition.CenterParent
        m_frmCompound.Width = 600
        m_frmCompound.Height = 210
        m_frmCompound.MinimizeBox = False
        m_frmCompound.MaximizeBox = False
        m_frmCompound.Text = ControlModule.DISPLAYTEXT("Branch-CompoundCond")
        m_frmCompound.ShowInTaskbar = False

        ' A Point field starts at (0, 0), and comparing a coordinate with Nothing compares it with
        ' 0, so the saved location is used only after both coordinates have been set to nonzero
        ' values.
        If Not Me.m_ccLocation.X = Nothing And Not Me.m_ccLocation.Y = Nothing Then
            'put the form where the last click was
            m_frmCompound.StartPosition = FormStartPosition.Manual
            m_frmCompound.Location = Me.m_ccLocation
        End If
        ' Cleared so that closing by any path other than OK counts as a cancel in
        ' m_frmCompoundClose_Click.
        m_bClosing = False

        ' Closing fires for OK, Cancel and the title-bar close alike, so the handler decides in
        ' one place whether a new condition is discarded.
        AddHandler m_frmCompound.Closing, AddressOf m_frmCompoundClose_Click

        m_lCompound = New Label
        m_lCompound.Text = ControlModule.DISPLAYTEXT("Branch-CompleteCompCond")
        m_lCompound.SetBounds(20, 10, 560, 20)
        m_frmCompound.Controls.Add(m_lCompound)

        m_rtbCompound = New RichTextBox
        m_rtbCompound.SetBounds(20, 40, 555, 80)
        m_llCompound = New LinkLabel
        m_llCompound.SetBounds(0, 0, 555, 80)

        Dim strLength As Integer
        Dim iLoop As Integer
        Dim start As Integer = 0
        Dim newLoc As Integer
        newLoc = 0
        strLength = 0
        m_llCompound.Text = ""

        ' Splitting on "^ removes both characters. The loop puts the quote back in front of each
        ' piece, so a piece's placeholder starts at the text length before the append plus 1,
        ' which is what newLoc holds.
        Dim array() As String = Split(str, """^")
        ' Templates 0 and 1 start with a marker, so array(0) is empty and the first placeholder
        ' sits right after the opening quote, at position 1.
        If CStr(str(0)) = """" Then
            newLoc = newLoc + 1
        Else
            m_llCompound.Text = m_llCompound.Text & array(0)
            strLength = m_llCompound.Text.IndexOf(vbCrLf)
            newLoc = m_llCompound.Text.Length + 1
        End If

        ' Worked example for template 0 with a 10-character operator placeholder: piece 1 is that
        ' placeholder plus a closing quote and a space. After appending, the label text is 13
        ' characters long, the operator link covers positions 1 to 10, and newLoc becomes 14,
        ' where the value placeholder starts after its quote.
        For iLoop = 1 To array.Length - 1
            m_llCompound.Text = m_llCompound.Text & """" & array(iLoop)
            ' start stays 0, so each of these tests asks whether the piece begins with that
            ' placeholder text.
            If start = array(iLoop).IndexOf(ControlModule.DISPLAYTEXT("Branch-lblCompOp")) Then
                ' An unset operator keeps its placeholder. A numeric code 1 to 6 shows the
                ' matching operator text, any other number keeps the placeholder, and non-numeric
                ' text is shown as stored.
                If m_acrtCurrent(m_iLastRule).oRule(item).sCompOp = "" Then
                    m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-lblCompOp").ToString.Length)
                    m_llCompound.Links(m_llCompound.Links.Count - 1).Tag = "Comparison"
                Else
                    If IsNumeric(m_acrtCurrent(m_iLastRule).oRule(item).sCompOp) = True Then
                        Select Case m_acrtCurrent(m_iLastRule).oRule(item).sCompOp
                            Case 1
                                m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-GT").ToString.Length)
                                m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-lblCompOp"), ControlModule.DISPLAYTEXT("Branch-GT"))
                            Case 2
                                m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-LT").ToString.Length)
                                m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-lblCompOp"), ControlModule.DISPLAYTEXT("Branch-LT"))
                            Case 3
                                m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-EQ").ToString.Length)
                                m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-lblCompOp"), ControlModule.DISPLAYTEXT("Branch-EQ"))
                            Case 4
                                m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-NE").ToString.Length)
                                m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-lblCompOp"), ControlModule.DISPLAYTEXT("Branch-NE"))
                            Case 5
                                m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-GE").ToString.Length)
                                m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-lblCompOp"), ControlModule.DISPLAYTEXT("Branch-GE"))
                            Case 6
                                m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-LE").ToString.Length)
                                m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-lblCompOp"), ControlModule.DISPLAYTEXT("Branch-LE"))
                            Case Else
                                m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-lblCompOp").ToString.Length)
                        End Select
                        m_llCompound.Links(m_llCompound.Links.Count - 1).Tag = "Comparison"
                    Else
                        m_llCompound.Links.Add(start + newLoc, m_acrtCurrent(m_iLastRule).oRule(item).sCompOp.Length)
                        m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-lblCompOp"), m_acrtCurrent(m_iLastRule).oRule(item).sCompOp)
                        m_llCompound.Links(m_llCompound.Links.Count - 1).Tag = "Comparison"
                    End If
                End If
            ElseIf start = array(iLoop).IndexOf(ControlModule.DISPLAYTEXT("Branch-SelectedAns")) Then
                ' An empty or "-1" answer keeps the placeholder. Otherwise the leading number
                ' picks the text: n > 0 shows getAnswer(n), for example "2 " plus the second
                ' answer, and 0 shows the total-correct text.
                If m_acrtCurrent(m_iLastRule).oRule(item).sAnswer = "" Or m_acrtCurrent(m_iLastRule).oRule(item).sAnswer = "-1" Then
                    m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-SelectedAns").ToString.Length)
                    m_llCompound.Links(m_llCompound.Links.Count - 1).Tag = "Answer-Value"
                Else
                    Dim ansNum As Integer
                    Dim ansText As String
                    ' Stored answers are "n" or "n text", and only n is used here.
                    ansNum = CInt(Split(m_acrtCurrent(m_iLastRule).oRule(item).sAnswer, " ")(0))
                    If ansNum > 0 Then
                        ansText = getAnswer(ansNum)
                        m_llCompound.Links.Add(start + newLoc, ansText.Length)
                        m_llCompound.Links(m_llCompound.Links.Count - 1).Tag = "Answer-Value"
                        m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-SelectedAns"), ansText)
                    Else ' it's total correct
                        m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-TotCor").ToString.Length)
                        m_llCompound.Links(m_llCompound.Links.Count - 1).Tag = "Answer-Value"
                        m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-SelectedAns"), ControlModule.DISPLAYTEXT("Branch-TotCor"))
                    End If

                End If
            ElseIf start = array(iLoop).IndexOf(ControlModule.DISPLAYTEXT("Branch-lblValue")) Then
                ' -1 marks an unset value. Otherwise the link length is the number of decimal
                ' digits, for example 2 for 45 and 3 for 250; six digits is the most the response
                ' box accepts, so values of 100000 and above get 6.
                If m_acrtCurrent(m_iLastRule).oRule(item).iValue = -1 Then
                    m_llCompound.Links.Add(start + newLoc, ControlModule.DISPLAYTEXT("Branch-lblValue").ToString.Length)
                    m_llCompound.Links(m_llCompound.Links.Count - 1).Tag = "X-Value"
                Else
                    If m_acrtCurrent(m_iLastRule).oRule(item).iValue < 10 Then
                        m_llCompound.Links.Add(start + newLoc, 1)
                    ElseIf m_acrtCurrent(m_iLastRule).oRule(item).iValue < 100 Then
                        m_llCompound.Links.Add(start + newLoc, 2)
                    ElseIf m_acrtCurrent(m_iLastRule).oRule(item).iValue < 1000 Then
                        m_llCompound.Links.Add(start + newLoc, 3)
                    ElseIf m_acrtCurrent(m_iLastRule).oRule(item).iValue < 10000 Then
                        m_llCompound.Links.Add(start + newLoc, 4)
                    ElseIf m_acrtCurrent(m_iLastRule).oRule(item).iValue < 100000 Then
                        m_llCompound.Links.Add(start + newLoc, 5)
                    Else
                        m_llCompound.Links.Add(start + newLoc, 6)
                    End If
                    m_llCompound.Links(m_llCompound.Links.Count - 1).Tag = "X-Value"
                    m_llCompound.Text = m_llCompound.Text.Replace(ControlModule.DISPLAYTEXT("Branch-lblValue"), CStr(m_acrtCurrent(m_iLastRule).oRule(item).iValue))
                End If
            End If
            ' Positions are recomputed from the text after any replacement above, so the next link
            ' starts correctly even when a stored value is shorter or longer than its placeholder.
            strLength = m_llCompound.Text.IndexOf(vbCrLf)
            newLoc = m_llCompound.Text.Length + 1
        Next

        ' The link label is a child of the rich text box and covers it from its top-left corner.
        AddHandler m_llCompound.LinkClicked, AddressOf m_llCompound_ClickAny
        m_rtbCompound.Controls.Add(m_llCompound)
        m_frmCompound.Controls.Add(m_rtbCompound)
        m_bCompoundOK = New Button
        m_bCompoundOK.Text = ControlModule.DISPLAYTEXT("OK")
        m_bCompoundOK.SetBounds(410, 140, 80, 24)
        AddHandler m_bCompoundOK.Click, AddressOf m_bCompoundOK_Click

        m_bCompoundCancel = New Button
        m_bCompoundCancel.Text = ControlModule.DISPLAYTEXT("Cancel")
        m_bCompoundCancel.SetBounds(495, 140, 80, 24)
        AddHandler m_bCompoundCancel.Click, AddressOf m_bCompoundCancel_Click

        m_bCompoundDelete = New Button
        m_bCompoundDelete.Text = ControlModule.DISPLAYTEXT("Branch-DelRule")
        m_bCompoundDelete.SetBounds(20, 140, 130, 24)
        AddHandler m_bCompoundDelete.Click, AddressOf m_bCompoundDelete_Click

        m_bCompoundChange = New Button
        m_bCompoundChange.Text = ControlModule.DISPLAYTEXT("Branch-ChangeRule")
        m_bCompoundChange.SetBounds(155, 140, 130, 24)
        AddHandler m_bCompoundChange.Click, AddressOf m_bCompoundChange_Click

        m_frmCompound.Controls.Add(m_bCompoundOK)
        m_frmCompound.Controls.Add(m_bCompoundCancel)
        m_frmCompound.Controls.Add(m_bCompoundDelete)
        m_frmCompound.Controls.Add(m_bCompoundChange)
        m_frmCompound.AcceptButton = m_bCompoundOK
        m_frmCompound.CancelButton = m_bCompoundCancel

        Language.RTLAlignForm(m_frmCompound)
        m_frmCompound.BringToFront()
        ' Modal: the caller, for example m_llallone_ClickAny with its createLabel call, continues
        ' only after the editor has closed.
        m_frmCompound.ShowDialog()

        Return True
    End Function
    ''' <summary>
    ''' Cancel leaves m_bClosing False, so the Closing handler raised by Close deletes the condition
    ''' if it was new.
    ''' </summary>
    Private Sub m_bCompoundCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_bClosing = False
        m_frmCompound.Close()
        m_frmCompound.Dispose()
    End Sub
    ''' <summary>
    ''' Runs on every close of the compound editor. Unless OK set m_bClosing, a condition that was
    ''' still a placeholder when opened (m_bNew) is removed by pressing the Delete button and m_bNew
    ''' is cleared; otherwise the flag is reset for the next opening.
    ''' </summary>
    Private Sub m_frmCompoundClose_Click(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If m_bClosing = False And m_bNew = True Then
            m_bCompoundDelete.PerformClick()
            m_bNew = False
        Else
            m_bClosing = False
        End If
    End Sub

    ''' <summary>
    ''' Handles a click on one placeholder in the compound editor. It picks a new value and stores
    ''' it in the current condition. It mirrors the value into the rule's list row (subitem 5 answer,
    ''' 6 value, 7 operator) and then rewrites the link text.
    ''' </summary>
    Private Sub m_llCompound_ClickAny(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim iindex As Integer
        Dim iLoop As Integer
        Dim strResult As String = ""
        iindex = -1
        Dim senderList As LinkLabel = CType(sender, LinkLabel)
        ' The clicked link's index is found by comparing start positions.
        For iLoop = 0 To senderList.Links.Count - 1
            If senderList.Links.Item(iLoop).Start = e.Link.Start Then
                iindex = iLoop
            End If
        Next

        ' The tags were set by compoundCondition and are Comparison, X-Value or Answer-Value.
        If m_llCompound.Links(iindex).Tag = "Comparison" Then
            strResult = showComparison()
            ' An empty result is handled like "Nothing", since VB treats an empty string as equal
            ' to Nothing.
            If strResult = "Nothing" Or strResult = Nothing Then
                Return
            ElseIf strResult = ControlModule.DISPLAYTEXT("Branch-GT") Then
                ' The Integer codes are stored in the String field as "1" to "6", following the
                ' row order of showComparison; any other text stores "0".
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 1
            ElseIf strResult = ControlModule.DISPLAYTEXT("Branch-LT") Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 2
            ElseIf strResult = ControlModule.DISPLAYTEXT("Branch-EQ") Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 3
            ElseIf strResult = ControlModule.DISPLAYTEXT("Branch-NE") Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 4
            ElseIf strResult = ControlModule.DISPLAYTEXT("Branch-GE") Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 5
            ElseIf strResult = ControlModule.DISPLAYTEXT("Branch-LE") Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 6
            Else
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 0
            End If
            Me.lvCBRules.Items(m_iLastRule).SubItems(7).Text = m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp
        ElseIf m_llCompound.Links(iindex).Tag = "X-Value" Then
            ' Template 0 asks for a percentage and template 1 for a count. Any other template
            ' leaves strResult empty, so nothing changes.
            If m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iTemplateID = 0 Then
                strResult = showValue(2)
            ElseIf m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iTemplateID = 1 Then
                strResult = showValue(1)
            End If
            ' showValue returns 0 for Cancel, which arrives here as "0" and changes nothing.
            If strResult = "Nothing" Or strResult = Nothing Or strResult = "0" Then
                Return
            Else
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iValue = CInt(strResult)
                Me.lvCBRules.Items(m_iLastRule).SubItems(6).Text = m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iValue
            End If
        ElseIf m_llCompound.Links(iindex).Tag = "Answer-Value" Then
            strResult = showAnswers()
            If strResult = "Nothing" Or strResult = Nothing Then
                Return
            Else
                ' The total-correct row is stored as "0", and a numbered row such as "3 text" is
                ' stored as "3", which is the form saveData and compoundCondition read.
                If strResult.Equals(ControlModule.DISPLAYTEXT("Branch-TotCor")) Then
                    m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sAnswer = "0"
                Else
                    m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sAnswer = Split(strResult, " ")(0)
                End If
                Me.lvCBRules.Items(m_iLastRule).SubItems(5).Text = m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sAnswer
            End If
        End If
        If strResult = "Nothing" Or strResult = Nothing Then
            Return
        Else
            ' The clicked link's text is replaced by strResult, so each later link shifts by the
            ' length difference; for example, a 10-character placeholder replaced by "45" moves
            ' every later link 8 characters to the left.
            For iLoop = iindex + 1 To m_llCompound.Links.Count - 1
                m_llCompound.Links(iLoop).Start = m_llCompound.Links(iLoop).Start - (e.Link.Length - strResult.Length)
            Next
            m_rtbCompound.Controls.Remove(m_llCompound)
            m_llCompound.Text = m_llCompound.Text.Remove(e.Link.Start, e.Link.Length)
            m_llCompound.Text = m_llCompound.Text.Insert(e.Link.Start, strResult)
            ' The clicked link now covers exactly the inserted text. For answers that is the whole
            ' picked row, such as "3 " plus the answer.
            m_llCompound.Links(iindex).Length = strResult.Length
            m_rtbCompound.Controls.Add(m_llCompound)
        End If
    End Sub

    ''' <summary>
    ''' Refuses to close while any link still shows its placeholder text, listing one prompt per
    ''' unfilled placeholder in a single message. Otherwise it refreshes the rule description, marks
    ''' the close as accepted and closes the editor.
    ''' </summary>
    Private Sub m_bCompoundOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strResult As String = ""
        Dim iLoop As Integer
        For iLoop = 0 To m_llCompound.Links.Count - 1
            If m_llCompound.Links(iLoop).Tag = "Comparison" Then
                ' Substring reads the link's current text; a link whose text still equals its
                ' placeholder has not been filled.
                If m_llCompound.Text.Substring(m_llCompound.Links(iLoop).Start, m_llCompound.Links(iLoop).Length) = ControlModule.DISPLAYTEXT("Branch-lblCompOp") Then
                    strResult &= ControlModule.DISPLAYTEXT("Branch-ChooseCompOp") & vbCrLf
                End If
            ElseIf m_llCompound.Links(iLoop).Tag = "X-Value" Then
                If m_llCompound.Text.Substring(m_llCompound.Links(iLoop).Start, m_llCompound.Links(iLoop).Length) = ControlModule.DISPLAYTEXT("Branch-lblValue") Then
                    strResult &= ControlModule.DISPLAYTEXT("Branch-ChooseVal") & vbCrLf
                End If
            ElseIf m_llCompound.Links(iLoop).Tag = "Answer-Value" Then
                If m_llCompound.Text.Substring(m_llCompound.Links(iLoop).Start, m_llCompound.Links(iLoop).Length) = ControlModule.DISPLAYTEXT("Branch-SelectedAns") Then
                    strResult &= ControlModule.DISPLAYTEXT("Branch-ChooseAns") & vbCrLf
                End If
            End If
        Next
        If strResult <> "" Then
            ControlModule.TPMessageBox(strResult, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return
        End If

        ' Runs before closing so that m_llallone already shows the condition's template name.
        createLabel()
        ' Must be set before Close, so that m_frmCompoundClose_Click keeps a new condition instead
        ' of deleting it.
        m_bClosing = True
        m_frmCompound.Close()
        m_frmCompound.Dispose()
    End Sub

    ''' <summary>
    ''' Every close, including the one after a successful OK, goes through bCancel, which empties
    ''' the in-memory rules; by then OK has already written them with saveData.
    ''' </summary>
    Private Sub frmBranchingRules_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.bCancel.PerformClick()
    End Sub

    ''' <summary>
    ''' Sets the captions, lists the question slides, fills Templates, configures lvCBRules and
    ''' makes sure it has at least one row, since Items(0) is read below. All rule buttons stay off
    ''' until a slide is picked in cboSlides.
    ''' </summary>
    Private Sub frmBranchingRules_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.m_crCurrent = New CompoundRule
        Me.Text = "TurningPoint - " & ControlModule.DISPLAYTEXT("Branch-CondBranch")
        bOK.Text = ControlModule.DISPLAYTEXT("OK")
        bCancel.Text = ControlModule.DISPLAYTEXT("Cancel")
        bAddRule.Text = ControlModule.DISPLAYTEXT("Add")
        bDeleteRule.Text = ControlModule.DISPLAYTEXT("Delete-Delete")
        bAndRule.Text = ControlModule.DISPLAYTEXT("Branch-ANDCond")
        bOrRule.Text = ControlModule.DISPLAYTEXT("Branch-ORCond")
        Label3.Text = ControlModule.DISPLAYTEXT("Branch-SelectSlide")
        bRenameRule.Text = ControlModule.DISPLAYTEXT("Branch-Rename")
        Label1.Text = ControlModule.DISPLAYTEXT("Branch-CondBranchRule")
        Label2.Text = ControlModule.DISPLAYTEXT("Branch-CondBranchRuleDesc")
        tpCBRules.Text = ControlModule.DISPLAYTEXT("Branch-CondBranchRule")

        lvchRuleName.Text = ControlModule.DISPLAYTEXT("Branch-RuleName")

        populateComboBox()
        setupTemplates()
        createListViewColumns()
        emptyRules()

        bDeleteRule.Enabled = False
        bAddRule.Enabled = False
        bRenameRule.Enabled = False
        bAndRule.Enabled = False
        bOrRule.Enabled = False
        Me.m_llallone = New LinkLabel()

        lvCBRules.MultiSelect = False
        ' A single-space row is the empty placeholder and is left unselected.
        If Me.lvCBRules.Items(0).Text = " " Then
            Me.lvCBRules.Items(0).Selected = False
        Else
            Me.lvCBRules.Items(0).Selected = True
        End If
        Me.lvCBRules.Select()

        ' The description label lives inside rtbRuleDesc, and its LinkClicked event drives all
        ' editing of a rule.
        Me.rtbRuleDesc.Controls.Add(m_llallone)
        AddHandler m_llallone.LinkClicked, AddressOf m_llallone_ClickAny
    End Sub

    ''' <summary>
    ''' Handles a click on a link of the rule description. A slide link picks a destination; a
    ''' condition link opens the compound editor, or getRule when the condition has no template yet.
    ''' createLabel creates the links in template order, and the loaded templates put the conditions
    ''' before the destination, so a condition's link index equals its index in oRule; it is kept in
    ''' m_iCurrentRule.
    ''' </summary>
    Private Sub m_llallone_ClickAny(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Me.lvCBRules.Select()
        Me.lvCBRules.Focus()

        Dim iindex As Integer
        Dim iLoop As Integer

        iindex = -1
        Dim senderList As LinkLabel = CType(sender, LinkLabel)
        For iLoop = 0 To senderList.Links.Count - 1
            If senderList.Links.Item(iLoop).Start = e.Link.Start Then
                iindex = iLoop
                m_iCurrentRule = iindex
            End If
        Next

        If iindex < m_llallone.Links.Count Then
            Dim strResult As String = ""
            ' Only a rule with a name, not the empty placeholder entry, reacts to clicks.
            If m_acrtCurrent(m_iLastRule).sName <> Nothing Then
                If m_llallone.Links(iindex).Tag = "Slides" Then
                    strResult = showSlides()
                    If strResult = "Nothing" Or strResult = Nothing Then
                        Return
                    End If
                    ' The picked entry has the form "index text". Only the leading slide index is
                    ' kept, and it is mirrored into subitem 2 of the rule's row.
                    m_acrtCurrent(m_iLastRule).iDestSlideID1 = CInt(Split(strResult, " ")(0))
                    Me.lvCBRules.Items(m_iLastRule).SubItems(2).Text = m_acrtCurrent(m_iLastRule).iDestSlideID1
                ElseIf m_llallone.Links(iindex).Tag = "Next" Then
                    strResult = showSlides()
                    If strResult = "Nothing" Or strResult = Nothing Then
                        Return
                    End If
                    ' The Next link sets the second destination in the same way and mirrors it
                    ' into subitem 3.
                    m_acrtCurrent(m_iLastRule).iDestSlideID2 = CInt(Split(strResult, " ")(0))
                    Me.lvCBRules.Items(m_iLastRule).SubItems(3).Text = m_acrtCurrent(m_iLastRule).iDestSlideID2
                ElseIf m_llallone.Links(iindex).Tag = "Condition" Then
                    ' A condition still showing its placeholder is new: m_bNew lets the compound
                    ' editor delete it again when it closes without OK, and a -1 from getRule ends
                    ' the click.
                    If m_llallone.Text.Substring(m_llallone.Links(iindex).Start, m_llallone.Links(iindex).Length) = ControlModule.DISPLAYTEXT("Branch-lblCond") Then
                        m_bNew = True
                        If getRule(iindex) = -1 Then
                            Return
                        End If
                    Else
                        m_bNew = False
                    End If
                    ' Templates holds IDs 0 to 2, so the stored template ID selects the text the
                    ' editor shows.
                    If m_acrtCurrent(m_iLastRule).oRule(iindex).iTemplateID <> -1 Then
                        compoundCondition(Templates(m_acrtCurrent(m_iLastRule).oRule(iindex).iTemplateID).sTemplate, iindex)
                        createLabel()
                    Else
                        getRule(iindex)
                    End If
                End If
            End If
            ' Only the slide choices put text into strResult. The condition paths leave it empty,
            ' which VB treats as equal to Nothing, so they stop here.
            If strResult = "Nothing" Or strResult = Nothing Then
                Return
            Else
                ' Same shift as in m_llCompound_ClickAny, where later links move by the difference
                ' between the old link length and the picked "index text"; createLabel then
                ' rebuilds the whole description from the stored destination.
                For iLoop = iindex + 1 To m_llallone.Links.Count - 1
                    m_llallone.Links(iLoop).Start = m_llallone.Links(iLoop).Start - (e.Link.Length - strResult.Length)
                Next
                rtbRuleDesc.Controls.Remove(m_llallone)
                m_llallone.Text = m_llallone.Text.Remove(e.Link.Start, e.Link.Length)
                m_llallone.Text = m_llallone.Text.Insert(e.Link.Start, strResult)
                m_llallone.Links(iindex).Length = strResult.Length
                rtbRuleDesc.Controls.Add(m_llallone)
                createLabel()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the three condition templates. In each one a placeholder is written as "^ followed by
    ''' its display text and a closing quote, the form compoundCondition splits on and
    ''' m_bCompoundOK_Click checks. Templates 0 and 1 have operator, value and answer placeholders
    ''' and differ only in the wording between them; template 2 has only an answer placeholder.
    ''' </summary>
    Private Sub setupTemplates()

        Templates(0).sName = ControlModule.DISPLAYTEXT("Branch-PercResp")
        Templates(0).sTemplate = """^" & ControlModule.DISPLAYTEXT("Branch-lblCompOp") & """ ""^" & ControlModule.DISPLAYTEXT("Branch-lblValue") & """ " & ControlModule.DISPLAYTEXT("Branch-PercRespAns") & " ""^" & ControlModule.DISPLAYTEXT("Branch-SelectedAns") & """"
        ' Assigning -1 to a String field stores "-1", the same unset-answer marker that the
        ' compound editor and ValidateLastRule test for.
        Templates(0).sAnswer = -1
        Templates(0).iValue = -1
        Templates(0).sCompOp = -1
        Templates(0).sLogOp = -1

        Templates(1).sName = ControlModule.DISPLAYTEXT("Branch-NumResp")
        Templates(1).sTemplate = """^" & ControlModule.DISPLAYTEXT("Branch-lblCompOp") & """ ""^" & ControlModule.DISPLAYTEXT("Branch-lblValue") & """ " & ControlModule.DISPLAYTEXT("Branch-RespAns") & " ""^" & ControlModule.DISPLAYTEXT("Branch-SelectedAns") & """"
        Templates(1).sAnswer = -1
        Templates(1).iValue = -1
        Templates(1).sCompOp = -1
        Templates(1).sLogOp = -1

        Templates(2).sName = ControlModule.DISPLAYTEXT("Branch-MajRules")
        Templates(2).sTemplate = ControlModule.DISPLAYTEXT("Branch-MajRespAns") & " ""^" & ControlModule.DISPLAYTEXT("Branch-SelectedAns") & """"
        Templates(2).sAnswer = -1
        ' The third template has no operator placeholder, so its operator is fixed at code 3.
        Templates(2).sCompOp = 3
        Templates(2).sLogOp = -1

    End Sub
    ''' <summary>
    ''' Details view with full-row selection, so a click anywhere on a rule selects its row.
    ''' </summary>
    Private Sub createListViewColumns()
        lvCBRules.Enabled = True
        lvCBRules.FullRowSelect = True
        lvCBRules.GridLines = False

        lvCBRules.HeaderStyle = ColumnHeaderStyle.Nonclickable
        lvCBRules.Select()
        lvCBRules.View = View.Details
    End Sub
    ''' <summary>
    ''' A single row with text " " stands for no rules. It is added only to an empty list, so when
    ''' present it is the only row; isEmptyRule, Load, ValidateLastRule, ValidateRules and
    ''' cboSlides_SelectedIndexChanged all test for that text.
    ''' </summary>
    Private Sub emptyRules()
        If lvCBRules.Items.Count = 0 Then
            Dim listItem As New ListViewItem(" ")
            lvCBRules.Items.Add(listItem)
        End If
    End Sub
    ''' <summary>
    ''' True only when a row is selected and row 0 is the placeholder. Checking row 0 relies on
    ''' emptyRules adding the placeholder only to an empty list.
    ''' </summary>
    Private Function isEmptyRule() As Boolean
        If lvCBRules.SelectedItems.Count > 0 Then
            If lvCBRules.Items(0).Text = " " Then Return True
        Else
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds m_llallone from the current rule's sTemplate. It clears all links, appends the
    ''' template pieces split on "^, and turns the destination and each condition placeholder into
    ''' links tagged Slides or Condition, replacing a placeholder with stored content where there is
    ''' some. With no row selected the label is just emptied.
    ''' </summary>
    Private Sub createLabel()
        If lvCBRules.SelectedItems.Count = 0 Then
            Me.m_llallone.Text = ""
        Else
            Me.m_llallone.Height = rtbRuleDesc.Height
            Me.m_llallone.Width = rtbRuleDesc.Width
            Dim iLoop As Integer
            Dim start As Integer
            If Not Me.m_acrtCurrent(Me.m_iLastRule).sName = Nothing Or Me.m_acrtCurrent(Me.m_iLastRule).sName = "" Then
                Dim descRules() As String = Split(m_acrtCurrent(m_iLastRule).sTemplate, """^")
                Dim iLastFinish As Integer
                Dim iLastStart As Integer
                Dim strTemp As String
                Me.m_llallone.Text = ""
                ' Removing item 0 Count times clears every link.
                For iLoop = 0 To Me.m_llallone.Links.Count - 1
                    Me.m_llallone.Links.Remove(Me.m_llallone.Links.Item(0))
                Next
                For iLoop = 0 To descRules.Length - 1
                    ' Piece iLoop starts right after the quote put back in front of it, and since
                    ' start stays 0, iLastStart is also the link start.
                    iLastStart = Me.m_llallone.Text.Length + 1 '1 for the quote
                    If (iLoop = 0) Then
                        Me.m_llallone.Text = Me.m_llallone.Text & descRules(iLoop)
                    Else
                        Me.m_llallone.Text = Me.m_llallone.Text & """" & descRules(iLoop)
                    End If
                    ' Wraps after about 60 characters. With no line break yet LastIndexOf gives
                    ' -1, so a 65-character text gives 66 > 60 and a CRLF is appended after the
                    ' piece.
                    iLastFinish = Me.m_llallone.Text.LastIndexOf(vbCrLf)
                    If (Me.m_llallone.Text.Length - iLastFinish) > 60 Then
                        Me.m_llallone.Text = Me.m_llallone.Text & vbCrLf
                    End If
                    strTemp = Me.m_llallone.Text
                    If start = descRules(iLoop).IndexOf(ControlModule.DISPLAYTEXT("Branch-SlideSelection")) Then
                        ' A piece that begins with the slide placeholder becomes the destination
                        ' link, and a destination of 0 means none is picked, so the placeholder
                        ' stays.
                        If (m_acrtCurrent(m_iLastRule).iDestSlideID1 = 0) Or (m_acrtCurrent(m_iLastRule).iDestSlideID1 = 0) Then
                            Me.m_llallone.Links.Add(start + iLastStart, ControlModule.DISPLAYTEXT("Branch-SlideSelection").ToString.Length)
                            Me.m_llallone.Links(Me.m_llallone.Links.Count - 1).Tag = "Slides"
                        Else
                            ' return the question at the destination or else (Slide #)
                            Dim question As String
                            ' Otherwise the link shows "index question". For example, destination
                            ' 7 pointing at an untagged slide gives "7 " plus the Branch-Slide
                            ' text, the same text the slide picker lists.
                            question = Me.getQuestion(m_acrtCurrent(m_iLastRule).iDestSlideID1)
                            If question <> Nothing Then
                                question = question.Insert(0, CStr(m_acrtCurrent(m_iLastRule).iDestSlideID1) & " ")
                                Me.m_llallone.Links.Add(start + iLastStart, question.Length)
                                Me.m_llallone.Links(Me.m_llallone.Links.Count - 1).Tag = "Slides"
                                Me.m_llallone.Text = Me.m_llallone.Text.Replace(ControlModule.DISPLAYTEXT("Branch-SlideSelection"), question)
                            Else
                                ' When getQuestion finds nothing, an index below the slide count
                                ' still shows that index followed by the Branch-Slide text. Any
                                ' other index is reset to 0 and the placeholder link comes back.
                                If m_acrtCurrent(m_iLastRule).iDestSlideID1 < ControlModule.PPApp.ActivePresentation.Slides.Count Then
                                    question = m_acrtCurrent(m_iLastRule).iDestSlideID1 & ControlModule.DISPLAYTEXT("Branch-Slide")
                                    Me.m_llallone.Links.Add(start + iLastStart, question.Length)
                                    Me.m_llallone.Links(Me.m_llallone.Links.Count - 1).Tag = "Slides"
                                    Me.m_llallone.Text = Me.m_llallone.Text.Replace(ControlModule.DISPLAYTEXT("Branch-SlideSelection"), question)
                                Else
                                    Me.m_llallone.Links.Add(start + iLastStart, ControlModule.DISPLAYTEXT("Branch-SlideSelection").ToString.Length)
                                    Me.m_llallone.Links(Me.m_llallone.Links.Count - 1).Tag = "Slides"
                                    Me.m_acrtCurrent(m_iLastRule).iDestSlideID1 = 0
                                End If
                            End If
                        End If
                    ElseIf start = descRules(iLoop).IndexOf(ControlModule.DISPLAYTEXT("Branch-lblCond")) Then
                        ' descRules(0) is the text before the first marker, so piece iLoop holds
                        ' condition iLoop - 1. For example, in a rule with two conditions joined
                        ' by the and-text, pieces 1 and 2 are conditions 0 and 1 and piece 3 is
                        ' the destination.
                        If (iLoop - 1 < m_acrtCurrent(m_iLastRule).iCount) And (iLoop - 1 >= 0) Then
                            If m_acrtCurrent(m_iLastRule).oRule(iLoop - 1).iTemplateID <> -1 Then
                                ' A condition with a template shows that template's name in place
                                ' of the placeholder; IDs 4 and 5 and unset ones keep the
                                ' placeholder.
                                If Not m_acrtCurrent(m_iLastRule).oRule(iLoop - 1).iTemplateID = 4 And Not m_acrtCurrent(m_iLastRule).oRule(iLoop - 1).iTemplateID = 5 Then
                                    Me.m_llallone.Links.Add(start + iLastStart, Templates(m_acrtCurrent(m_iLastRule).oRule(iLoop - 1).iTemplateID).sName.Length)
                                    ' The placeholder is cut out at the link start and the name is
                                    ' inserted there, so the link length set just above matches
                                    ' the new text.
                                    Me.m_llallone.Text = Me.m_llallone.Text.Remove(start + iLastStart, ControlModule.DISPLAYTEXT("Branch-lblCond").ToString.Length)
                                    Me.m_llallone.Text = Me.m_llallone.Text.Insert(start + iLastStart, Templates(m_acrtCurrent(m_iLastRule).oRule(iLoop - 1).iTemplateID).sName)
                                    Me.m_llallone.Links(Me.m_llallone.Links.Count - 1).Tag = "Condition"
                                Else
                                    Me.m_llallone.Links.Add(start + iLastStart, ControlModule.DISPLAYTEXT("Branch-lblCond").ToString.Length)
                                    Me.m_llallone.Links(Me.m_llallone.Links.Count - 1).Tag = "Condition"
                                End If
                            Else
                                Me.m_llallone.Links.Add(start + iLastStart, ControlModule.DISPLAYTEXT("Branch-lblCond").ToString.Length)
                                Me.m_llallone.Links(Me.m_llallone.Links.Count - 1).Tag = "Condition"
                            End If
                        Else
                            Me.m_llallone.Links.Add(start + iLastStart, ControlModule.DISPLAYTEXT("Branch-lblCond").ToString.Length)
                            Me.m_llallone.Links(Me.m_llallone.Links.Count - 1).Tag = "Condition"
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the question text of the tagged slide at slideID, with line breaks and tabs turned
    ''' into spaces. An untagged slide gives the Branch-Slide text, and an empty question or an
    ''' index with no slide gives Nothing.
    ''' </summary>
    Private Function getQuestion(ByVal slideID As Integer) As String
        Dim objSlide As PowerPoint.Slide
        For Each objSlide In ControlModule.PPApp.ActivePresentation.Slides
            If objSlide.SlideIndex = slideID And objSlide.Tags("SlideGUID") <> "" Then
                If objSlide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " ").Replace(vbTab, " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ") = Nothing Then
                    Return Nothing
                Else
                    Return (objSlide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " ").Replace(vbTab, " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                End If
            ElseIf objSlide.SlideIndex = slideID And objSlide.Tags("SlideGUID") = "" Then
                Return (ControlModule.DISPLAYTEXT("Branch-Slide"))
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns "n " plus answer n of a Q source slide, with its CRLFs removed. For F and E slides
    ''' only 0 is known and gives the total-correct text; anything else gives an empty string.
    ''' </summary>
    Private Function getAnswer(ByVal iAns As Integer) As String
        Dim objSlide As PowerPoint.Slide
        Dim tmpTextRange As PowerPoint.TextRange
        Dim iSlideNum As Integer

        ' The answers come from the source slide picked in cboSlides, not from the rule's stored
        ' slide ID.
        iSlideNum = CInt(Split(CStr(cboSlides.SelectedItem), " ")(0))
        For Each objSlide In ControlModule.PPApp.ActivePresentation.Slides
            If objSlide.SlideIndex = iSlideNum And objSlide.Tags("SlideGUID") <> "" Then
                Select Case objSlide.Tags("SlideType")
                    Case "Q"
                        tmpTextRange = objSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(iAns, -1)
                        Return (iAns & " " & tmpTextRange.Text.Replace(vbCrLf, ""))
                    Case "F", "E"
                        If iAns = 0 Then Return (ControlModule.DISPLAYTEXT("Branch-TotCor"))
                End Select
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Saves and closes only when every rule validates; saveData always reports success.
    ''' </summary>
    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        If ValidateRules() Then
            If saveData() Then
                Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps m_iLastRule, the selection and the description in step. When the selection moves to
    ''' another row, the previously current rule is checked first and any problems are reported in a
    ''' message. In both outcomes m_iLastRule ends up at the new row, either directly here or in the
    ''' ElseIf branch below.
    ''' </summary>
    Private Sub lvCBRules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvCBRules.SelectedIndexChanged
        Dim iLoop As Integer = 0
        For iLoop = 0 To Me.lvCBRules.Items.Count - 1
            If Me.lvCBRules.Items(iLoop).Selected Then
                If iLoop <> m_iLastRule Then
                    If ValidateLastRule() Then
                        Exit For
                    End If
                    m_iLastRule = iLoop
                    Exit For
                Else
                    Exit For
                End If
            End If
        Next
        ' If no row is selected, the loop ends with iLoop equal to Items.Count, so only the last
        ' branch can run, and it reselects row 0 when that is the only row.
        If Not m_acrtCurrent Is Nothing Then
            If iLoop = m_iLastRule And iLoop < m_acrtCurrent.Length And iLoop < Me.lvCBRules.Items.Count Then
                lvCBRules.Items(m_iLastRule).Focused = True
                lvCBRules.Items(m_iLastRule).Selected = True
                ' Subitem 8 holds the rule's template ID, with " " meaning none, and is copied
                ' into m_acrtCurrent so the editors see it. AND and OR are offered only for a
                ' real, selected rule.
                If Not isEmptyRule() And lvCBRules.SelectedItems.Count > 0 Then
                    If Me.lvCBRules.Items(m_iLastRule).SubItems.Item(8).Text = " " Then
                        Me.m_acrtCurrent(m_iLastRule).iTemplateID = -1
                    Else
                        Me.m_acrtCurrent(m_iLastRule).iTemplateID = CInt(Me.lvCBRules.Items(m_iLastRule).SubItems.Item(8).Text)
                    End If
                    bAndRule.Enabled = True
                    bOrRule.Enabled = True
                Else
                    bAndRule.Enabled = False
                    bOrRule.Enabled = False
                End If
                createLabel()
                lvCBRules.Select()
            ElseIf iLoop < Me.lvCBRules.Items.Count Then
                Me.m_iLastRule = iLoop
                createLabel()
                Me.lvCBRules.Items(m_iLastRule).Focused = True
                Me.lvCBRules.Items(m_iLastRule).Selected = True
            ElseIf Me.lvCBRules.Items.Count = 1 Then
                Me.lvCBRules.Items(0).Focused = True
                Me.lvCBRules.Items(0).Selected = True
                createLabel()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Writes all rules of the current slide into the "Branches" tag of the slide numbered
    ''' m_acrtCurrent(0).iConditionalSlideID, or deletes that tag from the cboSlides slide when
    ''' there is nothing to write. Each condition becomes one comma-separated record of eight
    ''' fields: joiner, answer, operator code, type code, value, destination 1, destination 2 and
    ''' name. Records are separated by ";", and cboSlides_SelectedIndexChanged reads the same layout
    ''' back.
    ''' </summary>
    Private Function saveData() As Boolean
        Dim iLoop As Integer
        Dim iCondition As Integer
        Dim strTemp As String = ""
        Dim length As Integer
        Dim iSegment As Integer
        Dim validArray() As String
        Dim iSlideIndex As Integer
        If Not Me.m_acrtCurrent Is Nothing Then
            For iLoop = 0 To Me.m_acrtCurrent.Length - 1
                ' A single-condition rule is one record starting with 0, with a ";" put in front
                ' of it when the earlier text does not already end with one. For example, answer
                ' "3", operator "1", template 0, value 40, destinations 5 and 0, and name R1 give
                ' "0,3,1,2,40,5,0,R1".
                If Me.m_acrtCurrent(iLoop).iCount = 1 Then
                    If iLoop = 0 Then
                        strTemp = strTemp & "0,"
                    ElseIf strTemp.EndsWith(";") Then
                        strTemp = strTemp & "0,"
                    Else
                        strTemp = strTemp & ";0,"
                    End If
                    ' The answer field keeps only the leading number of the stored answer.
                    If Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sAnswer.Equals(ControlModule.DISPLAYTEXT("Branch-TotCor")) Then
                        strTemp = strTemp & "0,"
                    Else
                        strTemp = strTemp & Split(Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sAnswer, " ")(0) & ","
                    End If
                    If Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = ControlModule.DISPLAYTEXT("Branch-GT") Or Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = "1" Then
                        strTemp = strTemp & "1,"
                    ElseIf Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = ControlModule.DISPLAYTEXT("Branch-LT") Or Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = "2" Then
                        strTemp = strTemp & "2,"
                    ElseIf Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = ControlModule.DISPLAYTEXT("Branch-EQ") Or Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = "3" Then
                        strTemp = strTemp & "3,"
                    ElseIf Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = ControlModule.DISPLAYTEXT("Branch-NE") Or Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = "4" Then
                        strTemp = strTemp & "4,"
                    ElseIf Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = ControlModule.DISPLAYTEXT("Branch-GE") Or Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = "5" Then
                        strTemp = strTemp & "5,"
                    ElseIf Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = ControlModule.DISPLAYTEXT("Branch-LE") Or Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sCompOp = "6" Then
                        strTemp = strTemp & "6,"
                    Else
                        strTemp = strTemp & "0,"
                    End If
                    ' Template IDs are saved as different type codes: 0 as 2, 1 as 1, 2 as 3 and 3
                    ' as 4, with anything else saved as 0; the loader maps them back.
                    Select Case Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).iTemplateID
                        Case 0
                            strTemp = strTemp & "2,"
                        Case 1
                            strTemp = strTemp & "1,"
                        Case 2
                            strTemp = strTemp & "3,"
                        Case 3
                            strTemp = strTemp & "4,"
                        Case Else
                            strTemp = strTemp & "0,"
                    End Select
                    strTemp = strTemp & Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).iValue & ","
                    strTemp = strTemp & Me.m_acrtCurrent(iLoop).iDestSlideID1 & ","
                    strTemp = strTemp & Me.m_acrtCurrent(iLoop).iDestSlideID2 & ","
                    strTemp = strTemp & Me.m_acrtCurrent(iLoop).sName
                Else
                    ' A compound rule writes one record per condition. The first starts with 0,
                    ' and each later one starts with 1 or 2, depending on whether its piece of the
                    ' template, split on ^, ends with the and-text or the or-text followed by a
                    ' quote. For a template of the form If "^cond" and "^cond" GoTo "^slide", the
                    ' second piece ends with the and-text and a quote, so condition 1 gets 1.
                    length = 0
                    For iCondition = 0 To Me.m_acrtCurrent(iLoop).iCount - 1
                        If iCondition = 0 Then
                            If strTemp = "" Then
                                strTemp = strTemp & "0,"
                            ElseIf strTemp.LastIndexOf(";") <> strTemp.Length - 1 Then
                                strTemp = strTemp & ";0,"
                            Else
                                strTemp = strTemp & "0,"
                            End If
                        Else
                            validArray = Split(Me.m_acrtCurrent(iLoop).sTemplate, "^")
                            For iSegment = 0 To iCondition
                                length = length + validArray(iSegment).Length
                            Next

                            If validArray(iCondition).EndsWith(ControlModule.DISPLAYTEXT("CtlMod-and") & " """) Then
                                strTemp = strTemp & "1,"
                            ElseIf validArray(iCondition).EndsWith(ControlModule.DISPLAYTEXT("Setup-or") & " """) Then
                                strTemp = strTemp & "2,"
                            End If
                        End If


                        If Me.m_acrtCurrent(iLoop).oRule(Me.m_acrtCurrent(iLoop).iCount - 1).sAnswer.Equals(ControlModule.DISPLAYTEXT("Branch-TotCor")) Then
                            strTemp = strTemp & "0,"
                        Else
                            strTemp = strTemp & Split(Me.m_acrtCurrent(iLoop).oRule(iCondition).sAnswer, " ")(0) & ","
                        End If
                        If Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = ControlModule.DISPLAYTEXT("Branch-GT") Or Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = "1" Then
                            strTemp = strTemp & "1,"
                        ElseIf Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = ControlModule.DISPLAYTEXT("Branch-LT") Or Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = "2" Then
                            strTemp = strTemp & "2,"
                        ElseIf Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = ControlModule.DISPLAYTEXT("Branch-EQ") Or Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = "3" Then
                            strTemp = strTemp & "3,"
                        ElseIf Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = ControlModule.DISPLAYTEXT("Branch-NE") Or Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = "4" Then
                            strTemp = strTemp & "4,"
                        ElseIf Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = ControlModule.DISPLAYTEXT("Branch-GE") Or Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = "5" Then
                            strTemp = strTemp & "5,"
                        ElseIf Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = ControlModule.DISPLAYTEXT("Branch-LE") Or Me.m_acrtCurrent(iLoop).oRule(iCondition).sCompOp = "6" Then
                            strTemp = strTemp & "6,"
                        Else
                            strTemp = strTemp & "0,"
                        End If
                        Select Case Me.m_acrtCurrent(iLoop).oRule(iCondition).iTemplateID
                            Case 0
                                strTemp = strTemp & "2,"
                            Case 1
                                strTemp = strTemp & "1,"
                            Case 2
                                strTemp = strTemp & "3,"
                            Case 3
                                strTemp = strTemp & "4,"
                            Case Else
                                strTemp = strTemp & "0,"
                        End Select
                        strTemp = strTemp & Me.m_acrtCurrent(iLoop).oRule(iCondition).iValue & ","
                        ' Records before the last carry 0 for both destinations and an empty name,
                        ' followed by ";"; only the last record holds the rule's destinations and
                        ' name. For example, two conditions save as
                        ' "0,3,1,2,40,0,0,;1,2,3,1,10,5,0,R1;".
                        If iCondition < Me.m_acrtCurrent(iLoop).iCount - 1 Then
                            strTemp = strTemp & "0,0,;"
                        Else
                            strTemp = strTemp & Me.m_acrtCurrent(iLoop).iDestSlideID1 & ","
                            strTemp = strTemp & Me.m_acrtCurrent(iLoop).iDestSlideID2 & ","
                            strTemp = strTemp & Me.m_acrtCurrent(iLoop).sName & ";"
                        End If
                    Next
                End If
            Next
        End If
        ' strTemp is empty when there are no rules, for example after the last rule was deleted
        ' and m_acrtCurrent became Nothing.
        If strTemp <> "" Then
            ControlModule.PPApp.ActivePresentation.Slides.Item(m_acrtCurrent(0).iConditionalSlideID).Tags.Add("Branches", strTemp)
        Else
            If cboSlides.SelectedItem IsNot Nothing Then
                iSlideIndex = CInt(Split(cboSlides.SelectedItem.ToString, " ")(0))
                ControlModule.PPApp.ActivePresentation.Slides.Item(iSlideIndex).Tags.Delete("Branches")
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Deletes the selected rule from both lvCBRules and m_acrtCurrent, so rows and entries stay
    ''' one-to-one. Deleting the only rule sets m_acrtCurrent to Nothing and puts the placeholder
    ''' row back. Otherwise later entries move down one place and the array shrinks by one; for
    ''' example, deleting rule 1 of 3 leaves rules 0 and 2 at indices 0 and 1.
    ''' </summary>
    Private Sub bDeleteRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDeleteRule.Click
        If Me.lvCBRules.Items.Count > 0 AndAlso Not isEmptyRule() Then
            If Me.lvCBRules.Items.Count = 1 Then
                Me.lvCBRules.Items.Item(0).Remove()
                m_iLastRule -= 1
                If m_iLastRule < 0 Then m_iLastRule = 0
                Me.m_crCurrent = New CompoundRule
                Me.m_acrtCurrent = Nothing
                emptyRules()
                lvCBRules.Items(0).Selected = True
            ElseIf Me.lvCBRules.Items.Count > 1 Then
                Dim tempLast As Integer = m_iLastRule
                Dim i As Integer
                For i = tempLast To Me.m_acrtCurrent.Length - 2
                    Me.m_acrtCurrent(i) = Me.m_acrtCurrent(i + 1)
                Next
                ReDim Preserve Me.m_acrtCurrent(Me.m_acrtCurrent.Length - 2)
                Me.lvCBRules.Items.Item(tempLast).Remove()

                If Me.lvCBRules.Items.Count < tempLast Then
                    Me.lvCBRules.Items.Item(tempLast).Selected = True
                ElseIf tempLast > 0 Then
                    Me.lvCBRules.Items.Item(tempLast - 1).Selected = True
                Else
                    Me.lvCBRules.Items.Item(0).Selected = True
                End If
            End If
            ' Add is turned back on after any deletion.
            Me.bAddRule.Enabled = True
        End If
        Me.lvCBRules.Items.Item(Me.m_iLastRule).Selected = True
    End Sub
    ''' <summary>
    ''' Switches the editor to another source slide. Before leaving a slide with real rules, those
    ''' rules are validated and saved, and a failure puts the combo back on the previous slide. Then
    ''' all rows are removed and m_acrtCurrent is rebuilt from the new slide's "Branches" tag, with
    ''' one row per named rule.
    ''' </summary>
    Private Sub cboSlides_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSlides.SelectedIndexChanged
        If lvCBRules.Items.Count > 0 And lvCBRules.Items(0).Text <> " " Then
            ' Reselecting the same slide, including the revert two lines below, returns here, so
            ' the revert does not reload the slide.
            If cboSlides.SelectedIndex = Me.m_iLastSlide Then
                Return
            ElseIf ValidateRules() = False Then
                cboSlides.SelectedIndex = m_iLastSlide
                Return
            Else
                saveData()
            End If
        End If
        ' Add becomes available once a slide has been picked.
        bAddRule.Enabled = True

        Dim iLoop As Integer
        Dim iLoop2 As Integer
        Dim iLoop3 As Integer
        Dim listitem As ListViewItem
        ' Always removes item 0, once per row, which empties the list whatever its length.
        For iLoop = 0 To lvCBRules.Items.Count - 1
            lvCBRules.Items(0).Remove()
            m_iLastRule = m_iLastRule - 1
        Next
        If m_iLastRule < 0 Then m_iLastRule = 0
        Me.m_acrtCurrent = Nothing
        ' Starts from a single empty entry; ReDim Preserve below grows the array as rules are
        ' found.
        Me.m_acrtCurrent = New CompoundRuleTemplate(0) {}
        Dim sEntryTokens() As String = Split(cboSlides.SelectedItem, " ")
        Dim oSlide As PowerPoint.Slide
        Dim counter As Integer
        Dim actual() As String
        Dim arrRules() As String
        Dim start As Integer
        For Each oSlide In ControlModule.PPApp.ActivePresentation.Slides
            If sEntryTokens(0) = oSlide.SlideIndex Then
                ' A missing tag reads as an empty string and so leaves one empty piece, which the
                ' test below treats as no rules.
                arrRules = Split(oSlide.Tags("Branches"), ";")
                If arrRules.Length >= 1 And arrRules(0) <> "" Then
                    bAndRule.Enabled = True
                    bOrRule.Enabled = True
                    counter = 0
                    iLoop2 = 1
                    ' The first pass counts the rules and their records. A record whose first
                    ' character is 0 starts a new rule, and the previous rule's oRule is sized to
                    ' its record count. For example, "0,3,1,2,40,0,0,;1,2,3,1,10,5,0,R1;" gives
                    ' one rule with two conditions, and the empty piece after the last ";" is
                    ' skipped.
                    For iLoop = 0 To arrRules.Length - 1
                        If arrRules(iLoop).Length > 0 Then
                            If CStr(arrRules(iLoop)(0)) = "0" Then
                                counter = counter + 1
                                ReDim Preserve Me.m_acrtCurrent(counter - 1)
                                Me.m_acrtCurrent(counter - 1).sTemplate = ControlModule.DISPLAYTEXT("Branch-If") & " ""^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """ " & ControlModule.DISPLAYTEXT("Branch-GoTo") & " ""^" & ControlModule.DISPLAYTEXT("Branch-SlideSelection")
                                If counter > 1 Then
                                    ReDim m_acrtCurrent(counter - 2).oRule(iLoop2 - 1)
                                    m_acrtCurrent(counter - 2).iCount = iLoop2
                                End If
                                iLoop2 = 1
                            Else
                                iLoop2 = iLoop2 + 1
                            End If
                        End If
                    Next
                    ' Sizes the last rule, which the loop leaves open.
                    ReDim Me.m_acrtCurrent(counter - 1).oRule(iLoop2 - 1)
                    Me.m_acrtCurrent(counter - 1).iCount = iLoop2
                    iLoop3 = 0
                    ' The second pass fills the conditions in record order, with iLoop3 walking
                    ' the records. The destinations and name are overwritten by every record of a
                    ' rule, so the last record's values win, which is why intermediate records
                    ' carry zeros and an empty name.
                    For iLoop = 0 To Me.m_acrtCurrent.Length - 1
                        For iLoop2 = 0 To Me.m_acrtCurrent(iLoop).oRule.Length - 1
                            actual = Split(arrRules(iLoop3), ",")
                            Me.m_acrtCurrent(iLoop).oRule(iLoop2).iLogOp = CInt(actual(0))
                            Me.m_acrtCurrent(iLoop).oRule(iLoop2).sAnswer = actual(1)
                            Me.m_acrtCurrent(iLoop).oRule(iLoop2).sCompOp = actual(2)
                            Me.m_acrtCurrent(iLoop).oRule(iLoop2).iValue = CInt(actual(4))
                            ' Type codes map back to template IDs: 2 to 0, 1 to 1, 3 to 2 and 4 to
                            ' 3, with anything else mapped to -1, meaning no template.
                            Select Case actual(3)
                                Case 1
                                    Me.m_acrtCurrent(iLoop).oRule(iLoop2).iTemplateID = 1
                                Case 2
                                    Me.m_acrtCurrent(iLoop).oRule(iLoop2).iTemplateID = 0
                                Case 3
                                    Me.m_acrtCurrent(iLoop).oRule(iLoop2).iTemplateID = 2
                                Case 4
                                    Me.m_acrtCurrent(iLoop).oRule(iLoop2).iTemplateID = 3
                                Case Else
                                    Me.m_acrtCurrent(iLoop).oRule(iLoop2).iTemplateID = -1
                            End Select
                            ' Every rule loaded here belongs to the slide picked in cboSlides, and
                            ' saveData later writes to this slide index.
                            Me.m_acrtCurrent(iLoop).iConditionalSlideID = CInt(sEntryTokens(0))
                            Me.m_acrtCurrent(iLoop).iDestSlideID1 = CInt(actual(5))
                            ' Records of six fields or fewer get destination 2 set to 0 and the
                            ' Branch-ExistRule text as their name.
                            If actual.Length > 6 Then
                                Me.m_acrtCurrent(iLoop).iDestSlideID2 = CInt(actual(6))
                                Me.m_acrtCurrent(iLoop).sName = actual(7)
                            Else
                                Me.m_acrtCurrent(iLoop).iDestSlideID2 = 0
                                Me.m_acrtCurrent(iLoop).sName = ControlModule.DISPLAYTEXT("Branch-ExistRule")
                            End If
                            ' Intermediate compound records end with an empty name and add no row,
                            ' so rows and m_acrtCurrent entries stay one-to-one. Subitem layout: 1
                            ' is the source slide, 2 and 3 the destinations, 4 the template, 5 the
                            ' answer, 6 the value, 7 the operator and 8 the template ID of the
                            ' rule's last condition (as editing mirrors them), and 9 a blank " ".
                            If m_acrtCurrent(iLoop).sName <> "" Then
                                listitem = New ListViewItem
                                listitem.Text = m_acrtCurrent(iLoop).sName
                                listitem.SubItems.Add(Me.m_acrtCurrent(iLoop).iConditionalSlideID)
                                listitem.SubItems.Add(Me.m_acrtCurrent(iLoop).iDestSlideID1)
                                listitem.SubItems.Add(Me.m_acrtCurrent(iLoop).iDestSlideID2)
                                listitem.SubItems.Add(Me.m_acrtCurrent(iLoop).sTemplate)
                                listitem.SubItems.Add(Me.m_acrtCurrent(iLoop).oRule(iLoop2).sAnswer)
                                listitem.SubItems.Add(Me.m_acrtCurrent(iLoop).oRule(iLoop2).iValue)
                                listitem.SubItems.Add(Me.m_acrtCurrent(iLoop).oRule(iLoop2).sCompOp)
                                listitem.SubItems.Add(Me.m_acrtCurrent(iLoop).oRule(iLoop2).iTemplateID)
                                listitem.SubItems.Add(" ")
                                lvCBRules.Items.Add(listitem)
                            End If
                            iLoop3 = iLoop3 + 1
                        Next
                        ' A rule with several conditions gets its template rewritten. For each
                        ' condition whose joiner is 1 or 2, a pair of condition markers joined by
                        ' the CtlMod-and or the Setup-or text is inserted where the last condition
                        ' marker starts.
                        If Me.m_acrtCurrent(iLoop).iCount > 1 Then
                            Dim iRule As Integer
                            For iRule = 0 To Me.m_acrtCurrent(iLoop).oRule.Length - 1
                                If Me.m_acrtCurrent(iLoop).oRule(iRule).iLogOp = 1 Then
                                    start = m_acrtCurrent(iLoop).sTemplate.LastIndexOf("""^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """")
                                    m_acrtCurrent(iLoop).sTemplate = m_acrtCurrent(iLoop).sTemplate.Remove(start, 12)
                                    m_acrtCurrent(iLoop).sTemplate = m_acrtCurrent(iLoop).sTemplate.Insert(start, """^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """ " & ControlModule.DISPLAYTEXT("CtlMod-and") & " ""^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """")
                                    createLabel()
                                ElseIf Me.m_acrtCurrent(iLoop).oRule(iRule).iLogOp = 2 Then
                                    start = m_acrtCurrent(iLoop).sTemplate.LastIndexOf("""^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """")
                                    m_acrtCurrent(iLoop).sTemplate = m_acrtCurrent(iLoop).sTemplate.Remove(start, 12)
                                    m_acrtCurrent(iLoop).sTemplate = m_acrtCurrent(iLoop).sTemplate.Insert(start, """^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """ " & ControlModule.DISPLAYTEXT("Setup-or") & " ""^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """")
                                    createLabel()
                                End If
                            Next
                        Else
                            ' A single-condition rule keeps the plain If ... GoTo template, now
                            ' with its closing quote.
                            m_acrtCurrent(iLoop).sTemplate = ControlModule.DISPLAYTEXT("Branch-If") & " ""^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """ " & ControlModule.DISPLAYTEXT("Branch-GoTo") & " ""^" & ControlModule.DISPLAYTEXT("Branch-SlideSelection") & """"
                        End If
                    Next
                    ' When no records were read there are no rows, so the placeholder row is
                    ' added.
                    If iLoop3 = 0 Then
                        emptyRules()
                    End If
                Else
                    emptyRules()
                End If
                Exit For
            End If
        Next
        ' The first row is selected, and m_iLastSlide remembers this combo index for the checks at
        ' the top.
        If lvCBRules.Items.Count > 0 Then
            lvCBRules.Items(0).Selected = True
            bDeleteRule.Enabled = True
            bRenameRule.Enabled = True
            lvCBRules.Select()
            createLabel()
        End If
        m_iLastSlide = cboSlides.SelectedIndex
    End Sub
    ''' <summary>
    ''' Checks one rule row, by default the row at m_iLastRule, using the values mirrored into its
    ''' subitems. Rows whose text equals the percentage or number template name need an operator in
    ''' subitem 7 and a value other than -1 in subitem 6, and every row needs an answer in subitem 5
    ''' that is neither empty nor "-1". Returns True when nothing is wrong or the row is the
    ''' placeholder, and False without a message when m_iLastRule is past the last row.
    ''' </summary>
    Private Function ValidateLastRule(Optional ByVal index As Integer = -1) As Boolean
        m_sInvalid = ""
        Dim listItem As ListViewItem
        If index <> -1 Then
            listItem = Me.lvCBRules.Items.Item(index)
        ElseIf m_iLastRule < Me.lvCBRules.Items.Count Then
            If m_iLastRule < 0 Then m_iLastRule = 0
            listItem = Me.lvCBRules.Items.Item(m_iLastRule)
        Else
            Return False
        End If

        Dim blank As Boolean = False
        If listItem.Text <> " " Then
            If listItem.Text = ControlModule.DISPLAYTEXT("Branch-PercResp") Or listItem.Text = ControlModule.DISPLAYTEXT("Branch-NumResp") Then
                ' An operator of 0 counts as missing; it is the code m_llCompound_ClickAny stores
                ' for an unrecognised pick.
                If listItem.SubItems(7).Text = "" Or CDbl(listItem.SubItems(7).Text) = 0 Then
                    m_sInvalid &= listItem.Text & ": " & ControlModule.DISPLAYTEXT("Branch-CompOpSel") & " " & vbCrLf
                End If
                If CDbl(listItem.SubItems(6).Text) = -1 Then
                    m_sInvalid &= listItem.Text & ": " & ControlModule.DISPLAYTEXT("Branch-ValSel") & " " & vbCrLf
                End If
            End If
            If listItem.SubItems(5).Text = "" Or listItem.SubItems(5).Text = "-1" Then
                m_sInvalid &= listItem.Text & ": " & ControlModule.DISPLAYTEXT("Branch-SelAnsSel") & " " & vbCrLf
            End If
        Else
            blank = True
        End If
        If m_sInvalid = "" Then
            Return True
        Else
            ControlModule.TPMessageBox(m_sInvalid, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

        Return False
    End Function
    ''' <summary>
    ''' Checks every rule before it is saved. A condition without a template stops at once with the
    ''' Branch-CompAll message, and otherwise the rule's row goes through ValidateLastRule. A
    ''' destination from 1 up to the slide count passes, while a missing or out-of-range one fails
    ''' with a message whenever a real row is selected. With no rules at all the result is True.
    ''' </summary>
    Public Function ValidateRules() As Boolean
        Dim iLoop As Integer
        Dim iLoop2 As Integer
        Dim bSlideTotal As Boolean = False
        If Not Me.m_acrtCurrent Is Nothing Then
            For iLoop = 0 To Me.m_acrtCurrent.Length - 1
                For iLoop2 = 0 To Me.m_acrtCurrent(iLoop).iCount - 1
                    If Me.m_acrtCurrent(iLoop).oRule(iLoop2).iTemplateID <> -1 Then
                        ' ValidateLastRule(iLoop) relies on rule iLoop sitting in row iLoop.
                        If Not ValidateLastRule(iLoop) Then Return False
                    Else
                        ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-CompAll"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Next
                If Me.m_acrtCurrent(iLoop).iDestSlideID1 <> 0 And Me.m_acrtCurrent(iLoop).iDestSlideID1 <= ControlModule.PPApp.ActivePresentation.Slides.Count Then
                    bSlideTotal = True
                ElseIf Me.lvCBRules.SelectedIndices.Count > 0 Then
                    If Me.lvCBRules.Items(Me.lvCBRules.SelectedIndices.Item(0)).Selected And Me.lvCBRules.Items(Me.lvCBRules.SelectedIndices.Item(0)).Text <> " " Then
                        ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-DestSlideSel"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        bSlideTotal = False
                        Exit For
                    Else
                        bSlideTotal = True
                    End If
                Else
                    bSlideTotal = True
                End If
            Next
        Else
            Return True
        End If
        Return (bSlideTotal)
    End Function
    ''' <summary>
    ''' Renaming needs a real rule; the placeholder row gets a message instead.
    ''' </summary>
    Private Sub bRenameRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRenameRule.Click
        If Not isEmptyRule() Then
            showRename()
        Else
            ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-EmptyRule"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub
    ''' <summary>
    ''' Resets every entry of m_acrtCurrent to an empty CompoundRuleTemplate without touching the
    ''' slide tag, so edits not yet saved are dropped. FormClosing also runs this.
    ''' </summary>
    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        Dim i As Integer
        If Not m_acrtCurrent Is Nothing Then
            For i = 0 To Me.m_acrtCurrent.Length - 1
                Me.m_acrtCurrent(i) = New CompoundRuleTemplate
            Next i
        End If
    End Sub

    ''' <summary>
    ''' The add, OR and AND buttons are wired here with AddHandler, while the other buttons use
    ''' Handles clauses.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Language.RTLAlignForm(Me)
        AddHandler bAddRule.Click, AddressOf bAddRule_Click
        AddHandler bOrRule.Click, AddressOf bOrRule_Click
        AddHandler bAndRule.Click, AddressOf bAndRule_Click
    End Sub
End Class
End Namespace
