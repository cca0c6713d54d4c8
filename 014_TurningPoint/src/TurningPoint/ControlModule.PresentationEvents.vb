' Handles PowerPoint presentation events for the add-in: opening, adding a slide, closing and
' final closing. On open it sets up the per-presentation task panes (under PowerPoint 14 only),
' brings the presentation's tags, delimiters and settings up to date, and converts older countdown
' and response-table shapes after asking the user once. On a new slide it gives copied slides a
' fresh identity without marking the file as changed. On close it can save a numbered copy into
' the current-session folder, and on final close it resets the answer pane and removes the pane
' whose key was stored in the "taskpanekey" tag at open.
Imports System
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core
Imports System.IO.Path
Imports System.IO
Imports TurningPoint
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Reflection

Namespace TurningPoint
Partial Module ControlModule

    ''' <summary>
    ''' Work is done in a fixed order: task pane setup (version 14 only), then tag-driven migrations
    ''' (TPVersion, PowerPointVersion, settings, Delimiters), then a per-slide pass chosen by
    ''' TPFullVersion, and last a task pane refresh that sees the updated tags.
    ''' </summary>
    Private Sub PPApp_PresentationOpen(ByVal Pres As PowerPoint.Presentation) Handles PPApp.PresentationOpen
        Dim CurrentPartList As String
        Dim sCurrentPartList As String
        Dim bConvert As Boolean
        Dim bShowMsg As Boolean
        Dim bShowConvertMsg As Boolean
        Dim bReminderSlideHasShape As Boolean

        ' bConvert starts True, so a presentation without a TPFullVersion tag is converted.
        ' bShowMsg lets conversions run until the user declines. bShowConvertMsg keeps the prompt
        ' to at most one per open.
        bConvert = True
        bShowMsg = True
        bShowConvertMsg = True

        ' Val("14.0") is 14. Each open gets a new GUID in "taskpanekey", replacing any saved one.
        ' The GUID keys the task pane dictionaries and is read again at final close to remove this
        ' presentation's pane.
        If Val(PPApp.Version) = 14 Then
            Pres.Tags.Add("taskpanekey", System.Guid.NewGuid().ToString())
            If Not oAnsTaskPanes Is Nothing Then
                If PPApp.Presentations.Count = 1 Then
                    ' For the first open presentation with exactly one pane in the dictionary, all
                    ' dictionaries are cleared and the existing panes are disposed or deleted. The
                    ' flag records that the old participant list was captured so it can be put
                    ' back below.
                    If oAnsTaskPanes.Count = 1 Then 'no answer task pane has been loaded in memory yet
                        bReminderSlideHasShape = True
                        oAnsTaskPanes.Clear()
                        oPartTaskPanes.Clear()
                        oCTPPanes.Clear()
                        oPTPPanes.Clear()
                        If Not m_oAnsTaskPane Is Nothing Then
                            ' The list is read before Dispose so it survives into the pane created
                            ' next.
                            CurrentPartList = m_oAnsTaskPane.GetCurrentParticipantList
                            m_oAnsTaskPane.Visible = False
                            m_oAnsTaskPane.Dispose()
                            m_oAnsTaskPane = Nothing
                        End If
                        If Not m_oPartTaskPane Is Nothing Then
                            m_oPartTaskPane.Visible = False
                            m_oPartTaskPane.Dispose()
                            m_oPartTaskPane = Nothing
                        End If
                        ' CTP and PTP are deleted from PowerPoint, not just hidden, and then set
                        ' to Nothing so nothing later touches a removed pane.
                        If Not CTP Is Nothing Then
                            CTP.Visible = False
                            CTP.Delete()
                            CTP = Nothing
                        End If
                        If Not PTP Is Nothing Then
                            PTP.Visible = False
                            PTP.Delete()
                            PTP = Nothing
                        End If
                    End If
                End If
            Else
                ' With no dictionary yet, a pane is created straight away for this presentation's
                ' key.
                If PPApp.Presentations.Count > 0 Then
                    CreateTaskPane(Pres.Tags.Item("taskpanekey"))
                End If
            End If
            If Not m_oAnsTaskPane Is Nothing Then
                sCurrentPartList = m_oAnsTaskPane.GetCurrentParticipantList
            End If
            ' A pane is built only when this key has none yet. The parser.pptx file in the user
            ' app-data folder never gets one.
            If Not oAnsTaskPanes.ContainsKey(Pres.Tags.Item("taskpanekey")) Then
                If Not Pres.FullName = m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData) & "\parser.pptx" Then
                    CreateTaskPane(Pres.Tags.Item("taskpanekey"))
                End If
            End If

            'set current participant list to this value
            If bReminderSlideHasShape = True Then
                ' An empty captured list is not applied. The value also becomes sCurrentPartList
                ' for the checks that follow.
                If Not CurrentPartList = "" Then
                    m_oAnsTaskPane.UpdatePartListCombo(CurrentPartList)
                    sCurrentPartList = CurrentPartList
                End If
            End If
            ' Both session flags must be off for this refresh to run.
            If Not m_bContinuingSession And Not m_bParsing Then
                If Not sCurrentPartList Is Nothing Then
                    If Not sCurrentPartList = "" Then
                        m_oAnsTaskPane.UpdatePartListCombo(sCurrentPartList)
                    End If
                End If
            End If

            If Not sCurrentPartList Is Nothing Then
                If Not sCurrentPartList = "" Then
                    m_oAnsTaskPane.UpdatePartListCombo(sCurrentPartList)
                End If
            End If

        End If

        'make sure presentation is at least the 2008 Version
        If Pres.Tags.Item("TPVersion") = "" OrElse Val(Pres.Tags.Item("TPVersion")) < 2008 Then

            ' An empty tag or a value below 2008 gets the full update. Saved is set to false so
            ' PowerPoint prompts to save the change. For example, "2007" gives Val 2007 < 2008 and
            ' is converted, while "2008M" gives Val 2008 and falls through to the Mac branch.
            Utilities.UpdatePresentation(Pres)
            Pres.Saved = Office.MsoTriState.msoFalse
            Pres.Tags.Add("TPVersion", "2008")

        ElseIf Pres.Tags.Item("TPVersion").Substring(Pres.Tags.Item("TPVersion").Length - 1, 1) = "M" Then 'make sure presentation version is not Mac
            ' A value ending in "M", such as "2008M", is converted and restamped as plain "2008",
            ' so this branch runs only once per file.
            Utilities.ConvertMacPresentation(Pres)
            Pres.Saved = Office.MsoTriState.msoFalse
            Pres.Tags.Add("TPVersion", "2008")
        End If


        'make sure presentation is the same version of PowerPoint
        If Pres.Tags.Item("PowerPointVersion") = "" OrElse Val(Pres.Tags.Item("PowerPointVersion")) <> Val(PPApp.Version) Then
            ' Tags are compared with Val, so "14.0" equals "14". If the version is missing or
            ' different, the shape tags are rewritten and the running version is stored. Saved is
            ' not reset here.
            Utilities.UpdateShapeTags2008(Pres)
            Pres.Tags.Add("PowerPointVersion", PPApp.Version)
        End If

        ' A non-empty ShowbarVisible tag shows settings were stored before, so they are loaded.
        ' Otherwise the current settings are written as tags so the next open loads them.
        If Pres.Tags("ShowbarVisible").ToString <> "" Then
            m_oSettings.PresentationSettings.LoadFromPresentationTags(Pres)
        Else
            m_oSettings.PresentationSettings.WritePresentationTags(Pres)
        End If

        'make sure presentation Delimiter version is up-to-date
        If Pres.Tags.Item("Delimiters") <> "3.1" Then
            ' Presentation-level delimiters are converted unless already at "3.1". Slides are
            ' checked one by one in the loops below.
            Utilities.ConvertPresDelimiters(Pres)
        End If
        Dim msgReturn As DialogResult

        'make sure Presentation full version is up-to-date
        If Not Pres.Tags.Item("TPFullVersion") = "" Then
            Dim ver As String() = Split(Pres.Tags.Item("TPFullVersion"), ".")
            If ver.Length = 4 Then
                If Val(ver(0)) > 4 OrElse (Val(ver(0)) = 4 AndAlso (Val(ver(1)) > 2 OrElse (Val(ver(1)) = 2 AndAlso Val(ver(2)) >= 3))) Then
                    bConvert = False
                End If
            End If
        Else
            bConvert = True
        End If


        If bConvert Then

            ' The bar's maximum is the slide count and it advances once per slide. DoEvents lets
            ' the form paint before the long loop blocks the UI thread.
            Dim frmProg As New frmProgress
            frmProg.lblCaption.Text = DISPLAYTEXT.Item("Utils-ProgessUpdate")
            frmProg.PBar.Value = 0
            frmProg.PBar.Maximum = Pres.Slides.Count
            frmProg.Show()
            System.Windows.Forms.Application.DoEvents()
            For Each curSlide As PowerPoint.Slide In Pres.Slides
                frmProg.PBar.Value = frmProg.PBar.Value + 1

                ' Only slides carrying a SlideGUID tag are converted. Other slides only advance
                ' the progress bar.
                If Not curSlide.Tags.Item("SlideGUID") = "" Then
                    'remove countdown from the presentation
                    Dim iTotalCount As Integer = 0
                    Dim iTotalDel As Integer = 0
                    ' Shapes are 1-based and Shapes.Count is re-read on every pass. After a
                    ' deletion iTotalCount steps back so the same index is checked again.
                    ' Subtracting iTotalDel keeps shapes appended by the replacement calls out of
                    ' range. Example: 3 shapes, a countdown at 2, replaced by one appended shape.
                    ' The count returns to 3, the bound becomes 2, index 2 (formerly shape 3) is
                    ' checked next, and the new shape at 3 is not.
                    Do While iTotalCount < curSlide.Shapes.Count - iTotalDel
                        iTotalCount = iTotalCount + 1

                        If curSlide.Shapes.Item(iTotalCount).Name = "Countdown" Then
                            ' The first matching shape triggers the one and only prompt, with No
                            ' as the default button. The answer in bShowMsg then applies to every
                            ' later countdown and table on all slides. Yes stamps TPFullVersion
                            ' with the running assembly version.
                            If bShowConvertMsg = True Then
                                bShowConvertMsg = False
                                msgReturn = TPMessageBox(DISPLAYTEXT.Item("ConvertShapes1") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("ConvertShapes2") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("ConvertShapes3"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                                If msgReturn = DialogResult.Yes Then
                                    Pres.Tags.Add("TPFullVersion", Assembly.GetExecutingAssembly.GetName.Version.ToString())
                                    bShowMsg = True
                                Else
                                    bShowMsg = False
                                End If
                            End If
                            If bShowMsg = True Then
                                Try
                                    ' The effect index is looked up by the "Countdown" name before
                                    ' the shape is deleted, then passed to the replacement. Any
                                    ' failure is swallowed and the loop moves on.
                                    Dim iEffectIndex As Integer = m_oResponseReminders.GetEffectIndex(curSlide.TimeLine, "Countdown")
                                    curSlide.Shapes.Item("Countdown").Delete()
                                    iTotalDel = iTotalDel + 1
                                    iTotalCount = iTotalCount - 1
                                    m_oResponseReminders.AddTranslatedCountdown(curSlide, iEffectIndex)
                                Catch ex As Exception
                                End Try
                            End If
                        ElseIf Not curSlide.Shapes.Item(iTotalCount).Tags("IsRespTable") = "" Then
                            ' Only shapes tagged IsRespTable = "True" are replaced. Other
                            ' non-empty values are left alone.
                            If curSlide.Shapes.Item(iTotalCount).Tags.Item("IsRespTable") = "True" Then

                                If bShowConvertMsg = True Then
                                    bShowConvertMsg = False
                                    msgReturn = TPMessageBox(DISPLAYTEXT.Item("ConvertShapes1") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("ConvertShapes2") & vbCrLf & vbCrLf & DISPLAYTEXT.Item("ConvertShapes3"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                                    If msgReturn = DialogResult.Yes Then
                                        Pres.Tags.Add("TPFullVersion", Assembly.GetExecutingAssembly.GetName.Version.ToString())
                                        bShowMsg = True
                                    Else
                                        bShowMsg = False
                                    End If
                                End If
                                If bShowMsg = True Then

                                    Try
                                        curSlide.Shapes.Item(iTotalCount).Delete()
                                        iTotalDel = iTotalDel + 1
                                        iTotalCount = iTotalCount - 1
                                        ' The same delete, step-back and count bookkeeping as for
                                        ' countdowns keeps the index walk in line with the
                                        ' shrinking collection.
                                        m_oResponseTable.AddTransRespGrid(curSlide)
                                    Catch ex As Exception

                                    End Try
                                End If

                            End If

                        End If

                    Loop

                    ' On question slides the answer count is saved as oldNumAnswers.
                    ' Paragraphs(-1, -1) uses the defaults that span all paragraphs, so three
                    ' answer lines store 3. A missing TPAnswers shape throws, and the error is
                    ' swallowed.
                    If curSlide.Tags.Item("SlideType") = "Q" Then
                        'remove chart name and add old shape name

                        Dim iAnsCount As Integer
                        Try
                            iAnsCount = curSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                            curSlide.Shapes("TPAnswers").Tags.Add("oldNumAnswers", iAnsCount)
                        Catch ex As Exception

                        End Try
                        Try
                            Try
                                If Val(PPApp.Version) > 11 Then
                                    ' A native chart, or an OLE chart with ProgID Excel.Chart.8,
                                    ' is renamed "ConvertedChart". Slides without a TPChart shape
                                    ' throw, and the error is ignored.
                                    If curSlide.Shapes("TPChart").Type = Office.MsoShapeType.msoChart OrElse _
                                    curSlide.Shapes("TPChart").OLEFormat.ProgID = "Excel.Chart.8" Then

                                        curSlide.Shapes("TPChart").Name = "ConvertedChart"
                                    End If
                                Else
                                    If curSlide.Shapes("TPChart").Type = Office.MsoShapeType.msoChart OrElse _
                                    curSlide.Shapes("TPChart").OLEFormat.ProgID = "Excel.Chart.8" Then

                                        curSlide.Shapes("TPChart").Name = "ConvertedChart"
                                    End If
                                End If
                            Catch ex As Exception
                            End Try

                        Catch ex As Exception

                        End Try
                    End If
                    ' Per-slide delimiter conversion runs for every tagged slide, whatever the
                    ' user answered.
                    If Not curSlide.Tags.Item("Delimiters") = "3.1" Then
                        Utilities.ConvertDelimiters(curSlide)
                    End If
                End If
            Next
            ' If no countdown or table was found, the prompt never appeared and the version is
            ' stamped automatically. If the user answered No, nothing is stamped, so the prompt
            ' returns on the next open.
            If bShowConvertMsg = True Then
                Pres.Tags.Add("TPFullVersion", Assembly.GetExecutingAssembly.GetName.Version.ToString())
            End If

            ' The bar is set to full before closing in case the loop's count fell short.
            frmProg.PBar.Value = frmProg.PBar.Maximum
            frmProg.Close()
            frmProg = Nothing
        Else

            ' Presentations already at 4.2.3 or later skip shape conversion. They still get the
            ' answer-count tag and the chart rename on question slides.
            For Each curSlide As PowerPoint.Slide In Pres.Slides
                If curSlide.Tags.Item("SlideType") = "Q" Then
                    'remove chart name and add old shape name

                    Dim iAnsCount As Integer
                    Try
                        iAnsCount = curSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                        curSlide.Shapes("TPAnswers").Tags.Add("oldNumAnswers", iAnsCount)
                    Catch ex As Exception

                    End Try

                    Try
                        Try
                            If Val(PPApp.Version) > 11 Then
                                If curSlide.Shapes("TPChart").Type = Office.MsoShapeType.msoChart OrElse _
                                curSlide.Shapes("TPChart").OLEFormat.ProgID = "Excel.Chart.8" Then

                                    curSlide.Shapes("TPChart").Name = "ConvertedChart"
                                End If
                            Else
                                If curSlide.Shapes("TPChart").Type = Office.MsoShapeType.msoChart OrElse _
                                curSlide.Shapes("TPChart").OLEFormat.ProgID = "Excel.Chart.8" Then

                                    curSlide.Shapes("TPChart").Name = "ConvertedChart"
                                End If
                            End If
                        Catch ex As Exception
                        End Try


                    Catch ex As Exception

                    End Try
                End If
            Next
        End If
        ' The task pane refresh runs last so it reflects the tags written above.
        TaskPaneMethods.UpdateTaskPane()
    End Sub

    ''' <summary>
    ''' The saved state is read first because the tag writes below would otherwise leave the
    ''' presentation flagged as modified. It is put back only when it was saved to begin with.
    ''' </summary>
    Private Sub PPApp_PresentationNewSlide(ByVal Sld As PowerPoint.Slide) Handles PPApp.PresentationNewSlide

        Dim bSaved As Boolean = CBool(PPApp.ActivePresentation.Saved)

        ' Adding a slide through the add-in while polling is open ends polling first.
        If (m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen) And m_oSlides.AddingSlide Then
            EndPolling(False)
        End If

        ' A slide that arrives with a SlideGUID but not through the add-in's own add path gets a
        ' new identity. Its order goes up by one and it gets a new GUID of 32 upper-case hex
        ' digits with no dashes. For example, SlideOrder "4" becomes "5", and a missing tag gives
        ' Val("") = 0, which becomes 1.
        If Not Sld.Tags.Item("SlideGUID") = "" And Not m_oSlides.AddingSlide Then
            If Sld.Tags.Item("SlideGUID").IndexOf(m_oSettings.DEL1) = -1 Then
                Dim SlideOrder As Integer = CInt(Val(Sld.Tags.Item("SlideOrder")))
                SlideOrder += 1
                Sld.Tags.Add("SlideOrder", SlideOrder.ToString())
                Sld.Tags.Add("SlideGUID", System.Guid.NewGuid().ToString().ToUpper.Replace("-", ""))
            Else
                ' A GUID that contains DEL1 triggers an update of the whole active presentation
                ' instead of a new identity.
                Utilities.UpdatePresentation(PPApp.ActivePresentation)
            End If
        End If

        If Not Sld.Tags.Item("Delimiters") = "3.1" Then
            Utilities.ConvertDelimiters(Sld)
        End If

        If bSaved Then
            PPApp.ActivePresentation.Saved = True
        End If
    End Sub

    ''' <summary>
    ''' On PowerPoint 12 or later, with CTP and the answer pane both present, the slide-option
    ''' controls are disabled and hidden. If that throws, the same steps are tried once more and a
    ''' second failure is ignored.
    ''' </summary>
    Private Sub PPApp_PresentationCloseFinal(ByVal Pres As PowerPoint.Presentation) Handles PPApp.PresentationCloseFinal
        If Val(PPApp.Version) >= 12 Then
            If Not CTP Is Nothing Then
                If Not m_oAnsTaskPane Is Nothing Then
                    Try
                        Dim gbSlideOpts As Control = m_oAnsTaskPane.Controls.Item("gbSlideOpts")
                        Dim tsSlideOpts As ToolStrip = gbSlideOpts.Controls.Item("tsSlideOpts")
                        m_oAnsTaskPane.setDemographic(False)
                        tsSlideOpts.Items.Item("btnDemographic").Enabled = False
                        m_oAnsTaskPane.Controls.Item("gbDefaultVals").Visible = False
                        m_oAnsTaskPane.Controls.Item("gbClearAnswers").Visible = False
                        m_oAnsTaskPane.Controls.Item("gbAnsVals").Visible = False
                        m_oAnsTaskPane.Controls.Item("gbFIBSlide").Visible = False
                        m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Visible = False
                        m_oAnsTaskPane.setPriorityRanking(False, 0)
                        tsSlideOpts.Items.Item("btnPriorityRanking").Enabled = False
                    Catch ex As Exception
                        Try
                            Dim gbSlideOpts As Control = m_oAnsTaskPane.Controls.Item("gbSlideOpts")
                            Dim tsSlideOpts As ToolStrip = gbSlideOpts.Controls.Item("tsSlideOpts")
                            m_oAnsTaskPane.setDemographic(False)
                            tsSlideOpts.Items.Item("btnDemographic").Enabled = False
                            m_oAnsTaskPane.Controls.Item("gbDefaultVals").Visible = False
                            m_oAnsTaskPane.Controls.Item("gbClearAnswers").Visible = False
                            m_oAnsTaskPane.Controls.Item("gbAnsVals").Visible = False
                            m_oAnsTaskPane.Controls.Item("gbFIBSlide").Visible = False
                            m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Visible = False
                            m_oAnsTaskPane.setPriorityRanking(False, 0)
                            tsSlideOpts.Items.Item("btnPriorityRanking").Enabled = False
                        Catch ex1 As Exception

                        End Try
                    End Try

                End If

            End If
        End If
        ' The pane is removed by the key tag stored at open, even when the reset above was
        ' skipped.
        RemoveTaskPane(Pres.Tags.Item("taskpanekey"))
    End Sub

    ''' <summary>
    ''' The current slide is checked and released before any copy is saved. Then, if IncludeSession
    ''' is "True", a copy goes to the current-session folder under a name not yet used.
    ''' </summary>
    Private Sub PPApp_PresentationClose(ByVal Pres As PowerPoint.Presentation) Handles PPApp.PresentationClose

        If Not m_oCurrentSlide Is Nothing Then
            CheckSlide(m_oCurrentSlide, True)
            m_oCurrentSlide = Nothing
        End If
        'save copy of pres if include session = true

        If Pres.Tags("IncludeSession") = "True" Then

            'save to current session
            If Val(PPApp.Version) > 11 Then
                Dim index As Integer = 1
                Dim sFolder As String = ""
                ' The Length guard keeps Substring(Length - 5) in range. The double negative means
                ' the name ends in ".pptx", which is then stripped: "Lecture.pptx" becomes
                ' "Lecture". "Lecture.ppt" is kept whole and saved as "Lecture.ppt.pptx".
                If Pres.Name.Length > 4 Then
                    If Not Pres.Name.Substring(Pres.Name.Length - 5).ToLower <> ".pptx" Then

                        sFolder = Pres.Name.Substring(0, Pres.Name.Length - 5)
                    Else
                        sFolder = Pres.Name
                    End If
                Else
                    sFolder = Pres.Name
                End If


                Dim sPath As String = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\" & sFolder & ".pptx"

                ' An existing file moves to the next free numbered name. For example,
                ' "Lecture.pptx" becomes "Lecture (1).pptx", then "Lecture (2).pptx", with the
                ' index rising until a name is free.
                Do While System.IO.File.Exists(sPath)
                    Dim sNewFolder As String = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\" & sFolder & " (" & index.ToString & ").pptx"

                    sPath = sNewFolder
                    index = index + 1

                Loop
                ' SaveCopyAs writes the copy while the open presentation keeps its own path. The
                ' tag is deleted only after the copy is saved, so the copy still carries
                ' IncludeSession.
                Pres.SaveCopyAs(sPath, PowerPoint.PpSaveAsFileType.ppSaveAsDefault, Office.MsoTriState.msoTriStateMixed)
                Pres.Tags.Delete("IncludeSession")


            Else
                Dim index As Integer = 1
                Dim sFolder As String = ""
                ' Before version 12 the same naming runs with ".ppt". The guard of more than 3
                ' characters keeps Substring(Length - 4) in range.
                If Pres.Name.Length > 3 Then
                    If Not Pres.Name.Substring(Pres.Name.Length - 4).ToLower <> ".ppt" Then

                        sFolder = Pres.Name.Substring(0, Pres.Name.Length - 4)
                    Else
                        sFolder = Pres.Name
                    End If
                Else
                    sFolder = Pres.Name
                End If


                Dim sPath As String = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\" & sFolder & ".ppt"

                ' The numbering matches the ".pptx" branch: "Talk.ppt", then "Talk (1).ppt", and
                ' so on.
                Do While System.IO.File.Exists(sPath)
                    Dim sNewFolder As String = m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\" & sFolder & " (" & index.ToString & ").ppt"

                    sPath = sNewFolder
                    index = index + 1

                Loop
                Pres.SaveCopyAs(sPath, PowerPoint.PpSaveAsFileType.ppSaveAsDefault, Office.MsoTriState.msoTriStateMixed)
                Pres.Tags.Delete("IncludeSession")
            End If
        End If
    End Sub

End Module
End Namespace
