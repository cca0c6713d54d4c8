' Builds a navigation tree of settings targets from the open PowerPoint presentation and sends
' each tree selection to the matching settings fill routine. FillTreeView adds two fixed root
' nodes, then one node per tagged slide, with a Tag string giving its kind, and child answer nodes
' under question slides. TVSelection_AfterSelect and optAdvanced_CheckedChanged both branch on
' that Tag, so the strings written in FillTreeView must match the Case labels in both handlers.
' PositionCombo places SettingCombo1 over the value column of the selected SettingsView row.
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds TVSelection from scratch and sets m_bHasSlides when at least one question-style
    ''' slide is found. Slides without a SlideGUID tag are skipped. A slide whose title shape is
    ''' missing is also skipped, because the exception is swallowed before any node is added.
    ''' </summary>
    Private Sub FillTreeView()

        Dim tmpNode As TreeNode
        Dim slide As PowerPoint.Slide
        ' Declared outside the loop but assigned again for every question-style slide, on either
        ' the success or the failure path, so no value carries over from an earlier slide.
        Dim bPriorityRanking As Boolean = False

        ' BeginUpdate and EndUpdate bracket the rebuild so the control is not redrawn once for
        ' each node added.
        TVSelection.BeginUpdate()
        TVSelection.Nodes.Clear()

        ' These two fixed roots always come first, and their Tags "RD" and "Pres" select the
        ' device and presentation panels.
        TVSelection.Nodes.Add(DISPLAYTEXT("Setup-RespDev")).Tag = "RD"
        TVSelection.Nodes.Add(DISPLAYTEXT("Settings-Presentation")).Tag = "Pres"

        ' With no presentation open, ActivePresentation would not be usable, so only the two fixed
        ' roots are shown.
        If PPApp.Presentations.Count > 0 Then
            For Each slide In PPApp.ActivePresentation.Slides

                If slide.Tags("SlideGUID") <> "" Then

                    ' Reset so that if Nodes.Add fails for this slide, the answer loop below
                    ' cannot attach answers to the previous slide's node. Instead tmpNode.Index
                    ' throws inside that loop's Try, and no answers are added.
                    tmpNode = Nothing

                    Select Case slide.Tags("SlideType")

                        Case "Q", "E", "F", "M", "W"

                            m_bHasSlides = True

                            ' ADD SLIDE NODE TO TREEVIEW
                            Try
                                ' The node text is the slide index, two spaces, then the question
                                ' text. For example, slide 3 asking "Pick one" gives "3  Pick
                                ' one".
                                tmpNode = TVSelection.Nodes.Add(slide.SlideIndex & "  " & slide.Shapes("TPQuestion").TextFrame.TextRange.Text)

                                Try
                                    ' This match is exact and case-sensitive ("True"), unlike the
                                    ' LCase checks below. A missing tag or one that cannot be
                                    ' converted falls to the Catch and counts as not ranked.
                                    bPriorityRanking = IIf(slide.Tags("PriorityRanking").ToString = "True", True, False)
                                Catch ex As Exception

                                    bPriorityRanking = False

                                End Try

                                ' Priority order: priority ranking wins, then responses-only, then
                                ' numeric, which applies only to "F" slides. Otherwise the raw
                                ' SlideType becomes the Tag. For example, an "F" slide with
                                ' NumericResponse "TRUE" and ResponsesOnly unset gets "N".
                                If bPriorityRanking Then

                                    tmpNode.Tag = "QPR"

                                ElseIf LCase(slide.Tags("ResponsesOnly")) = "true" Then

                                    tmpNode.Tag = "RO"

                                ElseIf LCase(slide.Tags("NumericResponse")) = "true" AndAlso (slide.Tags("SlideType").ToString = "F") Then

                                    tmpNode.Tag = "N"

                                Else

                                    tmpNode.Tag = slide.Tags("SlideType").ToString

                                End If
                                ' CrLf is replaced before lone CR so a CR LF pair becomes one
                                ' space, not two. This keeps each node on a single line.
                                tmpNode.Text = Replace(tmpNode.Text, vbCrLf, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbCr, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbTab, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbVerticalTab, " ")

                            Catch ex As Exception

                            End Try

                        ' Leaderboard and responder slides take their label from the TPBoardTitle
                        ' shape, and the SlideType itself is used as the Tag.
                        Case "P", "T", "S"

                            ' ADD SLIDE NODE TO TREEVIEW
                            Try
                                tmpNode = TVSelection.Nodes.Add(slide.SlideIndex & "  " & slide.Shapes("TPBoardTitle").TextFrame.TextRange.Text)
                                tmpNode.Tag = slide.Tags("SlideType").ToString
                                tmpNode.Text = Replace(tmpNode.Text, vbCrLf, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbCr, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbTab, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbVerticalTab, " ")
                            Catch ex As Exception

                            End Try

                        ' Racing slides read their label from TPRacingTitle instead.
                        Case "TR"

                            ' ADD SLIDE NODE TO TREEVIEW
                            Try
                                tmpNode = TVSelection.Nodes.Add(slide.SlideIndex & "  " & slide.Shapes("TPRacingTitle").TextFrame.TextRange.Text)
                                tmpNode.Tag = slide.Tags("SlideType").ToString
                                tmpNode.Text = Replace(tmpNode.Text, vbCrLf, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbCr, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbTab, " ")
                                tmpNode.Text = Replace(tmpNode.Text, vbVerticalTab, " ")
                            Catch ex As Exception

                            End Try

                    End Select

                    ' A second pass over the same slide adds answer children, which rely on
                    ' tmpNode from the first Select.
                    Select Case slide.Tags("SlideType")
                        Case "Q", "QPR"

                            Dim iNum As Integer
                            Dim tmpAnswerNode As TreeNode
                            Dim s As String
                            Dim tRange As PowerPoint.TextRange
                            s = ""
                            ' ADD ANSWERS
                            iNum = 1
                            Try

                                ' Each paragraph of the TPAnswers shape becomes one child node,
                                ' numbered from 1. A failure partway keeps the answers already
                                ' added and stops at the failing one.
                                For Each tRange In slide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs

                                    ' Val takes the leading number of the version string, so
                                    ' "16.0" gives 16. Above 11, lone CRs are stripped as well as
                                    ' CrLf pairs.
                                    If Val(PPApp.Version) > 11 Then
                                        ' 2015-09-20 STRIP NEW LINES IN ANSWER, OTHERWISE SUBSEQUENT TEXT EFFECTS WILL NOT BE APPLIED
                                        s = tRange.Text.Replace(vbCrLf, "")
                                        s = Replace(s, vbCr, "")
                                        ' Indexing the root collection by tmpNode.Index finds the
                                        ' question node just added for this slide.
                                        tmpAnswerNode = TVSelection.Nodes(tmpNode.Index).Nodes.Add(iNum.ToString + "  " + s)
                                    Else
                                        tmpAnswerNode = TVSelection.Nodes(tmpNode.Index).Nodes.Add(iNum.ToString + "  " + tRange.Text.Replace(vbCrLf, ""))
                                    End If

                                    ' Answer nodes are tagged "A", which both handlers map to
                                    ' SettingTypes.AnswerSettings.
                                    tmpAnswerNode.Tag = "A"
                                    tmpAnswerNode.Text = Replace(tmpAnswerNode.Text, vbCrLf, " ")
                                    tmpAnswerNode.Text = Replace(tmpAnswerNode.Text, vbCr, " ")
                                    tmpAnswerNode.Text = Replace(tmpAnswerNode.Text, vbTab, " ")
                                    tmpAnswerNode.Text = Replace(tmpAnswerNode.Text, vbVerticalTab, " ")
                                    iNum = iNum + 1
                                Next
                            Catch ex As Exception

                            End Try
                            tRange = Nothing

                    End Select

                End If

            Next

        End If

        ' Expanded so every answer child is visible without the user opening its question node.
        TVSelection.ExpandAll()
        TVSelection.EndUpdate()

        ' Drops the reference to the last slide COM object visited by the loop.
        slide = Nothing


    End Sub
    ''' <summary>
    ''' Routes the newly selected node to its settings panel. The three buttons are hidden first,
    ''' and only "Pres" shows one again (Restore Defaults). "W" and "TR" always pass False as the
    ''' first argument, so the advanced toggle does not affect them. The trailing flags mark
    ''' variants that share a SettingType: the third is True for "F" and "N", the fourth for "QPR",
    ''' the fifth for "RO", and the sixth only for "N".
    ''' </summary>
    Public Sub TVSelection_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVSelection.AfterSelect

        btnRestoreDefaults.Visible = False
        btnDefaults.Visible = False
        btnApplyAll.Visible = False

        ' Tag is an Object compared with string labels. A node whose Tag matches no Case leaves
        ' the panel unchanged and the buttons hidden.
        Select Case TVSelection.SelectedNode.Tag

            Case "W"

                FillSlideSettings(False, SettingTypes.WagerSlideSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "TR"

                FillSlideSettings(False, SettingTypes.RacingSlideSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "RD"

                FillResponseDeviceSettings(optAdvanced.Checked)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "Pres"

                FillPresSettings(optAdvanced.Checked, SettingTypes.PresentationSettings)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""
                btnRestoreDefaults.Visible = True


            Case "Q"

                ' SettingsView.Tag is set to "Slides" only for the "Q", "QPR" and "RO" question
                ' variants.
                SettingsView.Tag = "Slides"
                FillSlideSettings(optAdvanced.Checked, SettingTypes.SlideSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "QPR"
                SettingsView.Tag = "Slides"
                FillSlideSettings(optAdvanced.Checked, SettingTypes.SlideSettings, False, True, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "RO"

                SettingsView.Tag = "Slides"
                FillSlideSettings(optAdvanced.Checked, SettingTypes.SlideSettings, False, False, True, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "P"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.PartLeaderboardSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "T"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.TeamLeaderboardSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "S"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.FastestRespondersSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "R"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.RankingSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "E"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.TextSlideSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "F"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.TextSlideSettings, True, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""


            Case "N"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.TextSlideSettings, True, False, False, True)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "M"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.M2MSlideSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "A"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.AnswerSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

        End Select


    End Sub
    ''' <summary>
    ''' Fills the current panel again when the advanced toggle changes, using the same Tag-to-call
    ''' mapping as AfterSelect. It does not change button visibility, and its "Pres" case leaves the
    ''' description labels as they are. "W" and "TR" have no case here, which is consistent with
    ''' their ignoring the toggle.
    ''' </summary>
    Private Sub optAdvanced_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAdvanced.CheckedChanged


        ' If no node is selected, the handler exits early, so the toggle is not saved to the
        ' presentation settings either.
        If TVSelection.SelectedNode Is Nothing Then
            Exit Sub
        End If

        Select Case TVSelection.SelectedNode.Tag


            Case "RD"
                FillResponseDeviceSettings(optAdvanced.Checked)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "Pres"

                FillPresSettings(optAdvanced.Checked, SettingTypes.PresentationSettings)

            Case "Q"

                SettingsView.Tag = "Slides"
                FillSlideSettings(optAdvanced.Checked, SettingTypes.SlideSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "QPR"
                SettingsView.Tag = "Slides"
                FillSlideSettings(optAdvanced.Checked, SettingTypes.SlideSettings, False, True, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "RO"

                SettingsView.Tag = "Slides"
                FillSlideSettings(optAdvanced.Checked, SettingTypes.SlideSettings, False, False, True, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "P"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.PartLeaderboardSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "T"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.TeamLeaderboardSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "S"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.FastestRespondersSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "R"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.RankingSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "E"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.TextSlideSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "F"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.TextSlideSettings, True, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "N"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.TextSlideSettings, True, False, False, True)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""


            Case "M"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.M2MSlideSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

            Case "A"

                FillSlideSettings(optAdvanced.Checked, SettingTypes.AnswerSettings, False, False, False, False)
                lblSettingDesc.Text = ""
                lblSettingDescTitle.Text = ""

        End Select

        ' Saves the chosen view so AdvancedSettingsView reflects the last toggle made while a node
        ' was selected.
        m_oSettings.PresentationSettings.AdvancedSettingsView = optAdvanced.Checked

    End Sub
    ''' <summary>
    ''' Places SettingCombo1 over the second column of the first selected SettingsView row. It takes
    ''' top and height from the row and left and width from subitem 1, with 5 added to the width.
    ''' With nothing selected, the combo keeps its previous position and visibility.
    ''' </summary>
    Private Sub PositionCombo()

        If SettingsView.SelectedItems.Count > 0 Then
            SettingCombo1.Top = SettingsView.SelectedItems.Item(0).Bounds.Top
            SettingCombo1.Left = SettingsView.SelectedItems.Item(0).SubItems(1).Bounds.Left
            SettingCombo1.Width = SettingsView.SelectedItems.Item(0).SubItems(1).Bounds.Width + 5
            SettingCombo1.Height = SettingsView.SelectedItems.Item(0).Bounds.Height
            If SettingCombo1.Visible = False Then SettingCombo1.Visible = True
        End If


    End Sub

End Class
End Namespace
