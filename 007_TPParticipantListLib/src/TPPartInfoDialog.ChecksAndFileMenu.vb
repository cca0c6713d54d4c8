' Validates the participant grid's Initial Points and Voting Weight columns and handles the file,
' freeze and cut menu commands. SaveParticipantList is the hub: it commits any open cell edit,
' then runs CheckDupIDs, CheckValidVoteWeight and CheckValidPoints in that order and writes the
' grid as XML only when all three return False. m_ChangesSaved records the outcome, and the open
' and save-as paths read it. m_sListPath is the current file; tmrOpen_Tick, mnuOpen_Click,
' SaveParticipantList and mnuSaveAs_Click all read or replace it. Rejected cells get
' DuplicateStyle; accepted cells are reset to NormalStyle.
Option Explicit On

Imports TurningPointDataLib
Imports TurningPointDataLib.Configuration
Imports TurningPointDataLib.Data
Imports TurningPointDataLib.Utilities
Imports TurningPointDataLib.Language

Partial Public Class TPPartInfoDialog
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when any row's Initial Points cell was rejected, and False at once if no header
    ''' carries that display text. Commas and spaces are stripped from each cell, and the numeric
    ''' value must lie in -10000..10000. For example, "1,234" becomes "1234" and passes, while
    ''' "20000" is flagged. m_InvalidPoints is reset here and set again for each rejected row.
    ''' </summary>
    Private Function CheckValidPoints(ByVal save As Boolean) As Boolean

        If Not m_oHeadersHash.ContainsValue(Language.DISPLAYTEXT("Initial Points")) Then
            Return False
        End If

        Dim tmpVal As Double
        Dim row As Integer
        Dim tmpTxt As String
        Dim msgShown As Boolean

        m_InvalidPoints = False

        For row = 0 To PLGridView.Rows.Count - 1

            Try
                ' ToString throws when the cell holds Nothing, so an empty cell falls into the
                ' catch and is treated as empty text, which passes.
                tmpTxt = PLGridView.Item("fld-" & Language.DISPLAYTEXT("Initial Points"), row).Value.ToString.Replace(",", "")
            Catch ex As Exception
                tmpTxt = ""
            End Try

            If tmpTxt IsNot Nothing Then tmpTxt = tmpTxt.Replace(" ", "")

            ' Text such as "NaN" or "Infinity" is kept out of this branch, so being non-empty it
            ' lands in the invalid branch below.
            If IsNumeric(tmpTxt) AndAlso tmpTxt.ToLower <> "nan" AndAlso tmpTxt.ToLower.Contains("infinity") = False Then
                Try
                    tmpVal = Val(tmpTxt)
                    If tmpVal >= -10000 AndAlso tmpVal <= 10000 Then
                        PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Initial Points")).Style = NormalStyle

                        ' A value with a decimal point is written back as a whole number through
                        ' CLng, which rounds half to even: "12.6" becomes 13 and "2.5" becomes 2.
                        If tmpTxt.Contains(".") Then
                            PLGridView.Item("fld-" & Language.DISPLAYTEXT("Initial Points"), row).Value = CLng(tmpTxt)
                        End If

                        PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Initial Points")).Style = NormalStyle
                    Else
                        PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Initial Points")).Style = DuplicateStyle
                        m_InvalidPoints = True
                        msgShown = True
                    End If
                Catch ex As Exception
                    PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Initial Points")).Style = DuplicateStyle
                    m_InvalidPoints = True
                    msgShown = True
                End Try
            ElseIf (tmpTxt <> "") And Not tmpTxt Is Nothing Then
                PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Initial Points")).Style = DuplicateStyle
                m_InvalidPoints = True
                msgShown = True
            Else
                PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Initial Points")).Style = NormalStyle
            End If
        Next

        PLGridView.Update()

        ' The warning box appears only when the caller asks for it; the cell styling and the
        ' return value are the same either way.
        If save Then
            If msgShown Then
                MsgBox(Language.DISPLAYTEXT("InfoDlg-InvalidPtsMsg"), , Language.DISPLAYTEXT("InfoDlg-InvalidPtsTitle"))
            End If
        End If

        Return msgShown

    End Function

    ''' <summary>
    ''' Same pattern as CheckValidPoints, applied to the Voting Weight column with a range of
    ''' ±100,000,000. Exit Function leaves the default False when the column is absent, and Save is
    ''' only read.
    ''' </summary>
    Private Function CheckValidVoteWeight(ByRef Save As Boolean) As Boolean

        Dim msgShown As Boolean = False

        Dim tmpTxt As String
        Dim tmpVal As Double
        Dim row As Integer

        If Not m_oHeadersHash.ContainsValue(Language.DISPLAYTEXT("Voting Weight")) Then Return False

        If PLGridView.Columns.Item("fld-" & Language.DISPLAYTEXT("Voting Weight")) Is Nothing Then Exit Function

        m_InvalidWeight = False

        For row = 0 To PLGridView.Rows.Count - 1

            tmpTxt = PLGridView.Item("fld-" & Language.DISPLAYTEXT("Voting Weight"), row).Value

            If Not tmpTxt Is Nothing Then
                ' Dots, commas and spaces are all removed and the result is written back to the
                ' cell before the numeric test. So "1.000" becomes 1000, and "2.5" becomes 25.
                If tmpTxt.Contains(",") OrElse tmpTxt.Contains(".") OrElse tmpTxt.Contains(" ") Then
                    'ok, this is possibly messed up so let's try something different

                    tmpTxt = tmpTxt.Replace(".", "").Replace(",", "").Replace(" ", "")
                    PLGridView.Item("fld-" & Language.DISPLAYTEXT("Voting Weight"), row).Value = tmpTxt
                End If
            End If

            If IsNumeric(tmpTxt) Then
                Try
                    tmpVal = CDbl(tmpTxt)
                    If tmpVal >= -100000000 AndAlso tmpVal <= 100000000 Then
                        PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Voting Weight")).Style = NormalStyle
                        ' After this step the cell holds a Double rather than the text that was
                        ' typed; the write is skipped when the value already compares equal.
                        If PLGridView.Item("fld-" & Language.DISPLAYTEXT("Voting Weight"), row).Value <> tmpVal Then PLGridView.Item("fld-" & Language.DISPLAYTEXT("Voting Weight"), row).Value = tmpVal
                        PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Voting Weight")).Style = NormalStyle
                    Else
                        PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Voting Weight")).Style = DuplicateStyle
                        m_InvalidWeight = True
                        msgShown = True
                    End If
                Catch ex As Exception
                    PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Voting Weight")).Style = DuplicateStyle
                    m_InvalidWeight = True
                    msgShown = True
                End Try
            ElseIf (tmpTxt <> "") And Not tmpTxt Is Nothing Then
                PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Voting Weight")).Style = DuplicateStyle
                m_InvalidWeight = True
                msgShown = True
            Else
                PLGridView.Rows(row).Cells.Item("fld-" & Language.DISPLAYTEXT("Voting Weight")).Style = NormalStyle

            End If
        Next

        PLGridView.Update()

        If Save Then
            If msgShown Then
                DataMethods.TPMessageBox(Language.DISPLAYTEXT("InfoDlg-InvalWeight2"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        End If

        Return msgShown

    End Function

    ''' <summary>
    ''' The timer is stopped first so the load runs only once. With a path already set, the list
    ''' loads and the title shows the last backslash-separated segment. Without a path, the open
    ''' dialog runs, and cancelling it closes the form.
    ''' </summary>
    Private Sub tmrOpen_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrOpen.Tick
        tmrOpen.Stop()
        If m_sListPath <> "" Then
            LoadPartList(m_sListPath)
            Dim arDirect() As String = Split(m_sListPath, "\")
            Me.Text = Language.DISPLAYTEXT("InfoDlg-PartInfo") & " - " & arDirect(arDirect.Length - 1)
            arDirect = New String(0) {}
        Else
            mnuOpen_Click(mnuOpen, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The selection mode is switched to CellSelect before clearing and then restored, so the
    ''' caller's mode is kept.
    ''' </summary>
    Private Sub DeselectAllCells()

        Dim prevMode As DataGridViewSelectionMode = PLGridView.SelectionMode
        PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
        PLGridView.ClearSelection()
        PLGridView.SelectionMode = prevMode

    End Sub
    ''' <summary>
    ''' Serves both the main-menu and the column-menu item; the action is chosen by comparing the
    ''' clicked item's caption with the localized texts. For this reason both captions are always
    ''' updated together. A negative m_iCol means no column is targeted.
    ''' </summary>
    Private Sub Freeze_Column(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFreeze.Click, ColMnuFreeze.Click

        If m_iCol < 0 Then
            Exit Sub
        End If

        If sender.text = Language.DISPLAYTEXT("InfoDlg-FreezeCol") Then
            If Not PLGridView.Columns(m_iCol).Frozen Then
                mnuFreeze.Text = Language.DISPLAYTEXT("InfoDlg-UnFreezeCol")
                ColMnuFreeze.Text = mnuFreeze.Text
                PLGridView.Columns(m_iCol).Frozen = True
            End If
            PLGridView.Update()

        ElseIf sender.text = Language.DISPLAYTEXT("InfoDlg-UnFreezeCol") Then
            Dim i As Integer
            ' Frozen columns form the leftmost block, so the walk clears them from column 0 and
            ' stops at the first column that is not frozen.
            For i = 0 To PLGridView.ColumnCount - 1
                If PLGridView.Columns(i).Frozen = False Then Exit For
                PLGridView.Columns(i).Frozen = False
            Next

            mnuFreeze.Text = Language.DISPLAYTEXT("InfoDlg-FreezeCol")
            ColMnuFreeze.Text = mnuFreeze.Text
            PLGridView.Update()
        End If

    End Sub


    Private Sub mnuReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuReturn.Click, btnCancel.Click
        ' _Edited is cleared before Close so that closing does not see the list as edited.
        _Edited = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' When the user picks a file and changes are unsaved, the user is offered a save of the
    ''' current list. That save runs before m_sListPath is replaced, so it writes to the old file.
    ''' Grid rows and state are then cleared and the new file loaded. Cancelling with no list open
    ''' closes the form.
    ''' </summary>
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click

        Dim OpenFile As New OpenFileDialog

        chkMode.Checked = False

        If m_sCustomSavePath <> "" Then
            OpenFile.InitialDirectory = m_sCustomSavePath & "\TurningPoint\Participants"
        Else
            OpenFile.InitialDirectory = DataMethods.m_oSettings.PARTPATH
        End If
        OpenFile.Filter = Language.DISPLAYTEXT("InfoDlg-OpenDlgFilter1") & " (*.tpp;*.tpl)|*.tpp;*.tpl"
        OpenFile.FilterIndex = 1
        OpenFile.RestoreDirectory = True
        OpenFile.CheckFileExists = True
        If OpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then

            If m_ChangesSaved = False Then
                If DataMethods.TPMessageBox(Language.DISPLAYTEXT("InfoDlg-MsgSaveChanges"), Language.DISPLAYTEXT("InfoDlg-PartInfo"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    SaveParticipantList()
                End If
            End If

            With OpenFile
                ' A ".tpp" name is passed through ChangeTo2008FileExtension, while ".tpl" is used
                ' as is.
                If .FileName.Substring(.FileName.Length - 4).ToLower = ".tpp" Then
                    m_sListPath = ChangeTo2008FileExtension(.FileName)
                ElseIf .FileName.Substring(.FileName.Length - 4).ToLower = ".tpl" Then
                    m_sListPath = .FileName
                Else : m_sListPath = ""
                End If
            End With
            ' The grid is reset to cell selection and emptied, and ClearVars runs before
            ' LoadPartList, so no old rows or state carry into the new list.
            PLGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            PLGridView.Rows.Clear()
            ClearVars()

            LoadPartList(m_sListPath)
            Dim arDirect() As String = Split(m_sListPath, "\")
            Me.Text = Language.DISPLAYTEXT("InfoDlg-PartInfo") & " - " & arDirect(arDirect.Length - 1)
        Else
            If m_sListPath = "" Then
                Me.Close()
                Exit Sub
            End If
        End If

    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        SaveParticipantList()
    End Sub

    ''' <summary>
    ''' EndEdit commits a value still being typed, so the checks see it. The first check that
    ''' returns True stops the ones after it, so only its message appears. A path not ending in
    ''' ".tpl" gets ".tpl" appended (for example "Class" becomes "Class.tpl"), and that change stays
    ''' even when the save is refused.
    ''' </summary>
    Private Sub SaveParticipantList(Optional ByVal AutoSave As Boolean = False)

        If PLGridView.IsCurrentCellInEditMode Then
            PLGridView.EndEdit()
        End If

        If m_sListPath.Substring(m_sListPath.Length - 4, 4).ToLower = ".tpl" Then

            If Not CheckDupIDs(True) Then
                If Not CheckValidVoteWeight(True) Then
                    If Not CheckValidPoints(True) Then

                        DataMethods.ConvertToXml(PLGridView, m_sListPath)

                        m_ChangesSaved = True

                    Else
                        m_ChangesSaved = False
                    End If
                Else
                    m_ChangesSaved = False
                End If
            Else
                m_ChangesSaved = False
            End If


        Else
            m_sListPath = (m_sListPath & ".tpl")
            If Not CheckDupIDs(True) Then
                If Not CheckValidVoteWeight(True) Then
                    If Not CheckValidPoints(True) Then

                        DataMethods.ConvertToXml(PLGridView, m_sListPath)

                        m_ChangesSaved = True

                    Else
                        m_ChangesSaved = False
                    End If
                Else
                    m_ChangesSaved = False
                End If
            Else
                m_ChangesSaved = False
            End If
        End If


        ' AutoSave only suppresses the success message; warnings from the checks still appear.
        If AutoSave = False Then
            If m_ChangesSaved = True Then
                DataMethods.TPMessageBox(Language.DISPLAYTEXT("InfoDlg-Saved"), Language.DISPLAYTEXT("InfoDlg-PartInfo"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End If

    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click

        Dim SaveFile As New SaveFileDialog
        Dim tmpPath As String
        Dim arPath() As String

        '-- If there's something in the "current" cell, the save messed up
        If PLGridView.IsCurrentCellInEditMode Then
            PLGridView.EndEdit()
        End If

        'Check for any duplicate IDs and don't save if any exist
        If CheckDupIDs(True) Then Exit Sub

        If m_sCustomSavePath <> "" Then
            SaveFile.InitialDirectory = m_sCustomSavePath & "\TurningPoint\Participants\"
        Else
            SaveFile.InitialDirectory = DataMethods.m_oSettings.PARTPATH
        End If
        SaveFile.Filter = Language.DISPLAYTEXT("InfoDlg-OpenDlgFilter1") & " (*.tp*)|*.tp*|" & Language.DISPLAYTEXT("InfoDlg-OpenDlgFilter2") & " (*.*)|*.*"
        SaveFile.DefaultExt = ".tpl"
        SaveFile.FilterIndex = 1
        SaveFile.RestoreDirectory = True
        SaveFile.OverwritePrompt = True
        If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            arPath = Split(SaveFile.FileName, "\")
            ' The name checked is the file name up to its first dot, so "Period1.class.tpl" is
            ' checked as "Period1"; a rejected name returns before m_sListPath changes.
            If DataMethods.IsInvalidPlistName(Split(arPath(UBound(arPath)), ".")(0)) Then Exit Sub
            ' SaveParticipantList writes to m_sListPath, so the chosen name must be set here
            ' before the call.
            m_sListPath = SaveFile.FileName
            tmpPath = SaveFile.FileName
            SaveParticipantList()
            ' The window title changes only once the save has actually succeeded.
            If m_ChangesSaved = True Then
                arPath = Split(SaveFile.FileName, "\")
                Me.Text = Language.DISPLAYTEXT("InfoDlg-PartInfo") & " - " & arPath(arPath.Length - 1)
            Else
                m_sListPath = tmpPath
            End If
        End If

    End Sub

    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click, RowMnuCut.Click, ColMnuCut.Click, CellMnuCut.Click


        ' When a text cell is being edited, only the selected text in that editor is cut. Other
        ' editor types fail the cast and fall through to the cell-level cut below.
        If PLGridView.EditingControl IsNot Nothing Then
            Try
                CType(PLGridView.EditingControl, DataGridViewTextBoxEditingControl).Cut()
                Exit Sub
            Catch ex As Exception
            End Try
        End If

        If PLGridView.GetClipboardContent IsNot Nothing Then
            ' Passing True keeps the copied cells on the clipboard after the application exits;
            ' the selected cells are then emptied to finish the cut.
            Clipboard.SetDataObject(PLGridView.GetClipboardContent, True)
        End If

        Dim i As Integer
        For i = 0 To PLGridView.SelectedCells.Count - 1
            If PLGridView.SelectedCells().Item(i).ColumnIndex >= 0 Then
                PLGridView.Item(PLGridView.SelectedCells().Item(i).ColumnIndex, PLGridView.SelectedCells().Item(i).RowIndex).Value = Nothing
            End If
        Next

    End Sub


End Class
