' Turns presenter commands received as text into PowerPoint slide-show actions, showbar toolbar
' actions, status replies sent over vPadPresHost, and new slide insertions. Commands come from two
' queues: datagrams that vPadPresHost_OnDataIn adds to m_aPresenterCommands, and keypad keys in
' m_oRDPresenterCommands. The presenter timer empties both queues into PresenterCommands. The
' module also wraps tooltip text at about 70 characters and shrinks button fonts for several
' languages. It also runs a real-time backup: StartFileWatcher arms a FileSystemWatcher whose
' OnChanged handler copies TPSession.xml to the configured folder, and the handler switches the
' watcher off after a failed copy.
#Region " Imports "
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Text
Imports System.Resources
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports TurningPoint.QuestionPool
#End Region

Namespace TurningPoint
Partial Module ControlModule

#Region " Module Scope Vars "

#End Region

#Region " LoadPresCommands "
    ''' <summary>
    ''' Expects a trimmed, lower-case command name and does nothing for names that match no Case.
    ''' Most showbar cases first check that the matching toolbar button is enabled, so a remote
    ''' command cannot run an action the toolbar has disabled.
    ''' </summary>
    Public Sub PresenterCommands(ByVal sCommand As String)

        '04/30/10 - Sleep was removed - it could cause problems with sending some large charts (such as race track) from the web - 7.2
        'I corrected the ParseVPadMessage procedure to use a different response for audience chart requests vs. presenter chart requests
        Select Case sCommand
            Case "help" : m_oToolBarMenus.btnHelp_Click(Nothing, False)
            ' Sets the suppress flag and hides the showbar only while a slide show is running and
            ' the showbar is visible. ToggleShowbar flips visibility, so calling it on a hidden
            ' showbar would show it instead.
            Case "suppressturningtoolbar"
                m_bSuppressShowbar = True
                '8/3 fixed PP conversion issue
                If PPApp.SlideShowWindows.Count > 0 Then
                    If m_oShowbar.Visible Then
                        m_oShowbar.ToggleShowbar()
                    End If
                End If
            ' Only clears the flag; showing the showbar again takes a separate
            ' "showturningtoolbar" command.
            Case "enableturningtoolbar"
                m_bSuppressShowbar = False
            ' Replies with four messages, each shaped as tag, "_|", value, "_]". Polling counts as
            ' open if either the response devices or the key simulator are polling. With 12
            ' responses and 3 feedback items, the last two replies are "vp2RC_|12_]" and
            ' "vp2UQ_|3_]".
            Case "status"
                If m_oResponseDevices.PollingOpen OrElse m_oKeySim.PollingOpen Then
                    vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2POLL_|TRUE_]"))
                Else
                    vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2POLL_|FALSE_]"))
                End If
                '8/3 fixed PP conversion issue
                If m_oCurrentShowSlide Is Nothing Then
                    vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2TPSLIDE_|FALSE_]"))
                Else
                    vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2TPSLIDE_|TRUE_]"))
                End If
                vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2RC_|" & m_oResponseDevices.ResponseCount & "_]"))
                vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2UQ_|" & m_oResponseDevices.FeedbackList.Count & "_]"))
            ' Because this toggles, sending the command twice hides the showbar again. It is
            ' ignored when no slide show is running.
            Case "showturningtoolbar"
                '8/3 fixed PP conversion issue
                If PPApp.SlideShowWindows.Count > 0 Then
                    m_oShowbar.ToggleShowbar()
                End If

            Case "showtimer"
                ' Needs both an enabled countdown button and a current show slide; if either is
                ' missing, nothing happens.
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnCountdown.Name).Enabled Then
                    '8/3 fixed PP conversion issue
                    If m_oCurrentShowSlide IsNot Nothing Then
                        ToggleCountdown(m_oCurrentShowSlide, True)
                    End If
                End If
            Case "anonymous"
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnAnonymous.Name).Enabled Then
                    m_oShowbar.MakeSlideAnonymous()
                End If
            Case "showfeedmon"
                m_oShowbar.ShowFeedback()
            Case "showconninfo"
                ' Works as a toggle. It shows the login info form if the form was never created or
                ' is hidden; otherwise it only hides the form, so the same instance is reused next
                ' time.
                If m_oShowbar IsNot Nothing Then
                    If m_oShowbar.m_ofrmLoginInfo Is Nothing OrElse Not m_oShowbar.m_ofrmLoginInfo.Visible Then
                        m_oShowbar.ShowLoginInfo()
                    Else
                        m_oShowbar.m_ofrmLoginInfo.Visible = False
                    End If
                End If

            Case "togglepercentscounts"
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnToggle.Name).Enabled Then
                    m_oShowbar.TogglePercentCount()
                End If
            Case "dataslicing"
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnSlicing.Name).Enabled Then
                    m_oShowbar.DataSlicing()
                End If
            Case "showorginalchart"
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnOrgChart.Name).Enabled Then
                    m_oShowbar.ShowOriginalChart()
                End If
            Case "repoll"
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnRepoll.Name).Enabled Then
                    m_oShowbar.RepollSlide()
                End If
            Case "showresponsegrid"
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnRespGrid.Name).Enabled Then
                    m_oShowbar.ShowRespondersGrid()
                End If
            Case "shownonresponsegrid"
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnNonRespGrid.Name).Enabled Then
                    m_oShowbar.ShowNonRespondersGrid()
                End If
            Case "gotonextslide"
                If m_oShowbar.ToolBar1.Buttons(m_oShowbar.btnGoTo.Name).Enabled Then
                    m_oShowbar.GoToNextSlide()
                End If


            ' Starts the show only when a presentation is active and no show window exists, so
            ' repeated commands do not start a second show.
            Case "viewshow"
                If Not (PPApp.ActivePresentation Is Nothing) Then
                    If PPApp.SlideShowWindows.Count = 0 Then
                        PPApp.ActivePresentation.SlideShowSettings.Run()
                    End If
                End If
            Case "endshow"
                If PPApp.SlideShowWindows.Count > 0 Then
                    ' Exits the first slide-show window; other show windows, if any, are left
                    ' running.
                    PPApp.SlideShowWindows(1).View.Exit()
                End If
            Case "previous"
                ' While a chart form is open, "previous" and "next" close that form instead of
                ' moving slides. Only after it is closed or disposed do later commands navigate.
                ' The show window is activated first so the move applies to it.
                If frmFusionCharts.oLatestFusionChart Is Nothing OrElse frmFusionCharts.oLatestFusionChart.IsDisposed Then
                    If PPApp.SlideShowWindows.Count > 0 Then
                        PPApp.SlideShowWindows(1).Activate()
                        PPApp.SlideShowWindows(1).View.Previous()
                    End If
                Else
                    frmFusionCharts.oLatestFusionChart.Close()
                End If
            Case "next"
                If frmFusionCharts.oLatestFusionChart Is Nothing OrElse frmFusionCharts.oLatestFusionChart.IsDisposed Then
                    If PPApp.SlideShowWindows.Count > 0 Then
                        PPApp.SlideShowWindows(1).Activate()
                        PPApp.SlideShowWindows(1).View.Next()
                    End If
                Else
                    frmFusionCharts.oLatestFusionChart.Close()
                End If
            ' Toggles between black screen and running. After setting running, the state is read
            ' back because the assignment may not take effect. SendWait returns only once the
            ' Escape keystroke has been processed.
            Case "blackscreen"
                'Case is leaving but this view should still be black
                If PPApp.SlideShowWindows.Count > 0 Then
                    If PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowBlackScreen Then
                        PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowRunning
                        'check the state - if the slide shows is still checked, then there is a modal dialog
                        If PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowBlackScreen Then
                            'use another way to eliminate modal dialog reaction w/o minimizing PP
                            'serialize focus to the presentation window then use sendkeys to active 'exit'
                            PPApp.ActivePresentation.SlideShowWindow.Activate()
                            SendKeys.SendWait("{ESC}")
                        End If
                    Else
                        PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowBlackScreen
                    End If

                End If

            ' Same toggle as black screen, but with no read-back or keystroke fallback.
            Case "whitescreen"
                If PPApp.SlideShowWindows.Count > 0 Then
                    If PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowWhiteScreen Then
                        PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowRunning
                    Else
                        PPApp.SlideShowWindows(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowWhiteScreen
                    End If

                End If
            ' Sends each feedback item as its own message, catching send errors per item so one
            ' failure does not stop the others. The whole list is then cleared, including items
            ' whose send failed. The count after clearing is reported to the vPad and copied to
            ' the showbar.
            Case "requestfeedback"
                'vPad2
                If m_oSettings.PresentationSettings.EnablePresentervPad Then
                    For i = 0 To m_oResponseDevices.FeedbackList.Count - 1
                        Try
                            vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2FEEDBACK_|" & m_oResponseDevices.FeedbackList(i) & "_]"))
                        Catch ex As Exception

                        End Try

                    Next
                    m_oResponseDevices.ClearFeedbackList()
                    Try
                        vPadPresHost.Send(Encoding.UTF8.GetBytes("vp2UQ_|" & m_oResponseDevices.FeedbackList.Count & "_]"))
                    Catch ex As Exception

                    End Try
                    m_oShowbar.UserFeedback = m_oResponseDevices.FeedbackList.Count
                End If

            Case "showpartmonitor"
                m_oShowbar.ShowPartMon()
            Case "keypause"

                ' Passes the Pause key to the keystroke handler as if it had been pressed.
                m_oKeystrokes_KeyDown(Keys.Pause, False)

            'For insert slides
            Case "yesno"
                ' Each insert command maps to a slide type and an answer count. For example,
                ' "likert5" gives Likert with 5 and "gen7" gives GenSlide with 7, while types with
                ' no count in their name pass 2. Apart from type and count, every case uses the
                ' same arguments except the ninth.
                m_oSlides.InsertNewSlide(Slides.TPSlideType.YesNo, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "truefalse"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.TrueFalse, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "yesnoabstain"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.YesAbstainNo, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "likert4"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 4, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "likert5"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 5, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "likert7"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.Likert, 7, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen2"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen3"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 3, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen4"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 4, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen5"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 5, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen6"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 6, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen7"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 7, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen8"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 8, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen9"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 9, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "gen10"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.GenSlide, 10, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "vpadlogin"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.vPadLogIn, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

            Case "fillblank"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

            Case "essay"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.Essay, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

            ' "tlb" and "tlb-ap" differ only in the ninth argument (False vs True), as do "ptlb"
            ' and "plb-ap". The command text must match these spellings as written.
            Case "tlb"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamBoard, 2, True, "", "", 0, Nothing, False, False, Nothing, 0, False, False, Nothing)

            Case "tlb-ap"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamBoard, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

            Case "ptlb"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.PartBoard, 2, True, "", "", 0, Nothing, False, False, Nothing, 0, False, False, Nothing)

            Case "plb-ap"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.PartBoard, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            Case "rf"
                m_oSlides.InsertNewSlide(Slides.TPSlideType.FastestResponders, 2, True, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)

        End Select
    End Sub

#End Region

#Region " SplitToolTip "
    ''' <summary>
    ''' Splits on single spaces and appends each word plus a space to the current line. Once the
    ''' line is longer than 70 characters, it moves to the result followed by CRLF. Words are never
    ''' broken, so a line can run past 70 by up to one word, and each line keeps its trailing space.
    ''' </summary>
    Friend Function SplitToolTip(ByVal sOrig As String) As String
        Dim sTempLine As String
        Dim sLine As String
        Dim sWords() As String
        Dim sWord As String
        Dim sSpace As String = " "
        Dim sCR As String = vbCrLf

        sWords = sOrig.Split(CChar(sSpace))
        For Each sWord In sWords
            sLine = sLine & sWord & sSpace
            If Len(sLine) > 70 Then
                sTempLine = sTempLine & sLine & sCR
                sLine = ""
            End If
        Next

        ' When the leftover tail is under 8 characters, the last CRLF is removed so the tail joins
        ' the previous line. For example, a 75-character line followed by "end " becomes one line.
        ' The length check keeps Substring from going negative; text of 70 characters or fewer has
        ' no CRLF and is returned unchanged.
        If Len(sLine) < 8 AndAlso Len(sTempLine) >= 2 Then
            sTempLine = sTempLine.Substring(0, sTempLine.Length - 2)
        End If
        SplitToolTip = sTempLine & sLine
    End Function
#End Region

#Region ".   Real time backup, copies Tpsession.xml to target location on each PS update   .."

    ''' <summary>
    ''' Starts or stops the real time backup filesystemwatcher
    ''' </summary>
    ''' <returns>True if backup is enabled</returns>
    Public Function StartFileWatcher() As Boolean

        'Set us up the file watcher
        Dim sTarget As String = m_oSettings.PresentationSettings.RealTimeBackupPath
        Dim sSource As String

        'Make it none if their withdrew access to the path since
        '    we last checked
        If sTarget = DISPLAYTEXT("None") Then
            ' A target equal to the "None" display text turns off the existing watcher, if there
            ' is one, and reports backup as disabled. Errors from turning it off are ignored.
            Try
                If m_oSessionWatcher IsNot Nothing Then
                    m_oSessionWatcher.EnableRaisingEvents = False
                End If
            Catch ex As Exception

            End Try
            Return False
        End If

        'Validate the target dir
        If Not IO.Directory.Exists(sTarget) Then
            ' A missing target folder also turns the watcher off and tells the user before
            ' returning False.
            Try
                If m_oSessionWatcher IsNot Nothing Then
                    m_oSessionWatcher.EnableRaisingEvents = False
                End If
            Catch ex As Exception

            End Try
            TPMessageBox(DISPLAYTEXT("CtlMod-MsgRTBackPathInval"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' The watcher watches the current session folder; the backup target is read later, in
        ' OnChanged.
        sSource = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession)

        'Setup the watcher
        If m_oSessionWatcher Is Nothing Then
            ' The watcher is created once and reused; later calls only refresh its settings.
            m_oSessionWatcher = New FileSystemWatcher()
        End If
        With m_oSessionWatcher
            .Path = sSource.Replace("\"c, IO.Path.DirectorySeparatorChar)
            ' Watching last-write, creation and size catches both rewrites and a newly created
            ' file, and the filter limits events to TPSession.xml.
            .NotifyFilter = IO.NotifyFilters.LastWrite _
                            Or IO.NotifyFilters.CreationTime _
                            Or IO.NotifyFilters.Size
            .Filter = "TPSession.xml"
            ' Removing before adding keeps repeated calls from attaching OnChanged twice, which
            ' would copy the file twice per event. RemoveHandler does nothing if the handler was
            ' not attached.
            RemoveHandler .Changed, AddressOf OnChanged
            RemoveHandler .Created, AddressOf OnChanged
            AddHandler .Changed, AddressOf OnChanged
            AddHandler .Created, AddressOf OnChanged
            .EnableRaisingEvents = True
        End With

        Return True
    End Function

    ''' <summary>
    ''' Changed / Created event from the filesystemwatcher, copies TPSession.xml file
    ''' to backup location.
    ''' </summary>
    ''' <param name="source">Watcher object</param>
    ''' <param name="e">Watch args</param>
    Private Sub OnChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)
        ' Builds the source path from settings rather than from the event arguments. The target is
        ' re-read on each event, so a changed backup path applies without re-arming the watcher.
        Dim ssource As String

        ssource = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession)
        ssource &= "\TPSession.xml"
        Dim sTargetPath As String = m_oSettings.PresentationSettings.RealTimeBackupPath

        ' An empty target or the "None" text means no backup, so no copy is made.
        If sTargetPath = "" Then
            sTargetPath = DISPLAYTEXT("None")
            Exit Sub
        ElseIf sTargetPath = DISPLAYTEXT("None") Then
            Exit Sub
        End If

        If IO.Directory.Exists(sTargetPath) Then
            sTargetPath &= "\TPSession.xml"
            If IO.File.Exists(ssource) Then
                ' Pauses with Sleep(750) before copying, so the copy is less likely to hit a
                ' session file that is half-written or still locked. One save can raise several
                ' events, and each one copies.
                Sleep(750)
                Try
                    ' Overwrite is True, so the backup always replaces the previous copy.
                    IO.File.Copy(ssource, sTargetPath, True)

                Catch y As Exception
                    ' The message appears only while the watcher is still enabled, and the watcher
                    ' is then disabled. So only the first failure is reported, and backups stop
                    ' until StartFileWatcher runs again.
                    If m_oSessionWatcher.EnableRaisingEvents Then
                        TPMessageBox(y.ToString(), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                    m_oSessionWatcher.EnableRaisingEvents = False
                End Try
            End If
        End If

    End Sub



#End Region

#Region " FormatFormButtons() "
    Public Sub FormatFormButtons(ByRef tempForm As Form)
        ' ----------------------------'
        ' Purpose: formats the buttons on the passed form to Tahoma-7
        '          unless the language is English. Code intended to be
        '          used in PowerPointLib for pop-up questions.
        ' It's faster to change each one at runtime instead of in the GUI 
        ' because the GUI changes size of the button
        ' ----------------------------'
        '>>>    7/14/05 - Added French before release of vX.


        If m_eLangSelection = LangSelection.Dutch _
            Or m_eLangSelection = LangSelection.French _
            Or m_eLangSelection = LangSelection.Portuguese _
            Or m_eLangSelection = LangSelection.Spanish _
            Or m_eLangSelection = LangSelection.German Then

            'Format regular buttons (that are direct children of the passed form)
            For Each oCurrentControl As Control In tempForm.Controls
                ' Changes only Buttons that are direct children of the form or of a direct child
                ' Panel, one level deep. The exact type test skips subclasses of Button or Panel
                ' and other containers such as GroupBox. Forms in English and any other language
                ' are left unchanged.
                If oCurrentControl.GetType Is GetType(Windows.Forms.Panel) Then
                    For Each oControlInsidePanel As Control In oCurrentControl.Controls
                        If oControlInsidePanel.GetType Is GetType(Windows.Forms.Button) Then
                            ' Each button gets its own new Tahoma 7 font instance.
                            oControlInsidePanel.Font = New System.Drawing.Font("Tahoma", 7)
                        End If
                    Next
                ElseIf oCurrentControl.GetType Is GetType(Windows.Forms.Button) Then
                    oCurrentControl.Font = New System.Drawing.Font("Tahoma", 7)
                End If
            Next
        End If
    End Sub
#End Region

#Region " ControlModule Globals "


#End Region

#Region " VPadPresenterHost"
    ''' <summary>
    ''' The handler only queues the raw datagram; running the command is left to the presenter
    ''' timer.
    ''' </summary>
    Private Sub vPadPresHost_OnDataIn(ByVal e As ResponseDevices.vPadUDP.DataInEventArgs) Handles vPadPresHost.OnDataIn
        m_aPresenterCommands.Add(e.Datagram)
    End Sub

    ''' <summary>
    ''' Carries out the queued presenter commands on the UI thread: those of the vPad presenter
    ''' (the command's name) and the keys of the presenter's keypad (key 1 to 0 pick the 1st to
    ''' 10th command of RDPresenterCommands).
    ''' </summary>
    Private Sub m_oPresenterTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_oPresenterTimer.Tick
        Do While m_aPresenterCommands.Count > 0
            ' Commands run in arrival order, always taken from index 0. Trimming NULs, spaces, CR
            ' and LF and lower-casing means "Next" plus CRLF is run as "next". A command that is
            ' empty after trimming is dropped.
            Dim sCommand As String = CStr(m_aPresenterCommands(0)).Trim(ChrW(0), " "c, ChrW(13), ChrW(10)).ToLower
            m_aPresenterCommands.RemoveAt(0)
            If sCommand <> "" Then PresenterCommands(sCommand)
        Loop
        Do While m_oRDPresenterCommands.Count > 0
            ' The key's position in "1234567890" picks an entry in RDPresenterCommands, so "1" is
            ' index 0 and "0" is index 9. With the setting "next,previous,blackscreen", key "3"
            ' runs "blackscreen", while key "5" (index 4) and any character not in the string
            ' (index -1) are ignored.
            Dim iIndex As Integer = "1234567890".IndexOf(m_oRDPresenterCommands(0))
            m_oRDPresenterCommands.RemoveAt(0)
            ' The setting is split again for every key, so edits apply at once. Its entries are
            ' passed on without the trimming and lower-casing applied to vPad commands.
            Dim sCommands() As String = Split(m_oSettings.RDPresenterCommands, ",")
            If iIndex >= 0 AndAlso iIndex < sCommands.Length AndAlso sCommands(iIndex) <> "" Then PresenterCommands(sCommands(iIndex))
        Loop
    End Sub


#End Region

End Module
End Namespace
