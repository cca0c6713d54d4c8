' Animates the on-slide countdown reminder once per timer tick, and plays sound files through
' DirectShow. Enumerations name the countdown, answer-now and response-counter styles, and the
' flag bits for the Win32 PlaySound call. On each tick the handler finds the grouped shape named
' "Countdown" on the current slide and reads its "CDType" tag. It then moves, resizes, rotates or
' fades the named group items by one step of the time limit, decrements the shared seconds counter
' and re-arms the timer. SoundProcess keeps one filter graph alive between StartSound and
' StopSound.
Option Compare Text
Option Explicit On

#Region "Imports"

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports System.Threading

Imports TurningPoint.ControlModule
Imports TurningPoint.SharedModule
Imports TurningPoint.ResourceStrings
Imports TurningPoint.AnimationModule
Imports TurningPoint.MessageModule
Imports TurningPoint.UserModule

#End Region

Namespace TurningPoint
Partial Public Class ResponseReminders
    ''' <summary>
    ''' Member names match the strings the tick handler compares against the "CDType" tag;
    ''' Style_None (-1) sits below the 0-based values of the real styles.
    ''' </summary>
    Public Enum CountdownStyle
        Style_None = -1
        Style_BallDrop = 0
        Style_Letter = 1
        Style_Clock = 2
        Style_Timer = 3
        Style_Hourglass = 4
        Style_Candle = 5
        Style_Sunset = 6
        Style_NoVote = 7
        Style_TurningPoint = 8
        Style_SecondHand = 9
        Style_Gemstone = 10
    End Enum
    Public Enum AnswerNowStyle
        Style_None = -1
        Style_Bevel = 0
        Style_Marquis = 1
        Style_LeftExplosion = 2
        Style_RightExplosion = 3
        Style_Scroll = 4
        Style_Bolt = 5
        Style_Prompt = 6
        Style_Moon = 7
        Style_Sun = 8
        Style_Banner = 9
        Style_Smiley = 10
        Style_Twilight = 11
    End Enum
    Public Enum RespCounterStyle
        Style_None = -1
        Style_FlagPole = 0
        Style_Meter = 1
        Style_Bubble = 2
        Style_Gauge = 3
        Style_Liquid = 4
        Style_Tube = 5
    End Enum
    Public Enum RespCounterFormat
        Count = 0
        Percent = 1
        Both = 2
    End Enum

#Region "Variables"
    ''' <summary>
    ''' The Flags attribute lets these values be combined with Or, such as SndAsync Or SndFilename;
    ''' SndResource already includes the SndMemory bit and SndAliasId already includes the SndAlias
    ''' bit.
    ''' </summary>
    <Flags()> _
    Public Enum PlaySoundFlags
        SndSync = &H0                   ' Play synchronously
        SndAsync = &H1                  ' Play asynchronously
        SndNoDefault = &H2              ' Don't use a silent wave for the default
        SndLoop = &H8                   ' Loop the sound until the next PlaySound
        SndNoStop = &H10                ' Don't stop any currently playing sound
        SndApplication = &H80           ' Look for an application specific association
        SndPurge = &H40                 ' Purge the sound
        SndMemory = &H4                 ' Play the sound from a memory file
        SndFilename = &H20000           ' Play the sound from a file
        SndAlias = &H10000              ' Play the passed registry alias
        SndResource = &H40004           ' Sound is from a resource.
        SndAliasId = &H110000           ' Play the sound associated with the alias id
        SndNoWait = &H2000              ' If a sound is playing, return immediately.
    End Enum
#End Region

#Region "Timer"
    Private Sub m_oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oTimer.Tick
        ' The timer is switched off for the whole handler so a slow COM update cannot overlap the
        ' next tick; it is switched back on at the end only if counting is still active and
        ' unpaused.
        m_oTimer.Enabled = False
        Dim oShape As PowerPoint.Shape = Nothing
        Try
            ' Throws if the current slide has no shape of that name, which lands in the outer
            ' Catch and stops the countdown.
            oShape = m_oCurrentShowSlide.Shapes("Countdown")
            If m_iSecondsRemaining > 0 Then
                Dim dSlide As Double
                Dim iLoop, iBall, iText, iLine, iSun, iHolder, iLabel, iCandle As Integer
                ' Option Compare Text makes these tag and name comparisons case-insensitive.
                If oShape.Tags("CDType") <> "Style_NoVote" Then
                    ' Writes the value the counter will hold after this tick's decrement, so the
                    ' display reads one less than m_iSecondsRemaining; because of the Exit For,
                    ' only the first text-bearing item found is updated.
                    For iLoop = 1 To oShape.GroupItems.Count
                        If oShape.GroupItems(iLoop).Name = "CDText" Or _
                            oShape.GroupItems(iLoop).Name = "CDBall" Or _
                            oShape.GroupItems(iLoop).Name = "CDCloud" Then
                            Select Case oShape.Tags("CDType")
                                Case "Style_Clock"
                                    ' Zero-pads single digits: with 10 remaining the text becomes
                                    ' ":09", with 11 it becomes ":10".
                                    If m_iSecondsRemaining < 11 Then
                                        oShape.GroupItems(iLoop).TextFrame.TextRange.Text = ":0" & CStr(m_iSecondsRemaining - 1)
                                    Else
                                        oShape.GroupItems(iLoop).TextFrame.TextRange.Text = ":" & CStr(m_iSecondsRemaining - 1)
                                    End If
                                Case "Style_Sunset"
                                    ' Uses the singular resource string only when the value shown
                                    ' will be exactly 1.
                                    If m_iSecondsRemaining - 1 <> 1 Then
                                        oShape.GroupItems(iLoop).TextFrame.TextRange.Text = _
                                            CStr(m_iSecondsRemaining - 1) & vbCrLf & _
                                            DISPLAYTEXT("Reminder-Seconds") & vbCrLf & _
                                            DISPLAYTEXT("Reminder-Remaining")
                                    Else
                                        oShape.GroupItems(iLoop).TextFrame.TextRange.Text = _
                                            CStr(m_iSecondsRemaining - 1) & vbCrLf & _
                                            DISPLAYTEXT("Reminder-Second") & vbCrLf & _
                                            DISPLAYTEXT("Reminder-Remaining")
                                    End If
                                Case Else

                                    oShape.GroupItems(iLoop).TextFrame.TextRange.Text = CStr(m_iSecondsRemaining - 1)
                            End Select
                            Exit For
                        End If
                    Next iLoop
                    Select Case oShape.Tags("CDType")
                        Case "Style_BallDrop"
                            If m_iSecondsRemaining >= 0 Then
                                ' Only the first two group items are searched, so CDBall and
                                ' CDLine must be items 1 and 2 of the group.
                                For iLoop = 1 To 2
                                    Select Case oShape.GroupItems(iLoop).Name
                                        Case "CDBall" : iBall = iLoop
                                        Case "CDLine" : iLine = iLoop
                                    End Select
                                Next iLoop
                                ' The ball drops a fixed share of the line's height each tick; for
                                ' a 200-point line and a 20-second limit it moves 10 points,
                                ' covering the whole line over the full countdown.
                                dSlide = oShape.GroupItems(iLine).Height / m_iTimeLimit
                                oShape.GroupItems(iBall).Top = CSng(oShape.GroupItems(iBall).Top + dSlide)
                            End If
                        Case "Style_Sunset"
                            For iLoop = 1 To oShape.GroupItems.Count
                                Select Case oShape.GroupItems(iLoop).Name
                                    Case "CDSun" : iSun = iLoop
                                    Case "CDSSFrame" : iLine = iLoop
                                End Select
                            Next iLoop
                            If m_iSecondsRemaining <> 0 Then
                                ' The sun sinks by the frame height divided by the limit each
                                ' tick, the same stepping the ball drop uses.
                                dSlide = oShape.GroupItems(iLine).Height / m_iTimeLimit
                                oShape.GroupItems(iSun).Top = CSng(oShape.GroupItems(iSun).Top + dSlide)
                            End If
                        Case "Style_Candle"
                            For iLoop = 1 To oShape.GroupItems.Count
                                Select Case oShape.GroupItems(iLoop).Name
                                    Case "CDFlame" : iBall = iLoop
                                    Case "CDWick" : iLine = iLoop
                                    Case "CDStick" : iText = iLoop
                                    Case "CDHolder" : iHolder = iLoop
                                    Case "CDText" : iLabel = iLoop
                                    Case "CDCFrame" : iCandle = iLoop
                                End Select
                            Next iLoop
                            If m_iSecondsRemaining <> 0 Then
                                ' The stick shrinks by one step while its top, the flame and the
                                ' wick all move down by the same step, so the candle's base stays
                                ' put and it appears to burn down.
                                dSlide = oShape.GroupItems(iCandle).Height / m_iTimeLimit
                                oShape.GroupItems(iText).Height = CSng(oShape.GroupItems(iText).Height - dSlide)
                                oShape.GroupItems(iText).Top = CSng(oShape.GroupItems(iText).Top + dSlide)
                                oShape.GroupItems(iBall).Top = CSng(oShape.GroupItems(iBall).Top + dSlide)
                                oShape.GroupItems(iLine).Top = CSng(oShape.GroupItems(iLine).Top + dSlide)
                                ' The flame fades as time runs out: limit 20 and 15 remaining
                                ' gives 1 - 15/20 = 0.25 transparency; it is hidden outright on
                                ' the last second.
                                oShape.GroupItems(iBall).Fill.Transparency = CSng(1 - (m_iSecondsRemaining * (1 / m_iTimeLimit)))
                                If m_iSecondsRemaining = 1 Then
                                    oShape.GroupItems(iBall).Visible = MsoTriState.msoFalse
                                End If
                            End If
                        Case "Style_Hourglass"
                            For iLoop = 1 To oShape.GroupItems.Count
                                Select Case oShape.GroupItems(iLoop).Name
                                    Case "CDGlassTop" : iBall = iLoop
                                    Case "CDGlassBottom" : iLine = iLoop
                                End Select
                            Next iLoop
                            If m_iSecondsRemaining <> 0 Then
                                If m_iSecondsRemaining <> 0 Then
                                    ' The top and bottom fills trade opacity in proportion to time
                                    ' left: limit 10 and 4 remaining gives the top 0.6 and the
                                    ' bottom 0.4 transparency; the last second forces the top
                                    ' fully clear and the bottom fully solid.
                                    oShape.GroupItems(iBall).Fill.Transparency = CSng(1 - (m_iSecondsRemaining * (1 / m_iTimeLimit)))
                                    oShape.GroupItems(iLine).Fill.Transparency = CSng((m_iSecondsRemaining * (1 / m_iTimeLimit)))
                                    If m_iSecondsRemaining = 1 Then
                                        oShape.GroupItems(iBall).Fill.Transparency = 1
                                        oShape.GroupItems(iLine).Fill.Transparency = 0
                                    End If
                                End If
                            End If
                        Case "Style_SecondHand"
                            ' Any error in the hand update is swallowed here, so unlike errors
                            ' elsewhere in the handler it does not stop the countdown.
                            Try
                                For iLoop = 1 To oShape.GroupItems.Count
                                    If oShape.GroupItems(iLoop).Name = "CDSH1" Then
                                        iBall = iLoop
                                        Exit For
                                    End If
                                Next iLoop
                                If m_iSecondsRemaining <> 0 Then
                                    ' Newer PowerPoint versions get an absolute angle; older ones
                                    ' get a relative increment of 360/limit degrees per tick.
                                    If Val(PPApp.Version) >= 10 Then
                                        ' The absolute angle counts down from 450: limit 60 and 31
                                        ' remaining gives 450 - 30*6 = 270 degrees; at 1 remaining
                                        ' the formula yields 450, which is set as the equivalent
                                        ' 90.
                                        oShape.GroupItems(iBall).Rotation = CSng(450 - ((m_iSecondsRemaining - 1) * (360 / m_iTimeLimit)))
                                        If m_iSecondsRemaining = 1 Then
                                            oShape.GroupItems(iBall).Rotation = 90
                                        End If
                                    Else
                                        oShape.GroupItems(iBall).IncrementRotation(CSng(360 / m_iTimeLimit))
                                    End If
                                End If
                            Catch ex As Exception
                            End Try


                    End Select
                Else
                    Select Case oShape.Tags("CDType")
                        Case "Style_NoVote"
                            For iLoop = 1 To oShape.GroupItems.Count
                                Select Case oShape.GroupItems(iLoop).Name
                                    Case "CDSign" : iBall = iLoop
                                    Case "CDNo" : iLine = iLoop
                                    Case "CDNVFrame" : iSun = iLoop
                                End Select
                            Next iLoop
                            If m_iSecondsRemaining <> 0 Then
                                ' The CDNo item slides left by the frame width divided by the
                                ' limit, while its Y rotation grows by 63/limit degrees per tick;
                                ' on the final second the rotation is reset to 0 and its left edge
                                ' is snapped to the CDSign item.
                                dSlide = oShape.GroupItems(iSun).Width / m_iTimeLimit
                                oShape.GroupItems(iLine).Left = CSng(oShape.GroupItems(iLine).Left - dSlide)
                                dSlide = 63 / m_iTimeLimit
                                If m_iSecondsRemaining = 1 Then
                                    oShape.GroupItems(iLine).ThreeD.RotationY = 0
                                Else
                                    oShape.GroupItems(iLine).ThreeD.RotationY = CSng(oShape.GroupItems(iLine).ThreeD.RotationY + dSlide)
                                End If
                                If m_iSecondsRemaining = 1 Then
                                    oShape.GroupItems(iLine).ThreeD.RotationY = 0
                                    oShape.GroupItems(iLine).Left = oShape.GroupItems(iBall).Left
                                End If
                            End If
                    End Select
                End If
            Else
                ' Reached when the counter is zero or below; the decrement and the timer check
                ' below still run afterwards.
                StopCountdown(False)
            End If

        Catch exSource As Exception
            StopCountdown(False)
        Finally
            If Not oShape Is Nothing Then
                ' Releases the Countdown shape reference on every path, including failures.
                ReleaseCOMObjects(oShape)
            End If
        End Try

        ' Atomic decrement of the shared counter, done after drawing so that each tick's display
        ' matches the post-decrement value computed above.
        Interlocked.Decrement(m_iSecondsRemaining)
        ' Whatever these two flags hold at this point, including after StopCountdown has run,
        ' decides whether ticking resumes.
        If m_bCountingDown And Not m_bCountDownPaused Then
            m_oTimer.Enabled = True
        End If

    End Sub
#End Region
End Class
End Namespace

Namespace TurningPoint
''' <summary>
''' Wraps a DirectShow filter graph manager from the Quartz type library to play a media file and
''' stop it; failures in either call are silently ignored.
''' </summary>
Public Class SoundProcess
    Private oPlayer As QuartzTypeLib.FilgraphManager
    Public Sub New()
    End Sub
    Public Sub StartSound(ByVal sFile As String)
        Try
            ' The manager is created lazily and reused by later StartSound calls until StopSound
            ' discards it.
            If oPlayer Is Nothing Then
                oPlayer = New QuartzTypeLib.FilgraphManagerClass
            End If
            ' RenderFile builds the playback graph for the file, and Run starts playback without
            ' waiting for it to finish.
            oPlayer.RenderFile(sFile)
            oPlayer.Run()
        Catch exSource As Exception

        End Try
    End Sub
    Public Sub StopSound()
        Try
            If Not oPlayer Is Nothing Then
                oPlayer.Stop()
                ' Dropping the reference means the next StartSound builds a fresh manager.
                oPlayer = Nothing
            End If

        Catch exSource As Exception

        End Try
    End Sub

End Class
End Namespace
