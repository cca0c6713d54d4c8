Imports System
Imports System.Runtime.InteropServices
Imports TurningPoint.TPSessionManagementOther
Imports excel = Microsoft.Office.Interop.Excel
Imports QPData
Imports System.Management

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

    'Wrapper method to process when export button is clicked on toolbar
    Public Sub ExportPowerPoint()

        Dim bHasPPTs As Boolean = False
        Dim iIterator As Integer = 0
        Dim iTempFiles As Integer
        Dim sViewName As System.Windows.Forms.ListView

        'Determine if the selected listview is for Session or Backup.
        If optSessions.Checked Then
            sViewName = SessionView
        Else
            sViewName = BackupView
        End If

        Dim shTemp As String
        Dim spptFiles() As String
        Dim sPPTList() As String

        Try

            'Select item(s) in the listview and get the files in the temp folder.
            If sViewName.SelectedItems.Count > 0 Then

                'Checks that the temp directory exists, determines if ppt exists.
                'If temp exists delete the temp *.* contents, if not create a new temp directory.
                If System.IO.Directory.Exists(USERAPPDATA & "\Temp") Then
                    spptFiles = System.IO.Directory.GetFiles(USERAPPDATA & "\Temp")
                    For iTempFiles = 0 To spptFiles.Length - 1
                        System.IO.File.Delete(spptFiles(iTempFiles))

                    Next iTempFiles
                    ' create new temp directory
                Else
                    System.IO.Directory.CreateDirectory(USERAPPDATA & "\Temp")
                End If


                'Unzip the selected item from the Session or Backup folder.
                If sViewName.Name = "SessionView" Then
                    ' The list can be out of date if the archive was removed after the view was
                    ' filled.
                    If Not System.IO.File.Exists(m_sMyDocs & "\Sessions\" & sViewName.SelectedItems(0).Text) Then
                        TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Return
                    End If
                    ' Only the first selected item is exported, even when several are selected.
                    Call ControlModule.UnZipFile(m_sMyDocs & "\Sessions\" & sViewName.SelectedItems(0).Text, USERAPPDATA & "\Temp", False)
                ElseIf sViewName.Name = "BackupView" Then
                    If Not System.IO.File.Exists(m_sMyDocs & "\Sessions\Backup\" & sViewName.SelectedItems(0).Text) Then
                        TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Return
                    End If
                    Call ControlModule.UnZipFile(m_sMyDocs & "\Sessions\Backup\" & sViewName.SelectedItems(0).Text, USERAPPDATA & "\Temp", False)
                End If

                'First Check to see if a ppt exists and continue once found
                spptFiles = System.IO.Directory.GetFiles(USERAPPDATA & "\Temp")
                For iTempFiles = 0 To spptFiles.Length - 1
                    shTemp = spptFiles(iTempFiles).Substring(spptFiles(iTempFiles).LastIndexOf("."))
                    shTemp = shTemp.ToUpper
                    If shTemp = ".PPT" Or shTemp = ".PPTX" Then
                        iIterator = iIterator + 1
                        ' The array is sized one past the count, so its last slot stays empty. For
                        ' example, two presentations give slots 0 to 2, and slot 2 is Nothing.
                        ReDim Preserve sPPTList(iIterator)
                        sPPTList(iIterator - 1) = IO.Path.GetFileName(spptFiles(iTempFiles))
                        bHasPPTs = True
                    End If
                Next iTempFiles

                If bHasPPTs Then
                    'This is a message prompt or user interface for the user to selecting the ppt and save to which file type.
                    For iTempFiles = 0 To sPPTList.Length - 1
                        ' Skips the empty trailing slot that the ReDim above leaves behind.
                        If sPPTList(iTempFiles) <> vbNullString Then
                            SaveFileDialog1.Title = DISPLAYTEXT("ExpPPTPPPP")
                            SaveFileDialog1.FileName = sPPTList(iTempFiles).Remove(sPPTList(iTempFiles).LastIndexOf("."))
                            shTemp = sPPTList(iTempFiles).Substring(sPPTList(iTempFiles).LastIndexOf("."))
                            SaveFileDialog1.DefaultExt = shTemp
                            SaveFileDialog1.Filter = DISPLAYTEXT("ExpPPTPres") & " (*.ppt;*.pptx)|*.ppt;*.pptx"
                            SaveFileDialog1.FilterIndex = 0
                            SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                            ' Cancel ends the whole export, so the presentations not yet offered
                            ' are skipped too.
                            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
                                Exit Sub
                            End If
                            ' Only ".ppt" or ".pptx", in any case, is stripped here. Any other ending
                            ' stays, and the source extension is added after it.
                            If (SaveFileDialog1.FileName.Substring(SaveFileDialog1.FileName.LastIndexOf(".")).ToLower = ".ppt") Or (SaveFileDialog1.FileName.Substring(SaveFileDialog1.FileName.LastIndexOf(".")).ToLower = ".pptx") Then
                                SaveFileDialog1.FileName = SaveFileDialog1.FileName.Remove(SaveFileDialog1.FileName.LastIndexOf("."))
                            End If
                            ' The chosen name always gets the source file's own extension, so the
                            ' copy keeps its original format. For example, "Deck.pptx" typed for a
                            ' .ppt source becomes "Deck.ppt".
                            SaveFileDialog1.FileName = SaveFileDialog1.FileName & shTemp
                            Dim bContinue As Boolean = False

                            If System.IO.File.Exists(SaveFileDialog1.FileName) Then
                                ' The overwrite question is asked for existing .ppt and .pptx
                                ' targets, in any case.
                                If SaveFileDialog1.FileName.Substring(SaveFileDialog1.FileName.LastIndexOf(".")).ToLower = ".pptx" Or SaveFileDialog1.FileName.Substring(SaveFileDialog1.FileName.LastIndexOf(".")).ToLower = ".ppt" Then
                                    If TPMessageBox(DISPLAYTEXT("TBar-PPTExistsOW"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                                        bContinue = True
                                    Else
                                        bContinue = False
                                    End If
                                Else
                                    bContinue = True
                                End If
                            Else
                                bContinue = True
                            End If

                            If bContinue Then
                                'Message or Notice User that file save was successful.
                                System.IO.File.Delete(SaveFileDialog1.FileName)
                                System.IO.File.Copy(USERAPPDATA & "\Temp\" & sPPTList(iTempFiles), SaveFileDialog1.FileName)
                                TPMessageBox((DISPLAYTEXT("ExpPPTSucc")), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) 'ExpPPTSucc=PowerPoint file saved successfully.
                            End If
                        End If
                    Next iTempFiles
                Else
                    TpMessageBox(DISPLAYTEXT("ExpPPTNotFound"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch
            ' Every error is logged and shown to the user.
            TPMessageBox(Err.Description, DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            LogNewEvent("ExportPowerPoint " & Err.Number & " - " & Err.Description)
        End Try

    End Sub

    'Export XML Data of specified Session Name and Path.
    Private Sub ExportXMLData(ByVal IsSession As Boolean)
        Dim iFileCount As Integer = 0
        Dim iTempFiles As Integer

        Dim selVw As ListView
        If optSessions.Checked Then
            selVw = SessionView
        Else
            selVw = BackupView
        End If

        Try
            'Check to see if a TPSession.xml file exists and if not return a message.
            'Checks that the temp directory exists and deleted *.* contents OR creates a new temp dir.
            'Determine if the selected listview item is current session.
            'Determine if the selected listview is for Session or Backup and set the selected item to a variable.
            'Unzip the selected session and extract all contents to the temp directory.
            If selVw.SelectedItems.Count = 0 Then
                TPMessageBox((DISPLAYTEXT("ExpXMLSessNotFound")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Dim sfiles() As String
            Dim sName As String
            Dim sPath As String
            'Checks that the temp directory exists.
            'If temp exists delete the temp *.* contents, if not create a new temp directory.
            If System.IO.Directory.Exists(USERAPPDATA & "\Temp") Then
                sfiles = System.IO.Directory.GetFiles(USERAPPDATA & "\Temp")
                For iTempFiles = 0 To sfiles.Length - 1
                    System.IO.File.Delete(sfiles(iTempFiles))
                Next
            Else
                System.IO.Directory.CreateDirectory(USERAPPDATA & "\Temp")
            End If

            'Copy session files into temp for current session or from backup.
            If selVw.SelectedItems(0).Text = DISPLAYTEXT("CurSess") Then
                System.IO.File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", USERAPPDATA & "\Temp\TPSession.xml")
            ElseIf selVw.Name = "SessionView" Then
                If Not System.IO.File.Exists(m_sMyDocs & "\Sessions\" & selVw.SelectedItems(0).Text) Then
                    TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Return
                End If
                Call ControlModule.UnZipFile(m_sMyDocs & "\Sessions\" & selVw.SelectedItems(0).Text, USERAPPDATA & "\Temp", False)
            Else
                If Not System.IO.File.Exists(m_sMyDocs & "\Sessions\Backup\" & selVw.SelectedItems(0).Text) Then
                    TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Return
                End If
                Call ControlModule.UnZipFile(m_sMyDocs & "\Sessions\Backup\" & selVw.SelectedItems(0).Text, USERAPPDATA & "\Temp", False)
            End If

            'Message displayed when no files are found.
            If Not System.IO.File.Exists(USERAPPDATA & "\Temp\TPSession.xml") Then
                TPMessageBox((DISPLAYTEXT("ExpXMLSessNotFound")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            'Name of the file that is pulled from temp folder.
            sName = "TPSession.xml"

            'Set SaveFile dialog variables.
            SaveFileDialog1.Title = DISPLAYTEXT("ExpXMLSess2XML")
            ' Every ".tpz" in the combined text is removed. For example, item "Week1.tpz" gives
            ' "Week1" followed by the suffix.
            SaveFileDialog1.FileName = Replace(selVw.SelectedItems(0).Text & DISPLAYTEXT("ExpXML_Sess"), ".tpz", "")
            SaveFileDialog1.DefaultExt = ".xml"
            SaveFileDialog1.Filter = DISPLAYTEXT("ExpXMLDoc") & " (*.xml)|*.xml"
            SaveFileDialog1.FilterIndex = 0
            SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub

            'Delete and copy the file to the chosen name and message to user that file has been copied successfully.
            sPath = USERAPPDATA & "\Temp"
            ' Older files are converted in place in the temp folder before copying, so the
            ' exported copy is in the 2008 format.
            If GetXMLVersion(sPath & "\TPSession.xml") <> "2008" Then
                Cursor.Current = Cursors.WaitCursor
                ConvertTPSessionTo2008Format(sPath, "", False)
                Cursor.Current = Cursors.Default
            End If
            System.IO.File.Delete(SaveFileDialog1.FileName)
            System.IO.File.Copy(USERAPPDATA & "\Temp\" & sName, SaveFileDialog1.FileName)
            TPMessageBox((DISPLAYTEXT("ExpXMLSucc")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) 'ExpXMLSucc=XML file successfully exported.
        Catch
            ' Error 32755 is left out of the log and not shown. Other errors are shown to the user.
            If Err.Number <> 32755 Then TPMessageBox(Err.Description, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If Err.Number <> 32755 Then LogNewEvent("ExportXMLData " & Err.Number & " - " & Err.Description)
            Err.Clear()
            Exit Sub
        End Try
    End Sub

    Public Sub SaveSession(ByVal NewPath As String)

        Dim zip As New Chilkat.Zip

        zip.UnlockComponent("CHILKAT_UNLOCK_CODE")

        'Create a new Zip.  Overwrite an existing .zip if it exists.
        zip.NewZip(m_sMSaveName)

        'Add a directory to the zip.
        zip.AppendFiles(NewPath & "\*", True)

        'Write the .zip file.
        zip.WriteZipAndClose()

        zip = Nothing

    End Sub

    Public Function MergePlists(ByRef PartList() As TPSessionManagementOther.ParticipantList, ByVal SessionCount As Long, ByRef MergedPList As TPSessionManagementOther.ParticipantList) As Boolean
        Dim PartCount As Integer
        Dim TagNumber As Integer
        Dim FieldIndex As Integer
        Dim NewIndex As Integer
        Dim x, y As Integer

        MergedPList.Clear()
        MergedPList.Init()
        PartCount = 0
        ' Index 0 of PartList is never read. Session lists start at 1.
        For x = 1 To UBound(PartList)
            ' For headers
            If Not PartList(x).HeaderIndex Is Nothing Then
                For y = 0 To (PartList(x).HeaderIndex.Count - 1)
                    ' The first session naming a header fixes its column. PartCount counts merged
                    ' headers, not participants.
                    If Not (MergedPList.HeaderNameHash.Contains(PartList(x).HeaderIndex(y))) Then
                        MergedPList.HeaderNameHash.Add(PartList(x).HeaderIndex(y), PartCount)
                        MergedPList.HeaderIndex.Add(PartList(x).HeaderIndex(y))
                        MergedPList.HeaderTypes.Add(PartList(x).HeaderTypes(y))
                        PartCount = PartCount + 1
                    End If
                Next y
            End If
            If (PartList(x).HasParticipants) Then
                For y = 0 To UBound(PartList(x).Participant)
                    ' For slides
                    If (MergedPList.Participant Is Nothing) Then ' first one
                        ' ReDim Preserve on an empty array creates the single first element.
                        ReDim Preserve MergedPList.Participant(0)
                        MergedPList.Participant(0).ID = PartList(x).Participant(y).ID
                        MergedPList.Devices.Add(PartList(x).Participant(y).ID)
                        If Not (PartList(x).Participant(y).Pfields Is Nothing) Then
                            ReDim Preserve MergedPList.Participant(0).Pfields(UBound(PartList(x).Participant(y).Pfields))
                            For TagNumber = 0 To UBound(PartList(x).Participant(y).Pfields)
                                ' Each field is placed by header name, not by position. For
                                ' example, if the merged headers are A,B,C and the source has C,A,
                                ' its fields go to slots 2 and 0 and the array grows to 3.
                                FieldIndex = CInt(MergedPList.HeaderNameHash(PartList(x).HeaderIndex(TagNumber)))
                                ' Fields from different sessions may map past the copied length,
                                ' so the array grows to the highest column. Unfilled slots stay
                                ' Nothing.
                                If UBound(MergedPList.Participant(0).Pfields) < FieldIndex Then
                                    ReDim Preserve MergedPList.Participant(0).Pfields(FieldIndex)
                                End If
                                MergedPList.Participant(0).Pfields(FieldIndex) = PartList(x).Participant(y).Pfields(TagNumber)
                            Next TagNumber
                        End If
                        ' We can't count on the header order correspondence to the params.  Use the hashtable
                        ' on the header name to figure out what to write for participant slides to the 
                        ' merged particpiantlist

                    Else

                        ' Participants are matched by ID. The first session holding an ID supplies
                        ' all its fields, and later sessions' fields for that ID are dropped.
                        If Not (MergedPList.Devices.Contains(PartList(x).Participant(y).ID)) Then
                            ReDim Preserve MergedPList.Participant(UBound(MergedPList.Participant) + 1)
                            NewIndex = UBound(MergedPList.Participant)
                            MergedPList.Participant(NewIndex).ID = PartList(x).Participant(y).ID
                            MergedPList.Devices.Add(PartList(x).Participant(y).ID)
                            If Not (PartList(x).Participant(y).Pfields Is Nothing) Then
                                ReDim Preserve MergedPList.Participant(NewIndex).Pfields(UBound(PartList(x).Participant(y).Pfields))
                                For TagNumber = 0 To (UBound(PartList(x).Participant(y).Pfields))
                                    FieldIndex = CInt(MergedPList.HeaderNameHash(PartList(x).HeaderIndex(TagNumber)))
                                    If (UBound(MergedPList.Participant(NewIndex).Pfields)) < FieldIndex Then
                                        ReDim Preserve MergedPList.Participant(NewIndex).Pfields(FieldIndex)
                                    End If
                                    MergedPList.Participant(NewIndex).Pfields(FieldIndex) = PartList(x).Participant(y).Pfields(TagNumber)
                                Next TagNumber
                            End If
                        End If
                    End If

                Next y
            End If
        Next x
        MergePlists = True

    End Function

    Public Function MergePPTs(ByVal SessionCount As Long, ByVal PPTIds() As String) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim index As Long = 0

        For i = 1 To CInt(SessionCount)

            'Get the file(s) in the temp folder for this session.
            Dim FileArray() As String = System.IO.Directory.GetFiles(USERAPPDATA & "\Temp\" & i)

            Dim shTemp As String
            Dim MasterPath As String

            For j = 0 To UBound(FileArray) 'ppt
                shTemp = FileArray(j).Substring(FileArray(j).LastIndexOf("."))
                shTemp = shTemp.ToUpper
                If shTemp = ".PPT" Or shTemp = ".PPTX" Then

                    ' Each session is expected in its own numbered folder, Temp\1 to
                    ' Temp\SessionCount, and the Master folder must already exist.
                    If System.IO.File.Exists(USERAPPDATA & "\Temp\" & "Master" & "\" & FileArray(j).Substring(FileArray(j).LastIndexOf("\"))) Then
                        ' Handle duplicate file names
                        MasterPath = USERAPPDATA & "\Temp\" & "Master" & "\" & FileArray(j).Substring(FileArray(j).LastIndexOf("\"))
                        Dim copyCount As Integer = 1
                        While System.IO.File.Exists(MasterPath)
                            MasterPath = USERAPPDATA & "\Temp\" & "Master" & "\" & FileArray(j).Substring(FileArray(j).LastIndexOf("\"))
                            ' Name clashes get a counter before the extension. For example,
                            ' "Deck.ppt" becomes "Deck(1).ppt", then "Deck(2).ppt".
                            MasterPath = MasterPath.Insert(MasterPath.LastIndexOf("."), "(" & copyCount & ")")
                            copyCount = copyCount + 1
                        End While
                        System.IO.File.Copy(FileArray(j), MasterPath)
                    Else
                        System.IO.File.Copy(FileArray(j), USERAPPDATA & "\Temp\" & "Master" & "\" & FileArray(j).Substring(FileArray(j).LastIndexOf("\")))
                    End If

                    ' Keeps the form responsive between file copies.
                    System.Windows.Forms.Application.DoEvents()
                    ' Only the first presentation found in each session folder is merged.
                    Exit For

                End If
            Next j

            If Not PPTIds Is Nothing Then
                If index > UBound(PPTIds) Then
                    Exit For
                End If
            End If

        Next i


    End Function

    Private Sub ChkUseSchemes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkUseSchemes.CheckedChanged
        If ChkUseSchemes.Checked Then
            ' Scheme mode and manual mode are mutually exclusive. Only one of QnAView and
            ' SchemeView is enabled at a time.
            QnAView.Items.Clear()
            QnAView.Enabled = False
            SchemeView.Enabled = True
            ToolBar3.Enabled = True
            FillSchemes()
            SchemeView.Focus()
            ' The first scheme is preselected only when FillSchemes found any.
            If SchemeView.Items.Count > 0 Then SchemeView.Items(0).Selected = True

        Else
            QnAView.Enabled = True
            QnAView.Items.Clear()
            ' The order of these five items is the step order shown to the user.
            QnAView.Items.Add(DISPLAYTEXT("ChgStepQnA"))
            QnAView.Items.Add(DISPLAYTEXT("ChgStepPartInfo"))
            QnAView.Items.Add(DISPLAYTEXT("Resps"))
            QnAView.Items.Add(DISPLAYTEXT("ChgStepScores"))
            QnAView.Items.Add(DISPLAYTEXT("ChgStepIncludeHeaders"))
            ' Stops at Count - 2, so every step except the last one, the headers option, starts
            ' checked.
            For i As Integer = 0 To QnAView.Items.Count - 2
                QnAView.Items(i).Checked = True
            Next i
            SchemeView.Items.Clear()
            SchemeView.Enabled = False
            ToolBar3.Enabled = False
            lblCurScheme.Text = DISPLAYTEXT("lblCurScheme")
        End If
    End Sub

End Class
End Namespace
