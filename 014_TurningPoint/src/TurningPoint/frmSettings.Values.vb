Imports System.Reflection
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    ' Setting keys whose property is named otherwise.
    Private Shared ReadOnly m_oPropertyNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"ANTextDeclaration", "ANStyle"}, {"EnablePR", "PriorityRanking"},
        {"Response1", "PRResponse1"}, {"Response2", "PRResponse2"}, {"Response3", "PRResponse3"}, {"Response4", "PRResponse4"},
        {"Response5", "PRResponse5"}, {"Response6", "PRResponse6"}, {"Response7", "PRResponse7"}, {"Response8", "PRResponse8"},
        {"Response9", "PRResponse9"}, {"Response10", "PRResponse10"}}

    ' Choices of the number settings edited in the combo: first, last, step.
    Private Shared ReadOnly m_oRanges As New Dictionary(Of String, Integer())(StringComparer.OrdinalIgnoreCase) From {
        {"BackupMaintenance", {1, 90, 1}}, {"PollingCycle", {1, 60, 1}}, {"GridFontSize", {8, 48, 2}},
        {"GridRotationInterval", {1, 10, 1}}, {"GridOpacity", {10, 100, 10}}, {"ParticipantsInLeaderboard", {1, 20, 1}},
        {"TeamsInLeaderboard", {1, 20, 1}}, {"MaxResponders", {1, 20, 1}}, {"DefaultNumTeams", {2, 10, 1}},
        {"RaceAnimationSpeed", {0, 4, 1}}, {"RacersMaxDisplayed", {1, 20, 1}}, {"RaceSlideEnd", {0, 10, 1}}}

    ' Combo choices of the text settings.
    Private Shared ReadOnly m_oChoices As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase) From {
        {"ChartValueFormat", {"0", "0%", "0.0%", "0.00%"}}, {"BubbleValueFormat", {"0", "0%", "0.0%", "0.00%"}},
        {"AnswerValue", {"Correct", "Incorrect", "No Value"}}}

    ''' <summary>
    ''' Reads (Apply False) or writes (Apply True, NewValue as typed or chosen) one setting of the
    ''' list and returns the value as the list shows it. FillCombo also fills SettingCombo1 with the
    ''' setting's choices. ApplyAll sends a presentation setting on to every applicable slide.
    ''' SettingType names where the setting lives: the presentation (PresentationSettings, which also
    ''' holds the response device rows) or the slide or answer selected in the tree.
    ''' </summary>
    Private Function GetSettingValue(ByVal SettingName As String, ByVal Apply As Boolean, ByVal NewValue As String, ByVal FillCombo As Boolean, ByVal SettingType As SettingTypes, ByVal ApplyAll As Boolean) As String
        If FillCombo Then SettingCombo1.Items.Clear()

        ' The language list and the response device rows are not properties.
        If SettingName = "Language" Then
            If Apply AndAlso NewValue <> m_sNewLanguage Then
                m_sNewLanguage = NewValue
                m_bLangChanged = (NewValue <> m_sCurLang)
            End If
            If FillCombo AndAlso m_sLanguages IsNot Nothing Then
                For Each oLang As Langs In m_sLanguages
                    If oLang.Language <> "" Then SettingCombo1.Items.Add(oLang.Language)
                Next
            End If
            Return m_sNewLanguage
        End If
        If SettingType = SettingTypes.PresentationSettings Then
            Dim sRD As String = DeviceSetting(SettingName, Apply, NewValue, FillCombo)
            If sRD IsNot Nothing Then Return sRD
        End If

        ' Chart colour n (1 to 9, 0 for the tenth, C correct, I incorrect) is a palette index in
        ' the presentation's or the slide's ChartColorIndices.
        If SettingName.EndsWith("CustomChartColor") Then
            Dim iPos As Integer = "1234567890CI".IndexOf(SettingName.Substring(0, 1))
            Dim oSlide As PowerPoint.Slide = Nothing
            Dim sIndices As String = m_oSettings.ChartColorIndices
            If SettingType <> SettingTypes.PresentationSettings Then
                oSlide = SelectedSlide()
                If oSlide.Tags.Item("ChartColorIndices") <> "" Then sIndices = oSlide.Tags.Item("ChartColorIndices")
            End If
            Dim sParts() As String = Split(IIf(sIndices = "", m_sDefaults, sIndices), ",")
            If sParts.Length < 12 Then sParts = Split(m_sDefaults, ",")
            If Apply AndAlso IsNumeric(NewValue) Then
                sParts(iPos) = CInt(NewValue).ToString
                If oSlide Is Nothing Then
                    CustomChartColors(Join(sParts, ","), SettingTypes.PresentationSettings, ApplyAll)
                Else
                    CustomChartColors(Join(sParts, ","), SettingTypes.SlideSettings, False, oSlide.SlideIndex)
                End If
            ElseIf ApplyAll AndAlso oSlide Is Nothing Then
                CustomChartColors(Join(sParts, ","), SettingTypes.PresentationSettings, True)
            End If
            Return GetRGB(CInt(Val(sParts(iPos)))).ToArgb.ToString
        End If

        Dim oTarget As Object = Nothing
        Dim oProp As PropertyInfo = SettingProperty(SettingName, SettingType, oTarget)
        If oProp Is Nothing Then Return ""
        Dim tType As Type = oProp.PropertyType

        If FillCombo Then
            If tType Is GetType(Boolean) Then
                SettingCombo1.Items.Add(SettingText("True"))
                SettingCombo1.Items.Add(SettingText("False"))
            ElseIf tType.IsEnum Then
                For Each sName As String In [Enum].GetNames(tType)
                    SettingCombo1.Items.Add(SettingText(sName))
                Next
            ElseIf m_oChoices.ContainsKey(SettingName) Then
                SettingCombo1.Items.AddRange(m_oChoices(SettingName))
            ElseIf tType Is GetType(Integer) OrElse tType Is GetType(Byte) Then
                Dim iRange() As Integer = New Integer() {1, 10, 1}
                If m_oRanges.ContainsKey(SettingName) Then iRange = m_oRanges(SettingName)
                For i As Integer = iRange(0) To iRange(1) Step iRange(2)
                    SettingCombo1.Items.Add(i.ToString)
                Next
            End If
        End If

        If Apply AndAlso oProp.CanWrite Then
            Dim oValue As Object = ParseValue(NewValue, tType)
            If oValue IsNot Nothing Then
                Try
                    oProp.SetValue(oTarget, oValue, Nothing)
                    If SettingName = "EnablePR" OrElse SettingName = "HasResponses" Then m_RefreshList = True
                Catch ex As TargetInvocationException
                    ' A value the setting's own check throws on is refused; the old one stays.
                End Try
            End If
            ' A presentation setting held by PresentationSettings alone is sent on to the slides
            ' through the slide copy of the same setting.
            If ApplyAll AndAlso SettingType = SettingTypes.PresentationSettings AndAlso Not TypeOf oTarget Is GlobalChanges Then
                ApplyToSlides(SettingName, oProp.GetValue(oTarget, Nothing))
            End If
        ElseIf ApplyAll AndAlso SettingType = SettingTypes.PresentationSettings Then
            ' Apply All with the current value: the presentation's setter sends it to the slides.
            If TypeOf oTarget Is GlobalChanges AndAlso oProp.CanWrite Then
                oProp.SetValue(oTarget, oProp.GetValue(oTarget, Nothing), Nothing)
            Else
                ApplyToSlides(SettingName, oProp.GetValue(oTarget, Nothing))
            End If
        End If
        Return DisplayValue(oProp.GetValue(oTarget, Nothing))
    End Function

    ''' <summary>The property behind a setting key, and the object that holds it.</summary>
    Private Function SettingProperty(ByVal SettingName As String, ByVal SettingType As SettingTypes, ByRef Target As Object) As PropertyInfo
        Dim sProp As String = SettingName
        If m_oPropertyNames.ContainsKey(SettingName) Then sProp = m_oPropertyNames(SettingName)
        Dim oCandidates As New List(Of Object)
        Select Case SettingType
            Case SettingTypes.PresentationSettings
                If oGlobal Is Nothing Then oGlobal = New GlobalChanges
                oCandidates.AddRange(New Object() {oGlobal, m_oSettings.PresentationSettings, m_oSettings})
            Case SettingTypes.AnswerSettings
                Dim oNode As TreeNode = TVSelection.SelectedNode
                oAnswers = New AnswerSettings(SlideOfNode(oNode.Parent), oNode.Index + 1)
                oCandidates.Add(oAnswers)
            Case Else
                Dim oSlide As PowerPoint.Slide = SelectedSlide()
                Select Case SettingType
                    Case SettingTypes.TextSlideSettings
                        oTextSlides = New TextSlideSettings(oSlide) : oCandidates.Add(oTextSlides)
                    Case SettingTypes.M2MSlideSettings
                        oM2M = New M2MSlideSettings(oSlide) : oCandidates.Add(oM2M)
                    Case SettingTypes.PartLeaderboardSettings
                        oLeaderboards = New ParticipantLeaderboardSettings(oSlide) : oCandidates.Add(oLeaderboards)
                    Case SettingTypes.TeamLeaderboardSettings
                        oLeaderboards = New TeamLeaderboardSettings(oSlide) : oCandidates.Add(oLeaderboards)
                    Case SettingTypes.FastestRespondersSettings
                        oLeaderboards = New FastestRespondersSettings(oSlide) : oCandidates.Add(oLeaderboards)
                    Case SettingTypes.RankingSettings
                        oRanking = New RankingSettings(oSlide) : oCandidates.Add(oRanking)
                End Select
                oSlides = New SlideSettings(oSlide)
                oCandidates.Add(oSlides)
        End Select
        For Each oCandidate As Object In oCandidates
            Dim oProp As PropertyInfo = oCandidate.GetType.GetProperty(sProp, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If oProp IsNot Nothing AndAlso oProp.GetIndexParameters.Length = 0 Then
                Target = oCandidate
                Return oProp
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>The slide of the selected tree node ("index  title").</summary>
    Private Function SelectedSlide() As PowerPoint.Slide
        Dim oNode As TreeNode = TVSelection.SelectedNode
        If CStr(oNode.Tag) = "A" Then oNode = oNode.Parent
        Return SlideOfNode(oNode)
    End Function

    Private Function SlideOfNode(ByVal oNode As TreeNode) As PowerPoint.Slide
        Return PPApp.ActivePresentation.Slides(CInt(Val(oNode.Text)))
    End Function

    ''' <summary>A presentation setting written to every polling slide that carries it.</summary>
    Private Sub ApplyToSlides(ByVal SettingName As String, ByVal Value As Object)
        For Each oSlide As PowerPoint.Slide In PPApp.ActivePresentation.Slides
            If oSlide.Tags.Item("SlideGUID") <> "" Then
                Dim oTarget As Object = New SlideSettings(oSlide)
                Dim oProp As PropertyInfo = oTarget.GetType.GetProperty(SettingName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If oProp Is Nothing OrElse Not oProp.CanWrite Then Exit Sub
                Try
                    oProp.SetValue(oTarget, Value, Nothing)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

    ''' <summary>The response device rows: receiver channels, vPad and presenter settings.</summary>
    Private Function DeviceSetting(ByVal SettingName As String, ByVal Apply As Boolean, ByVal NewValue As String, ByVal FillCombo As Boolean) As String
        Dim oRD As ResponseDevices = m_oResponseDevices
        Dim bNewValue As Boolean = (NewValue = SettingText("True") OrElse String.Equals(NewValue, "True", StringComparison.OrdinalIgnoreCase))
        Dim sResult As String
        If SettingName.StartsWith("Receiver") AndAlso IsNumeric(SettingName.Substring(8)) Then
            Dim i As Integer = CInt(SettingName.Substring(8)) - 1
            If FillCombo Then
                For iChannel As Integer = 1 To 82
                    SettingCombo1.Items.Add(iChannel.ToString)
                Next
            End If
            If Apply AndAlso Val(NewValue) >= 1 AndAlso Val(NewValue) <= 82 Then
                oRD.m_oRDSettings.RecvChannel(i) = CInt(Val(NewValue)).ToString
                oRD.m_bDevicesNeedUpdated = True
                oRD.UpdateRDSettings()
            End If
            sResult = oRD.m_oRDSettings.RecvChannel(i)
            Return IIf(sResult = "", "NA", sResult)
        End If

        Dim s As ResponseDevices.RDSettings = oRD.m_oRDSettings
        Select Case SettingName
            Case "Force Channel Change", "Enforce Participant List", "Invalid Response Notification", "Enable vPad", _
                 "Always Show Login Info", "Enable iPhone Presenter", "Enable RemotePoll Monitor"
                If FillCombo Then SettingCombo1.Items.AddRange(New Object() {SettingText("True"), SettingText("False")})
                If Apply Then
                    Select Case SettingName
                        Case "Force Channel Change" : s.ForceChannelChange = bNewValue
                        Case "Enforce Participant List" : s.EnforceParticipantList = bNewValue
                        Case "Invalid Response Notification" : s.InvalidResponseNotification = bNewValue
                        Case "Enable vPad" : s.vPadEnabled = bNewValue
                        Case "Always Show Login Info" : s.AlwaysShowLoginInfo = bNewValue
                        Case "Enable iPhone Presenter" : s.EnableiPhonePresenter = bNewValue
                        Case "Enable RemotePoll Monitor" : s.EnableRPMonitor = bNewValue : s.RPMonitorEnabled = bNewValue
                    End Select
                End If
            Case "Expected Devices", "vPad Port Number", "iPhone Presenter Port", "RemotePoll Monitor Port", "Bonjour Name", "PresenterCard"
                If Apply Then
                    Select Case SettingName
                        Case "Expected Devices" : If Val(NewValue) > 0 Then s.ExpectedDevices = CInt(Val(NewValue))
                        Case "vPad Port Number" : If Val(NewValue) > 0 AndAlso Val(NewValue) < 65536 Then s.vPadPortNum = CInt(Val(NewValue)).ToString
                        Case "iPhone Presenter Port" : If Val(NewValue) > 0 AndAlso Val(NewValue) < 65536 Then s.iPhonePresenterPort = CInt(Val(NewValue))
                        Case "RemotePoll Monitor Port"
                            If Val(NewValue) > 0 AndAlso Val(NewValue) < 65536 Then s.RPMonitorPortNum = CInt(Val(NewValue)).ToString : s.iRPMonitorPort = CInt(Val(NewValue))
                        Case "Bonjour Name" : If NewValue.Trim <> "" Then s.BonjourName = NewValue.Trim
                        Case "PresenterCard" : s.PresenterCardID = NewValue
                    End Select
                End If
            Case "PresenterCard CustomKey1", "PresenterCard CustomKey2", "PresenterCard CustomKey3"
                If FillCombo Then
                    For Each sCommand As String In m_oSettings.CustomCommands
                        SettingCombo1.Items.Add(sCommand)
                    Next
                End If
                If Apply AndAlso Array.IndexOf(m_oSettings.CustomCommands, NewValue) >= 0 Then
                    Select Case SettingName
                        Case "PresenterCard CustomKey1" : s.CustomKey1 = NewValue
                        Case "PresenterCard CustomKey2" : s.CustomKey2 = NewValue
                        Case "PresenterCard CustomKey3" : s.CustomKey3 = NewValue
                    End Select
                End If
            Case Else
                Return Nothing
        End Select

        If Apply Then
            oRD.m_oRDSettings = s
            oRD.UpdateRDSettings()
            ' The listeners follow their switches and ports.
            Select Case SettingName
                Case "Enable vPad", "vPad Port Number"
                    If s.vPadEnabled Then oRD.InitializevPadHost(True) Else oRD.StopListening()
                Case "Enable RemotePoll Monitor", "RemotePoll Monitor Port"
                    If s.EnableRPMonitor Then oRD.InitializeRPMonitorHost(True) Else oRD.StopListeningRPMonitor()
                Case "Enable iPhone Presenter", "iPhone Presenter Port", "Bonjour Name"
                    oRD.oIPadPresHost.LocalPort = s.iPhonePresenterPort
                    oRD.oIPadPresHost.BonjourName = s.BonjourName
                    oRD.oIPadPresHost.AcceptData = s.EnableiPhonePresenter
            End Select
        End If

        Select Case SettingName
            Case "Force Channel Change" : Return DisplayValue(s.ForceChannelChange)
            Case "Enforce Participant List" : Return DisplayValue(s.EnforceParticipantList)
            Case "Invalid Response Notification" : Return DisplayValue(s.InvalidResponseNotification)
            Case "Enable vPad" : Return DisplayValue(s.vPadEnabled)
            Case "Always Show Login Info" : Return DisplayValue(s.AlwaysShowLoginInfo)
            Case "Enable iPhone Presenter" : Return DisplayValue(s.EnableiPhonePresenter)
            Case "Enable RemotePoll Monitor" : Return DisplayValue(s.EnableRPMonitor)
            Case "Expected Devices" : Return s.ExpectedDevices.ToString
            Case "vPad Port Number" : Return s.vPadPortNum
            Case "iPhone Presenter Port" : Return s.iPhonePresenterPort.ToString
            Case "RemotePoll Monitor Port" : Return s.RPMonitorPortNum
            Case "Bonjour Name" : Return s.BonjourName
            Case "PresenterCard" : Return s.PresenterCardID
            Case "PresenterCard CustomKey1" : Return s.CustomKey1
            Case "PresenterCard CustomKey2" : Return s.CustomKey2
            Case Else : Return s.CustomKey3
        End Select
    End Function

    ''' <summary>The text of a display key, or the key itself when the language has none.</summary>
    Private Shared Function SettingText(ByVal Key As String) As String
        Dim oText As Object = DISPLAYTEXT(Key)
        If oText Is Nothing Then Return Key
        Return CStr(oText)
    End Function

    Private Function DisplayValue(ByVal Value As Object) As String
        If Value Is Nothing Then Return ""
        If TypeOf Value Is Boolean Then Return SettingText(IIf(CBool(Value), "True", "False"))
        If TypeOf Value Is Color Then Return CType(Value, Color).ToArgb.ToString
        If TypeOf Value Is Size Then Return CType(Value, Size).Width & "," & CType(Value, Size).Height
        If Value.GetType.IsEnum Then Return SettingText([Enum].GetName(Value.GetType, Value))
        Return CStr(Value)
    End Function

    ''' <summary>The typed or chosen text as a value of the setting's type; Nothing when it is none.</summary>
    Private Function ParseValue(ByVal NewValue As String, ByVal tType As Type) As Object
        If NewValue Is Nothing Then NewValue = ""
        If tType Is GetType(String) Then Return NewValue
        If tType Is GetType(Boolean) Then
            If NewValue = SettingText("True") OrElse String.Equals(NewValue, "True", StringComparison.OrdinalIgnoreCase) Then Return True
            If NewValue = SettingText("False") OrElse String.Equals(NewValue, "False", StringComparison.OrdinalIgnoreCase) Then Return False
            Return Nothing
        End If
        If tType.IsEnum Then
            For Each sName As String In [Enum].GetNames(tType)
                If NewValue = SettingText(sName) OrElse String.Equals(NewValue, sName, StringComparison.OrdinalIgnoreCase) Then Return [Enum].Parse(tType, sName)
            Next
            If IsNumeric(NewValue) Then Return [Enum].ToObject(tType, CInt(NewValue))
            Return Nothing
        End If
        If tType Is GetType(Color) Then
            Dim sRGB() As String = Split(NewValue, ",")
            If sRGB.Length = 3 Then Return Color.FromArgb(CInt(Val(sRGB(0))), CInt(Val(sRGB(1))), CInt(Val(sRGB(2))))
            If IsNumeric(NewValue) Then Return Color.FromArgb(CInt(NewValue))
            Return Nothing
        End If
        If tType Is GetType(Size) Then
            Dim sSize() As String = Split(NewValue, ",")
            If sSize.Length <> 2 Then Return Nothing
            Return New Size(CInt(Val(sSize(0))), CInt(Val(sSize(1))))
        End If
        If Not IsNumeric(NewValue) Then Return Nothing
        Try
            Return Convert.ChangeType(Val(NewValue), tType)
        Catch ex As OverflowException
            Return Nothing
        End Try
    End Function

#Region "Editing a value in the list"
    ''' <summary>The tree node's settings group, as SettingsView_MouseUp reads it.</summary>
    Private Function SelectedSettingType() As SettingTypes
        Select Case CStr(TVSelection.SelectedNode.Tag)
            Case "W" : Return SettingTypes.WagerSlideSettings
            Case "RD", "Pres" : Return SettingTypes.PresentationSettings
            Case "P" : Return SettingTypes.PartLeaderboardSettings
            Case "T" : Return SettingTypes.TeamLeaderboardSettings
            Case "E", "F", "N" : Return SettingTypes.TextSlideSettings
            Case "M" : Return SettingTypes.M2MSlideSettings
            Case "A" : Return SettingTypes.AnswerSettings
            Case Else : Return SettingTypes.SlideSettings
        End Select
    End Function

    ''' <summary>Writes the edited value of the selected row, shows what was kept, hides the editors.</summary>
    Private Sub ApplyEdit(ByVal NewValue As String)
        txtSettings.Visible = False
        SettingCombo1.Visible = False
        If Not m_bApply OrElse lvItem Is Nothing OrElse TVSelection.SelectedNode Is Nothing Then Exit Sub
        m_bApply = False
        If NewValue = sOriginalSetting Then Exit Sub
        lvItem.SubItems(1).Text = GetSettingValue(lvItem.Name, True, NewValue, False, SelectedSettingType(), False)
        sOriginalSetting = lvItem.SubItems(1).Text
        m_bRefreshDisplay = True
        tmrApply.Start()
    End Sub

    Private Sub CancelEdit()
        m_bApply = False
        txtSettings.Visible = False
        SettingCombo1.Visible = False
    End Sub

    Private Sub SettingsView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingsView.SelectedIndexChanged
        If txtSettings.Visible Then ApplyEdit(txtSettings.Text)
        If SettingCombo1.Visible Then ApplyEdit(SettingCombo1.Text)
        If SettingsView.SelectedItems.Count = 0 Then Exit Sub
        m_iSelIndex = SettingsView.SelectedIndices(0)
        lvItem = SettingsView.SelectedItems(0)
        sOriginalSetting = lvItem.SubItems(1).Text
        ' Chart colours can be put back to their defaults; a presentation value can be sent on to
        ' the slides that already exist.
        Dim bPres As Boolean = (CStr(TVSelection.SelectedNode.Tag) = "Pres")
        btnDefaults.Visible = (CStr(lvItem.Tag) = "chartcolors")
        btnApplyAll.Visible = bPres AndAlso (CStr(lvItem.Tag) = "chartcolors" OrElse GetType(SlideSettings).GetProperty(lvItem.Name) IsNot Nothing)
    End Sub

    Private Sub txtSettings_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSettings.TextChanged
        If txtSettings.Visible AndAlso Not txtSettings.ReadOnly Then m_bApply = True
    End Sub

    Private Sub txtSettings_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSettings.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                ApplyEdit(txtSettings.Text)
                SettingsView.Focus()
            Case Keys.Escape
                e.Handled = True
                CancelEdit()
                SettingsView.Focus()
        End Select
    End Sub

    Private Sub txtSettings_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSettings.Leave, txtSettings.LostFocus
        If txtSettings.Visible AndAlso Not m_bInCombo Then ApplyEdit(txtSettings.Text)
    End Sub

    Private Sub Editor_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSettings.MouseEnter, SettingCombo1.MouseEnter
        m_bInCombo = True
    End Sub

    Private Sub Editor_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSettings.MouseLeave, SettingCombo1.MouseLeave
        m_bInCombo = False
    End Sub

    ''' <summary>A choice from the list is written once the list has closed (tmrApply).</summary>
    Private Sub SettingCombo1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingCombo1.SelectedValueChanged
        If Not SettingCombo1.Visible OrElse SettingCombo1.SelectedIndex < 0 Then Exit Sub
        m_bApply = True
        tmrApply.Start()
    End Sub

    Private Sub SettingCombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SettingCombo1.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                m_bApply = True
                ApplyEdit(SettingCombo1.Text)
                SettingsView.Focus()
            Case Keys.Escape
                e.Handled = True
                CancelEdit()
                SettingsView.Focus()
        End Select
    End Sub

    Private Sub SettingCombo1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingCombo1.Leave
        If Not SettingCombo1.Visible OrElse m_bInCombo Then Exit Sub
        If SettingCombo1.Text <> sOriginalSetting Then m_bApply = True
        ApplyEdit(SettingCombo1.Text)
    End Sub

    ''' <summary>Writes a pending combo choice, then redraws the list (and the tree when a slide's kind changed).</summary>
    Private Sub tmrApply_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrApply.Tick
        tmrApply.Stop()
        If SettingCombo1.Visible AndAlso m_bApply AndAlso Not SettingCombo1.DroppedDown Then ApplyEdit(SettingCombo1.Text)
        If Not m_bRefreshDisplay Then Exit Sub
        m_bRefreshDisplay = False
        Dim iSel As Integer = m_iSelIndex
        If m_RefreshList Then
            m_RefreshList = False
            Dim iNode As Integer = TVSelection.SelectedNode.Index
            Dim bTop As Boolean = (TVSelection.SelectedNode.Parent Is Nothing)
            FillTreeView()
            If bTop AndAlso iNode < TVSelection.Nodes.Count Then TVSelection.SelectedNode = TVSelection.Nodes(iNode)
        Else
            TVSelection_AfterSelect(TVSelection, Nothing)
        End If
        If iSel >= 0 AndAlso iSel < SettingsView.Items.Count Then
            SettingsView.Items(iSel).Selected = True
            SettingsView.Items(iSel).EnsureVisible()
        End If
    End Sub

    ''' <summary>Sends the selected presentation setting to every applicable slide.</summary>
    Private Sub btnApplyAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApplyAll.Click
        If lvItem Is Nothing Then Exit Sub
        GetSettingValue(lvItem.Name, False, "", False, SettingTypes.PresentationSettings, True)
    End Sub

    ''' <summary>
    ''' What was applied stays; an edit still open is applied. A new language is put in place for
    ''' the next start (the language file is copied to the user's settings folder).
    ''' </summary>
    Private Sub frmSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        tmrApply.Stop()
        If txtSettings.Visible Then ApplyEdit(txtSettings.Text)
        If SettingCombo1.Visible Then ApplyEdit(SettingCombo1.Text)
        tmrRefreshDeviceList.Stop()
        If m_bLangChanged AndAlso Not m_bAlreadyPrompted AndAlso m_sLanguages IsNot Nothing Then
            m_bAlreadyPrompted = True
            For Each oLang As Langs In m_sLanguages
                If oLang.Language = m_sNewLanguage AndAlso oLang.FileName <> "" Then
                    Dim sProgram As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
                    Dim sUser As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
                    Try
                        System.IO.Directory.CreateDirectory(sUser)
                        System.IO.File.Copy(sProgram & "\Language\" & oLang.FileName, sUser & "\Language.xml", True)
                        Language.InitLanguage()
                    Catch ex As Exception
                    End Try
                    Exit For
                End If
            Next
        End If
        m_oSettings.PresentationSettings.AdvancedSettingsView = optAdvanced.Checked
    End Sub
#End Region

End Class
End Namespace
