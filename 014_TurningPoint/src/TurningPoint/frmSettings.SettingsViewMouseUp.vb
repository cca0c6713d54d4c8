' Responds to a mouse release on the settings list view by opening the editor that the clicked
' row's Tag asks for. The editor is either a modal dialog (numeric range, file, folder, colour,
' grid size, device, sound) or the shared combo box or text box laid over the row's value cell.
' GetSettingValue both reads and stores settings. Calls with False as the second argument fill an
' editor, and calls with True pass a new value, whose returned text becomes the cell text. The
' tree's selected node Tag picks which SettingTypes group a call targets. The m_bInUse flag makes
' the handler ignore clicks while a folder dialog is in progress.
Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs on every mouse-up over SettingsView. It always refreshes the description labels for the
    ''' row under the pointer, but it opens an editor only when the pointer's X is at or beyond the
    ''' left edge of sub-item 1, the value column.
    ''' </summary>
    Private Sub SettingsView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SettingsView.MouseUp
        ' While the folder dialog branch has m_bInUse set, the whole handler is skipped, so no
        ' second editor can start.
        If m_bInUse Then Exit Sub
        ' lvItem is a form-level field, not a local. It keeps pointing at the clicked row after
        ' this handler returns, and is Nothing when the click lands on empty space.
        lvItem = SettingsView.GetItemAt(e.X, e.Y)

        If Not lvItem Is Nothing Then
            lblSettingDescTitle.Text = lvItem.Text
            lblSettingDesc.Text = lvItem.ToolTipText
            ' Clicks on the name column only update the labels above. For example, if the value
            ' column starts at X = 150, a click at X = 120 stops here and a click at X = 160
            ' continues to the Tag switch.
            If e.X >= lvItem.SubItems(1).Bounds.X Then
                ' The row's Tag string chooses the editor. A Tag that matches no case leaves the
                ' row with updated labels and no editor.
                Select Case lvItem.Tag
                    ' The test below reads SettingsView.SelectedItems(0), not lvItem, so it
                    ' assumes a row is already selected. AndAlso binds tighter than OrElse, so
                    ' NRMaximum needs the "N" tree node, while NRMinimum and Keywords pass under
                    ' any node.
                    Case "numericform"
                        'Only respond to clicks on the numeric response options
                        If Not ((TVSelection.SelectedNode.Tag = "N" AndAlso SettingsView.SelectedItems(0).Name = "NRMaximum") OrElse SettingsView.SelectedItems(0).Name = "NRMinimum" OrElse SettingsView.SelectedItems(0).Name = "Keywords") Then Exit Sub

                        ' The dialog is seeded with the current Keywords, NRMinimum and NRMaximum
                        ' values, all read from the text-slide group.
                        Dim frmNumericResponse As New frmNumericResponse(GetSettingValue("Keywords", False, "", False, SettingTypes.TextSlideSettings, False), GetSettingValue("NRMinimum", False, "", False, SettingTypes.TextSlideSettings, False), GetSettingValue("NRMaximum", False, "", False, SettingTypes.TextSlideSettings, False))
                        frmNumericResponse.ShowDialog()

                        ' The three values are stored only when the dialog was not cancelled. The
                        ' list cells are not refreshed here.
                        If Not frmNumericResponse.Cancel Then
                            ' IIf evaluates both CorrectAnswer and "" before choosing. When no
                            ' correct answer is set, an empty Keywords value is stored.
                            GetSettingValue("Keywords", True, IIf(frmNumericResponse.SetCorrectAnswer, frmNumericResponse.CorrectAnswer, ""), False, SettingTypes.TextSlideSettings, False)
                            If frmNumericResponse.chkSetRange.Checked Then
                                GetSettingValue("NRMaximum", True, frmNumericResponse.Max, False, SettingTypes.TextSlideSettings, False)
                                GetSettingValue("NRMinimum", True, frmNumericResponse.Min, False, SettingTypes.TextSlideSettings, False)
                            Else
                                ' With the range box unchecked, both range settings are given
                                ' Nothing, so a range set earlier does not survive.
                                GetSettingValue("NRMaximum", True, Nothing, False, SettingTypes.TextSlideSettings, False)
                                GetSettingValue("NRMinimum", True, Nothing, False, SettingTypes.TextSlideSettings, False)
                            End If
                        End If

                    ' Picks an image file starting in the user's Documents folder, and stores the
                    ' path as a presentation setting.
                    Case "filedialog"
                        Dim openFD As New OpenFileDialog
                        openFD.InitialDirectory = _
                            System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                        openFD.Filter = ControlModule.DISPLAYTEXT("TBar-ImageFiles") & "(*.bmp;*.jpg;*.gif;*.png;*.jpeg)|*.bmp;*.jpg;*.gif;*.png;*.jpeg"
                        openFD.FilterIndex = 1
                        openFD.ShowDialog()
                        ' The dialog result is not checked. An empty FileName, as left by a cancel
                        ' on a fresh dialog, is what skips the store.
                        If openFD.FileName <> "" Then
                            lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, openFD.FileName, False, SettingTypes.PresentationSettings, False)
                        End If

                    ' The shared combo is moved over the value cell, filled with the current value
                    ' and shown. What happens after editing is handled outside this method.
                    Case "combo"
                        SettingCombo1.Bounds = lvItem.SubItems(1).Bounds
                        ' In a mirrored, right-to-left view, the cell's Left is measured from the
                        ' other side, so it is reflected across the view width. For example, with
                        ' a view width 400, a cell Left 250 and a width 100 that becomes 95, the
                        ' new Left is 400 - 250 - 95 - 5 = 50.
                        If Me.SettingsView.IsMirrored Then
                            SettingCombo1.Width -= 5
                            SettingCombo1.Left = Me.SettingsView.Width - SettingCombo1.Left - SettingCombo1.Width - 5
                        Else
                            SettingCombo1.Width -= 5
                            SettingCombo1.Left += 5
                        End If

                        ' Each tree node Tag maps to one settings group. A Tag not listed leaves
                        ' whatever text the combo held from its last use.
                        Select Case TVSelection.SelectedNode.Tag
                            Case "W"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.WagerSlideSettings, False)
                            Case "TR"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)
                            Case "RD"
                                Dim str As String = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.PresentationSettings, False)
                                ' For a "RD" row whose stored value is "NA", the combo opens only
                                ' if the row shows the localized empty text. Otherwise the handler
                                ' returns and the combo stays hidden.
                                If str = "NA" And lvItem.Text <> ControlModule.DISPLAYTEXT("Settings-Empty") Then Exit Sub
                                SettingCombo1.Text = str
                            Case "Pres"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.PresentationSettings, False)
                            Case "Q", "QPR", "RO"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)

                            Case "P"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.PartLeaderboardSettings, False)
                            Case "T"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.TeamLeaderboardSettings, False)
                            Case "S"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)
                            Case "R"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)

                            Case "E", "F", "N"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.TextSlideSettings, False)
                            Case "M"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.M2MSlideSettings, False)
                            Case "A"
                                SettingCombo1.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.AnswerSettings, False)
                        End Select

                        SettingCombo1.Visible = True
                        SettingCombo1.BringToFront()
                        SettingCombo1.Focus()
                    ' Opens the folder dialog for one of two rows. The Select below matches
                    ' lvItem.Text against localized display strings, so a row whose text differs
                    ' opens nothing.
                    Case "dirdialog"
                        'This is here as a quick-fix to prevent the settings menu from doing stuff when the filedialog is open.
                        m_bInUse = True
                        Dim DirDlgView As New frmDirDialog
                        Select Case lvItem.Text
                            Case ControlModule.DISPLAYTEXT("TPSavePath")
                                DirDlgView.txtRealTimeBackup.Text = ControlModule.m_oSettings.PresentationSettings.TPSavePath
                                DirDlgView.btnTurnOffRTB.Text = CStr(ControlModule.DISPLAYTEXT("frmDirDialog-DefaultPath"))
                                DirDlgView.lblRealTimeBackup.Text = ControlModule.DISPLAYTEXT("TPSavePath")
                                DirDlgView.btnApply.Text = ControlModule.DISPLAYTEXT("frmDirDialog-Apply")
                                DirDlgView.btnCancel.Text = ControlModule.DISPLAYTEXT("frmDirDialog-Cancel")
                                DirDlgView.ShowDialog()
                                ' The save path is stored only on OK. The participant list is then
                                ' re-selected to the localized "Auto" entry.
                                If Windows.Forms.DialogResult.OK = DirDlgView.DialogResult Then
                                    lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, DirDlgView.txtRealTimeBackup.Text, False, SettingTypes.PresentationSettings, False)
                                    ' Val reads the leading number of the host version string, so
                                    ' "12.0" gives 12 and takes the task-pane route. Lower values
                                    ' refresh the toolbar lists and select the entry there.
                                    If Val(ControlModule.PPApp.Version) > 11 Then
                                        ControlModule.m_oAnsTaskPane.UpdatePartListCombo(ControlModule.DISPLAYTEXT("Auto"), False)
                                    Else
                                        ControlModule.m_oToolBarMenus.FillParticipantLists()
                                        ControlModule.m_oToolBarMenus.SelectListFromName(ControlModule.DISPLAYTEXT("Auto"), False)
                                    End If
                                End If
                            Case ControlModule.DISPLAYTEXT("RealTimeBackupPath")
                                DirDlgView.txtRealTimeBackup.Text = ControlModule.m_oSettings.PresentationSettings.RealTimeBackupPath
                                DirDlgView.btnTurnOffRTB.Text = CStr(ControlModule.DISPLAYTEXT("frmDirDialog-TurnOffRealTimePath"))
                                DirDlgView.lblRealTimeBackup.Text = CStr(ControlModule.DISPLAYTEXT("frmDirDialog-RealTimePath"))
                                DirDlgView.btnApply.Text = ControlModule.DISPLAYTEXT("frmDirDialog-Apply")
                                DirDlgView.btnCancel.Text = ControlModule.DISPLAYTEXT("frmDirDialog-Cancel")
                                DirDlgView.ShowDialog()
                                If Windows.Forms.DialogResult.OK = DirDlgView.DialogResult Then _
                                    lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, DirDlgView.txtRealTimeBackup.Text, False, SettingTypes.PresentationSettings, False)
                        End Select
                        DirDlgView = Nothing
                        ' The flag is cleared only on this normal path. If anything above throws,
                        ' it stays True and every later click is ignored at the top of the
                        ' handler.
                        m_bInUse = False
                    ' Stores the picked colour as an "R,G,B" string. The returned cell text is
                    ' then parsed with CInt as a packed ARGB integer to tint the cell and is
                    ' finally rewritten back to "R,G,B" form.
                    Case "color"
                        Dim frmColor As New frmColors
                        Dim sRGBstring As String

                        frmColor.ShowDialog()
                        ' ColorIndex of -1 or less is treated as no choice, and nothing is stored.
                        If frmColor.ColorIndex > -1 Then
                            Dim col As Integer = frmColor.ColorIndex
                            Dim sColIndex As String = col.ToString
                            sRGBstring = frmColor.SelectedColor.R.ToString & "," & frmColor.SelectedColor.G.ToString & "," & frmColor.SelectedColor.B.ToString
                            lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, sRGBstring, False, SettingTypes.PresentationSettings, False)
                            lvItem.SubItems(1).BackColor = Color.FromArgb(CInt(lvItem.SubItems(1).Text))
                            ' ToArgb is signed, so opaque colours are negative. Opaque black,
                            ' -16777216, is below -8000000 and gets white text, while opaque
                            ' white, -1, gets black text.
                            If lvItem.SubItems(1).BackColor.ToArgb < -8000000 And Not lvItem.SubItems(1).BackColor.ToArgb = 0 Then
                                lvItem.SubItems(1).ForeColor = Color.White
                            Else
                                lvItem.SubItems(1).ForeColor = Color.Black
                            End If
                            lvItem.SubItems(1).Text = Color.FromArgb(CInt(lvItem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvItem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvItem.SubItems(1).Text)).B.ToString

                        End If

                        frmColor = Nothing

                    Case "gridsize"
                        Dim gridForm As New frmGridSize
                        Dim strArrSize() As String
                        ' The cell text must hold "width,height". Without a comma, Split returns
                        ' one element and the strArrSize(1) read throws.
                        strArrSize = Split(lvItem.SubItems(1).Text, ",")
                        gridForm.txtWidth.Text = strArrSize(0)
                        gridForm.txtHeight.Text = strArrSize(1)

                        gridForm.ShowDialog()
                        ' The dialog's result is not checked. The cell is refreshed with a read
                        ' call however the dialog was closed.
                        lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, False, "", False, SettingTypes.PresentationSettings, False)
                        gridForm = Nothing

                    Case "deviceidselect"
                        Dim pcardFrm As New frmPCardSync
                        pcardFrm.ShowDialog()
                        ' The shared text box is emptied before the device dialog result is
                        ' examined. The device ID is stored only on OK.
                        txtSettings.Text = ""
                        If (pcardFrm.DialogResult = Windows.Forms.DialogResult.OK) Then
                            lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, pcardFrm.DeviceID, False, SettingTypes.PresentationSettings, False)
                        End If

                    ' Same overlay as the "text" case but read-only, so the value can be viewed or
                    ' copied without being edited.
                    Case "readonlytext"
                        txtSettings.Bounds = lvItem.SubItems(1).Bounds
                        If Me.SettingsView.IsMirrored Then
                            txtSettings.Width -= 5
                            txtSettings.Left = Me.SettingsView.Width - txtSettings.Left - txtSettings.Width - 5
                        Else
                            txtSettings.Width -= 5
                            txtSettings.Left += 5
                        End If

                        ' This second adjustment stacks on the one above. In the unmirrored case
                        ' the box ends up 10 pixels narrower and 10 pixels further right than the
                        ' cell, for example a cell at Left 150 and width 100 gives Left 160 and
                        ' width 90.
                        txtSettings.Width -= 5
                        txtSettings.Left += 5

                        ' VB Case blocks do not fall through, so "P" and "T" do nothing, just like
                        ' "S". The text box then keeps the text it last showed.
                        Select Case TVSelection.SelectedNode.Tag
                            Case "W"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.WagerSlideSettings, False)
                            Case "TR"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)
                            Case "RD"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.PresentationSettings, False)
                            Case "Pres"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.PresentationSettings, False)
                            Case "Q", "QPR", "RO"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)

                            Case "P"
                            Case "T"
                            Case "S"
                                'Nothing

                            Case "R"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)

                            Case "E", "F", "N"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.TextSlideSettings, False)
                            Case "M"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.M2MSlideSettings, False)
                            Case "A"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.AnswerSettings, False)
                        End Select

                        txtSettings.ReadOnly = True
                        txtSettings.Visible = True
                        txtSettings.BringToFront()
                        txtSettings.Focus()
                    ' Editable overlay over the value cell. Committing the typed value happens
                    ' outside this method.
                    Case "text"
                        txtSettings.Bounds = lvItem.SubItems(1).Bounds
                        If Me.SettingsView.IsMirrored Then
                            txtSettings.Width -= 5
                            txtSettings.Left = Me.SettingsView.Width - txtSettings.Left - txtSettings.Width - 5
                        Else
                            txtSettings.Width -= 5
                            txtSettings.Left += 5
                        End If

                        ' Adds a further 5 pixels of shrink and shift on top of the mirrored or
                        ' unmirrored adjustment just made.
                        txtSettings.Width -= 5
                        txtSettings.Left += 5

                        Select Case TVSelection.SelectedNode.Tag
                            Case "W"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.WagerSlideSettings, False)
                            Case "TR"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)
                            Case "RD"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.PresentationSettings, False)
                            Case "Pres"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.PresentationSettings, False)
                            Case "Q", "QPR", "RO"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)

                            Case "P"
                            Case "T"
                            Case "S"
                                'Nothing

                            Case "R"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.SlideSettings, False)

                            Case "E", "F", "N"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.TextSlideSettings, False)
                            Case "M"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.M2MSlideSettings, False)
                            Case "A"
                                txtSettings.Text = GetSettingValue(lvItem.Name, False, "", True, SettingTypes.AnswerSettings, False)
                        End Select

                        ' ReadOnly must be reset here, because the "readonlytext" case leaves the
                        ' same shared text box read-only.
                        txtSettings.ReadOnly = False
                        txtSettings.Visible = True
                        txtSettings.BringToFront()
                        txtSettings.Focus()
                    ' OK stores the chosen sound file. Any other result stores an empty string, so
                    ' cancelling clears an existing sound.
                    Case "sound"
                        CountdownSoundDlg.Filter = ControlModule.DISPLAYTEXT("TBar-AddSndFilter") & " (*.aiff; *.au; *.mid; *.midi; *.mp3; *.wav; *.wma)|*.aiff;*.au;*.mid;*.midi;*.mp3;*.wav;*.wma"
                        If CountdownSoundDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' Only these node Tags map to a group. For any other Tag, neither the
                            ' setting nor the cell changes.
                            Select Case TVSelection.SelectedNode.Tag
                                Case "Q", "QPR", "RO", "W"
                                    lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, CountdownSoundDlg.FileName, False, SettingTypes.SlideSettings, False)
                                Case "M"
                                    lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, CountdownSoundDlg.FileName, False, SettingTypes.M2MSlideSettings, False)
                                Case "E", "F", "N"
                                    lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, CountdownSoundDlg.FileName, False, SettingTypes.TextSlideSettings, False)
                            End Select
                        Else
                            Select Case TVSelection.SelectedNode.Tag
                                Case "Q", "QPR", "RO", "W"
                                    lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, "", False, SettingTypes.SlideSettings, False)
                                Case "M"
                                    lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, "", False, SettingTypes.M2MSlideSettings, False)
                                Case "E", "F", "N"
                                    lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, "", False, SettingTypes.TextSlideSettings, False)
                            End Select
                        End If

                    ' Unlike "color", this stores the colour index string, not "R,G,B". The
                    ' returned text is parsed with CInt for the tint and then shown as "R,G,B".
                    Case "chartcolors"
                        Dim frmColor As New frmColors
                        Dim sRGBstring As String

                        frmColor.ShowDialog()
                        If frmColor.ColorIndex > -1 Then
                            ' The "Pres" node stores into the presentation group, and every other
                            ' node stores into the slide group. The tint and text logic is the
                            ' same in both branches.
                            If TVSelection.SelectedNode.Tag = "Pres" Then
                                Dim col As Integer = frmColor.ColorIndex
                                Dim sColIndex As String = col.ToString
                                sRGBstring = frmColor.SelectedColor.R.ToString & "," & frmColor.SelectedColor.G.ToString & "," & frmColor.SelectedColor.B.ToString
                                lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, sColIndex, False, SettingTypes.PresentationSettings, False)
                                lvItem.SubItems(1).BackColor = Color.FromArgb(CInt(lvItem.SubItems(1).Text))
                                ' Same signed-ARGB cutoff as the "color" case: a value below
                                ' -8000000 selects white text.
                                If lvItem.SubItems(1).BackColor.ToArgb < -8000000 And Not lvItem.SubItems(1).BackColor.ToArgb = 0 Then
                                    lvItem.SubItems(1).ForeColor = Color.White
                                Else
                                    lvItem.SubItems(1).ForeColor = Color.Black
                                End If
                                lvItem.SubItems(1).Text = Color.FromArgb(CInt(lvItem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvItem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvItem.SubItems(1).Text)).B.ToString
                            Else
                                Dim col As Integer = frmColor.ColorIndex
                                Dim sColIndex As String = col.ToString
                                sRGBstring = frmColor.SelectedColor.R.ToString & "," & frmColor.SelectedColor.G.ToString & "," & frmColor.SelectedColor.B.ToString
                                lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, sColIndex, False, SettingTypes.SlideSettings, False)
                                lvItem.SubItems(1).BackColor = Color.FromArgb(CInt(lvItem.SubItems(1).Text))
                                ' Same cutoff again for the slide-group branch.
                                If lvItem.SubItems(1).BackColor.ToArgb < -8000000 And Not lvItem.SubItems(1).BackColor.ToArgb = 0 Then
                                    lvItem.SubItems(1).ForeColor = Color.White
                                Else
                                    lvItem.SubItems(1).ForeColor = Color.Black
                                End If
                                lvItem.SubItems(1).Text = Color.FromArgb(CInt(lvItem.SubItems(1).Text)).R.ToString & "," & Color.FromArgb(CInt(lvItem.SubItems(1).Text)).G.ToString & "," & Color.FromArgb(CInt(lvItem.SubItems(1).Text)).B.ToString
                            End If
                        End If

                        ' Only the local reference is dropped here. The form object is not
                        ' disposed by this method.
                        frmColor = Nothing
                End Select
            End If
        End If
    End Sub
End Class
End Namespace
