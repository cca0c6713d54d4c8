Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
''' <summary>
''' Edits the branch rules of one question slide at a time. BranchView holds the working copy of the
''' rules, which is written back to the slide's "Branches" tag when another slide is picked and when
''' the dialog closes.
''' </summary>
Public Class frmBranching
    Private m_bHasSlides As Boolean = False
    Private m_iSelIndex As Integer = -1
    Private m_bActivated As Boolean = False
    ''' <summary>
    ''' Replaces the designer's items with localized text. The item order must stay the same as in
    ''' the designer, because saved rules refer to these positions.
    ''' </summary>
    Private Sub SetFormText()

        Me.btnDone.Text = DISPLAYTEXT("Done")
        Me.lblSlides.Text = DISPLAYTEXT("Branch-lblSelSlide")
        Me.Label7.Text = DISPLAYTEXT("Branch-lblDefCond")
        Me.Label6.Text = DISPLAYTEXT("Branch-lblValue")
        Me.Label5.Text = DISPLAYTEXT("Branch-lblCond")
        Me.Label4.Text = DISPLAYTEXT("Branch-lblCompOp")
        Me.Label3.Text = DISPLAYTEXT("Branch-lblBranchItem")
        Me.Label2.Text = DISPLAYTEXT("Branch-LogOp")
        Me.cboCondition.Items.Clear()
        Me.cboCondition.Items.AddRange(New Object() {DISPLAYTEXT("Branch-None"), DISPLAYTEXT("Branch-Responses"), DISPLAYTEXT("Branch-Percentages"), DISPLAYTEXT("Branch-Majority")})
        Me.cboComparison.Items.Clear()
        Me.cboComparison.Items.AddRange(New Object() {DISPLAYTEXT("Branch-None"), ">", "<", "=", "<>", ">=", "<="}) ' These stay as is! Remember!
        Me.cboItem.Items.Clear()
        Me.cboItem.Items.AddRange(New Object() {DISPLAYTEXT("Branch-Answer1"), DISPLAYTEXT("Branch-Answer2"), DISPLAYTEXT("Branch-Answer3"), DISPLAYTEXT("Branch-Answer4")})
        Me.cboLogical.Items.Clear()
        Me.cboLogical.Items.AddRange(New Object() {DISPLAYTEXT("Branch-None"), DISPLAYTEXT("Branch-AND"), DISPLAYTEXT("Branch-OR")})
        Me.Label1.Text = DISPLAYTEXT("Branch-lblToSlide")
        Me.ColumnHeader3.Text = DISPLAYTEXT("Branch-LogOp")
        Me.ColumnHeader4.Text = DISPLAYTEXT("Branch-lblBranchItem")
        Me.ColumnHeader5.Text = DISPLAYTEXT("Branch-lblCompOp")
        Me.ColumnHeader6.Text = DISPLAYTEXT("Branch-lblCond")
        Me.ColumnHeader7.Text = DISPLAYTEXT("Branch-SlideIdx")

        Me.btnRemove.Text = DISPLAYTEXT("Remove")
        Me.btnAdd.Text = DISPLAYTEXT("Add")

        Me.Text = "DraleZa - " & DISPLAYTEXT("Branch-CondBranch")
    End Sub
    Public Sub New()
        ''  Calls the InitializeComponent procedure
        InitializeComponent()
        ''  Right-to-left support
        Language.RTLAlignForm(Me)
        ''  Populates the form with the current language
        Me.SetFormText()
        ''@Description
        ''  Then it looks at all the slides in the presentation.  If there aren't any slides in the 
        ''  presentation, it skips directly to the form being displayed.  Given there is at least a 
        ''  GUID string, this code assumes the current slide is a DraleZa slide though it goes 
        ''  further to check the type of slide and assure that the slide is one that can act as a 
        ''  branch point (question, feedback or "E" slides).
        ''
        ''  Next the slide index and question text are added to the combo boxes with cboSlides first 
        ''  then cboAllSlides, as cboSlides is the one that drives the rest of the code that builds the 
        ''  listview associated with each conditional branch.  The GUID and the slide index of each 
        ''  slide are kept in two parallel lists.  Slides that are not DraleZa slides are just 
        ''  added to the cboAllSlides combo box.
        ''@ENDDOC *************************************************************** 
        Me.cboAllSlides.Items.Add(DISPLAYTEXT("Branch-None"))
        ''  Now look at all the slides and add them to the combo boxes
        If PPApp.ActivePresentation.Slides.Count > 0 Then ' if there are slides in the presentation
            Dim aslSlides As New ArrayList
            Dim alSlideID As New ArrayList
            Dim oSlide As PowerPoint.Slide
            For Each oSlide In PPApp.ActivePresentation.Slides
                ' A slide without the tag returns "", so it is listed only in cboAllSlides.
                If oSlide.Tags("SlideGUID") <> "" Then ' TP slide
                    Select Case oSlide.Tags("SlideType") ' here is where we want to check for the question slides and the feedback slides
                        Case "Q", "F", "E"
                            ''  set the flag for testing in the activated event to see if we set any values for the combo box.
                            Me.m_bHasSlides = True
                            Try ' some error handling because of the nature of the strings used.  Much safer this way.
                                ' Shapes("TPQuestion") throws when the shape is missing. The Catch
                                ' then skips the slide, leaving all four lists unchanged, so the
                                ' parallel lists stay aligned.
                                Me.cboSlides.Items.Add(CStr(oSlide.SlideIndex) + "  " + oSlide.Shapes("TPQuestion").TextFrame.TextRange.Text)
                                Me.cboAllSlides.Items.Add(CStr(oSlide.SlideIndex) + "  " + oSlide.Shapes("TPQuestion").TextFrame.TextRange.Text)
                                aslSlides.Add(oSlide.Tags("SlideGUID"))
                                alSlideID.Add(oSlide.SlideIndex)

                            Catch ex As Exception
                            End Try
                    End Select
                Else ' non-TP slide
                    ' A single space here and two spaces on question slides both parse, because
                    ' readers cut at the first space.
                    Me.cboAllSlides.Items.Add(CStr(oSlide.SlideIndex) + " " & DISPLAYTEXT("Branch-Slide")) ' all types of slides that are not TPSlides should appear in the AllSlides combobox and not in the regular combobox
                End If
            Next
            oSlide = Nothing
            ' Defaults are set only when the presentation has slides. Otherwise the combos stay
            ' empty.
            Me.cboLogical.SelectedIndex = 0
            Me.cboItem.SelectedIndex = 0
            Me.cboComparison.SelectedIndex = 0
            Me.cboCondition.SelectedIndex = 0
        End If
    End Sub

    Private Sub frmBranching_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        ''  var declarations
        Dim where As Integer ' control variable for locating the item in the combo box
        ''@Description
        ''  The form activated event controls the initial loading of which item in the top combo box, 
        ''  cboSlides, is selected.
        ''
        ''  First a flag is checked to prevent the form from activating more than once.  This flag is 
        ''  set at the start of the form activation process.  An Activated event is fired every time 
        ''  the form is brought into focus.
        ''
        ''  If there is a current slide, the code attempts to locate that slide in the slide list.  If 
        ''  it is a slide that is in the list the code will set the combo box to that slide, enable the 
        ''  controls, set the processing variables to that slide and feed that slide off to be 
        ''  displayed.  Otherwise, if there are any items in the list, the first one is selected, the 
        ''  slide index is extracted from its text and the branches of that slide are displayed in the 
        ''  BranchView (the ListView control) by the DisplayBranches() routine.
        ''
        ''  If there is no current slide, cboSlides is only enabled when it contains items.
        ''@Arguments
        ''  sender is the form that activated
        ''  e is not used 
        ''@ENDDOC ***************************************************************   
        If Not Me.m_bActivated Then
            ' The flag is set first because Activated fires every time the dialog regains focus.
            ' Later activations must not reset the selection.
            Me.m_bActivated = True

            If Not m_oCurrentSlide Is Nothing Then
                ' FindString matches the start of the item text, which begins with the slide
                ' index.
                where = Me.cboSlides.FindString(CStr(m_oCurrentSlide.SlideIndex) & "  ")
                If where > -1 Then
                    ' Setting the index raises cboSlides_SelectedIndexChanged, which fills cboItem
                    ' for this slide. SaveBranches there sees m_iSelIndex = -1 and writes nothing.
                    Me.cboSlides.SelectedIndex = where

                    ControlsEnabled(True)
                    Me.m_iSelIndex = m_oCurrentSlide.SlideIndex
                    DisplayBranches(m_oCurrentSlide)

                Else ' see if there are any items in the list
                    If Me.cboSlides.Items.Count > 0 Then
                        Me.cboSlides.SelectedItem = Me.cboSlides.Items(0)
                        ControlsEnabled(True)
                        '' extract slide index
                        Me.m_iSelIndex = Val(Me.cboSlides.Text.Substring(0, Me.cboSlides.Text.IndexOf(" ")))
                        DisplayBranches(PPApp.ActivePresentation.Slides(Me.m_iSelIndex))
                    End If
                End If
            Else
                If Me.cboSlides.Items.Count > 0 Then
                    ' With no current slide, only cboSlides is enabled. Picking an entry runs the
                    ' change handler, which enables the rest.
                    Me.cboSlides.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The two slide combos are always enabled. The four condition combos follow the form's own
    ''' Enabled state.
    ''' </summary>
    Private Sub ControlsEnabled(ByVal Enable As Boolean)
        ''  Enable controls
        Me.cboSlides.Enabled = True
        Me.cboAllSlides.Enabled = True
        Me.cboComparison.Enabled = Me.Enabled
        Me.cboLogical.Enabled = Me.Enabled
        Me.cboItem.Enabled = Me.Enabled
        Me.cboCondition.Enabled = Me.Enabled
    End Sub

    Private Sub cboSlides_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSlides.SelectedIndexChanged, cboLogical.SelectedIndexChanged, cboComparison.SelectedIndexChanged, cboAllSlides.SelectedIndexChanged, cboCondition.SelectedIndexChanged, cboItem.SelectedIndexChanged
        ''  var declarations
        Dim i As Integer ' control variable
        Dim oCurText As PowerPoint.TextRange ' answer text
        Dim oCurSlide As PowerPoint.Slide ' current slide

        ''@Description
        ''  Brief:
        ''  This event is fired every time you change the combo boxes in the form that affect the 
        ''  branching.  Which, not surprisingly, is all of them.
        ''
        ''  Operation:
        ''  The Add button so named btnAdd is not enabled until all combo box values are selected and 
        ''  the source and destination of the conditional branch are both chosen and are different, 
        ''  meaning that a slide cannot branch to itself.  Selection of all combo boxes does make adding 
        ''  this branch possible even though the resultant branch would be identical to a previous one.  
        ''  This is caught later in the processing.
        ''
        ''  If the sender was cboSlides, the branches of the previous slide are saved, the answers of 
        ''  the newly selected slide are loaded into cboItem and its branches are displayed.
        ''
        ''  If the sender was cboCondition, the value text box is enabled for the Responses and 
        ''  Percentage conditions only.  If the condition is Majority (index 3) then the comparison 
        ''  operator has to be = (index 3) or <> (index 4); otherwise it is set to =.  If the sender was 
        ''  cboComparison a mirror check is carried out.
        ''
        ''  Note: Changing the logic changes the index of the combo box so be sure to change the index 
        ''  values below, as they will not automatically change.
        ''@Arguments
        ''  sender is the object that triggers the change of branching conditions.  It could be any one 
        ''  of the six combo boxes in the form
        ''  e is not used
        ''@ENDDOC *****************************************************************

        ''  this code handles the enabling/disabling controls change when an item is selected
        If Not Me.cboAllSlides.Enabled Then
            ' The first selection change in any combo turns the editing controls on.
            Me.ControlsEnabled(True)
        End If
        ''  The Add button is enabled only when everything is filled in
        If Not Me.cboSlides.SelectedItem Is Nothing AndAlso _
            Not Me.cboAllSlides.SelectedItem Is Nothing AndAlso _
            Me.cboSlides.SelectedItem <> Me.cboAllSlides.SelectedItem AndAlso _
            Me.cboLogical.SelectedItem IsNot Nothing AndAlso _
            Me.cboComparison.SelectedItem IsNot Nothing AndAlso _
            Me.cboItem.SelectedItem IsNot Nothing AndAlso _
            Me.cboCondition.SelectedItem IsNot Nothing Then
            ' A question slide appears in both combos with the same "index  text" string.
            ' Comparing the item text is what stops a slide from branching to itself.
            Me.btnAdd.Enabled = True
        Else ' Do not make the add button enabled as long as everything is not filled in
            Me.btnAdd.Enabled = False
        End If

        If sender Is Me.cboSlides Then
            ' This must run before m_iSelIndex changes. Otherwise the rows of the slide being left
            ' would be written to the newly selected slide.
            Me.SaveBranches()

            ' cboSlides text is "index  question", so the text before the first space is the
            ' index. For example, "12  Which..." gives 12.
            Me.m_iSelIndex = Val(Me.cboSlides.Text.Substring(0, Me.cboSlides.Text.IndexOf(" ")))

            oCurSlide = PPApp.ActivePresentation.Slides(Me.m_iSelIndex)
            Me.cboItem.Items.Clear()
            ' Entry 0 is the Branch-TotCor item and answers start at 1, so the saved item field
            ' equals the answer number. Slides other than "Q" get only this entry.
            Me.cboItem.Items.Add(DISPLAYTEXT("Branch-TotCor"))
            If oCurSlide.Tags("SlideType") = "Q" Then
                i = 1
                ' Each paragraph of TPAnswers becomes one numbered entry, with line breaks removed
                ' from its text.
                For Each oCurText In oCurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1)
                    Me.cboItem.Items.Add(i.ToString + "  " + oCurText.Text.Replace(vbCrLf, ""))
                    i = i + 1
                Next
            End If

            ''  Display the proper slide branches
            Me.DisplayBranches(oCurSlide)

        ElseIf sender Is Me.cboCondition Then
            ' The value is cleared on every condition change, so a number typed for Responses is
            ' not carried over to Percentage.
            Me.txtValue.Text = ""
            ' Index 1 is Responses and index 2 is Percentage. Only these two take a value.
            If Me.cboCondition.SelectedIndex = 1 Or Me.cboCondition.SelectedIndex = 2 Then ' Enter responses
                Me.txtValue.Enabled = True
            Else
                Me.txtValue.Enabled = False
            End If

            ''  if condition is majority, comparison should be = or <>
            If Me.cboCondition.SelectedIndex = 3 Then
                ' Majority allows only "=" (3) or "<>" (4), and any other operator is reset to
                ' "=". Setting SelectedIndex re-enters this handler with cboComparison as sender,
                ' and that pass makes no further change.
                If Not Me.cboComparison.SelectedIndex = 3 And Not Me.cboComparison.SelectedIndex = 4 Then
                    Me.cboComparison.SelectedIndex = 3
                End If
            End If
        ElseIf sender Is Me.cboComparison Then
            If Me.cboCondition.SelectedIndex = 3 Then
                If Not Me.cboComparison.SelectedIndex = 3 And Not Me.cboComparison.SelectedIndex = 4 Then
                    Me.cboComparison.SelectedIndex = 3
                End If
            End If
        End If
    End Sub

    Private Sub SaveBranches()
        ''  var declarations
        Dim Line As String ' line of code
        Dim i As Integer ' control variable

        ''@Description
        ''  The branches are saved in a custom slide property (the "Branches" tag).  The tags of the 
        ''  items from the listview (BranchView) are collected and joined with semi-colons.  When 
        ''  saving, the code first checks that there is a selected slide index.  If the list 
        ''  (BranchView) has items, the joined string is stored in the custom slide property; if there 
        ''  are no items, the custom slide property is deleted, which clears the conditional branching 
        ''  for the slide.
        ''@ENDDOC ***************************************************************

        If Me.m_iSelIndex > 0 Then
            If Me.BranchView.Items.Count > 0 Then
                Line = Me.BranchView.Items(0).Tag
                For i = 1 To Me.BranchView.Items.Count - 1
                    Line += ";" & Me.BranchView.Items(i).Tag
                Next
                ' All rows go into one tag joined by ";", for example "0,1,3,1,5,7;2,2,3,3,0,0".
                PPApp.ActivePresentation.Slides(Me.m_iSelIndex).Tags.Add("Branches", Line)


            Else
                ' An empty list removes the tag. DisplayBranches reads a missing tag as "" and
                ' shows no rows.
                PPApp.ActivePresentation.Slides(Me.m_iSelIndex).Tags.Delete("Branches")
            End If
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ''  var declarations
        Dim i As Integer, j As Integer ' control variables
        Dim itmNew As ListViewItem ' listview item added to the BranchView list
        Dim strLogical As String ' logical operator text
        Dim strItem As String ' branch item text
        Dim strComparison As String ' comparison operator text
        Dim strCondition As String ' condition text
        Dim strAllSlides As String ' value of slide(s) selected in the cboAllSlides combo box
        Dim Value As Integer ' value text if there is one
        Dim strSlide As String ' slide index text
        ''@Description
        ''  An item can only be added if there is no like item in the list of branches that has already 
        ''  been entered.  Additionally all predicate conditions have to be correct.
        ''
        ''  The different combo boxes text are collected and then since the All Slides combo box is 
        ''  just text, the slide index value must be carved out of the text line.  However the first 
        ''  line selection is always the 'None' entry and its slide index value is saved as zero.
        ''
        ''  If a slide to branch to is selected but the comparison operator or the condition is set to 
        ''  'None', then a message prompts the user to make a choice.  The code then checks to make sure 
        ''  that the item combination has not already been entered.  If this item exists in the 
        ''  branching, the code will exit.
        ''
        ''  Assuming all is well to this point, the code moves on to adding a value to the condition.  
        ''  The Responses and Percentage conditions require a value to be entered into the txtValue 
        ''  text box, and the value entered is checked against certain limits.
        ''
        ''  At last the item is added to the BranchView listview.  After addition, a tag is created so 
        ''  the selected indexes, the value and the slide index can be referenced later.
        ''
        ''  After the item has been added, the ValidateConditions() routine makes sure that the 
        ''  logical operators of the conditional branches are in the correct order.
        ''@Arguments
        ''  sender is the Add button.
        ''  e is not used.
        ''@ENDDOC ***************************************************************

        Dim strPartSaveText As String

        strLogical = Me.cboLogical.Text
        strItem = Me.cboItem.Text
        strComparison = Me.cboComparison.Text
        strCondition = Me.cboCondition.Text
        ' Index 0 (None) keeps its whole text. Any other entry keeps only the leading slide
        ' number, for example "7 Slide" gives "7".
        If Me.cboAllSlides.SelectedIndex <> 0 Then ' the first item is the 'None' entry
            strAllSlides = Me.cboAllSlides.Text.Substring(0, Me.cboAllSlides.Text.IndexOf(" "))
        Else
            strAllSlides = Me.cboAllSlides.Text
        End If

        ' check that everything is selected and ready to go
        If (Me.cboAllSlides.SelectedIndex > 0 And (Me.cboComparison.SelectedIndex = 0 Or Me.cboCondition.SelectedIndex = 0)) Then
            ''  This message is an error trap to stop proceeding if the conditions are not all selected.
            TPMessageBox(DISPLAYTEXT("Branch-MsgSelect"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ''  Add condition if present
        Value = 0
        ' txtValue is enabled only for Responses and Percentage. In that case the text must be
        ' numeric, Responses must be at least 1, and Percentage must be 1 to 100. For example,
        ' "25" with Percentage shows " (25%)" and stores 25.
        If Me.txtValue.Enabled Then
            If Not IsNumeric(Me.txtValue.Text) Then
                If (Me.cboCondition.SelectedIndex = 1) Then
                    TPMessageBox(DISPLAYTEXT("Branch-MsgEntResps"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    TPMessageBox(DISPLAYTEXT("Branch-MsgEntPercent"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
                Exit Sub
            End If
            Value = Val(Me.txtValue.Text)
            If (Me.cboCondition.SelectedIndex = 1) Then ' condition responses
                If Value < 1 Then
                    TPMessageBox(DISPLAYTEXT("Branch-MsgContain1"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                strCondition += " (" & Value & ")"
            Else ' condition Percent
                If Value < 1 Or Value > 100 Then
                    TPMessageBox(DISPLAYTEXT("Branch-MsgContain2"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                strCondition += " (" & Value & "%)"
            End If
        End If 'If condition text box enabled

        '  check to see if that item has already in the list
        For i = 0 To Me.BranchView.Items.Count - 1
            ' Duplicates are detected by comparing the displayed text of all five columns.
            If Me.BranchView.Items.Item(i).Text = strLogical And _
                Me.BranchView.Items.Item(i).SubItems(1).Text = strItem And _
                Me.BranchView.Items.Item(i).SubItems(2).Text = strComparison And _
                Me.BranchView.Items.Item(i).SubItems(3).Text = strCondition And _
                Me.BranchView.Items.Item(i).SubItems(4).Text = strAllSlides Then
                ''  This code informs the user that the branch is already in the BranchView and can not be reentered.
                TPMessageBox(DISPLAYTEXT("Branch-MsgHasBranch"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        Next

        ''  Add the new items to the listview
        itmNew = Me.BranchView.Items.Add(strLogical, 0)
        ''  setting this allows the condition to have a different like text
        itmNew.UseItemStyleForSubItems = False
        itmNew.SubItems.Add(strItem)
        itmNew.SubItems.Add(strComparison)
        itmNew.SubItems.Add(strCondition)
        itmNew.SubItems.Add(strAllSlides)
        Try
            ''  Add the tag to the item which contains the slide number to which the item will branch
            strPartSaveText = "0"
            ' The tag always stores the target as a number, with "0" for None.
            If Me.cboAllSlides.SelectedIndex > 0 Then
                strPartSaveText = Me.cboAllSlides.Text.Substring(0, Me.cboAllSlides.Text.IndexOf(" "))
            End If
            ' Each rule is stored as six comma-separated fields: logical, item, comparison and
            ' condition indexes, then the value and the target slide. For example "1,2,3,1,5,7" is
            ' AND, cboItem index 2, "=", Responses, 5, slide 7. These are combo box positions, not
            ' texts, so reordering any combo's items changes the meaning of rules already saved.
            itmNew.Tag = Me.cboLogical.SelectedIndex & "," & Me.cboItem.SelectedIndex & "," & Me.cboComparison.SelectedIndex & "," & Me.cboCondition.SelectedIndex & "," & Value & "," & strPartSaveText
        Catch ex As Exception
        End Try
        ''  Ensure that the added items are visible
        itmNew.EnsureVisible()
        itmNew = Nothing
        ' This runs after every add so the first row is None and AND/OR coupling stays consistent.
        ValidateConditions()
    End Sub
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        ''  var declarations
        Dim itm As ListViewItem ' listview items

        ''@Description
        ''  An item can only be removed if there are selected items in the BranchView listview.  If 
        ''  items are detected the code then removes them from the BranchView.
        ''
        ''  Otherwise if there is not item in the list to remove then the code makes this clear by 
        ''  issuing an informative message.
        ''
        ''  After removing any items from the BranchView, the ValidateConditions() routine is run to keep 
        ''  the order of the logical operators correct.
        ''@Arguments
        ''  sender is the remove button.
        ''  e is not used
        ''@ENDDOC ****************************************************************

        ''  remove the item or if more than one selected item, all of them
        If (Me.BranchView.SelectedItems.Count > 0) Then
            For Each itm In Me.BranchView.SelectedItems
                itm.Remove()
            Next itm
            itm = Nothing

            ' This runs after removal because the new first row may still carry an operator.
            ValidateConditions()
        Else
            '  tell the user there is not an item in the list to remove
            TPMessageBox(DISPLAYTEXT("Branch-MsgNoSelBranches"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Private Sub ValidateConditions()
        ''  var declarations
        Dim bPrevBranches As Boolean ' the previous row branches to a slide
        Dim i As Integer ' control variable
        Dim LogicalOp As String ' logical operator text

        ''@Description
        ''  The first check makes sure that the first conditional branch in the BranchView has no 
        ''  logical operator ('None'), both in the text displayed and in the tag of the item.
        ''
        ''  Then each line is checked in turn.  If the previous line branches to a slide (the last field 
        ''  of its tag is not zero) the bPrevBranches flag is set.  A line with an AND coupling that follows such 
        ''  a line is changed to an OR coupling, again both in the text displayed and in the tag.
        ''@Arguments
        ''  This routine does not contain any arguments.
        ''@ENDDOC ****************************************************************

        '   Make sure the first item has no logical operator
        If (Me.BranchView.Items.Count > 0) Then
            Dim strTag As String

            strTag = Me.BranchView.Items(0).Tag

            ' The first character of the tag is the logical index. The first row is forced to None
            ' in both its text and its tag.
            If strTag.Substring(0, 1) <> "0" Then
                Me.BranchView.Items(0).Text = Me.cboLogical.Items(0)
                Me.BranchView.Items(0).Tag = "0" + strTag.Substring(1)
            End If

            '   Now set any AND line that follows a branch to a slide as OR
            bPrevBranches = False
            ' A row whose last tag field is not "0" sets bPrevBranches for the next row. An AND ("1")
            ' on that next row becomes OR ("2"). For example, "0,1,3,1,5,7" followed by "1,2,3,1,3,0"
            ' turns the second row into "2,2,3,1,3,0".
            For i = 0 To Me.BranchView.Items.Count - 1
                strTag = Me.BranchView.Items(i).Tag
                If (bPrevBranches = True And strTag.Substring(0, 1) = "1") Then
                    Me.BranchView.Items(i).Text = Me.cboLogical.Items(2)
                    Me.BranchView.Items(i).Tag = "2" + strTag.Substring(1)
                End If
                If strTag.Substring(strTag.LastIndexOf(",") + 1) <> "0" Then
                    bPrevBranches = True
                Else
                    bPrevBranches = False
                End If
            Next i
        End If
    End Sub

    Private Sub DisplayBranches(ByRef CurSlide As PowerPoint.Slide)
        ''@Description
        ''  Display Branches draws the list of conditional branches of a slide in the listview.
        ''
        ''  The branches and all conditions are stored in a string in the custom slide property.  There 
        ''  may be more than one and the string is broken up using the delimiter of a semi-colon.  Each 
        ''  branch is then broken up into fields using the comma.  Each is checked by the number of 
        ''  fields and the values for these items are also checked for validity before they are 
        ''  displayed.  If they look good, the code moves on to processing the items into the listview.  
        ''  The last field holds the slide index value; if the slide index value is zero it is shown as 
        ''  'None'.
        ''
        ''  If the condition is 1 (Responses) the value field is shown as the number of responses; if 
        ''  the condition is 2 (Percentage) the value field is shown as a percentage.
        ''@Arguments
        ''  CurSlide is the slide whose branches are displayed.
        ''@ENDDOC ****************************************************************

        ''  var declarations
        Dim i As Integer ' contol variable
        Dim I0 As Integer ' index value
        Dim strLine() As String ' entire strings with embedded commas
        Dim strField() As String ' broken up strings using the comma as reference
        Dim itm As ListViewItem
        Dim CondText As String ' condition text string

        Me.BranchView.Items.Clear()
        If CurSlide.Tags("Branches") <> "" Then ' has branches
            ' Rules are split on ";" and each rule on ",". A record with a field count other than
            ' 6 or 8 is skipped without notice.
            strLine = Split(CurSlide.Tags("Branches"), ";")
            For i = 0 To UBound(strLine)
                strField = Split(strLine(i), ",")
                If strField.Length = 6 Or strField.Length = 8 Then
                    ''  check the values for the listview
                    If Val(strField(1)) <= Me.cboItem.Items.Count - 1 And Val(strField(5)) <= PPApp.ActivePresentation.Slides.Count Then
                        ' Field 0 selects the cboLogical entry, where 0 is None, 1 is AND and 2 is
                        ' OR.
                        itm = Me.BranchView.Items.Add(Me.cboLogical.Items(Val(strField(0))), 0)
                        ''  setting this allows the condition to have a different like text
                        itm.UseItemStyleForSubItems = False
                        itm.SubItems.Add(Me.cboItem.Items(Val(strField(1))))
                        itm.SubItems.Add(Me.cboComparison.Items(Val(strField(2))))
                        CondText = Me.cboCondition.Items(Val(strField(3)))
                        ' The raw field text decides the suffix: "1" shows the value as a count
                        ' and "2" shows it as a percentage.
                        If strField(3) = "1" Then
                            CondText += " (" & strField(4) & ")"
                        ElseIf strField(3) = "2" Then
                            CondText += " (" & strField(4) & "%)"
                        End If
                        itm.SubItems.Add(CondText)
                        ' A target of "0" is the None entry.
                        itm.SubItems.Add(IIf(strField(5) = "0", DISPLAYTEXT("Branch-None"), strField(5)))
                        ' The raw record is kept as the tag, so SaveBranches writes it back
                        ' exactly as it was read.
                        itm.Tag = strLine(i)
                    End If
                End If
            Next
            itm = Nothing
        End If
    End Sub
    Private Sub BranchView_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles BranchView.MouseEnter
        ''  show tip info
        Me.lblDisplay.Text = DISPLAYTEXT("Branch-BranchViewMouseEnt")
    End Sub
    Private Sub btnAdd_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.MouseEnter
        ''  show tip info
        Me.lblDisplay.Text = DISPLAYTEXT("Branch-AddBtnMouseEnt")
    End Sub
    Private Sub btnRemove_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.MouseEnter
        ''  show tip info
        Me.lblDisplay.Text = DISPLAYTEXT("Branch-RemoveBtnMouseEnt")
    End Sub
    ''' <summary>
    ''' Close raises Closing, which saves the rules.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
        ''@Description
        ''  Closes the form.
        ''@Arguments
        ''  sender and e are not used in this routine.
        ''@ENDDOC ***************************************************************

        ''  close the form
        Me.Close()
    End Sub
    ''' <summary>
    ''' The last slide's edits reach the presentation only through this save.
    ''' </summary>
    Private Sub frmBranching_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ''@Description
        ''  On closing the form we save the branching controls that have been set in the form.
        ''@Arguments
        ''  sender is getting ready to close.  e is not used
        ''@ENDDOC ***************************************************************

        Me.SaveBranches()
    End Sub

    Private Sub BranchView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles BranchView.KeyDown
        ''  var declarations
        Dim i As Integer ' control variable
        ''@Description
        ''  Key down is put in here so that the interface can be hit with key strokes.
        ''
        ''  Control-A selects all the items in the list.
        ''
        ''  Then we can hit the Delete button on the keyboard to remove the selected items.
        ''@Arguments
        ''  sender is the BranchView listview control
        ''  e is the key
        ''@ENDDOC ***************************************************************
        If (e.Control And e.KeyCode = Keys.A) Then
            For i = 0 To Me.BranchView.Items.Count - 1
                Me.BranchView.Items(i).Selected = True
            Next i
        ElseIf e.KeyCode = Keys.Delete Then
            ' The Delete key goes through the Remove handler, so an empty selection shows the same
            ' message.
            Me.btnRemove_Click(Me.btnRemove, New EventArgs)
        End If
    End Sub

    Private Sub frmBranching_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
