' Holds the session-management form's enums, record structures and a set of event handlers. They
' launch the external reports program, update the chosen-scheme label, decide on close whether to
' confirm an unsaved export or save an edited session, edit the headers grid, rebuild the export
' when the character option changes, and show or hide entries of the question-editing menus. The
' handlers read form-level state that other parts of the class set (m_HasSessionData,
' m_bExportSaved, m_bSessionEdited, m_bDataLoaded, m_tExport, m_tCurPartList). Which panel is
' visible decides what closing the form does.
Option Strict Off
Option Explicit On

Imports System.ComponentModel, System.Data.OleDb, System.Windows.Forms

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' Numbered from 1 with no zero member, so a default-initialised variable of this type matches
    ''' none of the functions; e_DataAction continues at 8 and 9, so the two sets of values do not
    ''' overlap.
    ''' </summary>
    Private Enum SessionMgmtFunctions
        ExportSession = 1
        MergeSession = 2
        ExtractPList = 3
        ExtractPPT = 4
        ExtractXML = 5
        SendSession = 6
        EditSession = 7
    End Enum

    ''' <summary>
    ''' Actions of the session list (DraleZa pieces); no mode of this form opens with them.
    ''' </summary>
    Private Enum e_DataAction
        DeleteSession = 8
        ImportSession = 9
    End Enum

    Public Structure PartInfo
        Public CTotal As Integer
        Public PTotal As Long
        Public Responses As String
    End Structure

    Public Structure SortInfo
        Public Total As Long
        Public Data() As String
    End Structure

#End Region

#Region "TabPage Functions"

    '#######################################################
    '## Launch the Reports program should it be available
    '#######################################################
    Private Sub linkReps_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles linkReps.Click
        ' Launches the Reports app

        Dim Proc As New Process

        ' Any failure to start the process, such as an empty or missing m_ReportsExePath, is shown
        ' in a message box instead of leaving the click handler as an exception.
        Try
            With Proc
                .StartInfo.FileName = m_ReportsExePath

                ' The /cur argument is passed only when session data is loaded; otherwise the
                ' program starts with no arguments.
                If m_HasSessionData Then
                    .StartInfo.Arguments = "/cur"
                End If

                .Start()
            End With
        Catch ex As Exception
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally
            ' Dispose releases only the Process component; a program that already started keeps
            ' running.
            Proc.Dispose()
        End Try

    End Sub

    Private Sub SchemeView_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SchemeView.SelectedIndexChanged

        ' SelectedIndexChanged also fires when the selection is cleared and SelectedItems is
        ' empty; in that case the label keeps the last chosen scheme.
        If SchemeView.SelectedItems.Count > 0 Then
            lblCurScheme.Text = DISPLAYTEXT("lblCurSchemeChose") & SchemeView.SelectedItems(0).Text
        End If

    End Sub

    Private Sub frmSessionMgmt_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim CloseIt As DialogResult

        ' Closing during the last export step without saving asks for confirmation, and answering
        ' No sets Cancel so the form stays open.
        If pnlExportStep4.Visible AndAlso Not m_bExportSaved Then
            CloseIt = TPMessageBox(DISPLAYTEXT("pnlExp4Finish"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            If CloseIt = Windows.Forms.DialogResult.No Then
                eventArgs.Cancel = True
            End If
        ElseIf pnlEditSession.Visible Then
            ' The prompt appears only when something was edited and at least one question is
            ' checked. No closes without saving, Yes calls SaveEditedSession, and the unedited
            ' case calls ExitSessionManagement. No branch here sets Cancel, and when neither panel
            ' is visible closing does nothing extra.
            If m_bSessionEdited AndAlso EditQuesView.CheckedItems.Count > 0 Then
                'Ask "Would you like to save your changes"
                CloseIt = TPMessageBox(DISPLAYTEXT("SaveSession"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                If CloseIt = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
                Call SaveEditedSession()
            Else
                Call ExitSessionManagement()
            End If
        End If

    End Sub

    Private Sub HeadersGrid_RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles HeadersGrid.RowHeaderMouseDoubleClick

        ' When only one row remains, its first cell is cleared rather than the row removed, so the
        ' grid keeps that row. Otherwise the current row is removed unless it is the uncommitted
        ' new row, which the grid does not let be removed.
        If HeadersGrid.Rows.Count = 1 Then
            HeadersGrid.Rows(HeadersGrid.CurrentRow.Index).Cells(0).Value = ""
        ElseIf HeadersGrid.Rows(HeadersGrid.CurrentRow.Index).IsNewRow = False Then
            HeadersGrid.Rows.Remove(HeadersGrid.CurrentRow)
        End If

    End Sub


    Private Sub optChars_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optChars.CheckedChanged

        ' The option is stored in m_tExport before BuildExport(True) runs; before data is loaded
        ' only the setting changes. DoEvents lets the form repaint after the rebuild.
        m_tExport.UseAlphaChars = optChars.Checked

        If m_bDataLoaded Then
            BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub AddHeadersLink_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AddHeadersLink.LinkClicked
        Dim tRow As DataGridViewRow
        Dim cnt As Integer

        ' Adds one grid row per entry of m_tCurPartList.HeaderIndex, in order. An empty list adds
        ' nothing, and existing rows are kept, so clicking twice adds every header again.
        For cnt = 0 To m_tCurPartList.HeaderIndex.Count - 1
            tRow = New DataGridViewRow
            tRow.CreateCells(HeadersGrid)
            tRow.Cells(0).Value = m_tCurPartList.HeaderIndex(cnt)
            ' With no current row the row is appended; otherwise inserting at Count - 1 places it
            ' ahead of the last row, so a trailing new-entry row stays at the bottom.
            If HeadersGrid.CurrentRow Is Nothing Then
                HeadersGrid.Rows.Add(tRow)
            Else
                HeadersGrid.Rows.Insert(HeadersGrid.Rows.Count - 1, tRow)
            End If
            tRow = Nothing
        Next

    End Sub

#End Region

#Region "Edit Session"

    Private Sub HideMenuOptionsForM2M()
        Dim i As Integer

        ' Hides the first six entries of EditQuesMenu by position, so reordering the menu changes
        ' which entries are hidden; the menu needs at least six items, or MenuItems throws.
        For i = 0 To 5
            EditQuesMenu.MenuItems(i).Visible = False
        Next

    End Sub

    ''' <summary>
    ''' With HideAll, IsNumeric is ignored and all three entries are hidden. Otherwise
    ''' mnuGotToKeepEmSeparated is shown, plus exactly one of the others: mnuChgRange when IsNumeric
    ''' is set, mnuChgKeys when it is not.
    ''' </summary>
    Private Sub ToggleKeywordMenuOptions(Optional ByVal IsNumeric As Boolean = False, Optional ByVal HideAll As Boolean = False)
        If HideAll Then
            mnuGotToKeepEmSeparated.Visible = False
            mnuChgKeys.Visible = False
            mnuChgRange.Visible = False
        Else
            mnuGotToKeepEmSeparated.Visible = True
            If IsNumeric Then 'e.g. numeric column, ques mult, keywords 
                mnuChgKeys.Visible = False
                mnuChgRange.Visible = True
            Else 'else alphnumerc column, ques ordered, a..z with a-1, b-2 keywords
                mnuChgKeys.Visible = True
                mnuChgRange.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three entries are always switched together, so they are never in different states after
    ''' this call.
    ''' </summary>
    Private Sub ToggleDefaultAnswerValsMenuOptions(ByVal visible As Boolean)
        MenuItemChgCVal.Visible = visible
        MenuItemChgIVal.Visible = visible
        MenuItem3.Visible = visible
    End Sub

#End Region

End Class

End Namespace
