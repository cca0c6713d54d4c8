' Event handlers that keep PowerPoint slide tags and charts in step with edits made in the answer
' and participant task panes, plus a few shared helpers. Answer edits rewrite the delimited
' "Values" tag on the first selected slide and, in one colour mode, recolour its Graph or Excel
' chart. Participant list changes from the toolbar, the answer pane or the participant pane all go
' through m_oPartTaskPane_ChangePList. That handler checks the switch against responses already
' collected, rolls back a refused change, writes the chosen list, restarts device listening and
' the file watcher, and syncs other panes. Shared state lives in m_oToolBarMenus.ParticipantsIndex
' and ParticipantList and in m_oCurrentSlide; TPMessageBox is the one route to the user for all of
' these.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports TurningPoint.Device
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Text

Namespace TurningPoint
Partial Module ControlModule

#Region " Public variables "

#End Region
#Region " Event handlers "

    ''' <summary>
    ''' Rewrites the "Values" tag of the first selected slide so entry AnswerNumber (1-based) holds
    ''' the new value. When that answer lies past the stored entries, the array is padded to the
    ''' number of paragraphs in the "TPAnswers" shape, and blank entries are filled with "No Value".
    ''' Example with DEL1 "|": Values "A|B", 4 answer paragraphs, AnswerNumber 4, value "X" gives
    ''' "A|B|No Value|X". The chart is then updated from the new tag, and a Delete change also
    ''' removes the correct-answer marker shapes.
    ''' </summary>
    Private Sub m_oAnsTaskPane_AnswerValueChanged(ByVal e As ContextTaskPane.TPActionPane.AnswerValueChangedEventArgs) Handles m_oAnsTaskPane.AnswerValueChanged
        ' SetCulture reports whether it changed the culture, and RestoreCulture runs only in that
        ' case; it sits after the Try so it still runs when an error has been shown.
        Dim bSetCulture As Boolean = SetCulture()

        Try

            'Watch out for a distinct last answer option value
            Dim oTPSelect As Selection = PPApp.ActiveWindow.Selection
            Dim iAnswerIndex As Integer
            ' Paragraphs(-1, -1) spans the whole text, so this is the count of answer lines, used
            ' only as the padded length.
            Dim iCount As Integer = oTPSelect.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count

            Dim sValues As String = oTPSelect.SlideRange(1).Tags("Values")
            Dim sStrings As String() = Split(sValues, m_oSettings.DEL1)
            ' The answer already has a slot, so only that entry is replaced and the others stay as
            ' they are.
            If e.AnswerNumber - 1 < sStrings.Length Then
                sStrings(e.AnswerNumber - 1) = e.NewValue
            Else
                ' Preserve keeps the existing entries; the new slots start empty and are then
                ' filled by the loop below.
                ReDim Preserve sStrings(iCount - 1)
                For iAnswerIndex = 0 To iCount - 1
                    ' Empty entries other than the edited one become "No Value", so the joined tag
                    ' has no empty fields between delimiters.
                    If iAnswerIndex <> e.AnswerNumber - 1 And sStrings(iAnswerIndex) = "" Then
                        sStrings(iAnswerIndex) = "No Value"
                    ElseIf iAnswerIndex = e.AnswerNumber - 1 Then
                        sStrings(iAnswerIndex) = e.NewValue
                    End If
                Next
            End If
            ' Each entry is prefixed with DEL1 and the first delimiter is cut off afterwards:
            ' ["A","B"] builds "|A|B", then stores "A|B".
            Dim sVals As String = ""
            For iAnswerIndex = 0 To sStrings.Length - 1
                sVals = sVals & m_oSettings.DEL1 & sStrings(iAnswerIndex)
            Next
            oTPSelect.SlideRange(1).Tags.Add("Values", sVals.Substring(m_oSettings.DEL1.Length))

            ' A slide-level "ChartColors" tag overrides the presentation-wide setting; an empty
            ' tag falls back to the setting.
            Dim sChartColors As String
            If oTPSelect.SlideRange(1).Tags("ChartColors") <> "" Then
                sChartColors = oTPSelect.SlideRange(1).Tags("ChartColors")
            Else
                sChartColors = m_oSettings.PresentationSettings.ChartColors
            End If

            ' Chart points are only recoloured when the colour mode is "2"; any other value leaves
            ' the chart untouched.
            If sChartColors = "2" Then
                Dim oChart As Graph.Chart
                ' The slide chart is either a Graph OLE object or an Excel workbook, depending on
                ' UseExcelCharts, and each kind has its own point-setting routine.
                If Not m_oCharts.UseExcelCharts Then
                    Try
                        ' Any failure from here on is swallowed, so a slide without a "TPChart"
                        ' shape simply skips the chart update.
                        oChart = oTPSelect.SlideRange(1).Shapes("TPChart").OLEFormat.Object
                        Dim sChartCIndices As String
                        If oTPSelect.SlideRange(1).Tags("ChartColorIndices") <> "" Then
                            sChartCIndices = oTPSelect.SlideRange(1).Tags("ChartColorIndices")
                        Else
                            sChartCIndices = m_oSettings.ChartColorIndices
                        End If

                        ' The values just written to the slide tag drive the points; the chart
                        ' type comes from the chart shape's own tag, and colour indices come from
                        ' the slide tag or else the settings.
                        m_oCharts.SetCorrectPoints(oChart, oTPSelect.SlideRange(1).Tags("Values"), Val(oTPSelect.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sChartCIndices, 0)
                        ' Val turns a version string such as "14.0" into 14, so later versions
                        ' than 11 also get an explicit refresh and a message pump before the
                        ' update.
                        If Val(PPApp.Version) > 11 Then
                            oChart.Refresh()
                            Windows.Forms.Application.DoEvents()
                        End If
                        oChart.Application.Update()
                    Catch ex As Exception
                    Finally
                        ' Done in Finally so the Graph server is closed even when setting points
                        ' throws.
                        CloseGraph(oChart)
                    End Try
                    ReleaseCOMObjects(oChart)
                Else
                    Dim oWorkbook As Excel.Workbook
                    Dim oxlchart As Excel.Chart
                    Try
                        ' The embedded object is cast to a workbook, and its active chart is the
                        ' one recoloured.
                        oWorkbook = CType(oTPSelect.SlideRange(1).Shapes("TPChart").OLEFormat.Object, Excel.Workbook)
                        oxlchart = oWorkbook.ActiveChart
                        Dim sChartCIndices As String
                        If oTPSelect.SlideRange(1).Tags("ChartColorIndices") <> "" Then
                            sChartCIndices = oTPSelect.SlideRange(1).Tags("ChartColorIndices")
                        Else
                            sChartCIndices = m_oSettings.ChartColorIndices
                        End If

                        m_oCharts.SetCorrectPoints2008(oxlchart, oTPSelect.SlideRange(1).Tags("Values"), Val(oTPSelect.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sChartCIndices, 0)
                        oxlchart.Refresh()
                    Catch ex As Exception
                    End Try

                    ' Both COM references are released whether or not the update succeeded, chart
                    ' first, then its workbook.
                    ReleaseCOMObjects(oxlchart)
                    ReleaseCOMObjects(oWorkbook)

                End If
            End If

            ' On a deletion, every shape tagged "CorShape" = "True" is removed. Iterating from the
            ' last shape down keeps the indices of the shapes not yet visited valid as shapes are
            ' deleted.
            If e.ChangeCode = ContextTaskPane.TPActionPane.AnswerValueChangeCode.Delete Then
                For iAnswerIndex = oTPSelect.SlideRange(1).Shapes.Count To 1 Step -1
                    If oTPSelect.SlideRange(1).Shapes(iAnswerIndex).Tags("CorShape") = "True" Then
                        oTPSelect.SlideRange(1).Shapes(iAnswerIndex).Delete()
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure in the tag or shape work is shown as the full exception text.
            TPMessageBox(ex.ToString)
        End Try

        If bSetCulture Then RestoreCulture()

    End Sub

    ''' <summary>
    ''' The fill-in-the-blank value replaces the whole "Values" tag as one string, with no splitting
    ''' by delimiter.
    ''' </summary>
    Private Sub m_oAnsTaskPane_FIBValueChangedEvent(ByVal e As ContextTaskPane.TPActionPane.FIBValueChangedEventArgs) Handles m_oAnsTaskPane.FIBValueChanged
        Try
            Dim oTPSelect As Selection = PPApp.ActiveWindow.Selection
            oTPSelect.SlideRange(1).Tags.Add("Values", e.sValue)

        Catch ex As Exception
            TPMessageBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Keywords are saved to the current slide only when its "NumericResponse" tag exists and reads
    ''' false. An empty tag saves nothing, and text CBool cannot convert raises an error that is
    ''' shown.
    ''' </summary>
    Private Sub m_oAnsTaskPane_ChangeKeywordsEvent(ByVal e As ContextTaskPane.TPActionPane.FIBKeywordsChangedEventArgs) Handles m_oAnsTaskPane.FIBKeywordsChanged
        Try
            If m_oCurrentSlide.Tags("NumericResponse") <> "" Then
                If Not CBool(m_oCurrentSlide.Tags("NumericResponse")) Then
                    m_oCurrentSlide.Tags.Add("Keywords", e.sKeywords)
                End If
            End If
        Catch ex As Exception
            TPMessageBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Before opening the settings dialog, checks that m_oCurrentSlide still refers to a live slide
    ''' and replaces it if reading it fails. The dialog is modal, so m_ofrmSettings refers to the
    ''' form only while it is open.
    ''' </summary>
    Private Sub m_oAnsTaskPane_OpenSettingsEvent() Handles m_oAnsTaskPane.OpenSettingsEvent
        'Fix selection

        If Not m_oCurrentSlide Is Nothing Then
            Try

                ' The value is not used; reading SlideIndex serves only to make an invalid slide
                ' reference throw.
                Dim sNonUse As Object = m_oCurrentSlide.SlideIndex

            Catch ex As Exception
                Dim oCurrentSlide As Slide = Nothing

                ' The replacement is the first selected slide, or else the first slide; with no
                ' slides at all, m_oCurrentSlide keeps its old reference.
                If PPApp.ActivePresentation.Slides.Count > 0 Then
                    oCurrentSlide = PPApp.ActivePresentation.Slides.Item(1)
                    If PPApp.ActiveWindow.Selection.SlideRange.Count > 0 Then
                        oCurrentSlide = PPApp.ActiveWindow.Selection.SlideRange(1)
                    End If
                    m_oCurrentSlide = oCurrentSlide
                End If
            End Try
        End If

        m_ofrmSettings = New frmSettings
        m_ofrmSettings.ShowDialog()
        m_ofrmSettings = Nothing
    End Sub

    Private Sub m_oAnsTaskPane_OpenStandardsEvent() Handles m_oAnsTaskPane.OpenStandardsEvent
        ' Shows the standards wizard, then drops the form reference once the wizard returns.
        Dim oStandardsFrm As New frmStandards
        Dim sInfoCode As String = ""
        oStandardsFrm.ShowWizard()
        oStandardsFrm = Nothing
    End Sub

    ''' <summary>
    ''' Stores the demographic flag as a tag on the first selected slide. With a presentation open
    ''' but no selection, the pane's demographic option is turned off and its button disabled; with
    ''' no presentation, the user is told to open one.
    ''' </summary>
    Private Sub m_oAnsTaskPane_DemographicChanged(ByVal e As ContextTaskPane.TPActionPane.DemographicEventArgs) Handles m_oAnsTaskPane.DemographicChanged
        Dim oTPSelect As Selection = Nothing
        Dim bHasPresentation As Boolean

        bHasPresentation = PPApp.Presentations.Count > 0
        If bHasPresentation Then
            oTPSelect = PPApp.ActiveWindow.Selection
        End If

        If Not oTPSelect Is Nothing Then
            oTPSelect.SlideRange(1).Tags.Add("Demographic", e.Demographic)
        Else
            If bHasPresentation Then
                m_oAnsTaskPane.setDemographic(False)
                ' The button is reached by control name through the "gbSlideOpts" group, so
                ' renaming either control in the pane breaks this lookup.
                Dim oControl As System.Windows.Forms.Control = m_oAnsTaskPane.Controls("gbSlideOpts")
                oControl.Controls("btnDemographic").Enabled = False
            Else
                TPMessageBox(DISPLAYTEXT("Demographic-msgOpenPres"))
            End If

        End If

    End Sub

    ''' <summary>
    ''' The correct-answer point value is kept as a tag on the current slide; nothing is stored when
    ''' there is no current slide.
    ''' </summary>
    Private Sub m_oAnsTaskPane_CorrectPointValueChanged(ByVal e As ContextTaskPane.TPActionPane.CorrectPointValueChangedEventArgs) Handles m_oAnsTaskPane.CorrectPointValueChanged
        Try
            If Not m_oCurrentSlide Is Nothing Then
                m_oCurrentSlide.Tags.Add("CorrectPointValue", e.CorrectPointValue)
            End If
        Catch ex As Exception
            TPMessageBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the correct value, but for the "IncorrectPointValue" tag.
    ''' </summary>
    Private Sub m_oAnsTaskPane_IncorrectPointValueChanged(ByVal e As ContextTaskPane.TPActionPane.IncorrectPointValueChangedEventArgs) Handles m_oAnsTaskPane.IncorrectPointValueChanged
        Try
            If Not m_oCurrentSlide Is Nothing Then
                m_oCurrentSlide.Tags.Add("IncorrectPointValue", e.IncorrectPointValue)
            End If
        Catch ex As Exception
            TPMessageBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Initiates the call to the change participant list event.
    ''' </summary>
    Public Sub CallChangeListEvent()

        ' Builds a change request from the toolbar's current index and list name and runs it
        ' through the shared change handler. A list file is looked for in the participants folder,
        ' with ".tpl" tried before ".tpp", so "Class1" resolves to "<folder>\Class1.tpl" when both
        ' exist. Indexes 1 and 2 pass the bare name; any other index with no file leaves NewList
        ' as Nothing, which the handler reports as a moved list.
        Dim oArgs As New ContextTaskPane.TPActionPane.ChangePListEventArgs
        oArgs.NewIndex = m_oToolBarMenus.ParticipantsIndex
        If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & m_oToolBarMenus.ParticipantList & ".tpl") Then
            oArgs.NewList = m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & m_oToolBarMenus.ParticipantList & ".tpl"
        ElseIf System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & m_oToolBarMenus.ParticipantList & ".tpp") Then
            oArgs.NewList = m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & m_oToolBarMenus.ParticipantList & ".tpp"
        ElseIf oArgs.NewIndex <= 2 Then
            oArgs.NewList = m_oToolBarMenus.ParticipantList
        End If
        m_oPartTaskPane_ChangePList(oArgs)
    End Sub
    ''' <summary>
    ''' Replaces line breaks and tabs with ReplacementString. vbCrLf is replaced before vbCr and
    ''' vbLf, so a CR+LF pair yields one replacement: "a" &amp; vbCrLf &amp; "b" with "-" gives
    ''' "a-b", not "a--b". Vertical tabs count as tabs.
    ''' </summary>
    Public Function StripVBChars(ByVal str As String, Optional ByVal ReplacementString As String = "", Optional ByVal StripCarriageReturns As Boolean = True, Optional ByVal StripTabs As Boolean = True)

        If StripCarriageReturns Then
            str = str.Replace(vbCrLf, ReplacementString).Replace(vbCr, ReplacementString).Replace(vbLf, ReplacementString)
        End If
        If StripTabs Then
            str = str.Replace(vbTab, ReplacementString).Replace(vbVerticalTab, ReplacementString)
        End If

        Return str
    End Function
    ''' <summary>
    ''' Maps the selected interface language to a "Language-REGION" code; any selection not listed
    ''' falls through and the function returns Nothing.
    ''' </summary>
    Public Function GetLanguageCode() As String

        Select Case m_eLangSelection
            Case ControlModule.LangSelection.Arabic
                Return "Arabic-SA"              'default locale culture
            Case ControlModule.LangSelection.Czech
                Return "Czech-CZ"               'default locale culture
            Case ControlModule.LangSelection.Danish
                Return "Danish-DK"              'default locale culture
            Case ControlModule.LangSelection.Dutch
                Return "Dutch-NL"               'default locale culture
            Case ControlModule.LangSelection.English
                Return "English-US"             'default locale culture
            Case ControlModule.LangSelection.French
                Return "French-FR"              'default locale culture
            Case ControlModule.LangSelection.German
                Return "German-DE"              'default locale culture
            Case ControlModule.LangSelection.Japanese
                Return "Japanese-JP"            'default locale culture
            Case ControlModule.LangSelection.Hungarian
                Return "Hungarian-HU"              'default locale culture
            Case ControlModule.LangSelection.Italian
                Return "Italian-IT"             'default locale culture
            Case ControlModule.LangSelection.Korean
                Return "Korean-KR"              'default locale culture
            Case ControlModule.LangSelection.Portuguese
                Return "Portuguese-BR"          'default locale culture
            Case ControlModule.LangSelection.Russian
                Return "Russian-RU"             'default locale culture
            Case ControlModule.LangSelection.Spanish
                Return "Spanish-ES"             'default locale culture
            Case ControlModule.LangSelection.Swedish
                Return "Swedish-SE"             'default locale culture
        End Select
    End Function
    ''' <summary>
    ''' Central handler for every participant list switch. The old index and name are saved first so
    ''' a refused switch can be undone. Index 1 runs an anonymous session (no list), index 2 writes
    ''' an automatic list, and higher indexes use a list file whose path is in NewList. After an
    ''' accepted switch, device polling restarts, duplicates are checked and the web session flags
    ''' are updated.
    ''' </summary>
    Private Sub m_oPartTaskPane_ChangePList(ByVal e As ContextTaskPane.TPActionPane.ChangePListEventArgs) Handles m_oAnsTaskPane.ChangePList

        Dim iOldIndex As Integer = m_oToolBarMenus.ParticipantsIndex
        Dim sOldPList As String = m_oToolBarMenus.ParticipantList

        ' The new index is applied before any check; every refusal path below restores iOldIndex
        ' and sOldPList by hand.
        m_oToolBarMenus.ParticipantsIndex = e.NewIndex

        'check to see if the new list is there
        If e.NewList Is Nothing And e.NewIndex > 2 Then

            ' Reached when a file-based list has no path. The user is warned and, on versions
            ' later than 11, the participant pane reloads its lists from the save folder.
            TPMessageBox(DISPLAYTEXT("TBar-MsgPlistMoved"), , MessageBoxButtons.OK, MessageBoxIcon.Warning)
            If Val(PPApp.Version) > 11 Then
                If Not m_oPartTaskPane Is Nothing AndAlso Not m_oPartTaskPane.IsDisposed Then
                    m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\" & "TurningPoint" & "\" & "Participants")
                End If
            End If

        Else

            ' For file lists only the bare name is kept: "C:\Lists\Class1.tpl" becomes "Class1".
            ' Indexes 1 and 2 store NewList unchanged.
            If e.NewIndex > 2 Then
                m_oToolBarMenus.ParticipantList = IO.Path.GetFileName(e.NewList)
                m_oToolBarMenus.ParticipantList = m_oToolBarMenus.ParticipantList.Substring(0, m_oToolBarMenus.ParticipantList.LastIndexOf("."))
            Else
                m_oToolBarMenus.ParticipantList = e.NewList
            End If
            'check to see if there are reps
            Select Case m_oToolBarMenus.ParticipantsIndex
                ' Switching into anonymous mode is only allowed while no responses exist; it
                ' clears the participant list, with a warning unless a session is being continued.
                ' With responses, the combo and toolbar state are put back and the handler exits
                ' before devices are touched.
                Case 1
                    If iOldIndex <> m_oToolBarMenus.ParticipantsIndex Then
                        If Not m_oResponseDevices.DeviceData.HasResponses Then

                            If Not m_bContinuingSession Then
                                TPMessageBox(DISPLAYTEXT("AnonWarning"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                            m_oData.RemoveParticipantList()
                        Else
                            TPMessageBox(DISPLAYTEXT("TBar-AnonymousWarning"), DISPLAYTEXT("TP-Reps"), , MessageBoxIcon.Information)
                            m_oAnsTaskPane.UpdatePartListCombo(sOldPList, True)
                            m_oToolBarMenus.ParticipantList = sOldPList
                            m_oToolBarMenus.ParticipantsIndex = iOldIndex
                            Exit Sub
                        End If
                    End If
                Case 2
                    ' Leaving anonymous mode after responses have been collected is refused the
                    ' same way; otherwise an automatic list is written.
                    If iOldIndex = 1 And m_oResponseDevices.DeviceData.HasResponses Then
                        TPMessageBox(DISPLAYTEXT("TBar-AnonymousWarning2"), DISPLAYTEXT("TP-Reps"), , MessageBoxIcon.Information)
                        m_oAnsTaskPane.UpdatePartListCombo(sOldPList, True)
                        m_oToolBarMenus.ParticipantList = sOldPList
                        m_oToolBarMenus.ParticipantsIndex = iOldIndex
                        Exit Sub
                    Else
                        m_oData.WriteAutoParticipantList()
                    End If

                Case Else
                    ' For file lists, leaving anonymous mode with responses is refused only
                    ' outside a continued session.
                    If iOldIndex = 1 And m_oResponseDevices.DeviceData.HasResponses Then
                        If Not m_bContinuingSession Then
                            TPMessageBox(DISPLAYTEXT("TBar-AnonymousWarning2"), DISPLAYTEXT("TP-Reps"), , MessageBoxIcon.Information)
                            m_oAnsTaskPane.UpdatePartListCombo(sOldPList, True)
                            m_oToolBarMenus.ParticipantList = sOldPList
                            m_oToolBarMenus.ParticipantsIndex = iOldIndex
                            Exit Sub
                        End If
                    End If
                    ' A list whose file still exists is written unless a session is being
                    ' continued; a vanished file gives the moved-list warning and a pane refresh.
                    If System.IO.File.Exists(e.NewList) Then
                        If Not m_bContinuingSession Then m_oData.WriteExistingParticipantList(e.NewList)
                    Else
                        TPMessageBox(DISPLAYTEXT("TBar-MsgPlistMoved"), , MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        If Val(PPApp.Version) > 11 Then
                            If Not m_oPartTaskPane Is Nothing AndAlso Not m_oPartTaskPane.IsDisposed Then
                                m_oPartTaskPane.ExternalFillLists(m_oSettings.PresentationSettings.TPSavePath & "\" & "TurningPoint" & "\" & "Participants")
                            End If
                        End If
                    End If
            End Select
            ' Only accepted switches get here, because each rollback exits first. Polling is ended
            ' before listening restarts with the new list in place.
            m_oResponseDevices.m_oGarmeNex.EndPolling()
            m_oResponseDevices.ListenForUserData()

            If m_oToolBarMenus.ParticipantsIndex > 2 Then
                ' For file lists the watcher is switched off and disposed before the duplicate
                ' prompt. It is restarted further down when it still exists and is not raising
                ' events.
                m_oFWatcher.EnableRaisingEvents = False
                m_oFWatcher.Dispose()
                ' When the list has duplicate entries, Yes opens the list editor: if the list was
                ' edited it is reselected in the participant pane. Otherwise, or on No, the answer
                ' pane falls back to the automatic list.
                If m_oData.m_oCurrentParticipantList.HasDuplicates Then
                    If TPMessageBox(DISPLAYTEXT("TBar-MsgDupsFnd1") & vbCrLf & vbCrLf & DISPLAYTEXT("TBar-MsgDupsFnd3"), , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = vbYes Then
                        Try
                            Dim sListname As String = IO.Path.GetFileName(e.NewList)
                            ' Strips the extension the same way as the stored list name, so
                            ' "Class1.tpl" gives "Class1".
                            sListname = sListname.Substring(0, sListname.LastIndexOf("."))
                            Dim oDialog As New TPParticipantListLib.TPPartInfoDialog(True)
                            oDialog.ShowPartInfoDialog(e.NewList)
                            If oDialog.Edited Then
                                m_oPartTaskPane.ExternalSelectList(sListname, False)
                            Else
                                m_oAnsTaskPane.SetPlistToAuto()
                            End If
                            oDialog = Nothing
                        Catch ex As Exception
                            TPMessageBox(ex.ToString)
                        End Try
                    Else
                        Try
                            m_oAnsTaskPane.SetPlistToAuto()
                        Catch ex As Exception
                            TPMessageBox(ex.ToString)
                        End Try
                    End If

                End If

            End If
            If Not m_oFWatcher Is Nothing AndAlso Not m_oFWatcher.EnableRaisingEvents Then
                m_oToolBarMenus.StartFileWatcher()
            End If
            If Not m_oResponseDevices.m_oWebPadHost Is Nothing Then
                ' The web session is marked anonymous exactly when index 1 is active, the flags
                ' are sent, and the current list is uploaded.
                m_oResponseDevices.m_oWebPadHost.SessionFlags(WebPadHost.eSessionFlags.AnonymousSession) = (m_oToolBarMenus.ParticipantsIndex = 1)
                m_oResponseDevices.m_oWebPadHost.ChangeSessionFlags()
                m_oResponseDevices.UploadParticipantList()
            End If

        End If

        ' Add a change participant list for the other slide shows
        If Val(PPApp.Version) = 14 Then
            ' With more than one answer pane open under version 14, every pane's combo is set to
            ' the list now in effect, including the one that raised the change.
            If ControlModule.oAnsTaskPanes.Count > 1 Then
                Dim iCount As Integer = 0
                Dim oPane As ContextTaskPane.TPActionPane
                For Each oPane In ControlModule.oAnsTaskPanes.Values
                    oPane.UpdatePartListCombo(m_oToolBarMenus.ParticipantList, True)
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Converts the participant pane's selection event into the answer pane's argument type so both
    ''' panes share one change path.
    ''' </summary>
    Private Sub m_oPartTaskPane_SelectedListChanged(ByVal e As ContextTaskPane.PartTaskPane.SelectedListChangedEventArgs) Handles m_oPartTaskPane.SelectedListChanged

        Dim oArgs As New ContextTaskPane.TPActionPane.ChangePListEventArgs
        oArgs.NewIndex = e.NewIndex
        oArgs.NewList = e.NewList
        m_oPartTaskPane_ChangePList(oArgs)
    End Sub
    ''' <summary>
    ''' When the selected list file is renamed or erased, the pane switches to the automatic list if
    ''' responses already exist, or otherwise back to its previous selection.
    ''' </summary>
    Private Sub m_oPartTaskPane_SelectedListRenamedOrErased(ByVal e As ContextTaskPane.PartTaskPane.SelectedListRenamedOrErasedEventArgs) Handles m_oPartTaskPane.SelectedListRenamedOrErased
        If m_oResponseDevices.DeviceData.HasResponses Then
            m_oPartTaskPane.ExternalSelectAutoList()
        Else
            m_oPartTaskPane.ExternalSetToPrevious(True)
        End If
    End Sub

#End Region
#Region " Public Functions "
    ''' <summary>
    ''' Replaces each control character with one space, so the result has the same length as the
    ''' input: "a" &amp; vbTab &amp; "b" becomes "a b".
    ''' </summary>
    Public Function ReplaceSpecialChars(ByVal SpecialCharString As String) As String
        Dim str As New System.Text.StringBuilder
        Dim iCount As Integer
        For iCount = 0 To SpecialCharString.Length - 1
            If Not Char.IsControl(SpecialCharString.Chars(iCount)) Then
                str.Append(SpecialCharString.Chars(iCount).ToString)
            Else
                str.Append(" ")
            End If
        Next

        Return str.ToString
    End Function
    ''' <summary>
    ''' Message box used throughout the add-in, titled "TurningPoint" by default. When
    ''' m_bRightToLeft is set, RtlReading is added so text reads right to left; the user's choice is
    ''' returned to callers such as the duplicate-list prompt.
    ''' </summary>
    Public Function TPMessageBox(ByVal text As String, Optional ByVal caption As String = "TurningPoint", Optional ByVal buttons As Windows.Forms.MessageBoxButtons = Windows.Forms.MessageBoxButtons.OK, Optional ByVal icon As Windows.Forms.MessageBoxIcon = Windows.Forms.MessageBoxIcon.Information, Optional ByVal defaultButton As Windows.Forms.MessageBoxDefaultButton = Windows.Forms.MessageBoxDefaultButton.Button1) As Windows.Forms.DialogResult
        If m_bRightToLeft Then
            Return Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defaultButton, Windows.Forms.MessageBoxOptions.RtlReading)
        Else
            Return Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defaultButton)
        End If
    End Function

    ''' <summary>
    ''' Each time a document window gains focus, the task pane is set up for that window's
    ''' presentation.
    ''' </summary>
    Private Sub PPApp_WindowActivate(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal Wn As Microsoft.Office.Interop.PowerPoint.DocumentWindow) Handles PPApp.WindowActivate

        SetTaskPane(Pres)
    End Sub

#End Region

End Module
End Namespace
