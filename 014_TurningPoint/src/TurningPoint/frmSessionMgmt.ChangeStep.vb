' Drives a wizard-style session management form: ChangeStep moves the user forward or back between
' panels for the operation picked in m_ButtonVal (export, send or edit), using panel visibility as
' its only record of the current page. Leaving the session list for export copies the chosen
' session's TPSession.xml into the Current Report folder, unzipping archived sessions into Temp
' first; later Next clicks hand off to ChangeExportStep. Send collects the selected archive names
' for emailing, and edit unzips into Temp\Edit Session, upgrades the XML to the 2008 format and
' fills the edit view. ExitSessionManagement releases the COM node held by the form.
Imports System.IO
Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Releases the COM object held in m_oNode, then drops the reference so later code cannot reach
    ''' an object that has already been released.
    ''' </summary>
    Public Sub ExitSessionManagement()
        ReleaseCOMObjects(m_oNode)
        m_oNode = Nothing
    End Sub

    ''' <summary>
    ''' Closing is handled without doing anything, so the form always closes normally.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub

    ''' <summary>
    ''' bforward is True for Next and False for Back. The step reached is worked out from which
    ''' panel is visible and from m_ButtonVal, so callers must show exactly one wizard panel at a
    ''' time for the branches below to pick the right step.
    ''' </summary>
    Public Sub ChangeStep(ByVal bforward As Boolean)

        Dim i As Integer
        Dim itmX As New ListViewItem
        Dim lv As ListView
        Dim vTP5DataFile As String
        Dim sTempPath As String
        Dim sReportName As String
        Dim s As String

        ' Both working folders sit under USERAPPDATA: Temp receives unzipped archives, and Current
        ' Report receives the TPSession.xml that the export steps read.
        sTempPath = USERAPPDATA & "\Temp"
        sReportName = USERAPPDATA & "\Current Report"

        s = ""

        If bforward = True Then

            'going forward through the pages:

            If pnlSessions.Visible = True Then

                ' Back is enabled here only when both Back and Next are visible.
                If btnBack.Visible = True Then
                    If btnNext.Visible = True Then
                        btnBack.Enabled = True
                    End If
                End If

                ' The radio button decides which list the selection comes from: live sessions or
                ' backups.
                If optSessions.Checked = True Then
                    lv = SessionView
                Else
                    lv = BackupView
                End If

                Select Case m_ButtonVal
                    Case SessionMgmtFunctions.ExportSession 'Export Session Data 

                        ' Export starts on the questions tab with empty preview and output boxes.
                        ' TabHold records that tab so later steps can restore it, and DoEvents
                        ' lets the form repaint before the file work below.
                        TabData.SelectedTab = tabQuestions
                        txtExample.Clear()
                        txtExport.Clear()

                        TabHold = TabData.SelectedTab

                        System.Windows.Forms.Application.DoEvents()

                        ChkUseSchemes.Checked = False

                        If pnlSessions.Visible = True Then

                            ' With nothing selected, the user is told to pick a session and the
                            ' wizard stays on the list with Back disabled.
                            If lv.SelectedItems.Count = 0 Then
                                TPMessageBox(DISPLAYTEXT("ChgStepSelSess"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                btnBack.Enabled = False
                                Return
                            Else

                                ' The running session, tagged "Current Session", is not an
                                ' archive, so its XML is copied straight from USERAPPDATA\Current
                                ' Session with no unzip.
                                If lv.SelectedItems(0).Tag = "Current Session" Then
                                    m_sSessionName = DISPLAYTEXT("CurSess")

                                    ' File.Copy without the overwrite flag throws if the
                                    ' destination exists, so any earlier report file is removed
                                    ' first.
                                    If File.Exists(sReportName & "\TPSession.xml") = True Then File.Delete(sReportName & "\TPSession.xml")

                                    File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", sReportName & "\TPSession.xml")

                                Else

                                    If lv.SelectedItems.Count = 0 Then
                                        TPMessageBox(DISPLAYTEXT("ChgStepSelSess"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                        Return
                                    Else

                                        m_sSessionName = lv.SelectedItems(0).Text

                                        ' The Temp folder goes through DeleteFiles before the
                                        ' unzip, so the TPSession.xml checked below should come
                                        ' from this archive and not from an earlier one.
                                        DeleteFiles(sTempPath, True, False)

                                        If optSessions.Checked = True Then

                                            ' Live archives are files in m_sMyDocs\Sessions and
                                            ' backups are in Sessions\Backup. The list can be
                                            ' stale if a file was removed after it was filled, so
                                            ' the file is checked and the user is asked to refresh
                                            ' with F5.
                                            If Not File.Exists(m_sMyDocs & "\Sessions\" & m_sSessionName) Then 'has this session been deleted recently?
                                                TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                                m_bHold = False
                                                Return
                                            End If

                                            UnZipFile(m_sMyDocs & "\Sessions\" & lv.SelectedItems(0).Text, sTempPath, False)
                                        Else


                                            If Not File.Exists(m_sMyDocs & "\Sessions\Backup\" & m_sSessionName) Then 'has this session been deleted recently?
                                                TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                                m_bHold = False
                                                Return
                                            End If

                                            UnZipFile(m_sMyDocs & "\Sessions\Backup\" & lv.SelectedItems(0).Text, sTempPath, False)
                                        End If

                                        ' Older archive layouts are converted in place inside Temp
                                        ' before the XML is looked for.
                                        If tpzNeedsConverted(sTempPath) = True Then
                                            tpzConvert(sTempPath)
                                        End If

                                        If File.Exists(sReportName & "\TPSession.xml") = True Then File.Delete(sReportName & "\TPSession.xml")

                                        ' An archive with no TPSession.xml stops the wizard on the
                                        ' session list with a "no data" message.
                                        If File.Exists(sTempPath & "\TPSession.xml") = True Then
                                            File.Copy(sTempPath & "\TPSession.xml", sReportName & "\TPSession.xml")
                                        Else
                                            TPMessageBox(DISPLAYTEXT("ChgStepNoData"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                            Exit Sub
                                        End If

                                    End If

                                End If

                                'set defaults :
                                QnAView.Items.Clear()
                                ' Five export options are listed in a fixed order. The loop below
                                ' checks indexes 0 to 3 and leaves index 4, include headers,
                                ' unchecked, matching the m_tGroups defaults where only
                                ' IncludeHeaders is False.
                                QnAView.Items.Add(DISPLAYTEXT("ChgStepQnA"))
                                QnAView.Items.Add(DISPLAYTEXT("ChgStepPartInfo"))
                                QnAView.Items.Add(DISPLAYTEXT("Resps"))
                                QnAView.Items.Add(DISPLAYTEXT("ChgStepScores"))
                                QnAView.Items.Add(DISPLAYTEXT("ChgStepIncludeHeaders"))

                                m_tGroups.ParInfo = True
                                m_tGroups.QnAInfo = True
                                m_tGroups.ResInfo = True
                                m_tGroups.Scores = True
                                m_tGroups.IncludeHeaders = False

                                For i = 0 To QnAView.Items.Count - 1

                                    If i = 4 Then
                                        QnAView.Items.Item(i).Checked = False
                                    Else
                                        QnAView.Items.Item(i).Checked = True
                                    End If
                                Next

                                ' Moves to the first export step, and clears the header grid so
                                ' columns from a previously exported session don't carry over.
                                btnNext.Enabled = True
                                pnlExportStep1.Visible = True
                                pnlSessions.Visible = False
                                HeadersGrid.Rows.Clear()

                            End If
                            Exit Sub

                        ElseIf pnlExportStep1.Visible = True Then
                            pnlExportStep1.Visible = False
                            pnlExportStep2.Visible = True
                            ChangeScoreValues()
                            Exit Sub
                        ElseIf pnlExportStep2.Visible = True Then
                            pnlExportStep2.Visible = False
                            pnlExportStep3.Visible = True
                            colHeaders.HeaderText = DISPLAYTEXT("tabHeaders")
                            Exit Sub
                        End If

                    Case SessionMgmtFunctions.SendSession 'Send Session Files

                        ' The email list is rebuilt on every Next, so it holds only the current
                        ' selection.
                        EmailSessionView.Items.Clear()

                        If lv.SelectedItems.Count = 0 Then
                            TPMessageBox(DISPLAYTEXT("ChgStepSelSend"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        Else

                            ' Only the first selected name is kept as the session name, but every
                            ' selected archive is queued for email.
                            m_sSessionName = lv.SelectedItems(0).Text

                            'Allow user to add these files to the list to be emailed
                            'Ensure some tpz files are highlighted and list them in a window
                            For i = 0 To lv.SelectedItems.Count - 1

                                ' The source folder here is chosen from the list's Name rather
                                ' than the radio button. If, say, the second of three selected
                                ' files is missing, the first is already in EmailSessionView when
                                ' the method returns.
                                If lv.Name = "SessionView" Then
                                    If Not File.Exists(m_sMyDocs & "\Sessions\" & lv.SelectedItems(i).Text) Then 'has this session been deleted recently?
                                        TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                        m_bHold = False
                                        Return
                                    End If
                                Else
                                    If Not File.Exists(m_sMyDocs & "\Sessions\Backup\" & lv.SelectedItems(i).Text) Then 'has this session been deleted recently?
                                        TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                        m_bHold = False
                                        Return
                                    End If
                                End If

                                EmailSessionView.Items.Add(lv.SelectedItems(i).Text)
                            Next
                            ' Send has one extra page, so Next is disabled and Finish shown at
                            ' once.
                            btnBack.Enabled = True
                            pnlSessions.Visible = False
                            pnlSendSessionFiles.Visible = True
                            btnNext.Enabled = False
                            btnFinish.Visible = True
                        End If
                    Case SessionMgmtFunctions.EditSession 'Edit Session Data

                        ' bSameSession lets a re-entry into the same session keep the edit view
                        ' already filled instead of reloading it.
                        Dim bSameSession As Boolean
                        bSameSession = False

                        If lv.SelectedItems.Count = 0 Then
                            TPMessageBox(DISPLAYTEXT("ChgStepSelEdit"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            btnBack.Enabled = False
                            Exit Sub
                        Else

                            'if the session chosen to be inspected is the same as the session it already holds, 
                            'then dont tamper with the information
                            If m_sSessionName = lv.SelectedItems(0).Text Then bSameSession = True

                            m_sSessionName = lv.SelectedItems(0).Text

                        End If

                        lblEditQuesInfo.Text = ""
                        lblEditAnsInfo.Text = ""

                        ' Deselecting and then reselecting the first question makes the ListView
                        ' register a selection change even if that item was already selected.
                        If EditQuesView.Items.Count > 0 Then
                            EditQuesView.Items(0).Selected = False
                            EditQuesView.Items(0).Selected = True
                        End If

                        ' The extract folder must exist before DeleteFiles and UnZipFile use it.
                        If Not Directory.Exists(sTempPath & "\Edit Session") Then Directory.CreateDirectory(sTempPath & "\Edit Session")

                        DeleteFiles(sTempPath & "\Edit Session", True, False)

                        If optSessions.Checked = True Then

                            If Not File.Exists(m_sMyDocs & "\Sessions\" & lv.SelectedItems(0).Text) Then 'has this session been deleted recently?
                                TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If

                            ' Edits work on an extracted copy in Temp\Edit Session, never on the
                            ' archive itself.
                            UnZipFile(m_sMyDocs & "\Sessions\" & lv.SelectedItems(0).Text, sTempPath & "\Edit Session", False)
                        Else

                            If Not File.Exists(m_sMyDocs & "\Sessions\Backup\" & lv.SelectedItems(0).Text) Then 'has this session been deleted recently?
                                TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If

                            UnZipFile(m_sMyDocs & "\Sessions\Backup\" & lv.SelectedItems(0).Text, sTempPath & "\Edit Session", False)
                        End If

                        If tpzNeedsConverted(sTempPath & "\Edit Session") = True Then
                            tpzConvert(sTempPath & "\Edit Session")
                        End If

                        ' If no XML is found after unzip and conversion, the wizard stays on the
                        ' list with Back disabled.
                        If File.Exists(sTempPath & "\Edit Session\TPSession.xml") = False Then
                            TPMessageBox(DISPLAYTEXT("ChgStepNoData"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            btnBack.Enabled = False
                            Exit Sub
                        End If

                        ' ChkChangedIndex is recreated for each edit entry, because going Back
                        ' sets it to Nothing.
                        ChkChangedIndex = New System.Collections.Generic.List(Of Integer)

                        ' vTP5DataFile is the same Edit Session folder as above, built from
                        ' USERAPPDATA directly.
                        vTP5DataFile = USERAPPDATA & "\Temp\Edit Session"

                        'first need to check if this session file is in a format supported by the database
                        If GetXMLVersion(vTP5DataFile & "\TPSession.xml") <> "2008" Then
                            ' The wait cursor is shown only around the format conversion and reset
                            ' right after it.
                            Cursor.Current = Cursors.WaitCursor
                            'convert to 2008 format
                            ConvertTPSessionTo2008Format(vTP5DataFile, m_sSessionName, False)
                            Cursor.Current = Cursors.Default
                        End If

                        If bSameSession = False Then FillEditSessionInfo(vTP5DataFile)

                        pnlSessions.Visible = False
                        pnlEditSession.Visible = True
                        ' Entering the editor starts with no recorded edits: m_bSessionEdited is
                        ' cleared and the changed-index list emptied.
                        m_bSessionEdited = False
                        ChkChangedIndex.Clear()

                        ' Focusing and selecting the first question on m_frmMain's EditQuesView
                        ' throws if that list has no items. The Catch treats that as a session
                        ' with no data and returns to the session list.
                        Try

                            m_frmMain.EditQuesView.Focus()
                            m_frmMain.EditQuesView.Items(0).Selected = True

                        Catch
                            pnlSessions.Visible = True
                            pnlEditSession.Visible = False
                            TPMessageBox(DISPLAYTEXT("ChgStepNoData"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            btnBack.Enabled = False
                            Exit Sub
                        End Try

                        ' Edit has one page, so Finish appears straight away and Next is disabled.
                        btnBack.Enabled = True
                        btnNext.Enabled = False
                        btnFinish.Visible = True
                End Select

            End If

            ' Once the session list is hidden, Next moves through the export panels: step 1 goes
            ' to 2 and restores the saved tab, step 2 saves the tab and goes to 3, and step 3 goes
            ' to the final step 4, where Finish replaces Next.
            If pnlExportStep1.Visible = True Then
                ChangeExportStep(2)
                TabData.SelectedTab = TabHold
            ElseIf pnlExportStep2.Visible = True Then
                TabHold = TabData.SelectedTab
                ChangeExportStep(3)
            ElseIf pnlExportStep3.Visible = True Then
                ChangeExportStep(4)
                btnNext.Enabled = False
                btnFinish.Visible = True
            End If

        Else 'changing back towards Session page

            ' Finish belongs only to a last page, so any Back hides it.
            btnFinish.Visible = False

            ' Back does nothing when the session list is already showing.
            If pnlSessions.Visible = False Then
                'this applies to when user clicks on "back" during the export routine
                'one should go backwards one page from where they are, unless they are at the session page,
                'always go back to the first page
                pnlSendSessionFiles.Visible = False

                Select Case m_ButtonVal
                    Case SessionMgmtFunctions.ExportSession 'export
                        ' Export goes back one page at a time. From step 1 it returns to the list
                        ' with Back disabled, because the list is the first page.
                        If pnlExportStep1.Visible = True Then
                            pnlExportStep1.Visible = False
                            pnlSessions.Visible = True
                            btnBack.Enabled = False
                            Exit Sub
                        ElseIf pnlExportStep2.Visible = True Then
                            ' TabHold is saved here and restored when moving from step 3 back to
                            ' 2, so the tab chosen on step 2 survives a round trip.
                            TabHold = TabData.SelectedTab
                            pnlExportStep2.Visible = False
                            pnlExportStep1.Visible = True
                            Exit Sub
                        ElseIf pnlExportStep3.Visible = True Then
                            pnlExportStep3.Visible = False
                            pnlExportStep2.Visible = True
                            TabData.SelectedTab = TabHold
                            Exit Sub
                        ElseIf pnlExportStep4.Visible = True Then
                            pnlExportStep4.Visible = False
                            pnlExportStep3.Visible = True
                            ' Leaving the final step re-enables Next, which was disabled on
                            ' reaching it.
                            btnNext.Enabled = True
                            Exit Sub
                        End If

                    ' Send and edit each have a single page after the list, so Back returns
                    ' straight to the list with Next re-enabled.
                    Case SessionMgmtFunctions.SendSession 'email
                        btnNext.Enabled = True
                        btnBack.Enabled = False
                    Case SessionMgmtFunctions.EditSession 'edit session
                        btnNext.Enabled = True
                        btnBack.Enabled = False
                        pnlEditSession.Visible = False

                        ' Clearing the changed-index list drops tracked edits; the next forward
                        ' entry into edit creates a new one.
                        ChkChangedIndex = Nothing
                End Select

                ' Send and edit reach this point and show the list again; export reaches it only
                ' when none of its four step panels was visible.
                pnlSessions.Visible = True

            End If

        End If


    End Sub

End Class
End Namespace
