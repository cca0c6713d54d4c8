' Handles saving an edited session and extracting a participant list on the session-management
' form, plus menu, command-line, change-flag, localisation and export-delimiter handlers. Both the
' save and the extraction work on TPSession.xml in the USERAPPDATA Temp\Edit Session folder. The
' save rewrites that file's questions from the checked rows of EditQuesView, which line up by
' index with m_oNode, and then hands the folder to SaveSession. The extraction refills the folder
' from the chosen session, adds answer-based groups to the participantlist in memory and saves
' only that element as a new document. m_bHold stops a second extraction from starting while one
' is running.
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Variables"

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Returns True when no answer of question QIndex other than the one at AIndex has value
    ''' "Correct"; an empty answers list returns True. For answers Incorrect, Correct, Incorrect:
    ''' AIndex 1 gives True and AIndex 0 gives False. Every answer is expected to carry a value
    ''' attribute.
    ''' </summary>
    Private Function VerifyNoValue(ByVal QIndex As Integer, ByVal AIndex As Integer) As Boolean
        Dim i As Integer
        For i = 0 To m_oNode(QIndex).SelectSingleNode("answers").ChildNodes.Count - 1
            If i <> AIndex Then
                If m_oNode(QIndex).SelectSingleNode("answers").ChildNodes.Item(i).Attributes("value").Value = "Correct" Then
                    Return False
                End If
            End If
        Next i
        Return True
    End Function
    ''' <summary>
    ''' Asks for a .tpz name, keeps one backup of the file being overwritten, replaces the questions
    ''' in the working XML with the checked rows and saves it. It then calls SaveSession on the Edit
    ''' Session folder.
    ''' </summary>
    Private Sub SaveEditedSession()
        Dim i As Integer
        Dim iCount As Integer
        Dim oQNode As XmlNode
        Dim oXml As New XmlDocument
        Dim source As XmlElement
        Dim dest As XmlElement
        Application.DoEvents()
        SaveFileDialog1.Title = DISPLAYTEXT("BtnSvEdSessSv")
        SaveFileDialog1.DefaultExt = ".tpz"
        SaveFileDialog1.Filter = DISPLAYTEXT("BtnSvEdSessFilter") & " (*.tpz)|*.tpz"
        SaveFileDialog1.FilterIndex = 0
        SaveFileDialog1.FileName = m_sSessionName
        ' The Sessions folder is created first so the dialog opens in a folder that exists.
        If Not System.IO.Directory.Exists(m_sMyDocs & "\Sessions") Then
            System.IO.Directory.CreateDirectory(m_sMyDocs & "\Sessions")
        End If
        SaveFileDialog1.InitialDirectory = (m_sMyDocs & "\Sessions")
        If SaveFileDialog1.ShowDialog = DialogResult.Cancel Then Exit Sub
        Dim sSaveName As String
        Dim sBackupSaveName As String
        Dim sTmp As String
        sSaveName = SaveFileDialog1.FileName
        ' The file name without its folder.
        sTmp = Path.GetFileName(sSaveName)
        ' The backup keeps only the file name, so it always lands in Sessions\Backup, whatever
        ' folder the user saved into.
        sBackupSaveName = m_sMyDocs & "\Sessions\Backup\" & sTmp
        ' Copying only when no backup exists yet keeps the first overwritten version; later saves
        ' over the same name never replace it.
        If File.Exists(sSaveName) AndAlso Not File.Exists(sBackupSaveName) Then
            File.Copy(sSaveName, sBackupSaveName)
        End If
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Try
            oXml.Load(USERAPPDATA & "\Temp\Edit Session\TPSession.xml")
        Catch
        End Try

        source = oXml.DocumentElement.SelectSingleNode("questions")
        ' RemoveAll drops the attributes as well as the child questions, so count is written again
        ' after the loop.
        source.RemoveAll()

        iCount = 0
        ' Row i of EditQuesView is taken to describe m_oNode(i), so both must stay in the same
        ' order. For five rows with rows 0, 2 and 3 checked, three questions are written and count
        ' becomes 3.
        For i = 0 To EditQuesView.Items.Count - 1
            If EditQuesView.Items(i).Checked Then
                iCount = iCount + 1
                ' ImportNode with deep set to True copies the whole question subtree into oXml;
                ' AppendChild only accepts nodes owned by the same document.
                oQNode = oXml.ImportNode(m_oNode(i), True)
                source.AppendChild(oQNode)
            End If
        Next i
        source.SetAttribute("count", iCount)


        m_sMSaveName = sSaveName
        oXml.Save(USERAPPDATA & "\Temp\Edit Session\TPSession.xml")
        SaveSession(USERAPPDATA & "\Temp\Edit Session")
        btnNext.Enabled = True

        Cursor.Current = Cursors.Default

        btnNext.Enabled = False
        source = Nothing
        dest = Nothing
        oQNode = Nothing
        oXml = Nothing
        TPMessageBox(DISPLAYTEXT("BtnSvEdSessSucc"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        ' After a successful save the edit flag and the recorded check changes are reset, so the
        ' form no longer treats the session as modified.
        m_bSessionEdited = False
        ChkChangedIndex.Clear()
    End Sub
#End Region
    Private Sub btnSaveEditedSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveEditedSession.Click
        ' don't run if no questions are included
        If EditQuesView.CheckedItems.Count > 0 Then
            SaveEditedSession()
        Else
            TPMessageBox(DISPLAYTEXT("NoQuesIncluded"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Sets which context-menu items appear, based on the type of the first selected question and
    ''' on the check state of all selected rows.
    ''' </summary>
    Private Sub EditQuesMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditQuesMenu.Popup
        If EditQuesView.SelectedItems.Count = 0 Then Return
        Dim i As Integer
        Dim cnt As Integer
        Dim sType As String = m_oNode(EditQuesView.SelectedItems(0).Index).GetAttribute("type")
        ' E and F are compared case-sensitively, while the M test uses UCase. For type M,
        ' MenuItem1 and MenuItem2 keep whatever visibility they had last.
        If sType = "E" OrElse sType = "F" Then
            MenuItem1.Visible = False
            MenuItem2.Visible = False
        ElseIf Not UCase(m_oNode(EditQuesView.SelectedItems(0).Index).GetAttribute("type")) = "M" Then

            ' Other types show MenuItem1 for demographic (demo TRUE) questions and MenuItem2
            ' otherwise.
            If m_oNode(EditQuesView.SelectedItems(0).Index).GetAttribute("demo").ToUpper = "TRUE" Then
                MenuItem1.Visible = True
                MenuItem2.Visible = False
            Else
                MenuItem1.Visible = False
                MenuItem2.Visible = True
            End If
        End If

        cnt = 0
        For i = 0 To EditQuesView.SelectedItems.Count - 1
            If EditQuesView.SelectedItems(i).Checked Then
                cnt = cnt + 1
            End If
        Next i

        ' All selected rows checked gives the exclude text and none checked gives the include
        ' text. A mixed selection hides MenuItem4, because one action cannot apply to both.
        If cnt = EditQuesView.SelectedItems.Count Then
            MenuItem4.Visible = True
            MenuItem4.Text = DISPLAYTEXT("MenuItem4")
        ElseIf cnt = 0 Then
            MenuItem4.Visible = True
            MenuItem4.Text = DISPLAYTEXT("MenuItem4-Include")
        Else
            MenuItem4.Visible = False
        End If
    End Sub

    Private Sub btnExtractPartList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExtractPartList.Click
        ' m_bHold is set for the length of an extraction, so a click during one is ignored.
        If m_bHold Then Exit Sub
        Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        Dim lv As ListView
        If optSessions.Checked Then
            lv = SessionView
        Else
            lv = BackupView
        End If
        ' The list read here is the same one ExtractParticipantList picks from optSessions, so
        ' both use the same selection.
        If lv.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("BtnExtSel2Cont"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return
        End If
        ExtractParticipantList()
        Application.DoEvents()
        ' The session list is refilled after the extraction.
        FillSessions(False)
    End Sub
    ''' <summary>
    ''' Writes the participantlist of the selected session to a chosen file. Each answer text of a
    ''' demographic question becomes a group header, and every participant whose response picked
    ''' that answer gets a matching group element.
    ''' </summary>
    Public Sub ExtractParticipantList()
        Dim sDest As String
        Dim sTmp As String
        Dim lv As ListView
        Dim oX As XmlElement
        Dim [oN] As XmlNode
        Dim oLink As XmlElement
        Dim oXML As New XmlDocument
        Dim i As Integer
        Dim sID As String
        Dim oNewXml As New XmlDocument
        Dim hVal As String
        Dim headerHash As New Hashtable
        Dim uvalue As Integer
        Dim HeaderCount As Integer = 0
        Dim bFound As Boolean

        ' Inside this method the local Path hides System.IO.Path, so Path means this folder string
        ' from here on.
        Dim Path As String

        Dim selsess As String

        If optSessions.Checked Then
            lv = SessionView
            Path = m_sMyDocs & "\Sessions\"
        Else
            lv = BackupView
            path = m_sMyDocs & "\Sessions\Backup\"
        End If
        selsess = lv.SelectedItems.Item(0).Text

        ' The current-session entry is not a file in the folder, so it skips the existence check.
        If selsess <> DISPLAYTEXT("CurSess") AndAlso Not File.Exists(Path & "\" & selsess) Then Exit Sub


        ' Replace removes every ".tpz" in the name, not just the extension. Slashes and colons are
        ' not allowed in file names, so "A/B:C" becomes "A.B.C".
        sTmp = selsess.Replace(".tpz", "") & " " & DISPLAYTEXT("PartList")
        sTmp = sTmp.Replace("/", ".")
        sTmp = sTmp.Replace(":", ".")


        SaveFileDialog1.Title = DISPLAYTEXT("TBar-ExtractPList")
        SaveFileDialog1.FileName = sTmp
        SaveFileDialog1.DefaultExt = ".tpl"
        SaveFileDialog1.Filter = DISPLAYTEXT("PartList") & " (*.tpl)|*.tpl|" & DISPLAYTEXT("AllFiles") & " (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 0

        If Not Directory.Exists(m_sMyDocs & "\Participants") Then
            Directory.CreateDirectory(m_sMyDocs & "\Participants")
        End If
        SaveFileDialog1.InitialDirectory = (m_sMyDocs & "\Participants")

        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub

        sDest = SaveFileDialog1.FileName

        Cursor.Current = Cursors.WaitCursor
        ' From here on every early exit resets m_bHold, so later extractions are not blocked.
        m_bHold = True
        If Not Directory.Exists(USERAPPDATA & "\Temp\Edit Session") Then Directory.CreateDirectory(USERAPPDATA & "\Temp\Edit Session")
        DeleteFiles(USERAPPDATA & "\Temp\Edit Session", True, False)
        ' The current session is copied as plain XML. A saved session is unzipped into the temp
        ' folder and converted when its format needs it.
        If lv.SelectedItems.Item(0).Text = DISPLAYTEXT("CurSess") Then
            File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", USERAPPDATA & "\Temp\Edit Session\TPSession.xml")
        Else
            If Not File.Exists(Path & lv.SelectedItems.Item(0).Text) Then
                TPMessageBox(DISPLAYTEXT("SessViewF5Key"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                m_bHold = False
                Exit Sub
            End If
            UnZipFile(Path & lv.SelectedItems.Item(0).Text, USERAPPDATA & "\Temp\Edit Session", False)
            'convert if necessary
            If tpzNeedsConverted(USERAPPDATA & "\Temp\Edit Session") Then
                tpzConvert(USERAPPDATA & "\Temp\Edit Session")
            End If
        End If

        sID = lv.SelectedItems.Item(0).Text
        Dim soSess As String
        soSess = USERAPPDATA & "\Temp\Edit Session"
        Try
            ' Any version other than 2008 is converted in place. Errors from the check or the
            ' conversion are ignored, and the load below decides whether the data is usable.
            If GetXMLVersion(soSess & "\TPSession.xml") <> "2008" Then
                Cursor.Current = Cursors.WaitCursor
                'if xml older version then convert
                ConvertTPSessionTo2008Format(soSess, sID, False)
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception

        End Try


        Try
            oXML.Load(USERAPPDATA & "\Temp\Edit Session\TPSession.xml")
        Catch
            TPMessageBox(DISPLAYTEXT("ChgStepNoData"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            m_bHold = False
            Exit Sub
        End Try
        Dim partlist As XmlElement
        Dim headers As XmlElement
        Dim oPItem As XmlElement

        partlist = oXML.DocumentElement.SelectSingleNode("participantlist")
        If partlist Is Nothing Then
            TPMessageBox(DISPLAYTEXT("ExtractPListNoListMsg"), _
                         DISPLAYTEXT("ExtractPListNoListTitle"), _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Exclamation, _
                         MessageBoxDefaultButton.Button1)
            m_bHold = False
            PBar.Visible = False
            PBar.Value = 0
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' Each saved header adds one to HeaderCount, even if its text repeats. headerHash keeps
        ' each distinct text once, with its 1-based order; only its keys are checked below.
        headers = partlist.SelectSingleNode("headeritems")
        If headers IsNot Nothing Then

            For Each oX In headers.ChildNodes
                HeaderCount = HeaderCount + 1
                If Not headerHash.Contains(oX.InnerText) Then
                    headerHash.Add(oX.InnerText, headerHash.Count + 1)
                End If
            Next
        Else
            headers = oXML.CreateElement("headeritems")
            partlist.AppendChild(headers)
        End If

        Dim qList As XmlElement
        Dim oEle As XmlElement
        Dim pEle As XmlElement
        Dim qCnt As Integer

        qList = oXML.DocumentElement.SelectSingleNode("questions")
        If qList IsNot Nothing Then

            ' The count attribute sets the progress bar's maximum, and the bar moves one step per
            ' question element.
            qCnt = CInt(qList.GetAttribute("count"))
            PBar.Maximum = qCnt
            PBar.Value = 0
            PBar.Visible = True
            qCnt = 0
            For Each oEle In qList.ChildNodes
                qCnt = qCnt + 1
                PBar.Value = qCnt
                ' Only demographic questions (demo equal to "true" in any case) add headers and
                ' groups.
                If oEle.GetAttribute("demo").ToUpper() = "TRUE" Then
                    Dim anslist As XmlElement
                    anslist = oEle.SelectSingleNode("answers")
                    If Not anslist Is Nothing Then
                        ' uvalue is the 1-based position of the answer, so the first answer is 1
                        ' and the second is 2.
                        uvalue = 0
                        For Each pEle In anslist.ChildNodes
                            uvalue = uvalue + 1
                            hVal = pEle.SelectSingleNode("text").InnerText
                            ' Only answer texts not seen before become group headers. If a later
                            ' demographic question repeats a text, its responses add no groups for
                            ' that text.
                            If Not headerHash.Contains(hVal) Then
                                HeaderCount = HeaderCount + 1
                                headerHash.Add(hVal, headerHash.Count + 1)
                                ' headers is fetched again because the inner loop below points the
                                ' same variable at the participants element.
                                headers = partlist.SelectSingleNode("headeritems")
                                oPItem = oXML.CreateElement("item")
                                oPItem.InnerText = hVal
                                oPItem.SetAttribute("type", "group")
                                headers.AppendChild(oPItem)

                                Dim repList As XmlElement
                                repList = oEle.SelectSingleNode("responses")
                                If repList IsNot Nothing Then
                                    ' Only child elements named response are read; their id
                                    ' attribute links them to a participant.
                                    For Each [oR] As XmlElement In repList.ChildNodes
                                        If [oR].Name = "response" Then
                                            Dim sResp As String
                                            sResp = [oR].InnerText
                                            headers = partlist.SelectSingleNode("participants")

                                            If headers IsNot Nothing Then
                                                ' Each digit in the response text is compared with
                                                ' uvalue. For response "13", answers 1 and 3 both
                                                ' match; because only one character is read at a
                                                ' time, an answer at position 10 or more never
                                                ' matches.
                                                For i = 0 To Len(sResp) - 1
                                                    ' check if response string chars matches the answer value of the header
                                                    If IsNumeric(sResp.Substring(i, 1)) Then
                                                        If CDbl(sResp.Substring(i, 1)) = uvalue Then
                                                            For Each op As XmlElement In headers.ChildNodes
                                                                ' The group is added to the participant whose id
                                                                ' equals the response id. The bFound check below
                                                                ' keeps to one group element per name, whose text is
                                                                ' "True".
                                                                If op.GetAttribute("id") = [oR].GetAttribute("id") Then
                                                                    ' add group elements if not present
                                                                    bFound = False
                                                                    For Each ote As XmlElement In op.ChildNodes
                                                                        If ote.Name = "group" AndAlso ote.GetAttribute("name") = hVal Then
                                                                            ' group found
                                                                            bFound = True
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                    ' it wasn't found so add
                                                                    If Not bFound Then
                                                                        Dim ocgroup As XmlElement
                                                                        ocgroup = oXML.CreateElement("group")
                                                                        ocgroup.SetAttribute("name", hVal)
                                                                        ocgroup.InnerText = "True"
                                                                        op.AppendChild(ocgroup)
                                                                    End If
                                                                End If

                                                            Next
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If


            Next
        End If
        ' headers may still point at the participants element from the loop, so headeritems is
        ' looked up again before its count is set.
        headers = partlist.SelectSingleNode("headeritems")
        ' The count is HeaderCount, not the number of distinct headers: 3 saved entries (one
        ' repeated) plus 2 new groups gives 5. A list without headeritems got an empty one
        ' above.
        headers.SetAttribute("count", HeaderCount)

        ' add partlist node to the new document
        [oN] = oNewXml.ImportNode(partlist, True)
        oNewXml.AppendChild([oN])


        If File.Exists(sDest) Then File.Delete(sDest)
        oNewXml.Save(sDest)

        ' A failure while showing the message is ignored, so the cleanup below still runs.
        Try
            TPMessageBox(DISPLAYTEXT("BtnExtPListSucc"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch
        End Try

        m_bHold = False
        PBar.Visible = False
        PBar.Value = 0
        Cursor.Current = Cursors.Default

        qList = Nothing
        oEle = Nothing
        pEle = Nothing
        partlist = Nothing
        headers = Nothing
        oPItem = Nothing
        [oN] = Nothing
        oX = Nothing
        oLink = Nothing
        oXML = Nothing
        oNewXml = Nothing
        headerHash = Nothing

    End Sub
    ''' <summary>
    ''' Runs once: the timer disables itself first. With no argument, reading Args(1) throws, the
    ''' error is caught and m_sCurSession stays empty.
    ''' </summary>
    Private Sub tmrCmdLine_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCmdLine.Tick
        Dim sCurReports As String = (USERAPPDATA & "\Current Report")
        tmrCmdLine.Enabled = False
        Dim Args() As String
        Args = Environment.GetCommandLineArgs
        m_sCurSession = ""
        Try
            ' "/cur" selects the current session only when its TPSession.xml exists.
            If Args(1) = "/cur" AndAlso File.Exists(USERAPPDATA & "\Current Session\TPSession.xml") Then
                Me.Text = DISPLAYTEXT("TmrCmdCurSession")
                m_sCurSession = DISPLAYTEXT("CurSess")
            End If
            ' A session path argument titles the form with the file name, for example "a.tpz" from
            ' "C:\x\a.tpz". The file is copied into the Sessions folder unless a file of that name
            ' is already there, which is left as it is.
            If File.Exists(Args(1)) Then
                Dim sTmp As String
                Dim sSession As String
                sTmp = Args(1).Substring(Args(1).LastIndexOf("\") + 1)
                sSession = Args(1)
                Me.Text = DISPLAYTEXT("TmrCmdSessMgmt") & " " & sTmp
                m_sCurSession = sSession
                If Not File.Exists(m_sMyDocs & "\Sessions\" & sTmp) Then
                    File.Copy(sSession, m_sMyDocs & "\Sessions\" & sTmp, True)
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Changing any of the three score-format options marks the settings as changed.
    ''' </summary>
    Private Sub chkScoreFormat0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScoreFormat1.CheckedChanged, chkScoreFormat2.CheckedChanged, chkScoreFormat0.CheckedChanged
        m_bChanged = True
    End Sub

    Private Sub Bonusview_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles Bonusview.ItemCheck
        Try
            m_bChanged = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Partview_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles Partview.ItemCheck
        Try
            m_bChanged = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads the language, then sets texts for each control in Me.Controls and for the menus. The
    ''' column headers, link, grid header and the two menu items below are then set directly by key.
    ''' </summary>
    Private Sub SetText()
        Dim ctl As New Object
        Language.InitLanguage()
        For Each ctl In Me.Controls
            Language.SetCtlTexts(ctl)
        Next
        Language.SetMenuTexts(Me)

        Me.ColumnHeader3.Text = DISPLAYTEXT("ColumnHeader3")
        Me.ColumnHeader4.Text = DISPLAYTEXT("ColumnHeader4")
        Me.AddHeadersLink.Text = DISPLAYTEXT("AddHeadersLink")

        Me.HeadersGrid.Columns(0).HeaderText = DISPLAYTEXT("tabHeaders")
        Me.mnuChgKeys.Text = DISPLAYTEXT("mnuChgKeys")
        Me.mnuChgRange.Text = DISPLAYTEXT("mnuChgRange")


    End Sub
    ''' <summary>
    ''' The typed delimiter is used only while optDelimiter4 is selected. The export is rebuilt on
    ''' each change, but only once data has been loaded.
    ''' </summary>
    Private Sub txtDelimiter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelimiter.TextChanged
        If Me.optDelimiter4.Checked Then
            m_tExport.Delimiter = Me.txtDelimiter.Text
            If m_bDataLoaded Then
                BuildExport(True)
                Application.DoEvents()
            End If
        End If

    End Sub

End Class
End Namespace
