' Reopens a saved session archive and rebuilds the live session from it. Unless recovering, it
' asks the user for a .tpz file, empties the current-session folder, unzips the archive into it
' and upgrades older layouts. In both modes it closes every open presentation, opens the
' presentation files found in the folder, restores the participant list and input source, and then
' replays TPSession.xml question by question to rebuild device responses, team groups, data
' slicing and chart strings. Per-slide values gathered during that pass, keyed by slide id, are
' written back onto the opened slides as tags. The session watcher is switched off for the whole
' operation and m_bContinuingSession is set until the end.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Module ControlModule

    ''' <summary>
    ''' With Recover set, the file dialog, the archive unzip and the format conversions are skipped,
    ''' and whatever files already sit in the current-session folder are loaded as they are.
    ''' Otherwise the chosen .tpz replaces the folder's contents. Both paths then share the same
    ''' close, open, replay and tag-writing steps.
    ''' </summary>
    Public Sub ContinueSession(Optional ByVal Recover As Boolean = False)
        ' Stays True and is read only when a question's answers node has a count of zero, where it
        ' is And-ed into bTextQuestion so a blank-text question keeps its text flag.
        Dim bTryCleanStartup As Boolean = True
        ' Stays False and is read only when a question's answers node has a nonzero count, where
        ' And-ing it into bTextQuestion clears that flag.
        Dim bErrorOpeningThis As Boolean = False
        ' Stop our watcher from watching since we are going to be modifying files
        If Not m_oSessionWatcher Is Nothing Then m_oSessionWatcher.EnableRaisingEvents = False
        ' Created on both paths. On the Recover path it is never shown and is disposed at the OFD
        ' check further down.
        Dim OFD As New OpenFileDialog
        Dim bInvalidSession As Boolean = False
        Dim iPresentationsCount As Integer = 0
        ' Keyed by the slideid attribute from TPSession.xml and holding whether that question was
        ' marked demo. Only the first entry for an id is kept; the slide-tag pass matches it
        ' against each slide's slideguid tag.
        Dim oDemoSlides As New SortedList(Of String, Boolean)
        Dim oPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
        Dim oSlide As Microsoft.Office.Interop.PowerPoint.Slide
        ' Slide id mapped to the value attribute of the question's keywords node, or to an empty
        ' string when there is none. It is written back as the Values tag on Q and F slides.
        Dim oSessionValues As New SortedList(Of String, String)
        ' Slide id mapped to the question's correct and incorrect point values, joined with
        ' m_oSettings.DEL1 and split back apart when the slide tags are written.
        Dim oCorIncorScores As New SortedList(Of String, String)
        ' Slide id mapped to the keywords node's inner text. Entries are added only when that node
        ' also carries a value attribute, so a lookup can miss for a slide that has Values.
        Dim oKeywords As New SortedList(Of String, String)
        ' Counts question elements in document order, text questions included. It is passed to
        ' SetDeviceInfo so each recorded response is tied to the question instance it came from.
        Dim iQuestionInstanceNum As Integer = 0
        ' Holds the chosen archive path on the normal path. It is reused as the loop variable over
        ' the folder's files when the presentations are opened.
        Dim sFilename As String
        ' get the session to open...
        If Not Recover Then
            OFD.Title = "TurningPoint - " & DISPLAYTEXT("CtlMod-ContSessionTitle")
            OFD.DefaultExt = ".tpz"
            OFD.Filter = DISPLAYTEXT("BtnSvEdSessFilter") & " (*.tpz)|*.tpz"
            OFD.RestoreDirectory = True
            OFD.InitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Sessions)
            OFD.CheckFileExists = True
            OFD.Multiselect = False
            If OFD.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                ' Set as soon as a file is chosen. It is cleared again both on the early exit
                ' below and at the very end of the method.
                m_bContinuingSession = True
                sFilename = OFD.FileName
                ' The comparison is case-insensitive, and names of three characters or fewer skip
                ' it. Any other extension shows a message and ends the method without touching the
                ' current session.
                If sFilename.Length > 3 Then
                    If sFilename.Substring(sFilename.Length - 4).ToLower <> ".tpz" Then
                        bInvalidSession = True
                        TPMessageBox(DISPLAYTEXT("CtlMod-ContSessionMsg"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If
            Else
                bInvalidSession = True
            End If
            OFD.Dispose()
            OFD = Nothing

            ' Covers both a cancelled dialog and a wrong extension. The watcher is re-enabled here
            ' because this exit bypasses the re-enable at the end of the method.
            If bInvalidSession Then
                m_bContinuingSession = False
                If Not m_oSessionWatcher Is Nothing Then m_oSessionWatcher.EnableRaisingEvents = True
                Exit Sub 'they chose a weird session or hit cancel
            End If
            ' These run only once a valid archive has been chosen, and before the current-session
            ' folder is emptied by the DeleteFiles call further down.
            m_oContinuedSession = True
            CheckForSaveSession(True)

        End If

        ' On the normal path OFD was already set to Nothing, so this disposes the dialog only on
        ' the Recover path, where it was created but never shown.
        If Not OFD Is Nothing Then OFD.Dispose()
        ' Session data and device data are reset before anything is loaded, so the XML replay
        ' below starts from empty collections.
        m_oData.m_oSessionData.Clear()

        m_oResponseDevices.DeviceData.Initialize()

        'added a loop to all close the presentations in case more than one is open
        While (PPApp.Presentations.Count > 0)
            For Each oPresentation In PPApp.Presentations
                oPresentation.Saved = MsoTriState.msoTrue
                SetTaskPane(oPresentation)
                oPresentation.Close()
            Next
            ' Counts passes of the outer loop. After 101 passes a warning is shown and the loop is
            ' left even if presentations are still open.
            iPresentationsCount = iPresentationsCount + 1
            If iPresentationsCount > 100 Then
                TPMessageBox(DISPLAYTEXT("CtlMod-ClosePresMsg"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                'to protect the app in case there is no spot where the count decreases
                'this should not ever happen unless something goes wrong
                Exit While
            End If
        End While

        Dim aFilesToLoad() As String
        If Not Recover Then
            ' The folder is emptied before unzipping so that files from the previous session
            ' cannot mix with the archive's contents.
            DeleteFiles(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession), False, True)

            UnZipFile(sFilename, m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession), False)

            ' Only the part after the last backslash is passed to the 2008 conversion. For
            ' example, a chosen path ending in Sessions\quiz.tpz gives quiz.tpz.
            Dim sZipFileName As String = sFilename.Substring(sFilename.LastIndexOf("\") + 1)

            'check if the session needs to be converted
            'this function checks for the old filenames
            If SessionConversions.tpzNeedsConverted(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession)) Then
                SessionConversions.tpzConvert(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession))
            End If

            'if no xml declaration exists it is converted because it will be pre-2008
            If SessionConversions.GetXMLVersion(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml") <> "2008" Then
                SessionConversions.ConvertTPSessionTo2008Format(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession), sZipFileName, False)
            End If

        End If

        'get the participant list stored in the session
        Dim sParticipantListName As String = m_oData.ExtractParticipantList()
        ' Every file in the current-session folder is considered. Only the extension checks below
        ' decide which files get opened.
        aFilesToLoad = System.IO.Directory.GetFiles(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession))

        ' Val reads the leading number of the version string, so "12.0" gives 12. Versions above
        ' 11 take the first branch and open .pptx, .pptm and .ppt files, while older versions open
        ' only .ppt files.
        If Val(PPApp.Version) > 11 Then
            'loop through files and load new formats....all filenames should be unique so they should not need to be unzipped
            For Each sFilename In aFilesToLoad
                If sFilename.Substring(sFilename.Length - 5).ToLower = ".pptx" Or sFilename.Substring(sFilename.Length - 5).ToLower = ".pptm" Or sFilename.Substring(sFilename.Length - 4).ToLower = ".ppt" Then
                    Try
                        ' Opened as not read-only, not untitled and with a window. A file that
                        ' fails to open is skipped silently and the rest still load.
                        PPApp.Presentations.Open(sFilename, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue)
                    Catch ex As Exception

                    End Try
                End If
            Next

            'update the task panes participant list combobox
            'or if there is no task pane get the PartList property updated so that the ribbon
            'will display the selected list the next time it is correctly displayed
            If Not m_oAnsTaskPane Is Nothing AndAlso Not m_oAnsTaskPane.IsDisposed Then
                ' A Nothing list name is shown in the combo box as the anonymous display text.
                If sParticipantListName Is Nothing Then
                    m_oAnsTaskPane.UpdatePartListCombo(DISPLAYTEXT("TBar-Anon"), False)
                Else
                    m_oAnsTaskPane.UpdatePartListCombo(sParticipantListName, False)
                End If
            ElseIf Val(PPApp.Version) >= 14 Then
                ' Used for version 14 and above when there is no usable task pane. The ribbon
                ' picks the stored name up the next time it draws.
                m_oToolBarMenus.ParticipantList = sParticipantListName
            End If
        Else 'do the normal office 11 and lower process
            For Each sFilename In aFilesToLoad
                If sFilename.Substring(sFilename.Length - 4).ToLower = ".ppt" Then
                    ' Versions 10 and 11 open the file through the object model. Version 9 and
                    ' below launch the PowerPoint executable with the quoted path, and fall back
                    ' to Open only when the executable is not found in PPApp.Path.
                    If Val(PPApp.Version) > 9 Then
                        If Val(PPApp.Version) = 11 Then
                            'fix for office OEM 2003 hang on open
                            If PPApp.Presentations.Count = 0 Then
                                ' The empty presentation is added and closed only when nothing is
                                ' open yet, so the real file is never the first one opened in the
                                ' session.
                                PPApp.Presentations.Add(MsoTriState.msoTrue)
                                PPApp.Presentations(1).Close()
                            End If
                        End If
                        PPApp.Presentations.Open(sFilename, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue)
                    Else 'to open vba editor for 97 and previous shell to powerpoint exe
                        Dim PowerPointPath As String = PPApp.Path & "\POWERPNT.exe"
                        Try
                            If System.IO.File.Exists(PowerPointPath) Then
                                ' The path is wrapped in quotes so that spaces in the folder or
                                ' file name do not split the argument. Any failure here is
                                ' swallowed.
                                System.Diagnostics.Process.Start(PowerPointPath, """" & sFilename & """")
                            Else
                                PPApp.Presentations.Open(sFilename, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Next

        End If

        ' With TPSession.xml present, the session document is created from it and the stored
        ' participant list is reattached. Without it, a message is shown, the folder is emptied, a
        ' new session document is created and the anonymous list is selected.
        If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml") Then
            m_oData.CreateSessionDocument(True)

            ' In Visual Basic a Nothing string compares as empty, so a session with no stored list
            ' also enters this branch. The Nothing checks inside then fall back to the anonymous
            ' label.
            If sParticipantListName <> "None" Then
                'rehook the location
                m_oData.WriteExistingParticipantList(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & sParticipantListName & ".tpl")
                If Val(PPApp.Version) > 11 Then 'In 2003 or previous updating the toolbar info
                    ' Device data is initialized again after the list is rewritten, so the devices
                    ' match the reattached list.
                    m_oResponseDevices.DeviceData.Initialize()
                    If Not m_oAnsTaskPane Is Nothing AndAlso Not m_oAnsTaskPane.IsDisposed Then
                        If sParticipantListName Is Nothing Then
                            m_oAnsTaskPane.UpdatePartListCombo(DISPLAYTEXT("TBar-Anon"), False)
                        Else
                            m_oAnsTaskPane.UpdatePartListCombo(sParticipantListName, False)
                        End If
                    End If
                Else
                    ' The toolbar lists are refilled before the stored one is selected by name.
                    ' Passing True for a Nothing name selects the anonymous entry.
                    m_oToolBarMenus.FillParticipantLists()
                    If sParticipantListName Is Nothing Then
                        m_oToolBarMenus.SelectListFromName(sParticipantListName, True)
                    Else
                        m_oToolBarMenus.SelectListFromName(sParticipantListName, False)
                    End If
                    m_oResponseDevices.DeviceData.Initialize()
                    ' Device data is reinitialized before CallPListChange runs, so the list change
                    ' works on freshly initialized devices.
                    m_oToolBarMenus.CallPListChange()
                End If
            Else
                ' select the anonymous list...
                m_oToolBarMenus.SelectListFromName(sParticipantListName, True)
            End If
        Else
            'if the tpsession is missing
            TPMessageBox(DISPLAYTEXT("CtlMod-LoadSessionMsg"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ' The folder is emptied so no partial files from the broken archive remain in the new
            ' session.
            DeleteFiles(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession), False, True)
            m_oData.CreateSessionDocument(False)

            m_oToolBarMenus.SelectListFromName(DISPLAYTEXT("TBar-Anon"), False)
            m_oToolBarMenus.CallPListChange()
        End If

        ' Clear the data slicing.
        m_oDataSlicing.Clear()
        ' Data slicing and participant-monitor information are cleared before the replay, which
        ' adds an entry per question to both.
        m_oPartMon.ClearPartMonInfo()

        ' now reload the responses and scores...
        If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml") Then
            ' Load the Data back in from TPSession.xml
            Dim xmlDoc As New Xml.XmlDocument
            Dim xNode As Xml.XmlNode
            Dim xSection As Xml.XmlElement
            Dim xElement As Xml.XmlElement
            Dim xQuestion As Xml.XmlElement
            Dim xAttrList As Xml.XmlElement
            Dim xAnswer As Xml.XmlElement
            Dim xText As Xml.XmlNode
            Dim xDevice As Xml.XmlNode
            Dim xAttribute As Xml.XmlNode
            Dim xAttr As Xml.XmlAttribute
            Dim iCorrect As Double
            Dim iInCorrect As Double
            Dim dKeyCorrect As Double
            Dim iAnsOrder As Integer
            Dim iResponseOrder As Integer
            Dim iTeamOrder As Integer
            Dim sType As String
            Dim sKeywords As String
            Dim sQuestionType As String
            Dim sQuestionText As String
            Dim sResponse As String
            Dim sSlideID As String
            Dim sDeviceID As String
            Dim lStartTime As Long
            Dim lEndTime As Long
            Dim bAnonymous As Boolean
            Dim aSortedAnswers() As String
            Dim aSortedAnswerPoints() As Double
            Dim aSortedIncorrectAnswers() As Boolean
            Dim aSortedResponseParticipants() As String
            ' With no resolver set, Load does not fetch external resources such as DTDs or
            ' entities referenced by the file.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
            xNode = xmlDoc.DocumentElement
            ' Counts answer elements within the current question and is reset after each question.
            ' It drives where each answer lands in the sorted arrays.
            Dim iCurrentDescriptorCount As Integer = 0
            Dim iQuestionCount As Integer = 0
            Dim iQuestionAnswerCount As Integer = 0
            Dim sSortedAnswers As String = ""
            Dim sSortedType As String = ""
            ' These presentation defaults are replaced by every question's own cvalue and ivalue,
            ' so they matter only until the first question is read.
            iCorrect = m_oSettings.PresentationSettings.CorrectPointValue
            iInCorrect = m_oSettings.PresentationSettings.IncorrectPointValue
            Dim bTeam As Boolean = False
            Dim bPriorityRank As Boolean = False
            Dim bNumericQuestion As Boolean = False
            'selects the session node
            Dim xSession As Xml.XmlElement = xmlDoc.SelectSingleNode("session")

            'check to see if the session was created with input
            Try
                ' The simulated attribute selects input source index 1 when false and 3 when true.
                ' A missing attribute or an unparseable value leaves the input source unchanged.
                If Not CBool(xSession.Attributes("simulated").Value) Then
                    m_oToolBarMenus.InputSourceIndex = 1
                    If Val(PPApp.Version) > 11 Then
                        ' Ribbon versions invalidate the control so that it re-reads
                        ' InputSourceIndex, while older toolbars set the combo box index directly.
                        TPRibbon.InvalidateControl("InputSource")
                    Else
                        m_oToolBarMenus.cboInputSource.ListIndex = 1
                    End If
                Else
                    m_oToolBarMenus.InputSourceIndex = 3
                    If Val(PPApp.Version) > 11 Then
                        TPRibbon.InvalidateControl("InputSource")
                    Else
                        m_oToolBarMenus.cboInputSource.ListIndex = 3
                    End If
                End If
            Catch Ex As Exception
            End Try

            ' Reset once more right before the replay, so that responses from the XML are the only
            ' device data present.
            m_oResponseDevices.DeviceData.Initialize()
            If xNode.HasChildNodes Then
                ' Only the questions section is replayed. Other top-level sections are passed
                ' over, and the participant list was already handled above.
                For Each xSection In xNode.ChildNodes
                    If xSection.Name = "questions" Then
                        If xSection.HasChildNodes Then
                            For Each xElement In xSection.ChildNodes
                                'Initialize the team boolean here , keeps getting caught in the catch below if not initialized and stays true
                                bTeam = False
                                'reset the numeric response boolean
                                Try
                                    ' GetAttribute returns an empty string for a missing
                                    ' attribute, and CBool of an empty string throws. Every flag
                                    ' read this way therefore falls back to False when its
                                    ' attribute is absent.
                                    bNumericQuestion = CBool(xElement.GetAttribute("numericresponse"))
                                Catch
                                    bNumericQuestion = False
                                End Try

                                'take first question (done using this logic to parse through the rest of the xml until a question is found)
                                If xElement.Name = "question" Then

                                    'Get whether anonymous or not
                                    Try
                                        ' Attributes("anonymous") is Nothing when the attribute is
                                        ' missing, so the resulting exception sets the question to
                                        ' non-anonymous. Anonymous questions record no device info
                                        ' below.
                                        bAnonymous = CBool(xElement.Attributes("anonymous").Value)
                                    Catch ex As Exception
                                        bAnonymous = False
                                    End Try

                                    'reset responder array....clears everything out
                                    'need to get this done so we don't lose all our data
                                    m_oResponseDevices.DeviceData.ResetDevices()

                                    ' Add(Replace) keyword information if this is the first answer
                                    ' sort through all of the attributes and load the ones we want
                                    xQuestion = xElement
                                    ' Only the first question seen for a slide id fills these
                                    ' lookups. A repeated slide id keeps its first values.
                                    If Not oSessionValues.ContainsKey(xQuestion.GetAttribute("slideid")) Then
                                        If xQuestion.SelectSingleNode("keywords") Is Nothing OrElse xQuestion.SelectSingleNode("keywords").Attributes("value") Is Nothing Then
                                            oSessionValues.Add(xQuestion.GetAttribute("slideid"), "")
                                        Else
                                            oSessionValues.Add(xQuestion.GetAttribute("slideid"), xQuestion.SelectSingleNode("keywords").Attributes("value").Value)
                                            oKeywords.Add(xQuestion.GetAttribute("slideid"), xQuestion.SelectSingleNode("keywords").InnerText)
                                        End If
                                    End If

                                    Dim bTextQuestion As Boolean = False
                                    sQuestionType = ""

                                    'do this stuff down here because there may be points but nothing else
                                    Try
                                        ' Val of an empty string is 0, so a question with no
                                        ' cvalue or ivalue scores Correct or Incorrect answers as
                                        ' 0 rather than the presentation default.
                                        iCorrect = Val(xQuestion.GetAttribute("cvalue"))
                                    Catch ex As Exception
                                        iCorrect = 0
                                    End Try

                                    Try
                                        iInCorrect = Val(xQuestion.GetAttribute("ivalue"))
                                    Catch ex As Exception
                                        iInCorrect = 0
                                    End Try

                                    'see if the zero based index was stored in the question data (above the answers node)
                                    Try
                                        'note: this is not set again for the speed, team and priority (below) because these were all added at the same time
                                        ' then the speed was taken back out
                                        m_oCurShowSlideInfo.ZeroBased = CBool(xQuestion.GetAttribute("zerobased"))
                                    Catch ex As Exception
                                        m_oCurShowSlideInfo.ZeroBased = False
                                    End Try

                                    Try
                                        m_oCurShowSlideInfo.SpeedScoring = CBool(xQuestion.GetAttribute("speed"))
                                    Catch ex As Exception
                                        m_oCurShowSlideInfo.SpeedScoring = False
                                    End Try

                                    'see if the team flag was stored in the xml file
                                    Try
                                        bTeam = CBool(xQuestion.GetAttribute("team"))
                                    Catch ex As Exception
                                        bTeam = False
                                    End Try

                                    'see if the priority ranking flag was stored in the xml file
                                    Try
                                        bPriorityRank = CBool(xQuestion.GetAttribute("priorityranking"))
                                    Catch ex As Exception
                                        bPriorityRank = False
                                    End Try

                                    ' The demo flag is compared in lower case, so "True" and
                                    ' "true" both count, and a missing attribute counts as False.
                                    If Not oDemoSlides.ContainsKey(xQuestion.GetAttribute("slideid")) Then
                                        oDemoSlides.Add(xQuestion.GetAttribute("slideid"), IIf(xQuestion.GetAttribute("demo").ToLower = "true", True, False))
                                    End If
                                    'SlideID was stored in the TPSession to distinguish identical Qs w/ diff answers
                                    If Not oCorIncorScores.ContainsKey(xQuestion.GetAttribute("slideid")) Then
                                        ' The pair is stored as a single string. For example,
                                        ' cvalue 10 and ivalue -5 are stored as "10", DEL1, "-5",
                                        ' and split on DEL1 into two tags later.
                                        oCorIncorScores.Add(xQuestion.GetAttribute("slideid"), iCorrect & m_oSettings.DEL1 & iInCorrect)
                                    End If
                                    If xElement.HasChildNodes Then
                                        ' sType is read here for the response checks, while
                                        ' sSortedType is read again from the attributes after the
                                        ' child loop and decides chart building.
                                        sType = xElement.GetAttribute("type")
                                        For Each xAttrList In xElement.ChildNodes
                                            Select Case xAttrList.Name
                                                Case "text"
                                                    sQuestionText = xAttrList.InnerText
                                                    'If text of question is blank then set the text question boolean to true
                                                    If sQuestionText = "" Then
                                                        bTextQuestion = True
                                                    End If
                                                Case "answers"
                                                    'Reset this counter because we have a new slide
                                                    iQuestionAnswerCount = 0
                                                    'get the total number of answers for the new array elements
                                                    iQuestionCount = Integer.Parse(xAttrList.GetAttribute("count"))
                                                    'Text question with answers can't exist so if no answers the question already handled in the earlier step
                                                    If iQuestionCount = 0 Then
                                                        ' A blank-text question with no answers keeps
                                                        ' bTextQuestion True, and Exit For leaves the child
                                                        ' loop. Its responses and keywords are never read,
                                                        ' and it is left out of data slicing and the
                                                        ' participant monitor.
                                                        bTextQuestion = bTextQuestion And bTryCleanStartup
                                                        If bTextQuestion Then Exit For
                                                    Else
                                                        bTextQuestion = bTextQuestion And bErrorOpeningThis
                                                    End If
                                                    ' The three arrays are re-created per question.
                                                    ' aSortedAnswers keeps its old contents until the
                                                    ' next answers node, because it is not cleared in
                                                    ' the reset at the end of the question.
                                                    ReDim aSortedAnswerPoints(iQuestionCount)
                                                    ReDim aSortedIncorrectAnswers(iQuestionCount)
                                                    ReDim aSortedAnswers(iQuestionCount)
                                                    If xAttrList.HasChildNodes Then
                                                        For Each xAnswer In xAttrList.ChildNodes
                                                            If xAnswer.Name = "answer" Then

                                                                'grab the value(points) of the answer
                                                                sQuestionType = xAnswer.GetAttribute("value")

                                                                'account for 10 position array offset so that A and 1 are in 0 position
                                                                If m_oCurShowSlideInfo.ZeroBased Then
                                                                    ' When answers are not zero based, answer positions
                                                                    ' 0 to 8 go to slots 1 to 9 and position 9 goes to
                                                                    ' slot 0. A response digit can then index the slot
                                                                    ' directly: with ten answers, pressing 0 reaches the
                                                                    ' tenth answer.
                                                                    iAnsOrder = iCurrentDescriptorCount
                                                                Else
                                                                    'offset if not zero based display
                                                                    iAnsOrder = IIf(iCurrentDescriptorCount = 9, 0, iCurrentDescriptorCount + 1)
                                                                End If

                                                                'keywords can match any answer(at least until we change the autoscoring)
                                                                'store the answer value (match to answer array during verification)
                                                                aSortedAnswers(iAnsOrder) = xAnswer.GetAttribute("value").ToLower

                                                                ' Numeric values become the slot's points. "Correct"
                                                                ' and "Incorrect" take the question's cvalue and
                                                                ' ivalue, and only "Incorrect" is flagged in
                                                                ' aSortedIncorrectAnswers. Any other text leaves 0
                                                                ' points and no flag.
                                                                If IsNumeric(sQuestionType) Then
                                                                    aSortedAnswerPoints(iAnsOrder) = Val(sQuestionType)
                                                                Else
                                                                    If sQuestionType = "Correct" Then
                                                                        aSortedAnswerPoints(iAnsOrder) = iCorrect
                                                                    ElseIf sQuestionType = "Incorrect" Then
                                                                        aSortedAnswerPoints(iAnsOrder) = iInCorrect
                                                                        aSortedIncorrectAnswers(iAnsOrder) = True
                                                                    End If

                                                                End If

                                                                iCurrentDescriptorCount = iCurrentDescriptorCount + 1
                                                                If xAnswer.HasChildNodes Then
                                                                    For Each xText In xAnswer.ChildNodes
                                                                        If xText.Name = "text" Then
                                                                            'redim array by pointer variable to add participant id
                                                                            ReDim Preserve aSortedResponseParticipants(iQuestionAnswerCount)
                                                                            'set this pointer's value to the current node value
                                                                            aSortedResponseParticipants(iQuestionAnswerCount) = xText.InnerText

                                                                            'if team , set the participant list to read
                                                                            Try
                                                                                If bTeam Then
                                                                                    ' A group name seen for the first time is added as
                                                                                    ' checked, and a known one is marked checked. Any
                                                                                    ' error here is swallowed so that the answer is
                                                                                    ' still counted.
                                                                                    If Not m_oData.m_oGroupInfo.Contains(aSortedResponseParticipants(iQuestionAnswerCount)) Then
                                                                                        m_oData.m_oGroupInfo.AddGroup(aSortedResponseParticipants(iQuestionAnswerCount), True)
                                                                                    Else
                                                                                        Dim groupIndex As Integer = Array.IndexOf(m_oData.m_oGroupInfo.GroupIndex, aSortedResponseParticipants(iQuestionAnswerCount))
                                                                                        m_oData.m_oGroupInfo.GroupChecked(groupIndex) = True
                                                                                    End If

                                                                                End If
                                                                            Catch ex As Exception

                                                                            End Try

                                                                            iQuestionAnswerCount = iQuestionAnswerCount + 1

                                                                        End If
                                                                    Next
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                Case "keywords"
                                                    'grab the keywords
                                                    sKeywords = xAttrList.InnerText
                                                    'grab the value(points) of the keywords
                                                    Try
                                                        ' The keyword value replaces sQuestionType here. A
                                                        ' missing value attribute gives an empty string,
                                                        ' which then fails every Correct or positive test in
                                                        ' the fill-in-the-blank checks.
                                                        sQuestionType = xAttrList.GetAttribute("value")
                                                        If sQuestionType <> "" Then
                                                            If IsNumeric(sQuestionType) Then
                                                                dKeyCorrect = Val(sQuestionType)
                                                            Else
                                                                If sQuestionType = "Correct" Then
                                                                    dKeyCorrect = iCorrect
                                                                End If
                                                                If sQuestionType = "Incorrect" And iInCorrect <> 0 Then
                                                                    dKeyCorrect = iInCorrect
                                                                End If
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try

                                                Case "responses"
                                                    ' Responses are joined as "response;" with a
                                                    ' backslash between polls. For example, polls with 1
                                                    ' and 2 and then with 3 give "1;2;\3;".
                                                    If sSortedAnswers <> "" Then
                                                        sSortedAnswers = sSortedAnswers & "\"
                                                    End If

                                                    'set the polling start and end times for this chunk of attributes
                                                    m_oResponseDevices.SetPollingStartTime(CLng(xAttrList.GetAttribute("starttime")))
                                                    m_oResponseDevices.SetPollingEndTime(CLng(xAttrList.GetAttribute("endtime")))

                                                    If xAttrList.HasChildNodes Then
                                                        For Each xDevice In xAttrList.ChildNodes
                                                            If xDevice.Name = "response" Then
                                                                sResponse = xDevice.InnerText
                                                                sSortedAnswers = sSortedAnswers & sResponse & ";"
                                                                sDeviceID = xDevice.Attributes("id").Value
                                                                Dim bCorrect As Boolean = False
                                                                ' Only numeric responses to Q questions are scored
                                                                ' here. A non-numeric Q response still goes into
                                                                ' sSortedAnswers but records no device info.
                                                                If sType = "Q" AndAlso IsNumeric(xDevice.InnerText) Then
                                                                    'first check if it is multiple So multiply answers
                                                                    If xDevice.InnerText.Length > 1 Then
                                                                        ' A multi-digit response is one digit per selected
                                                                        ' answer. It starts as correct and stops at the
                                                                        ' first digit whose slot is not correct, so every
                                                                        ' selected answer must be correct.
                                                                        bCorrect = True
                                                                        For Each sChar As Char In xDevice.InnerText
                                                                            iResponseOrder = Val(sChar)
                                                                            If m_oCurShowSlideInfo.ZeroBased Then
                                                                                ' AndAlso binds tighter than OrElse, so a slot
                                                                                ' counts as correct if its value is a number above 0
                                                                                ' or is "correct". For example "5" and "Correct"
                                                                                ' pass, while "0" and "-2" fail. Each branch reads
                                                                                ' the same slot, because the digit is already the
                                                                                ' slot index.
                                                                                bCorrect = IsNumeric(aSortedAnswers(iResponseOrder)) AndAlso Val(aSortedAnswers(iResponseOrder)) > 0 OrElse aSortedAnswers(iResponseOrder) = "correct"
                                                                            Else
                                                                                If iResponseOrder = 0 Then
                                                                                    bCorrect = IsNumeric(aSortedAnswers(0)) AndAlso Val(aSortedAnswers(0)) > 0 OrElse aSortedAnswers(0) = "correct"
                                                                                Else
                                                                                    bCorrect = IsNumeric(aSortedAnswers(iResponseOrder)) AndAlso Val(aSortedAnswers(iResponseOrder)) > 0 OrElse aSortedAnswers(iResponseOrder) = "correct"
                                                                                End If
                                                                            End If
                                                                            If Not bCorrect Then Exit For

                                                                        Next
                                                                    Else
                                                                        ' Option Strict is off, so the single-digit response
                                                                        ' text converts implicitly to the slot index.
                                                                        iResponseOrder = xDevice.InnerText
                                                                        If m_oCurShowSlideInfo.ZeroBased Then
                                                                            bCorrect = IsNumeric(aSortedAnswers(iResponseOrder)) AndAlso Val(aSortedAnswers(iResponseOrder)) > 0 OrElse aSortedAnswers(iResponseOrder) = "correct"
                                                                        Else
                                                                            If iResponseOrder = 0 Then
                                                                                bCorrect = IsNumeric(aSortedAnswers(0)) AndAlso Val(aSortedAnswers(0)) > 0 OrElse aSortedAnswers(0) = "correct"
                                                                            Else
                                                                                bCorrect = IsNumeric(aSortedAnswers(iResponseOrder)) AndAlso Val(aSortedAnswers(iResponseOrder)) > 0 OrElse aSortedAnswers(iResponseOrder) = "correct"
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'set it in the responder array (these values may be changed in the responder
                                                                    'this code occurs for each Q slide with multiple selects or single selects
                                                                    If Not bAnonymous Then m_oResponseDevices.DeviceData.SetDeviceInfo(xDevice.Attributes("id").Value, xDevice.InnerText, xDevice.Attributes("time").Value, Val(xDevice.Attributes("points").Value), bCorrect, iQuestionInstanceNum, False, False)
                                                                ElseIf sType = "F" Then ' fill in the blank
                                                                    If bNumericQuestion Then
                                                                        ' check for the correct answer first
                                                                        Dim aKeywords() As String = Split(sKeywords, ";")
                                                                        ' Numeric responses are checked only when the
                                                                        ' question's value is Correct, case-insensitively,
                                                                        ' or a positive number. Otherwise bCorrect stays
                                                                        ' False.
                                                                        If sQuestionType.ToUpper() = "CORRECT" OrElse (IsNumeric(sQuestionType) AndAlso CType(sQuestionType, Double) > 0) Then
                                                                            Select Case aKeywords.Length
                                                                                Case 1 'min only
                                                                                    bCorrect = CheckNumericResponse(sResponse, "", "", aKeywords(0))
                                                                                Case 2 'min, max
                                                                                    bCorrect = CheckNumericResponse(sResponse, aKeywords(1), aKeywords(0), "")
                                                                                Case 3 'min, max, near
                                                                                    bCorrect = CheckNumericResponse(sResponse, aKeywords(2), aKeywords(1), aKeywords(0))
                                                                            End Select
                                                                        End If
                                                                    Else
                                                                        ' Without keywords, any response counts as correct
                                                                        ' whenever the question's value is Correct or
                                                                        ' positive. With keywords, the keyword match
                                                                        ' decides.
                                                                        If sKeywords = "" Then
                                                                            If sQuestionType.ToUpper() = "CORRECT" OrElse (IsNumeric(sQuestionType) AndAlso CType(sQuestionType, Double) > 0) Then
                                                                                bCorrect = True
                                                                            End If
                                                                        End If
                                                                        'old keyword check
                                                                        If sKeywords <> "" Then
                                                                            If sQuestionType.ToUpper() = "CORRECT" OrElse (IsNumeric(sQuestionType) AndAlso CType(sQuestionType, Double) > 0) Then
                                                                                Dim aKeywords() As String = Split(sKeywords, ";")
                                                                                bCorrect = TPSessionManagementOther.CheckKeywords(aKeywords, sResponse)
                                                                            End If

                                                                        End If
                                                                    End If
                                                                    'set it in the responder array (these values may be changed in the responder
                                                                    If Not bAnonymous Then m_oResponseDevices.DeviceData.SetDeviceInfo(xDevice.Attributes("id").Value, xDevice.InnerText, xDevice.Attributes("time").Value, Val(xDevice.Attributes("points").Value), bCorrect, iQuestionInstanceNum, False, False)
                                                                ElseIf sType = "E" Then
                                                                    ' Responses to E questions are recorded with
                                                                    ' bCorrect still False, since nothing here scores
                                                                    ' them.
                                                                    If Not bAnonymous Then m_oResponseDevices.DeviceData.SetDeviceInfo(xDevice.Attributes("id").Value, xDevice.InnerText, xDevice.Attributes("time").Value, Val(xDevice.Attributes("points").Value), bCorrect, iQuestionInstanceNum, False, False)
                                                                End If
                                                                If bTeam Then
                                                                    ' Each digit of the response picks an answer
                                                                    ' position. When answers are not zero based, 0
                                                                    ' becomes 10 and then 1 is subtracted. For example,
                                                                    ' "2" becomes position 1, the second answer's group
                                                                    ' name.
                                                                    For i As Integer = 0 To sResponse.Length - 1
                                                                        If IsNumeric(sResponse.Substring(i, 1)) Then
                                                                            iTeamOrder = CInt(sResponse.Substring(i, 1))
                                                                            If Not m_oCurShowSlideInfo.ZeroBased Then
                                                                                If iTeamOrder = 0 Then
                                                                                    iTeamOrder = 10
                                                                                End If
                                                                                iTeamOrder -= 1
                                                                            End If
                                                                            ' The group is found by name. The device is added
                                                                            ' once, and the first device to join a group also
                                                                            ' marks it as having responders and raises
                                                                            ' TeamsCount.
                                                                            Dim groupIndex As Integer = Array.IndexOf(m_oData.m_oGroupInfo.GroupIndex, aSortedResponseParticipants(iTeamOrder))
                                                                            If Not m_oData.m_oGroupInfo.Groups(groupIndex).Contains(sDeviceID) Then
                                                                                If m_oData.m_oGroupInfo.Groups(groupIndex).Count = 0 Then
                                                                                    m_oData.m_oGroupInfo.GroupHasResponders(groupIndex) = True
                                                                                    m_oData.m_oGroupInfo.TeamsCount += 1
                                                                                End If
                                                                                ' The points and time lists get a zero entry each
                                                                                ' time a device is added, so they stay the same
                                                                                ' length as the group's member list.
                                                                                m_oData.m_oGroupInfo.Groups(groupIndex).Add(sDeviceID)
                                                                                m_oData.m_oGroupInfo.ParticipantTotalPoints(groupIndex).Add(0.0)
                                                                                m_oData.m_oGroupInfo.ParticipantTotalTime(groupIndex).Add(0L)
                                                                            End If

                                                                        End If
                                                                    Next
                                                                End If

                                                            End If
                                                        Next
                                                    End If
                                                    ' When a question has several responses nodes, the
                                                    ' last one's times are the ones passed to
                                                    ' BuildChartStrings.
                                                    For Each xAttribute In xAttrList.Attributes
                                                        If xAttribute.Name = "starttime" Then
                                                            lStartTime = Long.Parse(xAttribute.Value)
                                                        ElseIf xAttribute.Name = "endtime" Then
                                                            lEndTime = Long.Parse(xAttribute.Value)
                                                        End If
                                                    Next
                                            End Select
                                        Next
                                    End If
                                    For Each xAttr In xElement.Attributes
                                        If xAttr.Name = "slideid" Then
                                            sSlideID = xAttr.Value
                                        ElseIf xAttr.Name = "type" Then
                                            sSortedType = xAttr.Value
                                        End If
                                    Next
                                    ' Only non-text questions whose type is not F, E or M reach
                                    ' data slicing and chart building.
                                    If Not bTextQuestion Then
                                        If sSortedType <> "F" And sSortedType <> "E" Then
                                            'check to see if this is a measure device bump in the session file
                                            If sSortedType <> "M" Then
                                                'call function to set number of sessions and add names then call chartbuilder function.
                                                m_oDataSlicing.Add(sSlideID, sQuestionText, aSortedResponseParticipants, sSortedAnswers, m_oCurShowSlideInfo.ZeroBased, bPriorityRank)
                                                ' Answer points and incorrect flags are set on
                                                ' m_oCurShowSlideInfo before BuildChartStrings and
                                                ' the group scoring run. ClearInfo runs only after
                                                ' the reset below.
                                                m_oCurShowSlideInfo.AnswerPoints = aSortedAnswerPoints
                                                m_oCurShowSlideInfo.IncorrectAnswers = aSortedIncorrectAnswers
                                                BuildChartStrings(Nothing, sSortedAnswers, lStartTime, lEndTime, iQuestionCount)

                                                If m_oData.m_oGroupInfo.HasGroups Then CalculateGroupScores()

                                            End If
                                        End If
                                    End If
                                    ' Per-question state is reset here, so nothing from this
                                    ' question's answers or responses carries over to the next
                                    ' one.
                                    iQuestionAnswerCount = 0
                                    iCurrentDescriptorCount = 0
                                    iQuestionCount = 0
                                    ReDim aSortedAnswerPoints(0)
                                    ReDim aSortedIncorrectAnswers(0)
                                    ReDim aSortedResponseParticipants(0)
                                    sSlideID = ""
                                    sQuestionText = ""
                                    sSortedAnswers = ""
                                    sSortedType = ""
                                    dKeyCorrect = 0
                                    sKeywords = Nothing
                                    m_oCurShowSlideInfo.ClearInfo()

                                    'change to look at slide especially things like numeric responses
                                    If Not bTextQuestion Then
                                        Try
                                            'add the particpiant list for this quesiton if it is not already there
                                            If xNode.SelectSingleNode("participantlist") Is Nothing Then
                                                m_oPartMon.AddQuestionNode(xElement, True)
                                            Else
                                                m_oPartMon.AddQuestionNode(xElement, False)
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    ' Incremented for every question element, whether or not it
                                    ' was replayed.
                                    iQuestionInstanceNum += 1

                                End If
                            Next
                        End If
                    End If
                Next
            End If

        End If
        ' This runs whether or not TPSession.xml existed, so presentations opened from a damaged
        ' session still get their tags upgraded.
        For Each oPresentation In PPApp.Presentations
            'update the Presentation info.
            If oPresentation.Tags("TPVersion") = "" OrElse Val(oPresentation.Tags("TPVersion")) < 2008 Then
                Utilities.UpdatePresentation(oPresentation)
                oPresentation.Tags.Add("TPVersion", "2008")
            End If

            ' A presentation carrying a ShowbarVisible tag supplies its settings. One without it
            ' gets the current settings written onto it as tags.
            If oPresentation.Tags("ShowbarVisible").ToString <> "" Then
                ' piggy back on the presentation change event (open event) to load the presentation's settings
                m_oSettings.PresentationSettings.LoadFromPresentationTags(oPresentation)
            Else
                m_oSettings.PresentationSettings.WritePresentationTags(oPresentation)
            End If

            For Each oSlide In oPresentation.Slides
                Dim iAnswerCount As Integer

                If oSlide.Tags("SlideType") = "Q" Then
                    Try
                        ' The paragraph count of the answers shape is saved as oldNumAnswers. A
                        ' slide without that shape is skipped silently.
                        iAnswerCount = oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                        oSlide.Shapes("TPAnswers").Tags.Add("oldNumAnswers", iAnswerCount)
                    Catch ex As Exception

                    End Try

                    ' The slideguid tag is the key that ties each slide to the slide ids collected
                    ' from TPSession.xml.
                    If oDemoSlides.ContainsKey(oSlide.Tags("slideguid")) Then
                        oSlide.Tags.Add("demographic", oDemoSlides.Item(oSlide.Tags("slideguid").ToString))
                    End If
                    ' load the session values into the current presentation....
                    If oSessionValues.ContainsKey(oSlide.Tags("slideguid")) Then
                        oSlide.Tags.Add("Values", oSessionValues.Item(oSlide.Tags("slideguid").ToString))
                    End If

                    'check for correct incorrect scoring
                    If oCorIncorScores.ContainsKey(oSlide.Tags("slideguid")) Then
                        Dim aCorrInScores() As String
                        ' Splits the stored pair back apart, giving the correct value at index 0
                        ' and the incorrect value at index 1.
                        aCorrInScores = Split(oCorIncorScores.Item(oSlide.Tags("slideguid")), m_oSettings.DEL1)
                        oSlide.Tags.Add("CorrectPointValue", aCorrInScores(0))
                        oSlide.Tags.Add("IncorrectPointValue", aCorrInScores(1))
                    End If

                    'check for old formatting chart strings and convert them(roll back to the older format)
                    'otherwise if an old session is opened before 2011 it will error or revert to 
                    'the word template when charts are displayed
                    Try
                        If Val(PPApp.Version) > 11 Then
                            ' For versions above 11, spaces in chart string tags are turned into
                            ' tabs whenever the tag holds no tab yet. A missing tag reads as empty
                            ' and is written back empty.
                            If Not oSlide.Tags("ChartStringRev").Contains(vbTab) Then
                                oSlide.Tags.Add("ChartStringRev", Replace(oSlide.Tags("ChartStringRev"), " ", vbTab))
                            End If
                            If Not oSlide.Tags("ChartStringRevPer").Contains(vbTab) Then
                                oSlide.Tags.Add("ChartStringRevPer", Replace(oSlide.Tags("ChartStringRevPer"), " ", vbTab))
                            End If
                            If Not oSlide.Tags("ChartStringStd").Contains(vbTab) Then
                                oSlide.Tags.Add("ChartStringStd", Replace(oSlide.Tags("ChartStringStd"), " ", vbTab))
                            End If
                            If Not oSlide.Tags("ChartStringStdPer").Contains(vbTab) Then
                                oSlide.Tags.Add("ChartStringStdPer", Replace(oSlide.Tags("ChartStringStdPer"), " ", vbTab))
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf oSlide.Tags("SlideType") = "F" Then
                    ' Load the keywords in the current presentation....
                    If oSessionValues.ContainsKey(oSlide.Tags("slideguid")) Then
                        oSlide.Tags.Add("Values", oSessionValues.Item(oSlide.Tags("slideguid").ToString))
                        Try
                            ' An unparseable NumericResponse tag, or a slide id missing from
                            ' oKeywords, lands in the Catch. There, keywords are written only if
                            ' they exist for the slide.
                            If CBool(oSlide.Tags("NumericResponse")) Then
                                Dim aKeywords() As String = Split(oKeywords.Item(oSlide.Tags("slideguid").ToString), ";")
                                ' Numeric keywords map as follows: one entry goes to Keywords with
                                ' no range, two entries set NRMinimum and NRMaximum, and three
                                ' entries set Keywords, NRMinimum and NRMaximum in that order.
                                Select Case aKeywords.Length
                                    Case 1 'min only
                                        oSlide.Tags.Add("Keywords", aKeywords(0))
                                        oSlide.Tags.Add("NRMinimum", "")
                                        oSlide.Tags.Add("NRMaximum", "")
                                    Case 2 'min, max
                                        oSlide.Tags.Add("Keywords", "")
                                        oSlide.Tags.Add("NRMinimum", aKeywords(0))
                                        oSlide.Tags.Add("NRMaximum", aKeywords(1))
                                    Case 3 'min, max, near
                                        oSlide.Tags.Add("Keywords", aKeywords(0))
                                        oSlide.Tags.Add("NRMinimum", aKeywords(1))
                                        oSlide.Tags.Add("NRMaximum", aKeywords(2))
                                End Select
                            Else
                                oSlide.Tags.Add("Keywords", oKeywords.Item(oSlide.Tags("slideguid").ToString))
                            End If
                        Catch ex As Exception
                            If oKeywords.ContainsKey(oSlide.Tags("slideguid")) Then oSlide.Tags.Add("Keywords", oKeywords.Item(oSlide.Tags("slideguid").ToString))
                        End Try


                    End If
                    If oCorIncorScores.ContainsKey(oSlide.Tags("slideguid")) Then
                        Dim aCorrInScores() As String
                        aCorrInScores = Split(oCorIncorScores.Item(oSlide.Tags("slideguid")), m_oSettings.DEL1)
                        oSlide.Tags.Add("CorrectPointValue", aCorrInScores(0))
                        oSlide.Tags.Add("IncorrectPointValue", aCorrInScores(1))
                    End If
                End If
                'Don't keep the update dialog from running
                If oSlide.Tags("Delimiters") = "3.1" Then
                Else
                    Utilities.ConvertDelimiters(oSlide)
                End If
            Next
        Next

        ' These are cleared and re-enabled only on a normal finish. The early exit near the top
        ' does the same for a cancelled or rejected file.
        m_bContinuingSession = False
        If Not m_oSessionWatcher Is Nothing Then m_oSessionWatcher.EnableRaisingEvents = True
    End Sub

End Module
End Namespace
