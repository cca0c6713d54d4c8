' Drives the later steps of the export wizard on the session form. On entering step 2,
' ChangeExportStep reads which data groups to export, either from the QnAView checkboxes or from a
' saved scheme. It then loads and enables the matching views and snapshots a few settings. On
' advancing, it compares those snapshots with the current settings: any difference sets
' m_bChanged, calls CloseScheme to warn that the scheme no longer applies, and makes CollectData
' rebuild the DataView list of export columns. CollectData adds one list item per column group
' and, when a saved order is pending, moves items to their saved positions and inserts join and
' blank markers, using ItemOrderText to turn order entry names into list keys.
Option Strict Off
Option Explicit On

Imports stdole
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form


#Region "Export Data Variables"
#End Region
#Region "Export Subs"
    ''' <summary>
    ''' Each call sets up the step given: 2 loads choices and data, 3 commits them and builds a
    ''' preview, and 4 builds the final export. m_ExportVersion is reset to "2006" and the stop flag
    ''' is cleared on every call, so a stop raised in an earlier call never blocks this one.
    ''' </summary>
    Private Sub ChangeExportStep(ByVal stepto As Integer)
        '2006 is the default version
        m_ExportVersion = "2006"

        Dim i As Integer
        Dim bFound As Boolean
        Dim bScoreFmt0 As Boolean
        Dim bScoreFmt1 As Boolean
        Dim bScoreFmt2 As Boolean
        m_bStopExportStep = False

        Select Case stepto
            Case 2
                InitValues()
                If ChkUseSchemes.Checked = False Then 'relies only on checked items
                    ' Row position, not row text, decides which flag each QnAView row sets; rows
                    ' past index 4 match no Case and set nothing.
                    For i = 0 To QnAView.Items.Count - 1
                        Select Case i
                            Case 0 'questions
                                If QnAView.Items(i).Checked Then
                                    m_tGroups.QnAInfo = True
                                Else
                                    m_tGroups.QnAInfo = False
                                End If
                            Case 1 'participants
                                If QnAView.Items(i).Checked Then
                                    m_tGroups.ParInfo = True
                                Else
                                    m_tGroups.ParInfo = False
                                End If
                            Case 2 'results
                                If QnAView.Items(i).Checked Then
                                    m_tGroups.ResInfo = True
                                Else
                                    m_tGroups.ResInfo = False
                                End If
                            Case 3 'scores
                                If QnAView.Items(i).Checked Then
                                    m_tGroups.Scores = True
                                Else
                                    m_tGroups.Scores = False
                                End If
                            Case 4 ' headers
                                If QnAView.Items(i).Checked Then
                                    m_tGroups.IncludeHeaders = True
                                Else
                                    m_tGroups.IncludeHeaders = False
                                End If

                        End Select
                    Next i
                Else
                    ' Using schemes needs a selected scheme. With none, the sub returns before the
                    ' panel switch below, so step 1 stays on screen.
                    If SchemeView.Items.Count = 0 Or SchemeView.SelectedItems.Count = 0 Then
                        TPMessageBox(DISPLAYTEXT("ChgExStepNoScheme"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    'load scheme parameters and set member variables
                    'load icons into the preview box on the appropriate tabs
                    ApplyScheme(SchemeView.SelectedItems(0).Text)
                End If
                pnlExportStep1.Visible = False
                pnlExportStep2.Visible = True
                If m_tGroups.QnAInfo Then
                    Application.DoEvents()
                    QuestionView.Enabled = True
                Else
                    QuestionView.Enabled = False
                End If
                ' LoadQuestion's result gates the rest: when it returns False the form closes
                ' instead of filling step 2. The participant and response loads below run whatever
                ' the flags say; only the enabling of views follows the flags.
                If LoadQuestion() Then
                    If m_tGroups.ParInfo Then
                        Application.DoEvents()
                        Partview.Enabled = True
                    Else
                        Partview.Enabled = False
                    End If
                    LoadPartInfo()
                    If m_tGroups.IncludeHeaders Then
                        For i = 0 To tabHeaders.Controls.Count - 1
                            tabHeaders.Controls(i).Enabled = True
                        Next i
                    Else
                        For i = 0 To tabHeaders.Controls.Count - 1
                            tabHeaders.Controls(i).Enabled = False
                        Next i
                    End If
                    If m_tGroups.ResInfo Then
                        Application.DoEvents()
                        pnlResults.Enabled = True
                    Else
                        pnlResults.Enabled = False
                    End If
                    LoadResponses()
                    If m_tGroups.Scores Then
                        Application.DoEvents()
                        Bonusview.Enabled = True
                        Panel3.Enabled = True
                        Panel4.Enabled = True
                        pnlScore.Enabled = True
                        ' LoadBonusView runs only while ScoresLoaded is False, so returning to
                        ' step 2 doesn't reload scores once that flag is set.
                        If m_tExInfo.ScoresLoaded = False Then
                            LoadBonusView()
                        End If
                    Else
                        Bonusview.Enabled = False
                        Panel3.Enabled = False
                        Panel4.Enabled = False
                        pnlScore.Enabled = False
                    End If
                    m_bDataLoaded = True
                    FillResults()
                    'check whether the tab pages in tabdata should be active
                    'if not disable current tab if it's set to this one
                    If Not m_tGroups.ParInfo And Not m_tGroups.QnAInfo And Not m_tGroups.ResInfo And Not m_tGroups.Scores And Not m_tGroups.IncludeHeaders Then
                        TabData.Enabled = False
                    Else
                        TabData.Enabled = True
                        Application.DoEvents()
                    End If
                    Application.DoEvents()
                    ' These snapshots are the baseline that step 3 compares against to detect
                    ' changes: whether any question is checked, the participant flag, the layout
                    ' orientation and the answers option.
                    m_bQSelected = False
                    For i = 0 To QuestionView.Items.Count - 1
                        If QuestionView.Items(i).Checked = True Then
                            m_bQSelected = True
                        End If
                    Next i
                    m_bPSelected = False
                    m_bHSelected = optHorizontal.Checked

                    ChangeScoreValues()
                    'set everything to on by default
                    optAnsAll.Checked = True
                    m_bASelected = optAnsNone.Checked
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                Else
                    Me.Close()
                End If
            Case 3 'done for now step 2 goes to step 3
                bFound = False
                ' Recomputes whether any question is checked, for comparison with the step 2
                ' baseline.
                For i = 0 To QuestionView.Items.Count - 1
                    If QuestionView.Items(i).Checked Then
                        bFound = True
                    End If
                Next i
                'check if any question-related items have been altered
                'if so, set the changed flag to yes
                If m_bQSelected <> bFound Then
                    m_bChanged = True
                    'set the current scheme to unactive
                    CloseScheme()
                End If
                If m_bASelected <> optAnsNone.Checked Then
                    m_bChanged = True
                    'set the current scheme to unactive
                    CloseScheme()
                End If
                ' m_bPSelected starts False at step 2; when it is True here, participants count as
                ' changed, and the flag is reset so the next pass starts clean.
                If m_bPSelected Then
                    m_bChanged = True
                    'deselect participant checked flag
                    m_bPSelected = False
                    'set the current scheme to unactive
                    CloseScheme()
                End If
                If optHorizontal.Checked <> m_bHSelected Then
                    m_bChanged = True
                    'set the current scheme to unactive
                    CloseScheme()
                End If

                'transfer stuff from tgroups to texport
                m_tExport.Questions = m_tGroups.QnAInfo
                ' The group flags reach m_tExport only here, so edits made on step 2 take effect
                ' only when the user advances.
                m_tExport.Participants = m_tGroups.ParInfo
                m_tExport.Responses = m_tGroups.ResInfo
                m_tExport.Scores = m_tGroups.Scores
                m_tExport.IncludeHeaders = m_tGroups.IncludeHeaders

                'set up scale info
                UpdateScale(1, CInt(txtScale1.Text))
                UpdateScale(2, CInt(txtScale2.Text))
                UpdateScale(3, CInt(txtScale3.Text))
                UpdateScale(4, CInt(txtScale4.Text))
                UpdateScale(5, CInt(txtScale5.Text))

                'set score format and whether to show by answer
                bScoreFmt0 = chkScoreFormat0.Checked
                bScoreFmt1 = chkScoreFormat1.Checked
                bScoreFmt2 = chkScoreFormat2.Checked
                'no score formats are checked
                If bScoreFmt0 = False And bScoreFmt1 = False And bScoreFmt2 = False Then
                    m_tExport.ScoreFormat = 0
                    'Response-only checked
                ElseIf bScoreFmt0 = True And bScoreFmt1 = False And bScoreFmt2 = False Then
                    m_tExport.ScoreFormat = 1 'Response only
                ElseIf bScoreFmt0 = False And bScoreFmt1 = True And bScoreFmt2 = False Then
                    m_tExport.ScoreFormat = 2 'Points only
                ElseIf bScoreFmt0 = False And bScoreFmt1 = False And bScoreFmt2 = True Then
                    m_tExport.ScoreFormat = 3 'Values only
                ElseIf bScoreFmt0 = True And bScoreFmt1 = True And bScoreFmt2 = True Then
                    m_tExport.ScoreFormat = 4 ' All three
                ElseIf bScoreFmt0 = True And bScoreFmt1 = True And bScoreFmt2 = False Then
                    m_tExport.ScoreFormat = 5 'Response and points
                ElseIf bScoreFmt0 = False And bScoreFmt1 = True And bScoreFmt2 = True Then
                    m_tExport.ScoreFormat = 6 'Point and Values
                ElseIf bScoreFmt0 = True And bScoreFmt1 = False And bScoreFmt2 = True Then
                    m_tExport.ScoreFormat = 7  'Response and Values
                End If

                If optHorizontal.Checked Then
                    m_tExport.HorizontalResults = True
                Else
                    m_tExport.HorizontalResults = False
                End If


                'find list of items to export in datetime order
                'based on questions, responses, scores, participants
                If m_bChanged Then
                    ' The list is rebuilt only when a change was detected. If m_bStopExportStep is
                    ' set afterwards, the step ends with step 2 still showing and m_bChanged still
                    ' True, so the next attempt collects again.
                    CollectData()
                    If m_bStopExportStep Then Exit Sub
                    m_bChanged = False
                End If

                'set up score values
                m_tScale.TotalPoints = Val(txtTotpoints.Text)

                If m_bDataLoaded Then
                    ' The preview is built once before step 3 is shown and once after, each time
                    ' only when the step 2 data loaded.
                    BuildExport(True)
                    Application.DoEvents()
                End If

                pnlExportStep2.Visible = False
                pnlExportStep3.Visible = True
                DataView.Focus()
                ' Selecting the first row throws when DataView is empty; the Try lets the step
                ' finish with nothing selected.
                Try
                    DataView.Items(0).Selected = True
                Catch
                    ' just in case.
                End Try

                If m_bDataLoaded Then
                    BuildExport(True)
                    Application.DoEvents()
                End If

            Case 4
                ' The progress bar is reset before the final build, which passes False where the
                ' step 3 preview passes True.
                PBar.Value = 0
                Application.DoEvents()
                BuildExport(False)
                Application.DoEvents()
                pnlExportStep3.Visible = False
                pnlExportStep4.Visible = True
        End Select
    End Sub
    Public Sub CloseScheme()

        ' The literal "none" marks that no scheme is active. This sub only warns and unchecks the
        ' scheme box; it doesn't change m_sCurScheme.
        If m_sCurScheme <> "none" Then
            TPMessageBox(DISPLAYTEXT("ClSchemeMod") & vbCrLf & DISPLAYTEXT("ClSchemeMustSv"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ChkUseSchemes.Checked = False
        End If
    End Sub
    Private Sub CollectData()
        Dim a As Integer
        Dim b As Integer
        Dim vDiff As Integer
        Dim vFrom As Integer
        Dim vTo As Integer
        Dim vIndex As Integer
        Dim NewItem As ListViewItem
        Dim curItem As String
        Dim blnJoin As Boolean
        Dim curText As String

        ' The list is rebuilt from scratch each time. Items are added with a key equal to their
        ' text, so the order code below can find them again by IndexOfKey.
        DataView.Items.Clear()
        'add questions
        If m_tGroups.QnAInfo Then
            ' A single Question item stands for all questions: the loop stops at the first checked
            ' question and adds nothing if none is checked. The Answers item follows it only when
            ' ShowAnswers is on.
            For a = 0 To QuestionView.Items.Count - 1
                If QuestionView.Items(a).Checked Then
                    NewItem = DataView.Items.Add(DISPLAYTEXT("Ques"), DISPLAYTEXT("Ques"), 12)
                    NewItem.Tag = "Q"
                    NewItem.ForeColor = Color.Blue
                    If m_tExport.ShowAnswers Then
                        NewItem = DataView.Items.Add(DISPLAYTEXT("ColDataAns"), DISPLAYTEXT("ColDataAns"), 12)
                        NewItem.Tag = "A"
                        NewItem.ForeColor = Color.Blue
                    End If
                    Exit For
                End If
            Next a
        End If
        'add participants
        If m_tGroups.ParInfo Then
            ' Each checked participant field gets its own item and keeps the source item's Tag.
            For a = 0 To Partview.Items.Count - 1
                If Partview.Items(a).Checked Then
                    NewItem = DataView.Items.Add(Partview.Items(a).Text, Partview.Items(a).Text, 12)
                    NewItem.Tag = Partview.Items(a).Tag
                End If
            Next a
        End If


        If m_tGroups.Scores Then
            ' Score columns follow the ScoreFormat code set in step 3; code 0 adds no score column
            ' even when the scores group is on.
            If m_tExport.ScoreFormat = 1 Or m_tExport.ScoreFormat = 4 Or m_tExport.ScoreFormat = 5 Or m_tExport.ScoreFormat = 7 Then
                NewItem = DataView.Items.Add(DISPLAYTEXT("ColDataScore%"), DISPLAYTEXT("ColDataScore%"), 12)
                NewItem.Tag = "Sp"
            End If
            If m_tExport.ScoreFormat = 2 Or m_tExport.ScoreFormat = 4 Or m_tExport.ScoreFormat = 5 Or m_tExport.ScoreFormat = 6 Then
                NewItem = DataView.Items.Add(DISPLAYTEXT("ColDataScoreLtr"), DISPLAYTEXT("ColDataScoreLtr"), 12)
                NewItem.Tag = "Sl"
            End If
            If m_tExport.ScoreFormat = 3 Or m_tExport.ScoreFormat = 4 Or m_tExport.ScoreFormat = 6 Or m_tExport.ScoreFormat = 7 Then
                NewItem = DataView.Items.Add(DISPLAYTEXT("ColDataScorePtVal"), DISPLAYTEXT("ColDataScorePtVal"), 12)
                NewItem.Tag = "Sv"
            End If
        End If
        If m_tGroups.ResInfo Then
            NewItem = DataView.Items.Add(DISPLAYTEXT("Resps"), DISPLAYTEXT("Resps"), 12)
            NewItem.Tag = "R"
            ' In horizontal layout the Responses item is shown in blue, like the question items.
            If m_tExport.HorizontalResults Then
                NewItem.ForeColor = Color.Blue
            End If
        End If

        If m_bUseOrder Then
            ' m_bUseOrder is one-shot: it is cleared before the saved order is applied, so later
            ' rebuilds keep the default order unless it is set again.
            m_bUseOrder = False
            ' This first pass only notes whether the saved order holds join (J) or blank (B)
            ' entries. Those items aren't in the list yet, so the sort pass finds no item for them
            ' and skips them.
            For a = 0 To UBound(m_sItemOrder)
                curItem = m_sItemOrder(a).Name
                If curItem = "J" OrElse curItem = "B" Then
                    blnJoin = True
                End If
            Next
            'find which is which
            'sort items in dataview based on m_sItemOrder
            For a = 0 To UBound(m_sItemOrder)
                curItem = m_sItemOrder(a).Name
                curText = ItemOrderText(curItem)
                vIndex = m_sItemOrder(a).Index
                ' Targets past the end are clamped; for example, a saved index of 7 with five
                ' items becomes 4.
                If vIndex > DataView.Items.Count - 1 Then vIndex = DataView.Items.Count - 1
                vDiff = 0
                For b = 0 To DataView.Items.Count - 1
                    If DataView.Items(b).Text = curText Then
                        ' vDiff is the target minus the current position. For example, an item at
                        ' 4 with target 1 gives -3, so three MoveItem(0, ...) calls from positions
                        ' 4, 3 and 2 bring it to 1. vFrom follows the item, and the guards stop at
                        ' the first or last row. Entries are placed in order, so a later move can
                        ' shift an item placed earlier.
                        vDiff = vIndex - b
                        If vDiff = 0 Then
                            Exit For
                        ElseIf vDiff < 0 Then
                            vDiff = vDiff * -1
                            vFrom = b
                            For vTo = 1 To vDiff
                                If vFrom > 0 Then
                                    MoveItem(0, vFrom)
                                End If
                                vFrom = vFrom - 1
                            Next vTo
                        Else
                            vFrom = b
                            For vTo = 1 To vDiff
                                If vFrom < DataView.Items.Count - 1 Then
                                    MoveItem(1, vFrom)
                                End If
                                vFrom = vFrom + 1
                            Next vTo
                        End If
                        Exit For
                    End If
                Next b
            Next a

            If blnJoin Then
                For a = 0 To UBound(m_sItemOrder)
                    curItem = m_sItemOrder(a).Name
                    If curItem = "J" OrElse curItem = "B" Then
                        ' Each J or B marker goes right after the item named by the preceding
                        ' order entry, found by key. If that key isn't in the list, the marker is
                        ' dropped. Join items are inserted without a key, so a marker that follows
                        ' a join finds no anchor.
                        b = DataView.Items.IndexOfKey(ItemOrderText(m_sItemOrder(a - 1).Name))
                        If b >= 0 Then
                            If m_sItemOrder(a).Name = "J" Then
                                ' The join item shows "  +", not the ColDataJoin text that
                                ' ItemOrderText returns for "J".
                                NewItem = DataView.Items.Insert(b + 1, "  +", 12)
                                NewItem.Tag = "J"
                                NewItem.ForeColor = Color.Gray
                            Else
                                NewItem = DataView.Items.Insert(b + 1, DISPLAYTEXT("ColDataBlank"), DISPLAYTEXT("ColDataBlank"), 12)
                                NewItem.ForeColor = Color.Red
                                NewItem.Tag = "B"
                            End If
                        End If
                    End If
                Next
            End If

        End If


        ' The list is refreshed once after all adds, moves and inserts.
        DataView.Refresh()
    End Sub

    ''' <summary>The list text, which is also the key, of an export item: its column heading for the
    ''' letter codes, else its header definition, else its name.</summary>
    Private Function ItemOrderText(ByVal sName As String) As String
        If sName = "Q" Then
            Return DISPLAYTEXT("Ques")
        ElseIf sName = "A" Then
            Return DISPLAYTEXT("ColDataAns")
        ElseIf sName = "R" Then
            Return DISPLAYTEXT("Resps")
        ElseIf sName = "B" Then
            Return DISPLAYTEXT("ColDataBlank")
        ElseIf sName = "J" Then
            Return DISPLAYTEXT("ColDataJoin")
        ElseIf sName = "Sp" Then
            Return DISPLAYTEXT("ColDataScore%")
        ElseIf sName = "Sl" Then
            Return DISPLAYTEXT("ColDataScoreLtr")
        ElseIf sName = "Sv" Then
            Return DISPLAYTEXT("ColDataScorePtVal")
        ElseIf m_oHeaderDefs.Contains(sName) Then
            Return CStr(m_oHeaderDefs(sName))
        Else
            Return sName
        End If
    End Function
#End Region
End Class
End Namespace
