' Responds to each slide-show build step by reading the build entry for the current build counter
' and splitting it on "+" into names, then handling each name in order. On PowerPoint versions
' above 11, it first saves a named shape's first main-sequence animation into m_oEffects and
' m_oAnimationProperties and then deletes that animation. Each name then chooses an action:
' advance the show, restart the countdown, end polling, branch to another slide, rotate a response
' table, send a text message, or do nothing. m_iBuildCount rises once per handled event, which
' keeps the build list in step with the show. GetRange sizes the participant answer grid from the
' participant list or the device settings, and never returns zero.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Xml.Serialization

Namespace TurningPoint
Partial Module ControlModule

    ''Slides and their associated data structures

    Private Sub PPApp_SlideShowNextBuild(ByVal Wn As PowerPoint.SlideShowWindow) Handles PPApp.SlideShowNextBuild
        Dim lNumSabout As Short
        Dim aBuilds() As String
        Dim oEffect As PowerPoint.Effect
        Dim oAnimProps As AnimationProperties

        Try
            ' An entry such as "CountdownNew+TPChart" gives two names, and both are handled in
            ' this one event.
            aBuilds = Split(m_aBuilds.Item(m_iBuildCount), "+")
        Catch ex As Exception
            'The following line appear to fix TP crashing during scoring every so often
            If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then
                EndPolling(False)
            End If
            ' Leaving here skips the increment at the end, so m_iBuildCount stays the same when
            ' the entry could not be read.
            Exit Sub
        End Try

        For lNumSAbout = 0 To aBuilds.Length - 1
            ' Val reads only the leading number of the version string, so "12.0" gives 12 and
            ' passes the check.
            If Val(PPApp.Version) > 11 AndAlso m_aBuilds.Count >= m_iBuildCount + 1 Then
                Try
                    'keep the animation settings of the build's shape, then remove the animation
                    oEffect = Wn.View.Slide.TimeLine.MainSequence.FindFirstAnimationFor(Wn.View.Slide.Shapes.Item(aBuilds(lNumSAbout)))
                    If oEffect IsNot Nothing Then
                        ' The saved name, type, build level, trigger type and index record where
                        ' the effect sat before the deletion below.
                        m_oEffects.Add(New EffectItem(oEffect.Shape.Name, oEffect.EffectType, oEffect.EffectInformation.BuildByLevelEffect, oEffect.Timing.TriggerType, oEffect.Index))

                        ' Timing, sound, direction and colour are copied here because they are
                        ' lost once the effect is deleted.
                        oAnimProps = New AnimationProperties
                        oAnimProps.bExit = oEffect.Exit
                        oAnimProps.iEffectsShapeID = oEffect.Shape.Id
                        oAnimProps.oTiming.Accelerate = oEffect.Timing.Accelerate
                        oAnimProps.oTiming.AutoReverse = oEffect.Timing.AutoReverse
                        oAnimProps.oTiming.Decelerate = oEffect.Timing.Decelerate
                        oAnimProps.oTiming.Duration = oEffect.Timing.Duration
                        oAnimProps.oTiming.RepeatCount = oEffect.Timing.RepeatCount
                        oAnimProps.oTiming.RepeatDuration = oEffect.Timing.RepeatDuration
                        oAnimProps.oTiming.Restart = oEffect.Timing.Restart
                        oAnimProps.oTiming.RewindAtEnd = oEffect.Timing.RewindAtEnd
                        oAnimProps.oTiming.SmoothEnd = oEffect.Timing.SmoothEnd
                        oAnimProps.oTiming.SmoothStart = oEffect.Timing.SmoothStart
                        oAnimProps.oTiming.Speed = oEffect.Timing.Speed
                        oAnimProps.oTiming.TriggerDelayTime = oEffect.Timing.TriggerDelayTime
                        oAnimProps.oTiming.TriggerType = oEffect.Timing.TriggerType
                        oAnimProps.oSoundEffect.Type = oEffect.EffectInformation.SoundEffect.Type
                        ' The sound name is read only when a sound is set.
                        If oEffect.EffectInformation.SoundEffect.Type <> PowerPoint.PpSoundEffectType.ppSoundNone Then
                            oAnimProps.oSoundEffect.Name = oEffect.EffectInformation.SoundEffect.Name
                        End If
                        Try
                            oAnimProps.oEffectParam.Direction = oEffect.EffectParameters.Direction
                        Catch ex As Exception
                            'not every effect has a direction
                        End Try
                        Try
                            If oEffect.EffectType = PowerPoint.MsoAnimEffect.msoAnimEffectChangeFontColor Then
                                ' Only the first behavior's target colour is saved, either as an
                                ' RGB value or as a scheme colour.
                                If oEffect.Behaviors.Item(1).ColorEffect.To.Type = MsoColorType.msoColorTypeRGB Then
                                    oAnimProps.oBehavior.ToColorRGB = oEffect.Behaviors.Item(1).ColorEffect.To.RGB
                                ElseIf oEffect.Behaviors.Item(1).ColorEffect.To.Type = MsoColorType.msoColorTypeScheme Then
                                    oAnimProps.oBehavior.ToColorScheme = oEffect.Behaviors.Item(1).ColorEffect.To.SchemeColor
                                End If
                            End If
                        Catch ex As Exception
                            'just skip the color
                        End Try
                        m_oAnimationProperties.Add(oAnimProps)
                        oAnimProps = Nothing
                        ' This runs only after every property has been read, because reading the
                        ' effect after Delete would fail.
                        oEffect.Delete()
                    End If
                Catch ex As Exception
                    'the build has no animated shape
                End Try
            End If

            ' The fixed names are tested before the table name, so a table shape named like one of
            ' them takes that earlier branch.
            Select Case aBuilds(lNumSAbout)
                Case "CountdownNew"
                    ' When neither the response devices nor the key simulator is polling, the
                    ' countdown build just moves the show on.
                    If (Not m_oResponseDevices.PollingOpen And Not m_oKeySim.PollingOpen) Then
                        Wn.View.Next()
                    Else
                        If (m_oCurShowSlideInfo.SpeedScoring = True) Then
                            'Reset the timer on the Qs & As, otherwise responses during speed scoring won't be accepted.
                            m_oResponseDevices.ResetPollingTime()
                            m_oKeySim.ResetPollingTime()
                        End If

                        If m_ofrmCountdown Is Nothing = False Then
                            ' An empty tag restarts with 0, and so does a tag that Val cannot read
                            ' as a number.
                            If m_oCurrentShowSlide.Tags.Item("CountdownSeconds") <> "" Then
                                m_ofrmCountdown.RestartTimer(Val(m_oCurrentShowSlide.Tags.Item("CountdownSeconds")))
                            Else
                                m_ofrmCountdown.RestartTimer(0)
                            End If
                        Else
                            'The countdown was manually closed, so the slide tag must now be invalid.
                            Call ToggleCountdown(m_oCurrentShowSlide, False)
                        End If

                        ' Activate gives focus back to the slide-show window.
                        Wn.Activate()
                    End If
                Case "ResponseCounter"
                    If (Not m_oResponseDevices.PollingOpen And Not m_oKeySim.PollingOpen) Then
                        Wn.View.Next()
                    End If
                Case "TPChart"
                    ' A chart build always closes open polling, but the show moves on by itself
                    ' only in a review-only session.
                    If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then EndPolling(False)
                    If (m_oCurShowSlideInfo.ReviewOnly = True) Then
                        'if a review only session then continue
                        Wn.View.Next()
                    End If
                Case "TPLastEvent"
                    If (m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen) Then
                        'this is the end of the polling
                        EndPolling(False)
                    Else
                        Wn.View.Next()
                    End If
                Case "TPBranchShape"
                    If m_iBranchSlide > 0 Then
                        Dim iBranch As Integer
                        ' The branch target is cleared before the jump, so a later branch build on
                        ' another slide advances normally unless a new target is set.
                        iBranch = m_iBranchSlide
                        m_iBranchSlide = 0
                        ' True for the second argument restarts the target slide's animations from
                        ' the beginning.
                        Wn.View.GotoSlide(iBranch, True)
                    Else
                        Wn.View.Next()
                    End If
                    ' The branch shape is deleted on both paths.
                    DeleteBranchShape()
                Case m_oCurShowSlideInfo.TableName 'at the end of the saved timer 
                    'If the slide is a Repsonse Table, and this build is tagged
                    'as the table shape, it is time either to go to the next slide,
                    'or to start the rotating of the standings on a preliminary table.
                    If (Not m_oResponseDevices.PollingOpen And Not m_oKeySim.PollingOpen) Then
                        Wn.View.Next()
                    Else
                        ' While polling is open, a fixed table stays still and any other table
                        ' starts rotating its standings.
                        If (Not m_oResponseTable.IsFixed) Then m_oResponseTable.StartRotating()
                    End If
                Case Else
                    ' IndexOf is a case-sensitive substring test, so "Message2" matches as well as
                    ' "Message".
                    If aBuilds(lNumSAbout).IndexOf("Message") > -1 Then
                        Try
                            'if there is a message on the slide show it
                            m_oResponseDevices.SendTextMessage(m_oCurrentShowSlide.Shapes.Item(aBuilds(lNumSAbout)).Tags.Item("TextMessage"), "")
                        Catch ex As Exception
                            'just skip the message
                        End Try
                    ElseIf aBuilds(lNumSAbout).IndexOf("CorShape") > -1 Then
                        ' A correct-answer shape build closes any open polling, which reveals the
                        ' answer after voting.
                        If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then
                            EndPolling(False)
                        End If
                    End If
            End Select
        Next
        ' The counter rises by one per event however many names the entry held.
        m_iBuildCount = m_iBuildCount + 1
    End Sub

    'Determine how many boxes we need in the participant answer grid
    Function GetRange(Optional ByVal bSimulated As Boolean = False) As Integer
        Dim iRange As Integer
        ' The participant list sets the size only when ParticipantsIndex is above 2 and the list
        ' has participants, and otherwise the expected device count is used.
        If m_oToolBarMenus.ParticipantsIndex > 2 AndAlso m_oData.m_oCurrentParticipantList.HasParticipants Then
            iRange = m_oData.m_oCurrentParticipantList.ParticipantCount
        Else
            iRange = m_oResponseDevices.m_oRDSettings.ExpectedDevices
        End If
        ' A live session raises the size to the number of known device IDs, so 20 expected with 25
        ' IDs gives 25, while a simulated one keeps the smaller figure.
        If Not bSimulated AndAlso iRange < m_oResponseDevices.DeviceData.DeviceIDs.Count Then
            iRange = m_oResponseDevices.DeviceData.DeviceIDs.Count
        End If
        ' A size of zero becomes 1, so the grid always has at least one box.
        If iRange = 0 Then
            Return 1
        Else
            Return iRange
        End If
    End Function

    'floaty window

End Module
End Namespace
