' Runs the settings form's device test: a click starts or stops a test poll, and a timer moves the
' queued responses into a list with one row per device and channel. A magnify window, held in
' ControlModule.m_frmMag, mirrors that list, and it is created, fed and closed from several
' handlers here. The same code restores setting defaults, maps color indexes to RGB values and
' filters typed input. A nested property-grid object writes each edited value into the shared
' presentation settings and then onto the tags of every tracked slide. The flag
' m_bRestoringPresSettings stops the defaults button from running while a full restore refills the
' settings view.
#Region "Imports"

Imports System.ComponentModel
Imports Microsoft.Office.Core
Imports Marshal = System.Runtime.InteropServices.Marshal
Imports QuestionPoint = TurningPoint.TPPresentationSettings.TPQuestionPoint
Imports System.Runtime.InteropServices
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

#End Region

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Toggles a test poll, using PollingOpen as the on/off state. Starting clears all earlier
    ''' results and then starts tmrNewPollItem, which drains the responses the poll queues. Stopping
    ''' clears PollingTest before EndPolling, stops the timer and closes any magnify window.
    ''' </summary>
    Public Sub btnTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTest.Click

        If m_oResponseDevices.PollingOpen = False Then

            ' The lookup holds the ListViewItems of PollView, so both must be cleared together.
            ' Otherwise the tick handler would find keys for rows that are gone and update those
            ' instead of adding new ones.
            oDeviceLookup.Clear()

            PollView.Items.Clear()
            ' The list was just cleared, so the header reads the device label followed by " (0)".
            ColumnHeader13.Text = DISPLAYTEXT("FieldDevID") & " (" & PollView.Items.Count & ")"
            If ControlModule.m_frmMag IsNot Nothing AndAlso ControlModule.m_frmMag.Visible Then
                ControlModule.m_frmMag.lstView.Columns(0).HeaderCell.Value = DISPLAYTEXT("FieldDevID") & " (" & PollView.Items.Count & ")"
            End If
            txtUserInformation.Clear()
            btnTest.Text = DISPLAYTEXT("Setup-EndTest")
            ' A magnify window is created only if the box is checked and none exists yet. An open
            ' window is reused and only gets its header reset.
            If chkMag.Checked AndAlso ControlModule.m_frmMag Is Nothing Then
                ControlModule.m_frmMag = New frmMagnify
                ControlModule.m_frmMag.Show()
                ControlModule.m_frmMag.TopMost = True
                ControlModule.m_frmMag.lstView.Columns(0).HeaderCell.Value = DISPLAYTEXT("FieldDevID") & " (" & PollView.Items.Count & ")"
            End If
            m_oResponseDevices.PollingTest = True
            m_oResponseDevices.StartPolling(ResponseDevices.SlideTypes.Standard, 1, False, 1, 10, True, False, False, False)
            tmrNewPollItem.Start()
        Else
            m_oResponseDevices.PollingTest = False
            m_oResponseDevices.EndPolling()
            btnTest.Text = DISPLAYTEXT("Setup-StartTest")
            tmrNewPollItem.Stop()
            If ControlModule.m_frmMag IsNot Nothing Then
                ControlModule.m_frmMag.Close()
                ControlModule.m_frmMag = Nothing
            End If
        End If

    End Sub
    ''' <summary>
    ''' Acts only while a poll is open. Otherwise the checkbox just holds the choice that
    ''' btnTest_Click reads when the next test starts.
    ''' </summary>
    Private Sub chkMag_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMag.CheckedChanged

        If m_oResponseDevices.PollingOpen Then
            If chkMag.Checked Then
                If ControlModule.m_frmMag Is Nothing Then ControlModule.m_frmMag = New frmMagnify

                ControlModule.m_frmMag.Show()
                ControlModule.m_frmMag.TopMost = True

                ' Seeds a new or reused window with the selected row, copying device, channel and
                ' response, with "0" as the fourth value. The header shows the full row count only
                ' when a row is selected; otherwise it shows " (0)".
                If PollView.SelectedItems.Count > 0 Then
                    ControlModule.m_frmMag.AddNewItem(New ResponseDevices.NewPollItem(PollView.SelectedItems(0).Text, PollView.SelectedItems(0).SubItems(1).Text, PollView.SelectedItems(0).SubItems(2).Text, "0"))
                    ControlModule.m_frmMag.lstView.Columns(0).HeaderCell.Value = DISPLAYTEXT("FieldDevID") & " (" & PollView.Items.Count & ")"
                Else
                    ControlModule.m_frmMag.lstView.Columns(0).HeaderCell.Value = DISPLAYTEXT("FieldDevID") & " (0)"
                End If

            Else

                If ControlModule.m_frmMag IsNot Nothing Then
                    ControlModule.m_frmMag.Close()
                    ControlModule.m_frmMag = Nothing
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' A running test is detected by tmrNewPollItem.Enabled. Switching to any tab except index 1
    ''' ends the test the same way the stop branch of btnTest_Click does.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabControl1.SelectedIndexChanged

        If Me.Visible = True AndAlso Not TabControl1.SelectedIndex = 1 And tmrNewPollItem.Enabled = True Then
            tmrNewPollItem.Stop()
            btnTest.Text = DISPLAYTEXT("Setup-StartTest")
            m_oResponseDevices.PollingTest = False
            m_oResponseDevices.EndPolling()
            If ControlModule.m_frmMag IsNot Nothing Then
                ControlModule.m_frmMag.Close()
                ControlModule.m_frmMag = Nothing
            End If
        End If
        ' Entering tab 1 blanks the setting description labels.
        If Me.Visible = True AndAlso TabControl1.SelectedIndex = 1 Then
            lblSettingDesc.Text = ""
            lblSettingDescTitle.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Takes items from the front of the shared NewPollItems list until it is empty, removing each
    ''' one before it is processed. An exception is swallowed by the empty Catch, so the failing
    ''' item is dropped and is never retried.
    ''' </summary>
    Private Sub tmrNewPollItem_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrNewPollItem.Tick

        Dim oItem As ResponseDevices.NewPollItem
        Dim oPollItems As List(Of ResponseDevices.NewPollItem) = m_oResponseDevices.NewPollItems

        Do While oPollItems.Count > 0
            oItem = oPollItems(0)
            oPollItems.RemoveAt(0)
            Dim oNewPollItem As ListViewItem = Nothing

            Try
                ' Rows are keyed by "Channel:DeviceID". For example, device 1A2B on channel 41
                ' answers "A", which adds a row under key "41:1A2B"; when it later answers "C",
                ' that same row's third column changes to "C". No second row is added.
                If oDeviceLookup.ContainsKey(oItem.Channel & ":" & oItem.DeviceID) Then
                    oNewPollItem = oDeviceLookup(oItem.Channel & ":" & oItem.DeviceID)
                End If

                ' Null characters are removed, special characters replaced and spaces trimmed. A
                ' response that ends up empty creates or updates no row.
                oItem.Response = ControlModule.ReplaceSpecialChars(oItem.Response.Replace(vbNullChar, "")).Trim()
                ' Write this device's response to the list
                If oItem.Response IsNot Nothing AndAlso Not Trim(oItem.Response) = "" Then


                    If oNewPollItem Is Nothing Then
                        oNewPollItem = PollView.Items.Add(oItem.DeviceID)
                        oNewPollItem.SubItems.Add(oItem.Channel)
                        ' The Tag joins DeviceID and Channel with no separator and in the other
                        ' order. It is not the key used by oDeviceLookup.
                        oNewPollItem.Tag = oItem.DeviceID & oItem.Channel
                        oNewPollItem.SubItems.Add(oItem.Response)
                        ColumnHeader13.Text = DISPLAYTEXT("FieldDevID") & " (" & PollView.Items.Count & ")"
                        If ControlModule.m_frmMag IsNot Nothing AndAlso ControlModule.m_frmMag.Visible Then
                            ControlModule.m_frmMag.lstView.Columns(0).HeaderCell.Value = DISPLAYTEXT("FieldDevID") & " (" & PollView.Items.Count & ")"
                        End If
                        oDeviceLookup.Add(oItem.Channel & ":" & oItem.DeviceID, oNewPollItem)


                    Else
                        oNewPollItem.SubItems(2).Text = oItem.Response

                    End If
                    ' Every accepted response is also passed to the magnify window while the box
                    ' is checked, including updates to rows that already exist.
                    If chkMag.Checked = True Then ControlModule.m_frmMag.AddNewItem(oItem)

                    'force most recently updated item to be the highlighted one
                    oNewPollItem.Selected = True

                    oNewPollItem.EnsureVisible()

                End If

                ' Lets the form repaint between items while a backlog is drained. Other handlers,
                ' such as the test button, can run in the middle of this loop.
                Application.DoEvents()
                oNewPollItem = Nothing
            Catch ex As Exception

            End Try
        Loop

        ' Refreshed on every tick, even when no items were queued.
        txtUserInformation.Text = sUserInfo
    End Sub
    Private Sub SettingCombo1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SettingCombo1.TextChanged


    End Sub

    ''' <summary>
    ''' Refreshes only when the selected tree node is tagged "RD" and the devices object has raised
    ''' m_bUpdateDevices. The timer is stopped during the refill so no tick runs while
    ''' FillResponseDeviceSettings works. The flag is cleared before the refill, so an update raised
    ''' during it is picked up on a later tick.
    ''' </summary>
    Private Sub tmrRefreshDeviceList_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrRefreshDeviceList.Tick

        If TVSelection.SelectedNode Is Nothing Then Exit Sub

        If TVSelection.SelectedNode.Tag = "RD" AndAlso m_oResponseDevices.m_bUpdateDevices Then
            tmrRefreshDeviceList.Stop()
            m_oResponseDevices.m_bUpdateDevices = False
            FillResponseDeviceSettings(optAdvanced.Checked)
            tmrRefreshDeviceList.Start()
        End If

    End Sub

    ''' <summary>
    ''' Runs only if the URL passes IsValidURL. An existing host is disconnected and released first,
    ''' so m_oResponseDevices keeps a single host. The new host stays assigned even when
    ''' GenerateSession fails; the result only chooses which message is shown.
    ''' </summary>
    Private Sub btnTestWebvPad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If WebPadHost.IsValidURL(m_oResponseDevices.m_oRDSettings.WebPadURL) Then

            If m_oResponseDevices.m_oWebPadHost IsNot Nothing Then
                m_oResponseDevices.m_oWebPadHost.Disconnect()
                m_oResponseDevices.m_oWebPadHost = Nothing
            End If

            m_oResponseDevices.m_oWebPadHost = New WebPadHost(m_oResponseDevices.m_oRDSettings.WebPadURL, "")

            If Not m_oResponseDevices.m_oWebPadHost.GenerateSession() Then
                TPMessageBox(DISPLAYTEXT("WebPadHost-ServerError"), "ResponseWare", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Else
                TPMessageBox(DISPLAYTEXT("WebPadHost-Verified"), "ResponseWare", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            End If
        Else
            TPMessageBox(DISPLAYTEXT("WebPadHost-BadURL"), "ResponseWare", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End If


    End Sub

    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Does nothing while btnRestoreDefaults_Click is refilling the settings. If no row is
    ''' selected, SelectedItems(0) throws and the empty Catch skips everything, so defaults are
    ''' applied only with a row selected.
    ''' </summary>
    Private Sub btnDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaults.Click

        If m_bRestoringPresSettings Then Exit Sub

        Dim iCurrentRow As Integer
        Try

            iCurrentRow = SettingsView.SelectedItems(0).Index

            ' This runs before the tag check, so the chart-color mode is set to ColorScheme even
            ' when the node is neither "Pres" nor "Q".
            m_oSettings.PresentationSettings.ChartColors = TPPresentationSettings.TPChartColors.ColorScheme

            Select Case TVSelection.SelectedNode.Tag
                Case "Pres"
                    CustomChartColors(m_sDefaults, SettingTypes.PresentationSettings, False, -1)
                    FillPresSettings(optAdvanced.Checked, SettingTypes.PresentationSettings)
                Case "Q"
                    CustomChartColors(m_sDefaults, SettingTypes.SlideSettings, False, -1)
                    FillPresSettings(optAdvanced.Checked, SettingTypes.SlideSettings)
            End Select

            ' FillPresSettings rebuilds the view, so the row saved before the refill is selected
            ' again by its index.
            SettingsView.Items(iCurrentRow).Selected = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Maps a numeric color index to an RGB color. Several indexes share one color; for example, 5
    ''' and 32 both give (0,0,255), and 41 gives (51,102,255). Any index not listed returns the
    ''' default, empty Color.
    ''' </summary>
    Private Function GetRGB(ByVal ColorIndex As Integer) As System.Drawing.Color

        Select Case ColorIndex
            Case 1 ' black
                GetRGB = System.Drawing.Color.FromArgb(0, 0, 0)
            Case 2 ' white
                GetRGB = System.Drawing.Color.FromArgb(255, 255, 255)
            Case 3 ' red
                GetRGB = System.Drawing.Color.FromArgb(255, 0, 0)
            Case 4 ' lime
                GetRGB = System.Drawing.Color.FromArgb(0, 255, 0)
            Case 5, 32 ' blue
                GetRGB = System.Drawing.Color.FromArgb(0, 0, 255)
            Case 6, 27 ' yellow
                GetRGB = System.Drawing.Color.FromArgb(255, 255, 0)
            Case 7, 26 ' fuchsia
                GetRGB = System.Drawing.Color.FromArgb(255, 0, 255)
            Case 8, 28 ' aqua
                GetRGB = System.Drawing.Color.FromArgb(0, 255, 255)
            Case 9, 30 ' maroon
                GetRGB = System.Drawing.Color.FromArgb(128, 0, 0)
            Case 10 ' green
                GetRGB = System.Drawing.Color.FromArgb(0, 128, 0)
            Case 11, 25 ' navy
                GetRGB = System.Drawing.Color.FromArgb(0, 0, 128)
            Case 12 ' olive
                GetRGB = System.Drawing.Color.FromArgb(128, 128, 0)
            Case 13, 29 ' purple
                GetRGB = System.Drawing.Color.FromArgb(128, 0, 128)
            Case 14, 31 ' teal
                GetRGB = System.Drawing.Color.FromArgb(0, 128, 128)
            Case 15 ' silver
                GetRGB = System.Drawing.Color.FromArgb(192, 192, 192)
            Case 16 ' gray
                GetRGB = System.Drawing.Color.FromArgb(128, 128, 128)
            Case 33
                GetRGB = System.Drawing.Color.FromArgb(0, 204, 255)
            Case 34
                GetRGB = System.Drawing.Color.FromArgb(204, 255, 255)
            Case 35
                GetRGB = System.Drawing.Color.FromArgb(204, 255, 204)
            Case 36
                GetRGB = System.Drawing.Color.FromArgb(255, 255, 153)
            Case 37
                GetRGB = System.Drawing.Color.FromArgb(153, 204, 255)
            Case 38
                GetRGB = System.Drawing.Color.FromArgb(255, 153, 204)
            Case 39
                GetRGB = System.Drawing.Color.FromArgb(204, 153, 255)
            Case 40
                GetRGB = System.Drawing.Color.FromArgb(255, 204, 153)
            Case 41
                GetRGB = System.Drawing.Color.FromArgb(51, 102, 255)
            Case 42
                GetRGB = System.Drawing.Color.FromArgb(51, 204, 204)
            Case 43
                GetRGB = System.Drawing.Color.FromArgb(153, 204, 0)
            Case 44
                GetRGB = System.Drawing.Color.FromArgb(255, 204, 0)
            Case 45
                GetRGB = System.Drawing.Color.FromArgb(255, 153, 0)
            Case 46
                GetRGB = System.Drawing.Color.FromArgb(255, 102, 0)
            Case 47
                GetRGB = System.Drawing.Color.FromArgb(102, 102, 153)
            Case 48
                GetRGB = System.Drawing.Color.FromArgb(150, 150, 150)
            Case 49
                GetRGB = System.Drawing.Color.FromArgb(0, 51, 102)
            Case 50
                GetRGB = System.Drawing.Color.FromArgb(51, 153, 102)
            Case 51
                GetRGB = System.Drawing.Color.FromArgb(0, 51, 0)
            Case 52
                GetRGB = System.Drawing.Color.FromArgb(51, 51, 0)
            Case 53
                GetRGB = System.Drawing.Color.FromArgb(153, 51, 0)
            Case 54
                GetRGB = System.Drawing.Color.FromArgb(153, 51, 102)
            Case 55
                GetRGB = System.Drawing.Color.FromArgb(51, 51, 153)
            Case 56
                GetRGB = System.Drawing.Color.FromArgb(51, 51, 51)
        End Select

    End Function

    ''' <summary>
    ''' Keeps, in their original order, only the characters found in sValid, plus letters when
    ''' bAlpha is set and digits when bDigit is set. For example, LimitInput("12.5kg", ".",
    ''' bDigit:=True): "1", "2" and "5" pass as digits, "." is in sValid, and "k" and "g" are
    ''' dropped, giving "12.5". An empty input returns "".
    ''' </summary>
    Private Function LimitInput(ByVal sInput As String, ByVal sValid As String, Optional ByVal bAlpha As Boolean = False, Optional ByVal bDigit As Boolean = False) As String

        Dim iCounter As Integer
        Dim sNewInput As String

        sNewInput = ""
        For iCounter = 0 To sInput.Length - 1
            If sValid.Contains(sInput(iCounter)) = False Then
                If bAlpha And Char.IsLetter(sInput(iCounter)) Then GoTo Valid
                If bDigit And Char.IsDigit(sInput(iCounter)) Then GoTo Valid
                Continue For
            End If
' Reached either by falling through when the character is in sValid, or by a GoTo for an allowed
' letter or digit.
Valid:
            sNewInput &= sInput(iCounter)
        Next

        Return sNewInput

    End Function

    Partial Private Class GlobalChanges
        Inherits GlobalizedObject
        ''' <summary>
        ''' Each property below reads from the shared m_oSettings.PresentationSettings. Each setter
        ''' writes the value there and then copies it onto the tags of every slide that has a
        ''' non-empty SlideGUID tag and a matching SlideType.
        ''' </summary>
        Public Sub New()


        End Sub
        Private _CountdownSound As String = "(None)"

        <Description("ZeroBasedDes")> _
        Public Property ZeroBased() As Boolean
            Get
                Return m_oSettings.PresentationSettings.ZeroBased
            End Get
            Set(ByVal value As Boolean)
                ' SetCulture reports whether it changed the culture, and RestoreCulture is called
                ' at the end only in that case.
                Dim bCultureChange As Boolean = SetCulture()
                Dim oSlide As Microsoft.Office.Interop.PowerPoint.Slide
                Dim oChart As Microsoft.Office.Interop.Graph.Chart

                m_oSettings.PresentationSettings.ZeroBased = value
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags("SlideGUID") <> "" Then
                        Select Case oSlide.Tags("SlideType")
                            ' Slides of type "Q" and "W" get the ZeroBased tag and their answer
                            ' bullets are rebuilt. Errors from one slide, such as a missing
                            ' TPAnswers shape, are swallowed and the loop moves on.
                            Case "Q", "W"
                                oSlide.Tags.Add("ZeroBased", value.ToString)
                                Try
                                    If value Then
                                        ' Zero-based answers use plain bullets whose character
                                        ' code is 47 plus the paragraph number, so paragraph 1
                                        ' gets 48 ("0") and paragraph 3 gets 50 ("2"). The bullet
                                        ' font is set to the text font so these characters show in
                                        ' the answer font.
                                        oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(1, -1).ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletUnnumbered
                                        oSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Font.Name = oSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Name
                                        Dim iNumParas As Integer
                                        For iNumParas = 1 To oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                                            ' adjust bullet to number properly
                                            oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(iNumParas, -1).ParagraphFormat.Bullet.Character = 47 + iNumParas
                                        Next
                                    Else
                                        ' Otherwise the numbered bullets return, using the stored
                                        ' AnswerBulletType style and counting from 1.
                                        oSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                                        oSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Style = m_oSettings.PresentationSettings.AnswerBulletType
                                        oSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                                    End If
                                    ' Picture slides are checked again once their answer bullets
                                    ' have changed.
                                    If oSlide.Tags("PictureSlide") = "True" Then m_oSlides.CheckPicSlide(oSlide, True)
                                Catch ex As Exception

                                End Try
                                ' Only question slides have a chart. SetBullets gets the answer
                                ' paragraph count, and Quit closes the chart application that
                                ' opening the OLE object started.
                                If oSlide.Tags("SlideType") = "Q" Then
                                    Try
                                        oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                                        m_oCharts.SetBullets(oSlide, oChart, oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count, False, False)
                                        oChart.Application.Quit()
                                    Catch ex As Exception

                                    End Try
                                End If
                        End Select
                    End If
                Next
                ' Releases the slide reference left over from the last loop pass.
                ReleaseCOMObjects(oSlide)
                If bCultureChange Then RestoreCulture()
            End Set
        End Property

        <Description("CorrectPointValueDes")> _
        Public Property CorrectPointValue() As String
            Get
                Return m_oSettings.PresentationSettings.CorrectPointValue
            End Get
            Set(ByVal value As String)
                Dim oSlide As Microsoft.Office.Interop.PowerPoint.Slide
                ' Accepts only values from -10000 to 10000 inclusive; an out-of-range value is
                ' ignored and the old value stays. For example, "25" is stored and tagged, while
                ' "20000" changes nothing. A non-numeric value makes CDbl throw to the caller.
                ' Tags go on "Q" and "F" slides.
                If CDbl(value) >= -10000 And CDbl(value) <= 10000 Then
                    m_oSettings.PresentationSettings.CorrectPointValue = value
                    For Each oSlide In PPApp.ActivePresentation.Slides
                        If oSlide.Tags("SlideGUID") <> "" AndAlso (oSlide.Tags("SlideType") = "Q" _
                        Or oSlide.Tags("SlideType") = "F") Then oSlide.Tags.Add("CorrectPointValue", value.ToString)
                    Next
                    ReleaseCOMObjects(oSlide)
                End If
            End Set
        End Property

        <Description("IncorrectPointValueDes")> _
        Public Property IncorrectPointValue() As String
            Get
                Return m_oSettings.PresentationSettings.IncorrectPointValue
            End Get
            Set(ByVal value As String)
                Dim oSlide As Microsoft.Office.Interop.PowerPoint.Slide
                ' Uses the same range check and slide filter as CorrectPointValue, but for the
                ' incorrect-answer tag.
                If CDbl(value) >= -10000 And CDbl(value) <= 10000 Then
                    m_oSettings.PresentationSettings.IncorrectPointValue = value
                    For Each oSlide In PPApp.ActivePresentation.Slides
                        If oSlide.Tags("SlideGUID") <> "" AndAlso (oSlide.Tags("SlideType") = "Q" _
                        Or oSlide.Tags("SlideType") = "F") Then oSlide.Tags.Add("IncorrectPointValue", value.ToString)
                    Next
                    ReleaseCOMObjects(oSlide)
                End If
            End Set
        End Property

        <Description("MultiRespDivisorDes")> _
        Public Property MultiRespDivisor() As TPPresentationSettings.TPMultiRespDivisor
            Get
                Return m_oSettings.PresentationSettings.MultiRespDivisor
            End Get
            Set(ByVal value As TPPresentationSettings.TPMultiRespDivisor)
                ' Has no range check. Only "Q" slides are tagged, not "F" slides.
                m_oSettings.PresentationSettings.MultiRespDivisor = value
                Dim oSlide As Microsoft.Office.Interop.PowerPoint.Slide
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags("SlideGUID") <> "" AndAlso oSlide.Tags("SlideType") = "Q" Then
                        oSlide.Tags.Add("MultiRespDivisor", value)
                    End If
                Next
                ReleaseCOMObjects(oSlide)
            End Set
        End Property

    End Class



    ''' <summary>
    ''' Runs only if the user answers Yes. The flag stays set while defaults are restored and the
    ''' view refilled, which blocks btnDefaults_Click. It is cleared on both the success and the
    ''' Catch path, so a failure cannot leave it set.
    ''' </summary>
    Private Sub btnRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreDefaults.Click

        If TPMessageBox(DISPLAYTEXT("Settings-MsgRestoreDefaults1") & vbCrLf & DISPLAYTEXT("Settings-MsgRestoreDefaults2"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            Try
                m_bRestoringPresSettings = True
                m_oSettings.PresentationSettings.RestorePresDefaults()
                FillPresSettings(optAdvanced.Checked, SettingTypes.PresentationSettings)
                m_bRestoringPresSettings = False
            Catch ex As Exception
                m_bRestoringPresSettings = False
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Uses the first selected row. If none is selected, empty strings are passed to ChangeDevice,
    ''' and this happens only when a magnify window exists.
    ''' </summary>
    Private Sub PollView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PollView.SelectedIndexChanged

        Dim oItem As ListViewItem
        Dim sDevID As String = "", sChan As String = ""
        Dim sResponse As String = ""
        For Each oItem In PollView.Items
            If oItem.Selected Then

                sDevID = oItem.SubItems(0).Text.ToString
                sChan = oItem.SubItems(1).Text.ToString
                sResponse = oItem.SubItems(2).Text.ToString
                Exit For
            End If
        Next

        If ControlModule.m_frmMag IsNot Nothing Then ControlModule.m_frmMag.ChangeDevice(sDevID, sChan, sResponse)

    End Sub


End Class
End Namespace
