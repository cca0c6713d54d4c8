' Toolbar click handlers on the shared ToolBarMenus class. Most slide buttons pass one slide type
' to m_oSlides.InsertNewSlide with the same fixed argument list, and several buttons just open a
' modal form. The countdown and grid buttons walk the current slide selection behind a progress
' form and act only on slides tagged with certain types. Module-level objects such as PPApp,
' m_oSlides and m_oResponseDevices are shared with the rest of the add-in. A timer drives a
' two-tick chart insertion on oSlde, and the participant index and name decide whether
' registration writes back to a participant list file.
Option Strict Off
Option Explicit On
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports TP = TurningPoint
Imports DV = TurningPoint.DataConstants
Namespace TurningPoint
Partial Public Class ToolBarMenus

    Private _InputSourceIndex As Integer = 1

    ''' <summary>
    ''' The constructor overrides this initial value and the list name below, so a new instance
    ''' starts at index 2 with the "Auto" display text.
    ''' </summary>
    Private _ParticipantsIndex As Integer = 1
    Private _ParticipantList As String = DISPLAYTEXT("TBar-Anon")
    ''' <summary>
    ''' Runs a two-tick cycle, controlled by m_bUpdate, in the Tick handler.
    ''' </summary>
    Private WithEvents m_oInsertTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer

    Private m_bUpdate As Boolean = False
    Private m_bPasting As Boolean = True

    Private Enum SessMgmtBtnVals
        ExportSession = 1
        MergeSession = 2
        ExtractPList = 3
        ExtractPPT = 4
        ExtractXML = 5
        SendSession = 6
        EditSession = 7
    End Enum

    Public Sub New()
        _ParticipantList = DISPLAYTEXT("Auto")
        _ParticipantsIndex = 2
    End Sub

    ''' <summary>
    ''' Slide buttons differ only in the slide type. The remaining arguments are the same literals
    ''' each time, and the numeric response button is the only one here that varies them.
    ''' </summary>
    Public Sub btnPriorityRanking_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.PriorityRanking, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Public Sub btnTXLTImp_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Dim sTestPath As String
        Dim oOpenDialog As New OpenFileDialog()

        ' The TestingPoint Documents folder is used only if it already exists. Otherwise the
        ' dialog falls back to My Documents.
        If (System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\TestingPoint\Documents") = True) Then
            oOpenDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\TestingPoint\Documents"
        Else
            oOpenDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If
        oOpenDialog.Title = DISPLAYTEXT("TBar-ImportTestingPoint")
        oOpenDialog.Filter = DISPLAYTEXT("TBar-ImpTest") & " (*.txlt)|*.txlt"
        oOpenDialog.FilterIndex = 1
        oOpenDialog.RestoreDirectory = True
        oOpenDialog.CheckFileExists = True
        If (oOpenDialog.ShowDialog() = DialogResult.OK) Then
            sTestPath = oOpenDialog.FileName
            ' Both flags are set before parsing, but only m_bParsing is cleared again in this
            ' handler.
            m_bWSCExit = True
            m_bParsing = True
            Dim oParser As TXLTParser = New TXLTParser(False)
            oParser.parseTestXML(sTestPath)
            oParser = Nothing
            ' Val reads the leading number of the version string. For example, "12.0" gives 12 and
            ' refreshes the task pane combo, while "11.0" gives 11 and skips it.
            If (Val(PPApp.Version) > 11) Then
                m_oAnsTaskPane.UpdatePartListCombo(m_oToolBarMenus.ParticipantList)
            End If
            m_bParsing = False
        End If
    End Sub

    Public Sub btnCheckForUpdate_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        ' CheckForUpdates runs on its own thread, so the click returns without waiting for the
        ' update check.
        oUpdateThread = New Threading.Thread(AddressOf CheckForUpdates)
        oUpdateThread.Start()
    End Sub

    Public Sub btnActivateReceiver_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ' Polling is ended before activation. Devices are only refreshed and listening resumed
        ' after ActivateLicense returns.
        m_oResponseDevices.m_oGarmeNex.EndPolling()
        Dim oActivation As New ZaltaRo.ZaltaRo(m_oResponseDevices.m_oGarmeNex)
        oActivation.ActivateLicense()
        oActivation = Nothing

        Call m_oResponseDevices.RefreshDevices()
        Call m_oResponseDevices.ListenForUserData()

    End Sub

    Public Sub btnVntgPnt_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        ' File watcher events are suppressed while the modal form is open and turned back on once
        ' it closes.
        m_oFWatcher.EnableRaisingEvents = False
        Dim oFrm As New frmZalveFen
        oFrm.ShowDialog()
        oFrm = Nothing
        m_oFWatcher.EnableRaisingEvents = True
    End Sub

    Private Sub m_oInsertTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oInsertTimer.Tick

        ' The timer is stopped on entry, so each tick runs at most once before it is decided
        ' whether to restart it.
        m_oInsertTimer.Stop()
        m_oCharts.InsertChart(oSlde, False, Charts.TPChartType.Horizontal, bBull, False, True, True, False)
        Try
            ' Records the answer text's current font size as a "FontSize" tag. Any failure, such
            ' as no "TPAnswers" shape on the slide, is swallowed.
            Call oSlde.Shapes("TPAnswers").Tags.Add("FontSize", oSlde.Shapes("TPAnswers").TextFrame.TextRange.Font.Size.ToString())
        Catch ex As Exception
        End Try

        ' On the first tick m_bUpdate is False, so the timer restarts and the flag is set. The
        ' second tick inserts the chart again, makes "TPChart" on the current slide visible, and
        ' resets the flag, so the next Start begins a fresh two-tick cycle.
        If (m_bUpdate = True) Then
            Try
                PPApp.ActivePresentation.Slides.Item(m_iCurSlideIndex).Shapes("TPChart").Visible = MsoTriState.msoTrue
            Catch ex As Exception
            End Try
            m_bUpdate = False
        Else
            m_oInsertTimer.Start()
            m_bUpdate = True
        End If
    End Sub


    Public Sub btnHorseRaceSlide_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.HorseRaceSlide, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Public Sub btnBalloonRaceSlide_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.BalloonRace, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Public Sub btnTeamMVP_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamMVP, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Public Sub btnWagerSlide_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.Wager, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
    Public Sub btnResponsesOnly_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.ResponsesOnly, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Public Sub btnResponseWareWeb_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Dim oFrm As New frmRWPoll
        oFrm.ShowDialog()
    End Sub

    Public Sub btnSampleCharts_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Try
            Dim oFrm As New frmSampleCharts
            oFrm.ShowDialog()
        Catch ex As Exception
            Dim frmWarning As New frmFlashWarning
            frmWarning.CheckBox1.Visible = False
            frmWarning.Show()
        End Try

    End Sub

    Public Sub btnTurningTalk_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        DisplayURL(TurningTalkURL)
    End Sub

    Public Sub btnRealTimeRegister_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Dim oFrm As New frmRegistration
        oFrm.ShowDialog()

        ' Indexes 1 and 2 are skipped, and any other index saves the list under its name. For
        ' example, a list named "Period3" is written to the Participants path as "Period3.tpl".
        If (_ParticipantsIndex <> 1 AndAlso _ParticipantsIndex <> 2) Then

            m_oData.WriteExistingParticipantList(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & _ParticipantList & ".tpl")

        End If
    End Sub

    Public Sub btnNumericResponse_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Dim oFrm As New frmNumericResponse
        oFrm.ShowDialog()

        ' Nothing is inserted when the form was cancelled.
        If (oFrm.Cancel = False) Then
            ' aVals is never assigned, so Nothing is passed in that slot. The form's values array
            ' goes in the last argument, with the preceding flag True.
            Dim aVals(,) As String
            m_oSlides.InsertNewSlide(Slides.TPSlideType.FillInBlank, 2, False, "", "", 0, Nothing, False, True, aVals, 0, False, True, oFrm.ReturnValuesArray)
        End If

    End Sub

    Public Sub btnPListDisplay_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Dim oFrm As New frmPListDisplay
        oFrm.ShowDialog()
        oFrm = Nothing
    End Sub

    Public Sub btnExportCSV_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Dim oFrm As New frmQuickExport
        oFrm.StartPosition = FormStartPosition.CenterParent
        oFrm.ShowDialog()
    End Sub

    Private Sub btnCountdown_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        ' With no open presentation the handler does nothing.
        If PPApp.Presentations.Count > 0 Then

            Dim oFrm As frmProgress = Nothing
            Try
                oFrm = New frmProgress
                Dim i As Integer = 1

                oFrm.lblCaption.Text = DISPLAYTEXT("TBar-ProgressCDown")
                oFrm.PBar.Value = 0
                ' The bar's maximum equals the selection count and i climbs from 1 alongside j, so
                ' the bar ends full. For three selected slides it shows 1, 2, then 3.
                oFrm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                oFrm.Show()
                Application.DoEvents()
                For j As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    oFrm.PBar.Value = i

                    ' A slide needs a non-empty SlideGUID tag and a type of Q, E, F or W. For
                    ' example, selected slides typed Q, X and F with GUIDs get countdowns on the
                    ' first and third only.
                    If (PPApp.ActiveWindow.Selection.SlideRange.Item(j).Tags.Item("SlideGUID") <> "") Then
                        Select Case (PPApp.ActiveWindow.Selection.SlideRange.Item(j).Tags.Item("SlideType"))
                            Case "Q", "E", "F", "W" 'we only want these types
                                m_oResponseReminders.AddTranslatedCountdown(PPApp.ActiveWindow.Selection.SlideRange.Item(j), -1)
                        End Select
                    End If
                    i += 1
                Next j
                oFrm.Close()
                oFrm = Nothing
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                If (oFrm IsNot Nothing) Then oFrm.Close()
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Private Sub btnResponseGrid_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        If PPApp.Presentations.Count > 0 Then

            Dim oFrm As frmProgress = Nothing
            Try
                oFrm = New frmProgress
                Dim i As Integer = 1

                oFrm.lblCaption.Text = DISPLAYTEXT("TBar-ProgessAddRGrid")
                oFrm.PBar.Value = 0
                oFrm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                oFrm.Show()
                Application.DoEvents()
                For j As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    oFrm.PBar.Value = i
                    ' Unlike the countdown button, no SlideGUID check is made here. The SlideType
                    ' tag alone selects which slides get a response grid.
                    Select Case (PPApp.ActiveWindow.Selection.SlideRange.Item(j).Tags.Item("SlideType"))
                        Case "Q", "E", "F", "W" 'we only want these types
                            m_oResponseTable.AddTransRespGrid(PPApp.ActiveWindow.Selection.SlideRange.Item(j))
                    End Select
                    i += 1
                Next j
                oFrm.Close()
                oFrm = Nothing
            Catch ex As Exception
                If (oFrm IsNot Nothing) Then oFrm.Close()
                MessageBox.Show(ex.Message)

            End Try
        End If
    End Sub
    Private Sub btnNonResponseGrid_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        If PPApp.Presentations.Count > 0 Then

            Dim oFrm As frmProgress = Nothing
            Try
                oFrm = New frmProgress
                Dim i As Integer = 1

                ' Reuses the response grid caption. The loop matches the response grid button but
                ' adds non-response grids to slides of the same four types.
                oFrm.lblCaption.Text = DISPLAYTEXT("TBar-ProgessAddRGrid")
                oFrm.PBar.Value = 0
                oFrm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                oFrm.Show()
                Application.DoEvents()
                For j As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    oFrm.PBar.Value = i
                    Select Case (PPApp.ActiveWindow.Selection.SlideRange.Item(j).Tags.Item("SlideType"))
                        Case "Q", "E", "F", "W" 'we only want these types
                            m_oResponseTable.AddTransNonResponseGrid(PPApp.ActiveWindow.Selection.SlideRange.Item(j))
                    End Select
                    i += 1
                Next j
                oFrm.Close()
                oFrm = Nothing
            Catch ex As Exception
                If (oFrm IsNot Nothing) Then oFrm.Close()
                MessageBox.Show(ex.Message)

            End Try
        End If
    End Sub

End Class
End Namespace
