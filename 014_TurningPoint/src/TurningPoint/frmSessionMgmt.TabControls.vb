' Handles the session-management tabs of the form. It keeps six scale threshold boxes in strictly
' ascending order as focus leaves each one, and routes toolbar and export-tab buttons to loading,
' deleting, e-mailing, XML and slide export, and merging of sessions. It also drives the export
' wizard's Next, Back and Cancel steps. Most button handlers return at once while m_bHold is set,
' take SessionView or BackupView depending on optSessions, pump pending messages and pause 200 ms
' before acting on the selected items. The review tab uses the row chosen in EditQuesView as an
' index into m_oNode to fill the answer list, the info labels and the context-menu options.
Imports System.Data.OleDb
Imports System.Threading
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Xml

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

#Region "Scale TabPage"
    ''' <summary>
    ''' txtScale5 is the top threshold, so leaving it only forces it above txtScale4: non-numeric
    ''' text or a value not greater than box 4 becomes box 4 plus one, e.g. box 4 = 80 and 75 typed
    ''' gives 81. Nothing happens while box 4 is blank.
    ''' </summary>
    Private Sub txtScale5_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale5.Leave
        If txtScale4.Text <> "" And txtScale4.Text <> "" Then
            If Not IsNumeric(txtScale5.Text) Then
                txtScale5.Text = Val(txtScale4.Text) + 1
            End If
            If Val(txtScale5.Text) <= Val(txtScale4.Text) Then
                txtScale5.Text = Val(txtScale4.Text) + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' A middle box is clamped between its neighbours, first below the upper one and then above the
    ''' lower one, so the lower bound wins when there is no room. With box 3 = 60 and box 5 = 80,
    ''' typing 85 gives 79 and typing 55 gives 61. Nothing happens while box 5 is blank.
    ''' </summary>
    Private Sub txtScale4_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale4.Leave
        If txtScale5.Text <> "" And txtScale5.Text <> "" Then
            If Not IsNumeric(txtScale4.Text) Then
                ' Val reads a blank or non-numeric neighbour as 0, so an empty box 3 makes the
                ' default here 1.
                txtScale4.Text = Val(txtScale3.Text) + 1
            End If
            If Val(txtScale4.Text) >= Val(txtScale5.Text) Then
                txtScale4.Text = Val(txtScale5.Text) - 1
            End If
            If Val(txtScale4.Text) <= Val(txtScale3.Text) Then
                txtScale4.Text = Val(txtScale3.Text) + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same clamp as box 4, with box 2 below and box 4 above; it runs only when box 4 has text.
    ''' </summary>
    Private Sub txtScale3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale3.Leave
        If txtScale4.Text <> "" And txtScale4.Text <> "" Then
            If Not IsNumeric(txtScale3.Text) Then
                txtScale3.Text = Val(txtScale2.Text) + 1
            End If
            If Val(txtScale3.Text) >= Val(txtScale4.Text) Then
                txtScale3.Text = Val(txtScale4.Text) - 1
            End If
            If Val(txtScale3.Text) <= Val(txtScale2.Text) Then
                txtScale3.Text = Val(txtScale2.Text) + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same clamp with box 1 below and box 3 above; it runs only when box 3 has text.
    ''' </summary>
    Private Sub txtScale2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale2.Leave
        If txtScale3.Text <> "" And txtScale3.Text <> "" Then
            If Not IsNumeric(txtScale2.Text) Then
                txtScale2.Text = Val(txtScale1.Text) + 1
            End If
            If Val(txtScale2.Text) >= Val(txtScale3.Text) Then
                txtScale2.Text = Val(txtScale3.Text) - 1
            End If
            If Val(txtScale2.Text) <= Val(txtScale1.Text) Then
                txtScale2.Text = Val(txtScale1.Text) + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the boxes above it, non-numeric text here starts from box 2 minus one rather than the
    ''' lower neighbour plus one, and is then clamped between box 0 and box 2.
    ''' </summary>
    Private Sub txtScale1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale1.Leave
        If txtScale2.Text <> "" And txtScale2.Text <> "" Then
            If Not IsNumeric(txtScale1.Text) Then
                txtScale1.Text = Val(txtScale2.Text) - 1
            End If
            If Val(txtScale1.Text) >= Val(txtScale2.Text) Then
                txtScale1.Text = Val(txtScale2.Text) - 1
            End If
            If Val(txtScale1.Text) <= Val(txtScale0.Text) Then
                txtScale1.Text = Val(txtScale0.Text) + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The bottom threshold has no lower neighbour: non-numeric text becomes 0, and any value not
    ''' below box 1 becomes box 1 minus one, so box 1 = 0 turns box 0 into -1.
    ''' </summary>
    Private Sub txtScale0_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale0.Leave
        If txtScale1.Text <> "" And txtScale1.Text <> "" Then
            If Not IsNumeric(txtScale0.Text) Then
                txtScale0.Text = 0
            End If
            If Val(txtScale0.Text) >= Val(txtScale1.Text) Then
                txtScale0.Text = Val(txtScale1.Text) - 1
            End If
        End If
    End Sub
#End Region

#Region "Session View"
    ''' <summary>
    ''' Button 0 loads the selected session after a short pause; button 1 deletes, except while
    ''' m_bHold marks another operation as running. Any other button does nothing.
    ''' </summary>
    Private Sub ToolBar5_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar5.ButtonClick
        Select Case ToolBar5.Buttons.IndexOf(e.Button)
            Case 0
                Thread.Sleep(200)
                LoadSession()
            Case 1
                If m_bHold Then Exit Sub
                DeleteSession()

        End Select
    End Sub

    ''' <summary>
    ''' The folder matches the list being shown: Sessions for SessionView, Sessions\Backup for
    ''' BackupView.
    ''' </summary>
    Public Sub DeleteSession()
        'deletes all selected files out of the Sessions folder.
        'Has the option of deleting them permannently or moving them to the Recycle bin
        Dim i As Integer
        Dim IOList As ListView
        Dim sFile As String
        Dim DeletePath As String

        If optSessions.Checked = True Then
            IOList = Me.SessionView
            DeletePath = m_sMyDocs & "\Sessions"
        Else
            IOList = Me.BackupView
            DeletePath = m_sMyDocs & "\Sessions\Backup"
        End If

        ' DoEvents lets queued input be handled here, which is why m_bInDelete below is needed to
        ' refuse a second delete that arrives during the loop or refresh.
        Application.DoEvents()
        Thread.Sleep(200)

        If IOList.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("DelSessNoSess"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        If Not IOList.SelectedItems Is Nothing Then
            ' A delete already in progress answers a repeat request with a beep rather than
            ' starting a second pass.
            If m_bInDelete Then
                Beep()
                Exit Sub
            End If
            If TPMessageBox(DISPLAYTEXT("DelSessRUSure"), "DraleZa", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.No Then Exit Sub
            m_bInDelete = True

            ' Each selected item's text is treated as a file name inside DeletePath; names whose
            ' file no longer exists are skipped without a message.
            For i = 0 To IOList.SelectedItems.Count - 1
                sFile = IOList.SelectedItems(i).Text
                If File.Exists(DeletePath & "\" & sFile) Then SessionMgmtRecycle(DeletePath & "\" & sFile)
            Next
            Windows.Forms.Application.DoEvents()
            ' The list is rebuilt so recycled files disappear, and the in-progress flag is cleared
            ' only after that refresh.
            FillSessions(False)
            m_bInDelete = False
        End If
    End Sub

#End Region

#Region "Export Tab"
    ''' <summary>
    ''' Maps Index 1 to 5 onto DLow, CLow, BLow, ALow and Max of m_tScale; any other index, 0
    ''' included, changes nothing. For example UpdateScale(3, 70) sets BLow to 70.
    ''' </summary>
    Public Sub UpdateScale(ByVal Index As Integer, ByVal Value As Integer)
        'sets the scaling for the m_tScale structure  0  Scale( 1 ) = txtScale0.Text
        Select Case Index
            Case 1
                m_tScale.DLow = Value
            Case 2
                m_tScale.CLow = Value
            Case 3
                m_tScale.BLow = Value
            Case 4
                m_tScale.ALow = Value
            Case 5
                m_tScale.Max = Value
        End Select
    End Sub

    ''' <summary>
    ''' Switching to the Correct calculation disables the point total, which is editable only in
    ''' Points mode.
    ''' </summary>
    Private Sub optCI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCI.CheckedChanged
        'Exports on a confidence interval
        txtTotpoints.Enabled = False
        m_tExport.CalculateType = CALCS.Correct
    End Sub

    ''' <summary>
    ''' Points mode enables the total box and moves focus there so it can be typed at once.
    ''' </summary>
    Private Sub optPVALS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPVALS.CheckedChanged
        'export on percentages
        m_tExport.CalculateType = CALCS.Points
        txtTotpoints.Enabled = True
        txtTotpoints.Focus()
    End Sub

    ''' <summary>
    ''' Text that IsNumeric rejects is reduced to its digit characters, so "12a5" becomes "125" and
    ''' "abc" becomes "0". Setting Text raises this handler again, but the new text is numeric, so
    ''' that second pass only stores the value in m_tScale.TotalPoints.
    ''' </summary>
    Private Sub txtTotpoints_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTotpoints.TextChanged
        'sets the totalpoints that the PPT will export on.
        Dim NewText As String
        Dim i As Integer
        Dim Temp As String
        Temp = txtTotpoints.Text
        If Not IsNumeric(Temp) Then
            For i = 1 To Len(Temp)
                If IsNumeric(Mid(Temp, i, 1)) Then NewText = NewText & Mid(Temp, i, 1)
            Next i
            If NewText = "" Then
                txtTotpoints.Text = "0"
            Else
                txtTotpoints.Text = NewText
            End If
        End If
        m_tScale.TotalPoints = Val(txtTotpoints.Text)
    End Sub

#End Region

#Region "Export Tab Buttons"
    ''' <summary>
    ''' Sending needs a non-blank address and at least one entry in EmailSessionView; only then is
    ''' SendIt called.
    ''' </summary>
    Private Sub BtnSendFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSendFiles.Click
        Dim IOList As ListView
        Dim SessionPath As String
        If m_bHold = True Then Exit Sub
        If Me.optSessions.Checked Then
            IOList = Me.SessionView
            SessionPath = m_sMyDocs & "\Sessions\"
        Else
            IOList = Me.BackupView
            SessionPath = (m_sMyDocs & "\Sessions\Backup\")
        End If

        Windows.Forms.Application.DoEvents()
        Thread.Sleep(200)

        If VB.Trim(Me.TxtEmail.Text) = "" Then
            TPMessageBox(DISPLAYTEXT("BtnSndFilNoSpec"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        If EmailSessionView.Items.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("BtnSndFilNoSess"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        SendIt()
    End Sub

    ''' <summary>
    ''' Needs at least one selected session before ExportXMLData(True) is called.
    ''' </summary>
    Private Sub BtnExtractSessionXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExtractSessionXML.Click
        Dim IOList As ListView
        If m_bHold = True Then Exit Sub
        'extracts the xml report and minigraph report
        Windows.Forms.Application.DoEvents()
        Thread.Sleep(200)

        If optSessions.Checked Then
            IOList = Me.SessionView
        Else
            IOList = Me.BackupView
        End If

        If IOList.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("BtnExtractSessCont"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ExportXMLData(True)

    End Sub

    ''' <summary>
    ''' Merging needs at least two selected sessions and a target file picked in the save dialog,
    ''' which opens in the Sessions folder with a suggested name.
    ''' </summary>
    Private Sub BtnMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMerge.Click
        Dim IOList As ListView
        'merges 2 or more sessions together and adds it to the sessions list
        If m_bHold = True Then Exit Sub
        Windows.Forms.Application.DoEvents()
        Thread.Sleep(200)
        If optSessions.Checked Then
            IOList = Me.SessionView
        Else
            IOList = Me.BackupView
        End If

        If IOList.SelectedItems.Count < 2 Then
            TPMessageBox(DISPLAYTEXT("BtnMrg2Fil"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Dim SuggestedName As String = SessionMgmtCreateSessionName(DISPLAYTEXT("BtnMerge"))

        Me.SaveFileDialog1.Title = DISPLAYTEXT("BtnMrgTitle")
        Me.SaveFileDialog1.FileName = SuggestedName
        Me.SaveFileDialog1.DefaultExt = ".tpz"
        Me.SaveFileDialog1.Filter = DISPLAYTEXT("BtnMrgFilter") & " (*.tpz)|*.tpz"
        Me.SaveFileDialog1.FilterIndex = 0
        Me.SaveFileDialog1.InitialDirectory = m_sMyDocs & "\Sessions"

        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub

        m_sMSaveName = VB.Trim(SaveFileDialog1.FileName)
        ' The last four characters are compared with ".tpz" and the extension is appended when
        ' they differ, e.g. "Merged" becomes "Merged.tpz".
        If m_sMSaveName.Substring(m_sMSaveName.Length - 4, 4) <> ".tpz" Then
            m_sMSaveName = m_sMSaveName & ".tpz"
        End If

        ' InitValues runs first, then MergeSessions receives the target path and the list whose
        ' selected items are merged.
        InitValues()
        MergeSessions(True, m_sMSaveName, IOList)

    End Sub

    ''' <summary>
    ''' Needs at least one selected session before ExportPowerPoint runs.
    ''' </summary>
    Private Sub BtnExtractPPP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExtractPPP.Click
        Dim IOList As ListView
        If m_bHold = True Then Exit Sub
        'exports hte ppt/pps for each part in a session
        Windows.Forms.Application.DoEvents()
        Thread.Sleep(200)
        If optSessions.Checked Then
            IOList = Me.SessionView
        Else
            IOList = Me.BackupView
        End If

        If IOList.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("BtnExtSel2Cont"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        ExportPowerPoint()
    End Sub

#End Region

    ''' <summary>
    ''' On the second export step, at least one checked part in Partview (when it shows checkboxes)
    ''' or one of the three score-format boxes must be set before moving on.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim bCheck As Boolean = False

        If m_bHold = True Then Exit Sub
        If pnlExportStep2.Visible = True Then
            If Partview.CheckBoxes = True Then
                Dim x As Integer
                For x = 0 To Partview.Items.Count - 1
                    If Partview.Items(x).Checked = True Then bCheck = True : Exit For
                Next
            End If

            'Checks the scoring formats, at LEAST one must be chosen
            'does not check the radio buttons in the point values listbox
            If bCheck = False Then
                ' These nested tests are true when any of chkScoreFormat0, 1 or 2 is checked.
                If chkScoreFormat0.Checked = False Then
                    If chkScoreFormat1.Checked = False Then
                        If chkScoreFormat2.Checked = True Then bCheck = True
                    Else
                        bCheck = True
                    End If
                Else
                    bCheck = True
                End If
            End If

            'Puts up the message box and exits.
            If bCheck = False Then
                TPMessageBox(DISPLAYTEXT("BtnNextChkABox"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If
        ' The caption decides the action: any text other than "Finish" advances the wizard,
        ' "Finish" leaves session management.
        If btnNext.Text <> "Finish" Then
            ' m_bHold blocks the other handlers while ChangeStep works; Next is enabled again only
            ' if the new step did not reveal btnFinish.
            m_bHold = True
            btnNext.Enabled = False
            ChangeStep(True)
            If btnFinish.Visible = False Then btnNext.Enabled = True
            m_bHold = False
        Else
            ExitSessionManagement()
        End If
    End Sub

    ''' <summary>
    ''' Back and Cancel are both ignored while m_bHold is set.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If m_bHold = True Then Exit Sub
        ChangeStep(False)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If m_bHold = True Then Exit Sub
        Me.Close()
    End Sub

#Region "Review Session Tab"
    ''' <summary>
    ''' Splits the stored "a;b;c" text on semicolons and picks the format arguments by how many
    ''' parts there are. The format string comes from DISPLAYTEXT("EditSessNumResp"). One part: the
    ''' format is cut at its last comma and the value fills the first slot. Two parts: the first
    ''' slot gets the NA text and the range slots get "{"+a and b+"}". Three parts: "5;1;10" gives
    ''' "5", "{1" and "10}".
    ''' </summary>
    Private Function ReturnFormattedNumRespString(ByVal DelimitedString As String) As String
        ' Create a formatted range string from sessionmgmt answer editing screen when a 
        ' numeric response is readout
        Dim ReadoutRange As String
        Dim DefaultText As String = DISPLAYTEXT("EditSessNumResp")
        Dim Values() As String = Split(DelimitedString, ";")

        Select Case Values.Length
            Case 1
                DefaultText = DefaultText.Remove(DefaultText.LastIndexOf(","))
                ReadoutRange = String.Format(DefaultText, Values(0), "{}")
            Case 2
                ReadoutRange = String.Format(DefaultText, DISPLAYTEXT("NA"), "{" & Values(0), Values(1) & "}")
            Case 3
                ReadoutRange = String.Format(DefaultText, Values(0), "{" & Values(1), Values(2) & "}")
            Case Else

        End Select

        Return ReadoutRange

    End Function
    ''' <summary>
    ''' Refills the answer list and labels for the selected question; an empty selection makes
    ''' SelectedItems(0) throw, and the outer Catch then leaves the list cleared.
    ''' </summary>
    Private Sub EditQuesView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditQuesView.SelectedIndexChanged
        'sets up a form when clicked
        Dim OverrideCorrect As String
        If m_DontFillEditAnswers Then Exit Sub
        Dim i As Integer
        Dim oKeywordsNode, oAnswerNode, oQuesNode, oAnswersNode As XmlElement
        Dim sAsk As String
        Try
            m_frmMain.EditAnsView.Items.Clear()
            i = EditQuesView.SelectedItems(0).Index

            oAnswersNode = m_oNode(i).SelectSingleNode("answers")
            oQuesNode = m_oNode(i)

            ' A non-empty demo attribute is parsed with CBool; a missing or empty one shows the
            ' standard label, and text CBool cannot read throws into the outer Catch, skipping the
            ' rest.
            Select Case m_oNode(i).GetAttribute("demo")
                Case Is <> ""
                    If CBool(m_oNode(i).GetAttribute("demo")) Then
                        Me.lblEditQuesInfo.Text = DISPLAYTEXT("EQViewDemo")
                    Else
                        Me.lblEditQuesInfo.Text = DISPLAYTEXT("EQViewStd")
                    End If
                Case Else
                    Me.lblEditQuesInfo.Text = DISPLAYTEXT("EQViewStd")
            End Select

            'if it is a freeformat answer
            sAsk = oQuesNode.GetAttribute("type")
            ' F and E questions show their keywords text as the only answer row.
            If sAsk = "F" OrElse sAsk = "E" Then

                ' GetAttribute returns an empty string for a missing attribute and CBool("")
                ' throws, so the Catch falls back to the raw keyword text.
                Try
                    'If the question has a numeric readout range and answer, display it
                    If CBool(oQuesNode.GetAttribute("numericresponse")) Then
                        m_frmMain.EditAnsView.Items.Add(ReturnFormattedNumRespString(oQuesNode.SelectSingleNode("keywords").InnerText))
                    Else
                        m_frmMain.EditAnsView.Items.Add(oQuesNode.SelectSingleNode("keywords").InnerText)
                    End If
                Catch ex As Exception
                    m_frmMain.EditAnsView.Items.Add(oQuesNode.SelectSingleNode("keywords").InnerText)
                End Try
                oKeywordsNode = oQuesNode.SelectSingleNode("keywords")
                If oKeywordsNode.GetAttribute("value") = "" Then
                    Me.lblEditAnsInfo.Text = DISPLAYTEXT("EQViewNoKVal")
                Else
                    ' Uppercasing lets "correct" or "Correct" map to the display text, while any
                    ' other value is shown exactly as stored.
                    OverrideCorrect = oKeywordsNode.GetAttribute("value").ToUpper
                    If OverrideCorrect = "CORRECT" Then
                        Me.lblEditAnsInfo.Text = DISPLAYTEXT("EQViewKVal") & DISPLAYTEXT("Correct")
                    ElseIf OverrideCorrect = "INCORRECT" Then
                        Me.lblEditAnsInfo.Text = DISPLAYTEXT("EQViewKVal") & DISPLAYTEXT("Incorrect")
                    Else
                        Me.lblEditAnsInfo.Text = DISPLAYTEXT("EQViewKVal") & oKeywordsNode.GetAttribute("value")
                    End If
                End If
                ' Only F questions get the edit menu; E questions have it removed.
                If UCase(oQuesNode.GetAttribute("type")) = "F" Then
                    If EditAnsView.ContextMenu Is Nothing Then EditAnsView.ContextMenu = EditAnsMenu
                    ToggleDefaultAnswerValsMenuOptions(True)
                    Try
                        'If there's a numeric response, assume the scoring type
                        'is the default case
                        If CBool(oQuesNode.Attributes("numericresponse").Value) Then
                            ToggleKeywordMenuOptions(True, False)
                        Else
                            ToggleKeywordMenuOptions(False, False)
                        End If
                    Catch ex As Exception
                        'default case, no numeric
                        ToggleKeywordMenuOptions(False, False)

                    End Try
                Else
                    EditAnsView.ContextMenu = Nothing
                    ToggleDefaultAnswerValsMenuOptions(False)
                End If
            ElseIf sAsk = "M" Then
                ' M questions get neither menu; HideMenuOptionsForM2M runs and the context menu is
                ' cleared.
                Call HideMenuOptionsForM2M()
                EditAnsView.ContextMenu = Nothing
            Else
                'if it is  regularslide
                If EditAnsView.ContextMenu Is Nothing Then EditAnsView.ContextMenu = EditAnsMenu
                ToggleDefaultAnswerValsMenuOptions(True)

                ToggleKeywordMenuOptions(False, True)
                ' Answer rows are added in child-node order, which
                ' EditAnsView_SelectedIndexChanged relies on to match a row to its answer. The
                ' counter only sets the label once, on the first answer, so a question with no
                ' answers keeps the previous label text.
                If Not oAnswersNode Is Nothing Then
                    Dim j As Integer = 1
                    For Each oAnswerNode In oAnswersNode.ChildNodes
                        m_frmMain.EditAnsView.Items.Add(oAnswerNode.SelectSingleNode("text").InnerText)
                        If j = 1 Then Me.lblEditAnsInfo.Text = DISPLAYTEXT("EQViewAVal")
                        j += 1
                    Next
                End If
            End If

            ' Runs for every question type once the branches above finish without an exception.
            FillCorIncDefaultLabels(oQuesNode)

        Catch ex As Exception

        End Try
        ' The release calls come after the Try block, so they also run when an exception was
        ' swallowed.
        ReleaseCOMObjects(oAnswersNode)
        oAnswersNode = Nothing
        ReleaseCOMObjects(oAnswerNode)
        oAnswerNode = Nothing
    End Sub

    ''' <summary>
    ''' MenuItem6 is shown for Q questions and hidden for F; other types leave its visibility as it
    ''' was.
    ''' </summary>
    Private Sub EditQuesView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EditQuesView.MouseClick
        'hids or shows the skip question menu item
        Dim lngIndex As Integer
        If EditQuesView.SelectedItems.Count > 0 Then
            lngIndex = EditQuesView.SelectedItems(0).Index
            If m_oNode(lngIndex).GetAttribute("type") = "Q" Then
                MenuItem6.Visible = True
            ElseIf m_oNode(lngIndex).GetAttribute("type") = "F" Then
                MenuItem6.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' For Q questions, walks the answers' children with a zero-based counter until it matches the
    ''' selected answer row, then shows that answer's value. With no answer row selected,
    ''' SelectedItems(0) throws and the Catch skips everything.
    ''' </summary>
    Private Sub EditAnsView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditAnsView.SelectedIndexChanged
        'sets up a form when an answer is clicked
        Dim i As Integer
        Dim oAnswersNode, oAnswerNode, oQuesNode As XmlElement
        Dim OverrideCorrect As String = ""
        If m_DontFillEditAnswers Then Exit Sub
        Try
            i = EditQuesView.SelectedItems(0).Index
            oAnswersNode = m_oNode(i).SelectSingleNode("answers")
            oQuesNode = m_oNode(i)
            If oQuesNode.GetAttribute("type") = "Q" Then
                If Not oAnswersNode Is Nothing Then
                    Dim j As Integer = 0
                    For Each oAnswerNode In oAnswersNode.ChildNodes
                        If EditAnsView.SelectedItems(0).Index = j Then
                            If oAnswerNode.GetAttribute("value") = "" Then
                                Me.lblEditAnsInfo.Text = DISPLAYTEXT("EAViewNoAVal")
                            Else
                                ' Same mapping as for keywords: CORRECT and INCORRECT in any case
                                ' become the display text, and other values are shown as stored.
                                OverrideCorrect = oAnswerNode.GetAttribute("value").ToUpper
                                If OverrideCorrect = "CORRECT" Then
                                    OverrideCorrect = DISPLAYTEXT("Correct")
                                ElseIf OverrideCorrect = "INCORRECT" Then
                                    OverrideCorrect = DISPLAYTEXT("Incorrect")
                                Else
                                    OverrideCorrect = oAnswerNode.GetAttribute("value")
                                End If
                                Me.lblEditAnsInfo.Text = DISPLAYTEXT("EAViewAVal") & OverrideCorrect
                            End If
                            Exit For
                        End If
                        j += 1
                    Next
                End If
            ElseIf oQuesNode.GetAttribute("type") = "F" OrElse oQuesNode.GetAttribute("type") = "E" Then
                ' F and E questions hide MenuItem6 instead of showing an answer value.
                MenuItem6.Visible = False
            End If
            FillCorIncDefaultLabels(oQuesNode)
        Catch ex As Exception

        End Try
        ' References are released after the Try block, so this also happens when an exception was
        ' swallowed.
        ReleaseCOMObjects(oAnswersNode)
        oAnswersNode = Nothing
        ReleaseCOMObjects(oAnswerNode)
        oAnswerNode = Nothing

    End Sub
#End Region

End Class
End Namespace
