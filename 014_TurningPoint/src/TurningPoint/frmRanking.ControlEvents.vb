Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core

Namespace TurningPoint

Partial Public Class frmRanking
   Inherits System.Windows.Forms.Form

   Dim settings As XmlDocument
   Dim filepath As String
   ''' <summary>
   ''' maxR holds the number of leading enabled ratings.
   ''' </summary>
   Dim m_bFromEvent As Boolean


   ''' <summary>
   ''' Setting Checked on other items below raises ItemCheck again, so m_bFromEvent makes those
   ''' nested calls return at once. Only the user's own click runs the cascade.
   ''' </summary>
   Private Sub ScaleView_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ScaleView.ItemCheck
      If m_bFromEvent Then Exit Sub
      m_bFromEvent = True

      'the first two ratings always stay checked
      If e.Index > 1 Then
         'if item is unchecked then it checks all boxes above it
         If e.CurrentValue = CheckState.Unchecked Then
            For i As Integer = e.Index To 0 Step -1
               ScaleView.Items(i).Checked = True
               ScaleView.Items(i).ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            Next
            ' Checking index 4 enables ratings 0 to 4, so maxR becomes 5, the number of enabled
            ' ratings.
            maxR = e.Index + 1
         Else
            'if box is already checked it clears it and all boxes below it
            For i As Integer = e.Index To ScaleView.Items.Count - 1
               ScaleView.Items(i).Checked = False
               ScaleView.Items(i).ForeColor = Color.FromKnownColor(KnownColor.GrayText)
            Next
            ' Unchecking index 4 leaves ratings 0 to 3 enabled, so maxR becomes 4.
            maxR = e.Index
         End If
      Else
         ' Index 0 and 1 are forced back to checked, so at least two ratings stay enabled.
         e.NewValue = CheckState.Checked
      End If

      m_bFromEvent = False
   End Sub

   Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
      'when user selects the 'disable rating' from the right click menu
      If ScaleView.SelectedIndices.Count > 0 Then
         ' The number is rebuilt from the position, so index 2 becomes "3. ...".
         For i As Integer = 0 To ScaleView.SelectedIndices.Count - 1
            'the ... symbolizes a rating without text
            ScaleView.Items(ScaleView.SelectedIndices(i)).Text = ((ScaleView.SelectedIndices(i) + 1).ToString & ". ...")
            'keeps selected items checked
            ScaleView.Items(ScaleView.SelectedIndices(i)).Checked = True
         Next
      End If
   End Sub

   Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
      'when 'enter new text' is selected from right click menu
      If ScaleView.SelectedIndices.Count > 0 Then
         Dim s As String = ""

         'if one selected makes it available for editing right in the list
         If ScaleView.SelectedIndices.Count = 1 Then
            ' A single selection is edited in place. AfterLabelEdit then restores the number
            ' prefix.
            ScaleView.Items(ScaleView.SelectedIndices(0)).BeginEdit()
         Else
            'if selected more than one, passes in custom msgbox to catch user enter new text
            s = TPInputBox.ShowForm("DraleZa", DISPLAYTEXT("Ranking-EntNewTxt"), "", False)

            ' An empty answer renames nothing.
            If s <> "" Then
               'goes through any selected item
               For i As Integer = 0 To ScaleView.SelectedIndices.Count - 1
                  'only enabled ratings get renamed
                  If ScaleView.Items(ScaleView.SelectedIndices(i)).Checked Then
                     'sets text of selected item to satisfy redistribution of numbers
                     ScaleView.Items(ScaleView.SelectedIndices(i)).Text = ((ScaleView.SelectedIndices(i) + 1).ToString & ". " & s)
                  End If
               Next

               ScaleView.Refresh()
            End If
         End If
      End If
   End Sub

   Private Sub ScaleView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScaleView.Click
      'this lines makes it so you get a right click menu when items are selected
      If ScaleView.SelectedIndices.Count > 0 Then
         ' A context menu is attached only while ratings are selected, so a right-click with no
         ' selection shows nothing.
         ScaleView.ContextMenu = ScaleMenu
      Else
         ScaleView.ContextMenu = Nothing
      End If
   End Sub

   Private Sub ScaleView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ScaleView.ColumnClick
      'If User clicks the column header the rightclick menu dissapears, acts as a cleaner
      ScaleView.ContextMenu = Nothing
   End Sub

   Private Sub ScaleView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ScaleView.KeyPress
      'this makes it so pressing the enter key acts as an event to open up a prompt to assign multiple items a
      '...new value like 'enter new text' does in the right click menu
      If e.KeyChar = Chr(Keys.Enter) Then
         ' Enter reuses the menu handler, so a single selection starts an inline edit and several
         ' open the prompt.
         MenuItem1_Click(MenuItem1, New EventArgs)
      End If
   End Sub

   Private Sub ScaleView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ScaleView.AfterLabelEdit
      'this restores the original number in front of the rating items if a user tries to change
      '...the number in front of the list of ratings
      Dim bAdd As Boolean
      Try
         ' bAdd is True when the label does not start with this item's own number, e.g. "3." for
         ' index 2. e.Label is Nothing when the edit ends unchanged, so IndexOf throws and bAdd
         ' falls back to True.
         bAdd = Not (e.Label.IndexOf((e.Item + 1).ToString & ".") = 0)
      Catch ex As Exception
         bAdd = True
      End Try
      'restores item to orginal value if user makes it blank too
      If ScaleView.Items(e.Item).Checked And Not (e.Label = "") And bAdd Then
         ScaleView.Items(e.Item).Text = ((e.Item + 1).ToString & ". " & e.Label)
      End If
      If bAdd Then
         ' The edit is cancelled so the typed label does not overwrite the prefixed text set
         ' above. A label that already starts with the right number is accepted as typed.
         e.CancelEdit = True
      End If
   End Sub

   Private Sub ScaleView_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ScaleView.BeforeLabelEdit
      'will not let user enter edit mode with a disabled rating
      If Not (ScaleView.Items(e.Item).Checked) Then
         e.CancelEdit = True
      End If
   End Sub

   Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
      ' Whitespace-only input is ignored, but accepted text is added untrimmed.
      If Trim(tbAdded.Text) = "" Then Exit Sub
      ListView.BeginUpdate()
      'listview for item display is changed if user adds new item
      ListView.Items.Add(tbAdded.Text)
      ListView.EndUpdate()
      tbAdded.Text = ""
      tbAdded.Focus()
   End Sub

   Private Sub frmRanking_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
      'acts as shortcut to go back and forward in wizard
      If e.Alt Then
         Select Case e.KeyCode
            Case Keys.Left
               ' Shortcuts respect the disabled state of the wizard buttons.
               If btnBack.Enabled Then
                  btnBack_Click(btnBack, New EventArgs)
               End If
            Case Keys.Right
               If btnNext.Enabled Then
                  btnNext_Click(btnNext, New EventArgs)
               End If
         End Select
      End If
   End Sub

   Private Sub mnEItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnEItem.Click
      'this is in the item menu for changing the name of item or items
      'it works similar to the rating list code though

      If ListView.SelectedIndices.Count > 0 Then
         Dim s As String = ""
         If ListView.SelectedIndices.Count = 1 Then
            'if one selects one item
            Try
               ListView.Items(ListView.SelectedIndices(0)).BeginEdit()
            Catch ex As Exception
               TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            End Try
         Else
            'if more than one selects open the prompt
            s = TPInputBox.ShowForm("DraleZa", DISPLAYTEXT("Ranking-EntNewTxt"), "", False)

            If s <> "" Then
               'change the text of each one after checking it is actually selected
               For i As Integer = 0 To ListView.SelectedIndices.Count - 1
                  ' Every selected item is renamed to the entered text.
                  ListView.Items(ListView.SelectedIndices(i)).Text = s
               Next
               ListView.Refresh()
            End If
         End If
      End If
   End Sub

   Private Sub ListView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView.AfterLabelEdit
      'stops user from making item name blank
      If e.Label Is Nothing Then Exit Sub
      ' Rejects empty or spaces-only names. Other whitespace such as tabs is not checked.
      If e.Label = "" Or e.Label.Replace(" ", "") = "" Then
         e.CancelEdit = True
      End If
   End Sub

   Private Sub ListView_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView.KeyDown
      'allows user to delete item with 'del'
      'allows user to rename item with enter
      If e.KeyCode = Keys.Delete Then
         ListView.BeginUpdate()
         ' Removing from the highest selected index down keeps the lower indices in
         ' SelectedIndices valid as items disappear.
         For i As Integer = ListView.SelectedIndices.Count - 1 To 0 Step -1
            ListView.Items.RemoveAt(ListView.SelectedIndices(i))
         Next
         ListView.EndUpdate()
      ElseIf e.KeyCode = Keys.Return Then
         mnEItem_Click(mnEItem, New EventArgs)
      End If
   End Sub

   Private Sub ListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView.MouseUp
      'listview gets right click menu option if right click is on an item
      'otherwise it removes the right click menu
      If ListView.GetItemAt(e.X, e.Y) IsNot Nothing Then
         ListView.ContextMenu = ItemMenu
      Else
         ListView.ContextMenu = Nothing
      End If
   End Sub

   Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
      'if user enters text in the fill the rest box then the rest button in enabled
      'If textbox is cleared up then the rest button is locked if fill the rest checkbox is not checked
      If TextBox2.TextLength > 0 Then
         CheckBox6.Enabled = True
      Else
         ' When the box is cleared, CheckBox6 stays enabled only while CheckBox1 is checked.
         If Not CheckBox1.Checked Then
            CheckBox6.Enabled = False
         End If
      End If
   End Sub

   Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
      ' m_bOnHold stops a second Next or Finish while one is still running, for example a re-entry
      ' through DoEvents. The Closing handler also blocks closing while it is set.
      If m_bOnHold Then Exit Sub
      m_bOnHold = True
      Try

      ' The button text is compared with the localized Finish label. Every other page only slides
      ' the wizard.
      If btnNext.Text <> DISPLAYTEXT("Finish") Then
         StartShutter("Right")
      Else
         'on finish button click which occurs on the last page of the wizard
         'this takes out all the data and formats the slide replacing
         'the placeholders with the data entered by user
         btnNext.Enabled = False

         ' make sure a presentation is open
         If PPApp.Presentations.Count < 1 Then
            PPApp.Presentations.Add(MsoTriState.msoTrue)
         End If
         ' Waits, pumping messages, until PowerPoint reports at least one presentation.
         Do While (PPApp.Presentations.Count < 1)
            System.Windows.Forms.Application.DoEvents()
         Loop

         PPApp.ActiveWindow.ViewType = PpViewType.ppViewSlideSorter
         ' Slides is 1-based, so Slides(Count) is the last slide. The guard avoids indexing an
         ' empty presentation.
         If PPApp.ActivePresentation.Slides.Count > 0 Then
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Select()
         End If
         'Call function to add slides
         BuildSlides()
      End If

      Finally
      m_bOnHold = False
      End Try

   End Sub

   Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
      StartShutter("Left")
   End Sub

   Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
      'this code will actually save the directory settings before the script closes
      'so the user returns to the same directory they left for saving or loading the
      'next time they click on the ranking wizard

      Dim folderPath As String

      ' Settings live under the user's roaming ApplicationData folder.
      folderPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
          "\AlvaTra\DraleZa\RankingWizard"

      If Not Directory.Exists(folderPath) Then
         ' CreateDirectory also creates any missing parent folders.
         Directory.CreateDirectory(folderPath)
      End If

      ' FileMode.Create overwrites any earlier settings file.
      Dim aFile As New FileStream(folderPath & "\settings.xml", FileMode.Create, FileAccess.ReadWrite)
      Dim sw As New StreamWriter(aFile)
      Dim text As String = ""

      text &= "<settings>" & vbCrLf
      ' An unset filepath concatenates as empty and writes an empty dir element.
      text &= "<dir>" & System.Security.SecurityElement.Escape(filepath) & "</dir>" & vbCrLf
      text &= "</settings>"

      sw.Write(text)
      ' Closing the writer flushes the text to the file.
      sw.Close()
      aFile.Close()
      Me.Close()

   End Sub

   Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
      AddScaleItems()
   End Sub

   Private Sub tbarItems_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarItems.ButtonClick
      'this event gives the use save and load options
      Select Case tbarItems.Buttons.IndexOf(e.Button)
         Case 0
            ' doit True means the load is skipped.
            dim doit as boolean = false

               'opens up File dialog to let user select file
               Dim fd As OpenFileDialog = New OpenFileDialog()
               fd.Title = DISPLAYTEXT("Ranking-LoadTitle")
               fd.InitialDirectory = filepath
               fd.DefaultExt = ".txt"
               fd.Filter = (DISPLAYTEXT("Ranking-SaveFilter") & " (*.txt)|*.txt")
               ' RestoreDirectory puts the process current directory back after the dialog closes.
               fd.RestoreDirectory = True
               fd.CheckFileExists = True

               'if user selects one...
               If fd.ShowDialog <> DialogResult.Cancel Then
                  ' The prompt appears only when items exist. Yes clears the list, No appends to
                  ' it, and Cancel sets doit so nothing is loaded.
                  If ListView.Items.Count > 0 Then
                     Select Case TPMessageBox(DISPLAYTEXT("Ranking-MsgClearBeforeLoad"), DISPLAYTEXT("Ranking-LoadTitle"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        Case Windows.Forms.DialogResult.Yes
                           ListView.Items.Clear()
                        Case Windows.Forms.DialogResult.Cancel
                           doit = true
                     End Select
                  End If

                  If Not doit Then
                  Try
                     ' Encoding.Default reads the file in the system ANSI code page.
                     Dim sr As StreamReader = New StreamReader(fd.FileName, System.Text.Encoding.Default)
                     Dim myname As String
                     'reads text file from lines and adds them into the listview items
                     myname = sr.ReadLine()
                     ListView.BeginUpdate()
                     Do
                        ' Blank lines are skipped. An empty file returns Nothing on the first read
                        ' and adds nothing.
                        If myname IsNot Nothing AndAlso Not myname.Equals("") Then
                           ListView.Items.Add(myname)
                        End If
                        myname = sr.ReadLine()
                     Loop Until myname Is Nothing

                     ListView.EndUpdate()
                     sr.Close()
                     ' Keeps the folder with its trailing backslash, e.g. "C:\Lists\items.txt"
                     ' gives "C:\Lists\". This is reused as InitialDirectory and saved on cancel.
                     filepath = fd.FileName.Substring(0, fd.FileName.LastIndexOf("\") + 1)

                  Catch ex As Exception
                     TPMessageBox(DISPLAYTEXT("Ranking-MsgInvalidName"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                  End Try
                  End If
               End If
         Case 1
            If ListView.Items.Count > 0 Then
               'passes listview info into save feature
               SaveList()
            Else
               TPMessageBox(DISPLAYTEXT("Ranking-MsgNoItemsToSave"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            End If
      End Select
   End Sub

   Private Sub frmRanking_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
      If m_bOnHold Then e.Cancel = True
   End Sub

End Class

End Namespace
