' Drives a four-step wizard form that collects a list of items, the criteria and a rating scale,
' then builds ranking slides in the active presentation held by PPApp. The shared field curr holds
' the current step (0 to 3), and StartShutter is the single route for moving between steps: it
' checks the input, moves curr, shows the matching panel in picStep and calls ChangeStep for focus
' and button state. On the last step, BuildSlides hands off to BuildPairedComp or BuildXYZ. Each
' of these records the starting slide index, inserts a first slide and starts InsertTimer. Item
' lists can be saved to text files in the folder remembered in filepath, which is read from
' settings.xml at load time.
Imports System.IO

Namespace TurningPoint
Partial Class frmRanking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every caption, tooltip and menu text from the DISPLAYTEXT lookup by key, so the form
    ''' shows the text for whatever entries that table holds. The review-step labels get a trailing
    ''' space added to the looked-up text.
    ''' </summary>
    Private Sub SetFormText()
        btnLoadItems.ToolTipText = DISPLAYTEXT.Item("Ranking-TTipLoad")
        btnSaveItems.ToolTipText = DISPLAYTEXT.Item("Ranking-TTipSave")
        ColumnHeader2.Text = DISPLAYTEXT.Item("Ranking-RankItems")
        mnEItem.Text = DISPLAYTEXT.Item("Ranking-EditItem")
        btnAdd.Text = DISPLAYTEXT.Item("Add")
        Label5.Text = DISPLAYTEXT.Item("Ranking-EnterItem")
        Label4.Text = DISPLAYTEXT.Item("Ranking-AddToCompare")
        GroupBox2.Text = DISPLAYTEXT.Item("Ranking-grpSlidesCreate")
        RadioButton4.Text = DISPLAYTEXT.Item("Ranking-GroupedByList")
        RadioButton3.Text = DISPLAYTEXT.Item("Ranking-GroupedByCriteria")
        Label11.Text = DISPLAYTEXT.Item("Ranking-EntZCoord")
        Label10.Text = DISPLAYTEXT.Item("Ranking-EntYCoord")
        Label9.Text = DISPLAYTEXT.Item("Ranking-EntXCoord")
        GroupBox4.Text = DISPLAYTEXT.Item("Ranking-grpPairedComp")
        RadioButton6.Text = DISPLAYTEXT.Item("Remove")
        RadioButton5.Text = DISPLAYTEXT.Item("Ranking-Split")
        Label12.Text = DISPLAYTEXT.Item("Ranking-NoPref")
        CheckBox5.Text = DISPLAYTEXT.Item("Ranking-IncludeNoPref")
        GroupBox3.Text = DISPLAYTEXT.Item("Ranking-grpDoYouWantTo")
        CheckBox3.Text = DISPLAYTEXT.Item("Ranking-ShowCharts")
        CheckBox2.Text = DISPLAYTEXT.Item("Ranking-AutoAdv")
        CheckBox4.Text = DISPLAYTEXT.Item("Ranking-ShowBubbleSizes")
        CheckBox6.Text = DISPLAYTEXT.Item("Ranking-ShowBubbleNames")
        CheckBox1.Text = DISPLAYTEXT.Item("Ranking-ZCriterion")
        GroupBox1.Text = DISPLAYTEXT.Item("Ranking-grpLikeToDo")
        RadioButton2.Text = DISPLAYTEXT.Item("Ranking-PairedComp")
        RadioButton1.Text = DISPLAYTEXT.Item("Ranking-StdXYZ")
        Label8.Text = DISPLAYTEXT.Item("Ranking-EntCriteria")
        btnReset.Text = DISPLAYTEXT.Item("Ranking-ResetScale")
        ColumnHeader1.Text = DISPLAYTEXT.Item("Ranking-RankScale")
        Label13.Text = DISPLAYTEXT.Item("Ranking-CustomRankScale")
        lblLoad.Text = DISPLAYTEXT.Item("Ranking-Loading")
        Label22.Text = DISPLAYTEXT.Item("Ranking-GroupedBy")
        Label21.Text = DISPLAYTEXT.Item("Ranking-XCritIs") & " "
        Label20.Text = DISPLAYTEXT.Item("Ranking-YCritIs") & " "
        Label19.Text = DISPLAYTEXT.Item("Ranking-ZCritIs") & " "
        Label18.Text = DISPLAYTEXT.Item("Ranking-YouHaveEntered") & " "
        Label17.Text = DISPLAYTEXT.Item("Ranking-UsingScaleOf") & " "
        Label16.Text = DISPLAYTEXT.Item("Ranking-ChoseToBuild") & " "
        Label15.Text = DISPLAYTEXT.Item("Ranking-TitleReview")
        MenuItem1.Text = DISPLAYTEXT.Item("Ranking-mnuEditTxt")
        MenuItem2.Text = DISPLAYTEXT.Item("Ranking-mnuResetScale")
        btnNext.Text = DISPLAYTEXT.Item("Next")
        btnBack.Text = DISPLAYTEXT.Item("Back")
        btnCancel.Text = DISPLAYTEXT.Item("Cancel")
        Me.Text = "TurningPoint - " & DISPLAYTEXT("Ranking-RankWiz")
    End Sub

    ''' <summary>
    ''' Sets filepath, the starting folder for the save dialog, from the per-user application data
    ''' folder, and copies four presentation settings into the option check boxes before the form is
    ''' shown.
    ''' </summary>
    Private Sub frmRanking_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sDir As String
        ' The folder is created when missing, so later reads and writes under it do not fail on a
        ' first run.
        sDir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        sDir = sDir & "\AlvaTra\TurningPoint\RankingWizard"
        If Directory.Exists(sDir) = False Then
            Directory.CreateDirectory(sDir)
        End If

        ' When settings.xml exists, each root child named "dir" overwrites filepath, so the last
        ' one wins. A root with no children, or a missing file, falls back to "C:\". If loading
        ' throws, the exception text is shown and filepath keeps whatever value it already had.
        If File.Exists(sDir & "\settings.xml") Then
            Dim root As Xml.XmlNode
            Dim rCollec As Xml.XmlNodeList
            Dim rElement As Xml.XmlNode
            Try
                settings = New Xml.XmlDocument
                ' With no resolver, external entities and DTDs referenced by the file are not
                ' fetched while it loads.
                settings.XmlResolver = Nothing
                settings.Load(sDir & "\settings.xml")
                root = settings.DocumentElement
                If root.HasChildNodes = True Then
                    rCollec = root.ChildNodes

                    For Each rElement In rCollec
                        Select Case rElement.Name
                            Case "dir"
                                filepath = rElement.InnerText
                        End Select
                    Next rElement
                Else
                    filepath = "C:\"
                End If
                settings = Nothing
            Catch ex As Exception
                Call TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        Else
            filepath = "C:\"
        End If

        CheckBox2.Checked = m_oSettings.PresentationSettings.AutoAdvance
        CheckBox3.Checked = m_oSettings.PresentationSettings.ReviewOnly
        CheckBox4.Checked = m_oSettings.PresentationSettings.BubbleSizeVisible
        CheckBox6.Checked = m_oSettings.PresentationSettings.BubbleNameVisible

        ' Panel1 is brought to the front so the form always opens on the first step's panel.
        Panel1.BringToFront()
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the wizard closes. The resets after it put curr back to step 0,
    ''' bring Panel1 forward and clear Lset, so the next call starts fresh. The parameterless
    ''' overload below does the same without an owner window.
    ''' </summary>
    Public Sub ShowWizard(ByRef owner As System.Windows.Forms.IWin32Window)
        'Load the form as a dialog.
        ShowDialog(owner)

        curr = 0
        Panel1.BringToFront()
        Lset = False
    End Sub

    Public Sub ShowWizard()
        'Load the form as a dialog.
        ShowDialog()
        curr = 0
        Panel1.BringToFront()
        Lset = False
    End Sub

    ''' <summary>
    ''' Pressing Enter in the entry box runs the same handler as the Add button, so items can be
    ''' typed and added without using the mouse.
    ''' </summary>
    Private Sub tbAdded_KeyDown(ByVal sender As Object, _
            ByVal e As KeyEventArgs) Handles tbAdded.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnAdd_Click(sender, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Writes the text of each ListView item to a UTF-8 file, one per line, at a path the user
    ''' picks. Returns 1 when the dialog is cancelled.
    ''' </summary>
    Private Function SaveList() As Integer
        Dim iCount As Integer

        Dim s As New SaveFileDialog

        s.Title = DISPLAYTEXT.Item("Ranking-TTipSave")
        s.DefaultExt = ".txt"
        s.OverwritePrompt = True
        s.ValidateNames = True
        s.CheckPathExists = True
        s.Filter = DISPLAYTEXT.Item("Ranking-SaveFilter") & " (*.txt)|*.txt"
        s.InitialDirectory = filepath
        ' The default name includes the current date and time with "/" and ":" replaced by "-",
        ' because those characters are not allowed in Windows file names.
        s.FileName = "TurningPoint " & DISPLAYTEXT.Item("Ranking-ItemList") & " " & Now.ToShortDateString.Replace("/", "-") & " " & _
            Now.ToShortTimeString.Replace(":", "-") & ".txt"


        If s.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return 1
        Else
            Try
                Dim fs As FileStream = New FileStream(s.FileName, FileMode.Create, FileAccess.ReadWrite)
                Dim w As New StreamWriter(fs, System.Text.Encoding.UTF8)
                Dim sText As String = ""
                For iCount = 0 To ListView.Items.Count - 1
                    sText = sText & ListView.Items.Item(iCount).Text & vbNewLine
                Next
                w.Write(sText)
                w.Close()
                fs.Close()

                ' Keeps the folder part of the saved path, including its trailing backslash, so
                ' the next dialog opens there. For example, "C:\Lists\a.txt" gives "C:\Lists\".
                ' Any failure while creating or writing the file shows the invalid-name warning
                ' instead.
                filepath = s.FileName.Substring(0, s.FileName.LastIndexOf("\") + 1)
            Catch ex As Exception
                Call TPMessageBox(DISPLAYTEXT.Item("Ranking-MsgInvalidName"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Turns the Z criterion on or off. The Z text box, its blue or grey highlight, and the two
    ''' bubble options follow the check box state. StartShutter later requires TextBox3 only while
    ''' this box is checked.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            TextBox3.Enabled = True
            PictureBox3.BackColor = Color.FromArgb(53, 153, 255)
            Label11.BackColor = Color.FromArgb(53, 153, 255)
            CheckBox4.Enabled = True
            CheckBox6.Enabled = True
            TextBox3.Focus()
        Else
            TextBox3.Enabled = False
            PictureBox3.BackColor = Color.DarkGray
            Label11.BackColor = Color.DarkGray
            CheckBox4.Enabled = False
            CheckBox4.Enabled = False
            CheckBox6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The no-preference label and its Split/Remove choices are usable only while no-preference
    ''' answers are included.
    ''' </summary>
    Private Sub CheckBox5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked = True Then
            Label12.Enabled = True
            RadioButton5.Enabled = True
            RadioButton6.Enabled = True
        Else
            Label12.Enabled = False
            RadioButton5.Enabled = False
            RadioButton6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Choosing paired comparison enables the no-preference option and makes its sub-options mirror
    ''' CheckBox5. It also disables RadioButton4 and moves its selection to RadioButton3, so a
    ''' grouping left on RadioButton4 cannot stay selected. Leaving paired comparison reverses this.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            CheckBox5.Enabled = True
            If CheckBox5.Checked = True Then
                Label12.Enabled = True
                RadioButton5.Enabled = True
                RadioButton6.Enabled = True
            Else
                Label12.Enabled = False
                RadioButton5.Enabled = False
                RadioButton6.Enabled = False
            End If
            RadioButton4.Enabled = False
            If RadioButton4.Checked = True Then
                RadioButton4.Checked = False
                RadioButton3.Checked = True
            End If
        Else
            Label12.Enabled = False
            RadioButton5.Enabled = False
            RadioButton6.Enabled = False
            CheckBox5.Enabled = False
            RadioButton4.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Each of these labels flashes: its colour is changed, DoEvents repaints it, and the original
    ''' colour returns after 200 ms. It then jumps back through StartShutter("Left"). Setting curr
    ''' to 2 first means the decrement lands on step 1, for example 2 becomes 1.
    ''' </summary>
    Private Sub Label25_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label25.Click
        Label25.ForeColor = Color.FromKnownColor(KnownColor.Control)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(200)
        Label25.ForeColor = Color.FromArgb(239, 150, 21)
        curr = 2
        Call StartShutter("Left")
    End Sub

    Private Sub Label31_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label31.Click
        Label31.ForeColor = Color.FromKnownColor(KnownColor.Control)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(200)
        Label31.ForeColor = Color.FromArgb(239, 150, 21)
        curr = 2
        Call StartShutter("Left")
    End Sub

    Private Sub Label30_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label30.Click
        Label30.ForeColor = Color.FromKnownColor(KnownColor.Control)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(200)
        Label30.ForeColor = Color.FromArgb(239, 150, 21)
        curr = 2
        Call StartShutter("Left")
    End Sub

    Private Sub Label29_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label29.Click
        Label29.ForeColor = Color.FromKnownColor(KnownColor.Control)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(200)
        Label29.ForeColor = Color.FromArgb(239, 150, 21)
        curr = 2
        Call StartShutter("Left")
    End Sub

    Private Sub Label28_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label28.Click
        Label28.ForeColor = Color.FromKnownColor(KnownColor.Control)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(200)
        Label28.ForeColor = Color.FromArgb(239, 150, 21)
        curr = 2
        Call StartShutter("Left")
    End Sub

    ''' <summary>
    ''' Setting curr to 1 before the Left move lands on step 0, the item list.
    ''' </summary>
    Private Sub Label27_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label27.Click
        Label27.ForeColor = Color.FromKnownColor(KnownColor.Control)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(200)
        Label27.ForeColor = Color.FromArgb(239, 150, 21)
        curr = 1
        Call StartShutter("Left")
    End Sub

    ''' <summary>
    ''' curr is left unchanged here, so this goes back exactly one step from wherever the wizard is.
    ''' </summary>
    Private Sub Label26_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label26.Click
        Label26.ForeColor = Color.FromKnownColor(KnownColor.Control)
        System.Windows.Forms.Application.DoEvents()
        Threading.Thread.Sleep(200)
        Label26.ForeColor = Color.FromArgb(239, 150, 21)
        Call StartShutter("Left")
    End Sub

    ''' <summary>
    ''' Moves the wizard one step in the direction "Left" or "Right". Forward moves are refused with
    ''' a message when the current step's input is incomplete, and curr then stays as it was.
    ''' </summary>
    Private Sub StartShutter(ByVal dir As String)

        btnNext.Text = DISPLAYTEXT.Item("Next")

        ' Step 0 needs at least two items, which BuildPairedComp relies on when it reads ListView
        ' items 0 and 1.
        If dir = "Right" And curr = 0 And ListView.Items.Count < 2 Then
            Call TPMessageBox(DISPLAYTEXT.Item("Ranking-MsgAddItems"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        If dir = "Right" And curr = 1 And Trim(TextBox1.Text) = "" Then
            Call TPMessageBox(DISPLAYTEXT.Item("Ranking-MsgNeedXCrit"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        If dir = "Right" And Trim(TextBox3.Text) = "" And CheckBox1.Checked = True And curr = 1 Then
            Call TPMessageBox(DISPLAYTEXT.Item("Ranking-MsgNeedZCrit"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Dim pos As Boolean

        ' On any forward move past step 0 with the Z criterion on, both the X and Y texts must be
        ' filled in.
        If dir = "Right" And curr <> 0 Then
            If CheckBox1.Checked = True And (Trim(TextBox1.Text) = "" Or Trim(TextBox2.Text) = "") Then
                Call TPMessageBox(DISPLAYTEXT.Item("Ranking-MsgNeedTxtAllCoord"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

        Select Case dir
            Case "Left"
                If curr > 0 Then
                    ' Paired comparison has no scale step. Going back from 3 lands on 1, and going
                    ' forward from 1 lands on 3. The bounds 0 and 3 keep curr inside picStep.
                    If curr = 3 And RadioButton2.Checked = True Then
                        curr -= 1 'so it skips scale
                    End If
                    curr -= 1
                    pos = ChangeStep()
                End If
            Case "Right"
                If curr < 3 Then
                    If curr = 1 And RadioButton2.Checked = True Then
                        curr += 1 'so it skips scale
                    End If
                    curr += 1
                    pos = ChangeStep()
                End If
        End Select

        ' Shows the panel for the new step and hides the panel recorded in m_iLastStep, then
        ' records the new step for the next move.
        picStep(curr).Visible = True
        picStep(curr).BringToFront()
        picStep(m_iLastStep).Visible = False
        m_iLastStep = curr
    End Sub

    ''' <summary>
    ''' Shows the progress bar and label, runs the builder chosen by RadioButton2, and hides them
    ''' again as soon as the builder returns, which is right after it starts InsertTimer.
    ''' </summary>
    Private Sub BuildSlides()
        PBar.Visible = True
        lblLoad.Visible = True

        Dim ret As Boolean
        If RadioButton2.Checked = True Then
            ret = BuildPairedComp()
        Else
            ret = BuildXYZ()
        End If
        lblLoad.Visible = False
        PBar.Visible = False
    End Sub

    ''' <summary>
    ''' Resets the first ten scale rows to numbered placeholders such as "1. ...", checked and in
    ''' the normal text colour. BeginUpdate/EndUpdate batch the changes into one repaint. ScaleView
    ''' must already hold at least ten items.
    ''' </summary>
    Public Sub AddScaleItems()
        Dim iCount As Integer
        ScaleView.BeginUpdate()
        For iCount = 0 To 9
            ScaleView.Items(iCount).Text = (iCount + 1).ToString & ". ..."
            ScaleView.Items(iCount).ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            ScaleView.Items(iCount).Checked = True
        Next iCount
        ScaleView.EndUpdate()
    End Sub

    ''' <summary>
    ''' Starts building the paired comparison slides. The criteria texts go to sCriteria(1) to (3),
    ''' and iXYZ counts the criteria: 3 with Z, else 2, and 1 whenever TextBox2 is empty.
    ''' </summary>
    Private Function BuildPairedComp() As Boolean
        sCriteria(1) = TextBox1.Text
        sCriteria(2) = TextBox2.Text
        sCriteria(3) = TextBox3.Text
        If CheckBox1.Checked = True Then
            iXYZ = 3
        Else
            iXYZ = 2
        End If
        If TextBox2.Text = "" Then
            iXYZ = 1
        End If

        ' The ranking ID is an uppercase GUID without hyphens, then DEL1, then "2" to mark paired
        ' comparison (BuildXYZ uses "1").
        sRankGUID = Guid.NewGuid.ToString.Replace("-", "").ToUpper & m_oSettings.DEL1 & "2"
        ' Number of item pairs times the number of criteria. For example, 4 items and 2 criteria
        ' give 3 * 0.5 * 4 * 2 = 12.
        PBar.Maximum = CInt((ListView.Items.Count - 1) * 0.5 * ListView.Items.Count * iXYZ)
        ' lIndex and offset hold the current slide count, and lStartIndex the position of the
        ' first new slide.
        lIndex = PPApp.ActivePresentation.Slides.Count
        lStartIndex = lIndex + 1
        lblLoad.Text = DISPLAYTEXT.Item("Ranking-Building")
        offset = PPApp.ActivePresentation.Slides.Count

        Dim iOpt As Integer
        If CheckBox5.Checked = False Then
            iOpt = 2
            ' The first slide compares items 0 and 1. Its choices are two, or three when "no
            ' preference" is included.
            sTemp = ListView.Items(0).Text & vbNewLine & ListView.Items(1).Text
        Else
            iOpt = 3
            sTemp = ListView.Items(0).Text & vbNewLine & _
                    ListView.Items(1).Text & vbNewLine & _
                    DISPLAYTEXT.Item("Ranking-NoPreference")

        End If

        m_oSlides.InsertNewSlide(Slides.TPSlideType.Custom, iOpt, False, sCriteria(1), sTemp, 0, Nothing, False, True, Nothing, 0, False, False, Nothing)


        ' DoEvents lets pending UI work run before the timer is configured. Horizontal standard
        ' charts get a longer 2000 ms interval, others 1500 ms.
        System.Windows.Forms.Application.DoEvents()

        If m_oSettings.PresentationSettings.StandardChartType = TPPresentationSettings.TPStdCharts.Horizontal Then
            InsertTimer.Interval = 2000
        Else
            InsertTimer.Interval = 1500
        End If
        InsertTimer.Start()
    End Function

    ''' <summary>
    ''' Starts building the standard X/Y/Z slides. It counts the criteria the same way as
    ''' BuildPairedComp and marks the ranking ID with "1".
    ''' </summary>
    Private Function BuildXYZ() As Boolean
        sCriteria(1) = TextBox1.Text
        sCriteria(2) = TextBox2.Text
        sCriteria(3) = TextBox3.Text
        If CheckBox1.Checked = True Then
            iXYZ = 3
        Else
            iXYZ = 2
        End If
        If TextBox2.Text = "" Then iXYZ = 1

        sRankGUID = Guid.NewGuid.ToString.Replace("-", "").ToUpper & m_oSettings.DEL1 & "1"
        sScale = GetScale()
        lIndex = PPApp.ActivePresentation.Slides.Count
        lStartIndex = lIndex + 1
        lblLoad.Text = DISPLAYTEXT.Item("Ranking-Building")
        offset = PPApp.ActivePresentation.Slides.Count
        ' One slide per item per criterion. For example, 5 items and 3 criteria give a maximum of
        ' 15.
        PBar.Maximum = iXYZ * ListView.Items.Count
        ' The first slide is inserted with the placeholder title "temp", maxR answer choices and
        ' the scale text from GetScale.
        m_oSlides.InsertNewSlide(Slides.TPSlideType.Custom, maxR, False, "temp", sScale, 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

        System.Windows.Forms.Application.DoEvents()

        ' The extra 2000 ms wait and the longer 3000 ms timer apply only when Val(PPApp.Version)
        ' is above 11 and charts are horizontal. Otherwise horizontal charts use 2000 ms and all
        ' other charts 1500 ms.
        If Val(PPApp.Version) > 11 Then
            If m_oSettings.PresentationSettings.StandardChartType = TPPresentationSettings.TPStdCharts.Horizontal Then
                'We need to wait for a few seconds so that all the
                'standard charts come back, otherwise we'll run into problems
                Sleep(2000)
            End If
        End If

        If m_oSettings.PresentationSettings.StandardChartType = TPPresentationSettings.TPStdCharts.Horizontal Then
            If Val(PPApp.Version) > 11 Then
                InsertTimer.Interval = 3000
            Else
                InsertTimer.Interval = 2000
            End If
        Else
            InsertTimer.Interval = 1500
        End If


        InsertTimer.Start()

    End Function

    ''' <summary>
    ''' Joins the text of each checked scale row, dropping everything up to and including the first
    ''' space. For example, "3. Good" becomes "Good".
    ''' </summary>
    Function GetScale() As String

        Dim iCount As Integer
        Dim sText As String

        ' The two branches use different separators. Below version 12 they use vbNewLine, which is
        ' two characters, so Substring(2) removes the leading one. Otherwise they use vbCr, which
        ' is one character, removed by Substring(1). For example, checked rows "1. Low" and "2.
        ' High" give "Low" and "High" on separate lines.
        If Val(PPApp.Version) < 12 Then
            For iCount = 0 To 9
                If ScaleView.Items.Item(iCount).Checked = True Then
                    sText = sText & vbNewLine & ScaleView.Items.Item(iCount).Text.Substring(ScaleView.Items.Item(iCount).Text.IndexOf(" ") + 1)
                End If
            Next iCount
            GetScale = sText.Substring(2)
        Else
            For iCount = 0 To 9
                If ScaleView.Items.Item(iCount).Checked = True Then
                    sText = sText & vbCr & ScaleView.Items.Item(iCount).Text.Substring(ScaleView.Items.Item(iCount).Text.IndexOf(" ") + 1)
                End If
            Next iCount
            GetScale = sText.Substring(1, sText.Length - 1)
        End If
    End Function

    ''' <summary>
    ''' Sets the Back button and input focus for the step now in curr, and runs ShowFinalize on the
    ''' review step. Step 2 needs no setup here. The function always returns True.
    ''' </summary>
    Function ChangeStep() As Boolean
        Dim ret As Boolean
        Select Case curr
            Case 0
                btnBack.Enabled = False
                tbAdded.Focus()
            Case 1
                btnBack.Enabled = True
                TextBox1.Focus()
            Case 2
            Case 3
                Call ShowFinalize()
        End Select

        ret = True
        ChangeStep = ret


    End Function

End Class

End Namespace
