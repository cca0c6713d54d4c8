Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports QPData

Imports ContextTaskPane
Imports ContextWebService
Imports ContextTaskPane.NavigationProperties

Imports TPApplication.TPExtensions.String
Imports System.IO

Imports System.Reflection


Namespace TurningPoint
Partial Module ControlModule

    'The ResponseReminderClass


    ' The object for holding slide info.

    ' Added to support new dialog change capabilities.

    ' If there is a branch slide associated with an
    ' event, this is where we temporarily store the event 
    ' type along with slide identifier I.e. the shape tag.

    'used for lidsville


    ' When a new presentation shows.
    Private Sub PPApp_NewPresentation(ByVal Pres As PowerPoint.Presentation) Handles PPApp.NewPresentation

        '//-- Add various settings to the PPT file and save them.
        Pres.Tags.Add("TPVersion", "2008")
        Pres.Tags.Add("TPFullVersion", Assembly.GetExecutingAssembly.GetName.Version.ToString)
        Pres.Tags.Add("PPVersion", PPApp.Version.ToString)
        Pres.Tags.Add("PowerPointVersion", PPApp.Version)

        ' Convert delimiters to use the new style
        If Pres.Tags("Delimiters") <> "3.1" Then
            ' The extra parentheses pass Pres by value, so the call cannot replace this variable
            ' even if it takes its argument ByRef.
            Utilities.ConvertPresDelimiters((Pres))
        End If

        ' For version 14 we need to add a task pane key to the Presentation tags so
        ' that we can find the correct ContextTaskPane at startup.
        If Val(PPApp.Version) = 14 Then
            Pres.Tags.Add("taskpanekey", Guid.NewGuid.ToString)
        End If

        ' add default presentation settings to the presentation and copy over any settings from the TPConfig file
        m_oSettings.PresentationSettings.WritePresentationTags(Pres)

        ' Marks the tags just written as saved, so a new presentation the user has not touched is
        ' not reported as changed.
        Pres.Saved = True
        ' On version 14 this is the GUID added above.
        CreateTaskPane(Pres.Tags("taskpanekey"))

        If Val(PPApp.Version) = 14 Then
            If Not m_oAnsTaskPane Is Nothing Then
                If Not (m_oToolBarMenus Is Nothing) Then
                    m_oAnsTaskPane.UpdatePartListCombo(m_oToolBarMenus.ParticipantList)
                End If
            End If
        End If

    End Sub

    Private Sub PPApp_SlideShowBegin(ByVal Wn As PowerPoint.SlideShowWindow) Handles PPApp.SlideShowBegin

        ' Track this variable so we know if the chart was initiated
        ' by double click on an existing object or when the actual event
        ' was initiated by the chart insertion.
        m_bAlreadyHitChart = False

        ' Used to warn the user that polling in browser mode can not be closed from the 
        ' presentation.
        m_bDontClosePolling = False

        ' This little piece of code forces a slide change event when 
        ' the first slide is shown in a single file presentation. It's like the reverse of a
        ' hot fix, throw a stone and run.
        If Not m_oCurrentSlide Is Nothing Then
            CheckSlide(m_oCurrentSlide, True)
            m_oCurrentSlide = Nothing
        End If

        ' A single window means this is the only show running, so shared state is reset only then.
        If PPApp.SlideShowWindows.Count = 1 Then

            '//-- Clear out the KeySimData between shows.  
            '//   This needs to be done before the chart event can happen.
            m_oKeySim.Clear()

            '//-- Need to grab the TP shape count here so that we can set the RespMax value.
            m_oResponseReminders.ResponseCounterMax = GetRange(False)

        End If

        '-- Whenever a new presentation begins, we clear out "Response Devices" that are OPEN.  
        '   CLose them here to maintain state, otherwise when we flip to next slide (charting slide)
        '   then we'll receive error messages.
        If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then
            EndPolling(False)
        End If

        m_bDialogUp = False

        m_oData.WriteFeedback("", Now.ToLongTimeString, DISPLAYTEXT("CtlMod-ShowStarted"))

        ' Re-enabled in SlideShowEnd.
        If Val(PPApp.Version) > 11 Then m_oAnsTaskPane.Enabled = False

        ' -- TP Chart Move.   Hide Control Sidebar when slide show begins.
        If Val(PPApp.Version) > 11 Then
            ' Reading ActivePresentation can throw when no presentation is active; the pane is
            ' then left as it is.
            Try
                ' The side pane is hidden only for the windowed show type and shown again for the
                ' same type in SlideShowEnd.
                If PPApp.ActivePresentation.SlideShowSettings.ShowType = Microsoft.Office.Interop.PowerPoint.PpSlideShowType.ppShowTypeWindow Then
                    If Not CTP Is Nothing Then CTP.Visible = False
                End If
            Catch ex As Exception
            End Try
        End If

        m_oShowbar.ToolBar1.Buttons.Item(m_oShowbar.btnResponseWareWeb.Name).Pushed = False

        If m_oResponseDevices.m_oRDSettings.AlwaysShowLoginInfo = True Then
            m_oShowbar.ShowLoginInfo()
        End If

        m_oShowbar.MoveableShowBar(False)

        'SLIDE WATCHER DISABLED
        m_oFWatcher.EnableRaisingEvents = False

        ' Cleared so that SlideShowEnd restores animations only for a slide that became current
        ' during this show.
        m_oCurrentShowSlide = Nothing

    End Sub

    ''' <summary>
    ''' Saves every main-sequence effect of the current show slide, deletes them all, then adds them
    ''' back from the saved data. Does nothing on versions 11 and below.
    ''' </summary>
    Private Sub ReAnimateShapes()

        If Val(PPApp.Version) > 11 Then
            Dim blnAddEffect As Boolean = True
            Dim iCounter As Integer
            Dim iShapeIndex As Integer
            Dim j As Integer
            Dim i As Integer
            Dim lstItems As New List(Of Integer)
            ' Entries already in m_oEffects are the effects the builds removed during the show.
            Dim iBuildEffects As Integer = m_oEffects.Count
            Try
                ' The bound is read once, before any effect is deleted.
                For i = 1 To m_oCurrentShowSlide.TimeLine.MainSequence.Count
                    If Not m_oCurrentShowSlide.TimeLine.MainSequence.Item(i) Is Nothing Then
                        'getting the effects information before deleting them

                        Dim oTempEffect As Effect = m_oCurrentShowSlide.TimeLine.MainSequence.Item(i)

                        m_oEffects.Add(New EffectItem(oTempEffect.Shape.Name, oTempEffect.EffectType, _
                                                      oTempEffect.EffectInformation.BuildByLevelEffect, oTempEffect.Timing.TriggerType, oTempEffect.Index))

                        ' Captured in step with m_oEffects, so the same index in both lists
                        ' describes the same effect; the restore loop relies on this pairing.
                        Dim oAnimProp As New AnimationProperties
                        oAnimProp.bExit = oTempEffect.Exit
                        oAnimProp.iEffectsShapeID = oTempEffect.Shape.Id()

                        oAnimProp.oTiming.Accelerate = oTempEffect.Timing.Accelerate
                        oAnimProp.oTiming.AutoReverse = oTempEffect.Timing.AutoReverse
                        oAnimProp.oTiming.Decelerate = oTempEffect.Timing.Decelerate
                        oAnimProp.oTiming.Duration = oTempEffect.Timing.Duration
                        oAnimProp.oTiming.RepeatCount = oTempEffect.Timing.RepeatCount
                        oAnimProp.oTiming.RepeatDuration = oTempEffect.Timing.RepeatDuration
                        oAnimProp.oTiming.Restart = oTempEffect.Timing.Restart
                        oAnimProp.oTiming.RewindAtEnd = oTempEffect.Timing.RewindAtEnd
                        oAnimProp.oTiming.SmoothEnd = oTempEffect.Timing.SmoothEnd
                        oAnimProp.oTiming.SmoothStart = oTempEffect.Timing.SmoothStart
                        oAnimProp.oTiming.Speed = oTempEffect.Timing.Speed
                        oAnimProp.oTiming.TriggerDelayTime = oTempEffect.Timing.TriggerDelayTime
                        oAnimProp.oTiming.TriggerType = oTempEffect.Timing.TriggerType

                        oAnimProp.oSoundEffect.Type = oTempEffect.EffectInformation.SoundEffect.Type
                        If oTempEffect.EffectInformation.SoundEffect.Type <> PpSoundEffectType.ppSoundEffectNone Then
                            oAnimProp.oSoundEffect.Name = oTempEffect.EffectInformation.SoundEffect.Name
                        End If

                        Try
                            oAnimProp.oEffectParam.Direction = oTempEffect.EffectParameters.Direction
                        Catch ex As Exception
                        End Try

                        Try
                            ' Only the first behaviour of a font-colour effect is saved, either as
                            ' RGB or as a scheme colour, matching the restore below.
                            If oTempEffect.EffectType = MsoAnimEffect.msoAnimEffectChangeFontColor Then
                                If oTempEffect.Behaviors.Item(1).ColorEffect.To.Type = MsoColorType.msoColorTypeRGB Then
                                    oAnimProp.oBehavior.ToColorRGB = oTempEffect.Behaviors.Item(1).ColorEffect.To.RGB
                                ElseIf oTempEffect.Behaviors.Item(1).ColorEffect.To.Type = MsoColorType.msoColorTypeScheme Then
                                    oAnimProp.oBehavior.ToColorScheme = oTempEffect.Behaviors.Item(1).ColorEffect.To.SchemeColor
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        m_oAnimationProperties.Add(oAnimProp)
                        oAnimProp = Nothing

                    End If
                Next
                ' Always deletes item 1, because the remaining effects shift down after each
                ' delete. Exit Do stops the loop if a delete fails, so it cannot spin forever on
                ' an effect that will not go.
                Do While m_oCurrentShowSlide.TimeLine.MainSequence.Count > 0
                    Try
                        m_oCurrentShowSlide.TimeLine.MainSequence(1).Delete()
                    Catch ex As Exception
                        Exit Do
                    End Try
                Loop
                ' Effects that would not delete are the last ones captured. They are still in
                ' the sequence, so their entries are dropped rather than added a second time.
                m_oEffects.RemoveRange(m_oEffects.Count - m_oCurrentShowSlide.TimeLine.MainSequence.Count, m_oCurrentShowSlide.TimeLine.MainSequence.Count)

            Catch ex As Exception
                ' A capture failed before this pass deleted anything, so only the effects the
                ' builds removed are added back.
                m_oEffects.RemoveRange(iBuildEffects, m_oEffects.Count - iBuildEffects)
            End Try
            ' Effects left in the sequence count as already placed; the ones added back go in
            ' front of them, at their original positions.
            j = m_oCurrentShowSlide.TimeLine.MainSequence.Count

            For i = 0 To m_oEffects.Count - 1
                blnAddEffect = True
                Dim oEffect As EffectItem = m_oEffects.Item(i)

                'checks for the shape id not the shape index
                For iCounter = 1 To m_oCurrentShowSlide.Shapes.Count
                    If m_oAnimationProperties(i).iEffectsShapeID = m_oCurrentShowSlide.Shapes.Item(iCounter).Id Then
                        iShapeIndex = iCounter
                        Exit For
                    End If
                Next

                ' When one AddEffect call produced several effects for a shape, that shape's Id is
                ' listed once per extra effect. The matching later entries are skipped here, one
                ' occurrence being removed each time, so those effects are not added a second
                ' time.
                If lstItems.Count > 0 Then
                    'checks for the shape id not the shape index
                    'the shapes id stays the same even if the index changes
                    If lstItems.Contains(m_oCurrentShowSlide.Shapes.Item(iShapeIndex).Id) Then
                        blnAddEffect = False
                        lstItems.RemoveAt(lstItems.IndexOf(m_oCurrentShowSlide.Shapes.Item(iShapeIndex).Id))
                    End If
                End If

                Try
                    If blnAddEffect = True Then

                        ' Inserting at i + 1 puts each effect back at its original position in the
                        ' main sequence.
                        Dim oTempEffect As Effect = m_oCurrentShowSlide.TimeLine.MainSequence.AddEffect(m_oCurrentShowSlide.Shapes.Item(iShapeIndex), _
                                                                         oEffect.EffType, oEffect.EffBuildByLevel, oEffect.EffTriggerType, i + 1)
                        ' Exit is restored only for Fly effects.
                        If oTempEffect.EffectType = MsoAnimEffect.msoAnimEffectFly Then
                            oTempEffect.Exit = m_oAnimationProperties.Item(i).bExit
                        End If

                        'EffectParameters does not exist in 2007
                        Try
                            oTempEffect.EffectParameters.Direction = m_oAnimationProperties.Item(i).oEffectParam.Direction
                        Catch ex As Exception
                        End Try


                        Try
                            If oTempEffect.EffectType = MsoAnimEffect.msoAnimEffectChangeFontColor Then
                                If oTempEffect.Behaviors.Item(1).ColorEffect.To.Type = MsoColorType.msoColorTypeRGB Then
                                    oTempEffect.Behaviors.Item(1).ColorEffect.To.RGB = m_oAnimationProperties.Item(i).oBehavior.ToColorRGB
                                ElseIf oTempEffect.Behaviors.Item(1).ColorEffect.To.Type = MsoColorType.msoColorTypeScheme Then
                                    oTempEffect.Behaviors.Item(1).ColorEffect.To.SchemeColor = m_oAnimationProperties.Item(i).oBehavior.ToColorScheme
                                End If

                            End If
                        Catch ex As Exception
                        End Try

                        oTempEffect.Timing.Accelerate = m_oAnimationProperties.Item(i).oTiming.Accelerate
                        oTempEffect.Timing.AutoReverse = m_oAnimationProperties.Item(i).oTiming.AutoReverse
                        oTempEffect.Timing.Decelerate = m_oAnimationProperties.Item(i).oTiming.Decelerate
                        oTempEffect.Timing.Duration = m_oAnimationProperties.Item(i).oTiming.Duration
                        oTempEffect.Timing.RepeatCount = m_oAnimationProperties.Item(i).oTiming.RepeatCount
                        oTempEffect.Timing.RepeatDuration = m_oAnimationProperties.Item(i).oTiming.RepeatDuration
                        oTempEffect.Timing.Restart = m_oAnimationProperties.Item(i).oTiming.Restart
                        oTempEffect.Timing.RewindAtEnd = m_oAnimationProperties.Item(i).oTiming.RewindAtEnd
                        oTempEffect.Timing.SmoothEnd = m_oAnimationProperties.Item(i).oTiming.SmoothEnd
                        oTempEffect.Timing.SmoothStart = m_oAnimationProperties.Item(i).oTiming.SmoothStart
                        oTempEffect.Timing.Speed = m_oAnimationProperties.Item(i).oTiming.Speed
                        oTempEffect.Timing.TriggerDelayTime = m_oAnimationProperties.Item(i).oTiming.TriggerDelayTime
                        oTempEffect.Timing.TriggerType = m_oAnimationProperties.Item(i).oTiming.TriggerType

                        If m_oAnimationProperties.Item(i).oSoundEffect.Type <> PpSoundEffectType.ppSoundEffectNone Then
                            Try

                                ' The sound is re-imported only when a file of that name exists in
                                ' the application's Media folder; otherwise it is not restored.
                                If (m_oAnimationProperties.Item(i).oSoundEffect.Name <> "") AndAlso _
                                        (File.Exists(PPApp.Path + "\MEDIA\" + m_oAnimationProperties.Item(i).oSoundEffect.Name) = True) Then

                                    oTempEffect.EffectInformation.SoundEffect.ImportFromFile(PPApp.Path + "\Media\" + m_oAnimationProperties.Item(i).oSoundEffect.Name)

                                End If

                            Catch ex As Exception

                            End Try
                        End If

                        ' j counts the effects in the sequence that this loop has already
                        ' accounted for.
                        j += 1
                        oTempEffect = Nothing
                    End If
                Catch ex As Exception
                End Try

                ' More effects in the sequence than j means the last AddEffect expanded into
                ' several effects. Each extra effect takes its properties from the saved entry at
                ' the same position (sequence index minus one). Example: a three-part build saved
                ' as entries 0, 1 and 2 is added at position 1, giving count 3 and j 1. Positions
                ' 2 and 3 take entries 1 and 2, the shape Id is listed twice, j becomes 3, and
                ' entries 1 and 2 are then skipped.
                If m_oCurrentShowSlide.TimeLine.MainSequence.Count > j Then
                    For iCounter = j + 1 To m_oCurrentShowSlide.TimeLine.MainSequence.Count
                        If m_oCurrentShowSlide.TimeLine.MainSequence(iCounter).EffectType = MsoAnimEffect.msoAnimEffectFly Then
                            m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Exit = m_oAnimationProperties(iCounter - 1).bExit
                        End If

                        Try
                            m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).EffectParameters.Direction = m_oAnimationProperties(iCounter - 1).oEffectParam.Direction
                        Catch ex As Exception
                        End Try

                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.Accelerate = m_oAnimationProperties(iCounter - 1).oTiming.Accelerate
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.AutoReverse = m_oAnimationProperties(iCounter - 1).oTiming.AutoReverse
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.Decelerate = m_oAnimationProperties(iCounter - 1).oTiming.Decelerate
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.Duration = m_oAnimationProperties(iCounter - 1).oTiming.Duration
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.RepeatCount = m_oAnimationProperties(iCounter - 1).oTiming.RepeatCount
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.RepeatDuration = m_oAnimationProperties(iCounter - 1).oTiming.RepeatDuration
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.Restart = m_oAnimationProperties(iCounter - 1).oTiming.Restart
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.RewindAtEnd = m_oAnimationProperties(iCounter - 1).oTiming.RewindAtEnd
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.SmoothEnd = m_oAnimationProperties(iCounter - 1).oTiming.SmoothEnd
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.SmoothStart = m_oAnimationProperties(iCounter - 1).oTiming.SmoothStart
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.Speed = m_oAnimationProperties(iCounter - 1).oTiming.Speed
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.TriggerDelayTime = m_oAnimationProperties(iCounter - 1).oTiming.TriggerDelayTime
                        m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).Timing.TriggerType = m_oAnimationProperties(iCounter - 1).oTiming.TriggerType
                        If m_oAnimationProperties(iCounter - 1).oSoundEffect.Type <> PpSoundEffectType.ppSoundEffectNone Then
                            Try
                                If (m_oAnimationProperties(iCounter - 1).oSoundEffect.Name <> "") AndAlso _
                                    (File.Exists(PPApp.Path + "\MEDIA\" + m_oAnimationProperties(iCounter - 1).oSoundEffect.Name) = True) Then
                                    m_oCurrentShowSlide.TimeLine.MainSequence.Item(iCounter).EffectInformation.SoundEffect.ImportFromFile(PPApp.Path + "\Media\" + m_oAnimationProperties(iCounter - 1).oSoundEffect.Name)
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    Next

                    For iCounter = 1 To m_oCurrentShowSlide.TimeLine.MainSequence.Count - j
                        lstItems.Add(m_oCurrentShowSlide.Shapes.Item(iShapeIndex).Id)
                    Next
                    ' Moves j up to the current sequence count so the next added effect is
                    ' compared against the right total.
                    j = j + (m_oCurrentShowSlide.TimeLine.MainSequence.Count - j)
                End If
            Next
            ' Emptied so the next slide's capture does not mix with this one.
            m_oEffects.Clear()
            m_oAnimationProperties.Clear()
            lstItems = Nothing
        End If

    End Sub

    Private Sub PPApp_SlideShowEnd(ByVal Pres As PowerPoint.Presentation) Handles PPApp.SlideShowEnd
        SlideShowEnd()
    End Sub

    Private Sub SlideShowEnd()

        ' Reset on slide show end.
        m_iBranchSlide = 0
        ' Branch state is reset on every show end, whether or not a show slide is set.
        DeleteBranchShape()

        '-- TP Chart Move.   Show Control Sidebar when slide show ends.
        If Val(PPApp.Version) > 11 Then
            Try
                If PPApp.ActivePresentation.SlideShowSettings.ShowType = Microsoft.Office.Interop.PowerPoint.PpSlideShowType.ppShowTypeWindow Then If Not CTP Is Nothing Then CTP.Visible = True
            Catch ex As Exception

            End Try
        End If

        '//-- We may have ended the show without changing the 
        '//   slide with the presentation open so that the change has not been made.
        '//   If that's the case then move the animation from saved custom xml back to
        '//   the slide.
        If Not m_oCurrentShowSlide Is Nothing Then
            ' Must run before m_oCurrentShowSlide is cleared at the end of this method.
            ReAnimateShapes()


            'show the chart shape object when the slide show has ended if the display button is at live data or cumulative data
            If (m_oCurShowSlideInfo.HasChart = True) AndAlso (m_oCurShowSlideInfo.ReviewOnly = True) Then
                Try
                    'make the chart visible again
                    m_oCurrentShowSlide.Shapes.Item("TPChart").Visible = True
                Catch ex As Exception

                End Try
            End If
        End If

        ' delete the temp shape object for event slides
        Try
            ' Only on version 10, and only for slides tagged "F" or "E". Clearing the field
            ' afterwards stops a later end from deleting the shape again.
            If (Not m_oCurrentShowSlide Is Nothing) AndAlso _
                (m_oCurrentShowSlide.Tags("SlideType") = "F" Or _
                m_oCurrentShowSlide.Tags("SlideType") = "E") AndAlso _
                (Val(PPApp.Version) = 10 And Not m_oCurLastEvent Is Nothing) Then
                m_oCurLastEvent.Delete()
                m_oCurLastEvent = Nothing
            End If
        Catch ex As Exception
        End Try

        ' Polling left open by either source is closed at show end, as at show start.
        If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then
            EndPolling(False)
        End If

        If Not m_oCurrentShowSlide Is Nothing Then
            m_oCurrentShowSlide.Tags.Add("AnonymousTemp", "False")
        End If

        ' Web clients are told polling has closed only while connected.
        If Not m_oResponseDevices.m_oWebPadHost Is Nothing Then
            If m_oResponseDevices.m_oWebPadHost.IsConnected Then
                m_oResponseDevices.m_oWebPadHost.ShowPollingClosed()
            End If
        End If

        m_oShowbar.Visible = False
        If Not m_oShowbar.m_ofrmLoginInfo Is Nothing Then
            m_oShowbar.m_ofrmLoginInfo.Visible = False
            m_oShowbar.mnuShowLoginInfo.Text = DISPLAYTEXT("Showbar-ShowLoginInfo")
        End If

        m_oShowbar.btnMoveable.Pushed = False

        ' hide anonymous interest level form if visible
        If Not m_oShowbar.m_ofrmAnonymous Is Nothing Then
            m_oShowbar.m_ofrmAnonymous.Visible = False
            ' The reference is dropped, not only hidden.
            m_oShowbar.m_ofrmAnonymous = Nothing
        End If

        If Not (m_oDisplayBar Is Nothing) Then
            ' The slicing selection is reset only when the display bar was visible.
            If m_oDisplayBar.Visible = True Then
                'reset the data slicing object
                m_oDataSlicing.SelectedQuestion = -1
                m_oDataSlicing.SelectedAnswer = -1
                m_oDataSlicing.SelectedGroup = ""

                m_oDisplayBar.Visible = False
            End If
        End If

        ' Set back to False when the next show begins.
        m_bDialogUp = True

        m_oData.WriteFeedback("", Now.ToLongTimeString, DISPLAYTEXT("CtlMod-ShowEnded"))

        ' Matches the watcher being disabled in PPApp_SlideShowBegin.
        m_oFWatcher.EnableRaisingEvents = True

        m_oCurrentShowSlide = Nothing
        ' enable the task pane
        m_oAnsTaskPane.Enabled = True

    End Sub

End Module
End Namespace
