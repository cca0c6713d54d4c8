' Draws the response counter on the current show slide and runs the slide's countdown timer and
' sound. IncrementRespCounter finds the grouped "ResponseCounter" shape and reads its "RCType"
' tag. It sets the text and the position, size, rotation or transparency of the named child shapes
' in proportion to the current count over the maximum, then ends polling once the maximum is
' reached. StartCountdown and StopCountdown set the shared countdown flags and the one-second
' timer as a pair, and start or stop an optional sound named by a slide tag. With Option Compare
' Text, the "=" and Select Case string tests below ignore case, so "style_meter" matches
' "Style_Meter".
Option Compare Text

Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Windows.Forms


Namespace TurningPoint
Partial Public Class ResponseReminders
    Private m_bUpdatingCountdown As Boolean = False
    ''' <summary>
    ''' Upper bound for the counter, starting at 5. IncrementRespCounter replaces it from
    ''' GetRange(False) on every call, so a value set through ResponseCounterMax only lasts until
    ''' the next increment.
    ''' </summary>
    Private m_iRCMaxValue As Integer = 5
    ''' <summary>
    ''' Ticks once a second (see New). StartCountdown enables it and StopCountdown disables it.
    ''' </summary>
    Public WithEvents m_oTimer As New System.Windows.Forms.Timer

    Public Sub New()
        m_oTimer.Interval = 1000
    End Sub

#Region "Public Sub & Functions"

    ''' <summary>
    ''' Each style looks up its child shapes by name inside the group. A child that is not found
    ''' leaves its index at 0. A tag matching no style changes nothing on screen, but the maximum
    ''' check at the end still runs.
    ''' </summary>
    Public Sub IncrementRespCounter(ByVal CurVal As Long)
        Dim RCObj As PowerPoint.Shape = m_oCurrentShowSlide.Shapes("ResponseCounter")
        m_iRCMaxValue = GetRange(False)
        Dim sRCType As String = RCObj.Tags("RCType")
        Dim fBarHeight, fBarTop, fBarBottom, iStepSize As Single
        Dim iCountIndex, iCountTopIndex, iPoleIndex, i As Integer
        If sRCType = "Style_FlagPole" Then
            For i = 1 To RCObj.GroupItems.Count
                Select Case RCObj.GroupItems(i).Name
                    Case "RCFlag"
                        iCountIndex = i
                    Case "RCTop"
                        iCountTopIndex = i
                    Case "RCPole"
                        iPoleIndex = i
                End Select
            Next i
            Select Case m_oSettings.PresentationSettings.RCFormat
                Case RespCounterFormat.Count
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CurVal
                    RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = m_iRCMaxValue
                Case RespCounterFormat.Percent
                    ' Example: CurVal 2 with max 5 gives 2 / 5 * 100 = 40, so the text is "40%".
                    ' CInt rounds halves to even, so 37.5 becomes 38.
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%"
                    RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = "100%"
                Case RespCounterFormat.Both
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%" & vbCrLf & CurVal
                    RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = "100%" & vbCrLf & m_iRCMaxValue
            End Select
            ' The flag travels over the pole's height minus its own height. Example: pole height
            ' 200, top 50, flag height 20 gives fBarHeight 180 and fBarTop 230. With max 5 the
            ' step is 36, so CurVal 2 puts the flag top at 230 - 72 = 158, and CurVal 5 puts it at
            ' 50, the top of the pole.
            fBarHeight = RCObj.GroupItems(iPoleIndex).Height - RCObj.GroupItems(iCountIndex).Height
            fBarTop = fBarHeight + RCObj.GroupItems(iPoleIndex).Top
            iStepSize = fBarHeight / m_iRCMaxValue
            RCObj.GroupItems(iCountIndex).Top = fBarTop - (iStepSize * CurVal)
        ElseIf sRCType = "Style_Meter" Then
            For i = 1 To RCObj.GroupItems.Count
                Select Case RCObj.GroupItems(i).Name
                    Case "RCFrame"
                        iCountIndex = i
                    Case "RCFill"
                        iCountTopIndex = i
                End Select
            Next i
            Select Case m_oSettings.PresentationSettings.RCFormat
                Case RespCounterFormat.Count
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CurVal & " " & DISPLAYTEXT("Reminder-Of") & " " & m_iRCMaxValue
                Case RespCounterFormat.Percent
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%"
                Case RespCounterFormat.Both
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%     " & CurVal & " " & DISPLAYTEXT("Reminder-Of") & " " & m_iRCMaxValue
            End Select
            ' The fill grows from the frame's left edge in proportion to the count. Example: frame
            ' width 100, max 5 gives a step of 20, so CurVal 3 makes the fill 60 wide.
            fBarBottom = RCObj.GroupItems(iCountIndex).Width
            iStepSize = fBarBottom / m_iRCMaxValue
            RCObj.GroupItems(iCountTopIndex).Width = iStepSize * CurVal
            RCObj.GroupItems(iCountTopIndex).Left = RCObj.GroupItems(iCountIndex).Left
        ElseIf sRCType = "Style_Bubble" Then
            For i = 1 To RCObj.GroupItems.Count
                Select Case RCObj.GroupItems(i).Name
                    Case "RCOuter"
                        iCountIndex = i
                    Case "RCInner"
                        iCountTopIndex = i
                End Select
            Next i
            Select Case m_oSettings.PresentationSettings.RCFormat
                Case RespCounterFormat.Count
                    RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = CurVal & " " & DISPLAYTEXT("Reminder-Of") & " " & m_iRCMaxValue
                Case RespCounterFormat.Percent
                    RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%"
                Case RespCounterFormat.Both
                    RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%" & vbCrLf & CurVal & " " & DISPLAYTEXT("Reminder-Of") & " " & m_iRCMaxValue
            End Select
            ' Transparency rises from 0 (opaque) at a count of zero to 1 at the maximum. It is
            ' capped at 1 so counts above the maximum stay fully transparent.
            RCObj.GroupItems(iCountIndex).Fill.Transparency = Math.Min(1.0, CurVal * (1 / m_iRCMaxValue))
        ElseIf sRCType = "Style_Gauge" Then
            For i = 1 To RCObj.GroupItems.Count
                Select Case RCObj.GroupItems(i).Name
                    Case "RCArrow"
                        iCountIndex = i
                    Case "RCTextTop"
                        iCountTopIndex = i
                    Case "RCTextBottom"
                        iPoleIndex = i
                End Select
            Next i
            ' The arrow sweeps 180 degrees, from -90 at zero to +90 at the maximum. Example: max 5
            ' gives a step of 36, so CurVal 2 rotates to -18. CurVal 6 would give 126, which fails
            ' the < 91 test, so neither the arrow nor the text changes past the maximum.
            iStepSize = 180 / m_iRCMaxValue
            If (-90 + (iStepSize * CurVal)) < 91 Then
                RCObj.GroupItems(iCountIndex).ThreeD.RotationX = -90 + CInt(iStepSize * CurVal)
                Select Case m_oSettings.PresentationSettings.RCFormat
                    Case RespCounterFormat.Count
                        RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CurVal & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
                        RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = m_iRCMaxValue
                        RCObj.GroupItems(iPoleIndex).TextFrame.TextRange.Text = "0"
                    Case RespCounterFormat.Percent
                        RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%"
                        RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = "100%"
                        RCObj.GroupItems(iPoleIndex).TextFrame.TextRange.Text = "0%"
                    Case RespCounterFormat.Both
                        RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%" & vbCrLf & CurVal
                        RCObj.GroupItems(iCountTopIndex).TextFrame.TextRange.Text = "100%" & vbCrLf & m_iRCMaxValue
                        RCObj.GroupItems(iPoleIndex).TextFrame.TextRange.Text = "0%" & vbCrLf & "0"
                End Select
            End If
        ElseIf sRCType = "Style_Liquid" Then
            For i = 1 To RCObj.GroupItems.Count
                Select Case RCObj.GroupItems(i).Name
                    Case "RCCan"
                        iCountIndex = i
                    Case "RCLiquidTop"
                        iCountTopIndex = i
                    Case "RCLiquid"
                        iPoleIndex = i
                End Select
            Next i
            ' The liquid top moves up like the flag, and the liquid body grows to step * CurVal.
            ' The body's top is set half the top piece's height below that piece, so the two
            ' overlap.
            fBarHeight = RCObj.GroupItems(iCountIndex).Height - RCObj.GroupItems(iCountTopIndex).Height
            fBarTop = fBarHeight + RCObj.GroupItems(iCountIndex).Top
            iStepSize = fBarHeight / m_iRCMaxValue
            RCObj.GroupItems(iCountTopIndex).Top = fBarTop - (iStepSize * CurVal)
            RCObj.GroupItems(iPoleIndex).Height = iStepSize * CurVal
            RCObj.GroupItems(iPoleIndex).Top = fBarTop - (iStepSize * CurVal) + (RCObj.GroupItems(iCountTopIndex).Height / 2)
            Select Case m_oSettings.PresentationSettings.RCFormat
                Case RespCounterFormat.Count
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CurVal & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
                Case RespCounterFormat.Percent
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%"
                Case RespCounterFormat.Both
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%" & vbCrLf & CurVal & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
            End Select
        ElseIf sRCType = "Style_Tube" Then
            For i = 1 To RCObj.GroupItems.Count
                Select Case RCObj.GroupItems(i).Name
                    Case "RCCan"
                        iCountIndex = i
                    Case "RCFloat"
                        iCountTopIndex = i
                End Select
            Next i
            ' Same travel as the liquid style, but only the float moves. The count text is written
            ' on the can.
            fBarHeight = RCObj.GroupItems(iCountIndex).Height - RCObj.GroupItems(iCountTopIndex).Height
            fBarTop = fBarHeight + RCObj.GroupItems(iCountIndex).Top
            iStepSize = fBarHeight / m_iRCMaxValue
            RCObj.GroupItems(iCountTopIndex).Top = fBarTop - (iStepSize * CurVal)
            Select Case m_oSettings.PresentationSettings.RCFormat
                Case RespCounterFormat.Count
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CurVal & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
                Case RespCounterFormat.Percent
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%"
                Case RespCounterFormat.Both
                    RCObj.GroupItems(iCountIndex).TextFrame.TextRange.Text = CInt(CurVal / m_iRCMaxValue * 100) & "%" & vbCrLf & CurVal & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & m_iRCMaxValue
            End Select
        End If
        ' Once the count reaches or passes the maximum, polling is ended in its throttled form.
        If CurVal >= m_iRCMaxValue Then
            ' Processes pending window messages so the shape changes above can be drawn before
            ' EndPolling runs.
            System.Windows.Forms.Application.DoEvents()
            'Throttle back our polling..
            EndPolling(True)
        End If
    End Sub
    Public Property CountDownPaused() As Boolean
        Get
            Return m_bCountDownPaused
        End Get
        Set(ByVal Value As Boolean)
            m_bCountDownPaused = Value
        End Set
    End Property
    Public Property SecondsRemaining() As Integer
        Get
            Return m_iSecondsRemaining
        End Get
        Set(ByVal Value As Integer)
            m_iSecondsRemaining = Value
        End Set
    End Property

    Public Property CountingDown() As Boolean
        Get
            Return m_bCountingDown
        End Get
        Set(ByVal Value As Boolean)
            m_bCountingDown = Value
        End Set
    End Property

    ''' <summary>
    ''' Note that IncrementRespCounter reloads the maximum on each call, which overwrites what this
    ''' setter stores.
    ''' </summary>
    Public Property ResponseCounterMax() As Integer
        Get
            Return m_iRCMaxValue
        End Get
        Set(ByVal Value As Integer)
            m_iRCMaxValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets the counting and unpaused flags and enables the timer first, then starts the sound and
    ''' fixes the time limit.
    ''' </summary>
    Public Sub StartCountdown()
        m_bCountingDown = True
        m_bCountDownPaused = False
        m_oTimer.Enabled = True
        Try
            ' The sound plays only if the tag names an existing file with one of the listed
            ' extensions. A path shorter than four characters makes Substring throw, and any
            ' exception in this block deletes the tag, so later starts skip the sound.
            If m_oCurrentShowSlide.Tags("CountdownSound") <> "" Then
                ' You can have spaces. see if the file exists first
                If System.IO.File.Exists(m_oCurrentShowSlide.Tags("CountdownSound")) Then
                    Dim sSoundFile As String = m_oCurrentShowSlide.Tags("CountdownSound")
                    ' Media Player can play ogg files but we dont play them
                    If sSoundFile.Substring(sSoundFile.Length - 4).ToUpper.Equals("AIFF") Or _
                    sSoundFile.Substring(sSoundFile.Length - 2).ToUpper.Equals("AU") Or _
                    sSoundFile.Substring(sSoundFile.Length - 3).ToUpper.Equals("MID") Or _
                    sSoundFile.Substring(sSoundFile.Length - 4).ToUpper.Equals("MIDI") Or _
                    sSoundFile.Substring(sSoundFile.Length - 3).ToUpper.Equals("MP3") Or _
                    sSoundFile.Substring(sSoundFile.Length - 3).ToUpper.Equals("WAV") Or _
                    sSoundFile.Substring(sSoundFile.Length - 3).ToUpper.Equals("WMA") Then
                        ' The sound process is kept in spSound so that StopCountdown can stop it.
                        spSound = New SoundProcess()
                        spSound.StartSound(sSoundFile)
                    End If
                End If
            End If
        Catch ex As Exception
            'just drop the tag and move on
            m_oCurrentShowSlide.Tags.Delete("CountdownSound")
        End Try
        ' A per-slide "CountdownSeconds" tag overrides the presentation default. Val reads leading
        ' digits, so "30s" gives 30 and non-numeric text gives 0.
        If m_oCurrentShowSlide.Tags("CountdownSeconds") <> "" Then
            m_iTimeLimit = Val(m_oCurrentShowSlide.Tags("CountdownSeconds"))
        Else
            m_iTimeLimit = m_oSettings.PresentationSettings.CountdownSeconds
        End If
    End Sub
    ' this also might stop polling. hmm we show the results tho so you want to show the thing.
    ' it depends.. if it is against a questions slide or not. against a questions slide would only happen at the endquestiion...

    ''| And it could also happen during a question...  ie. the timer aborts the question.

    Public Sub StopCountdown(Optional ByVal callback As Boolean = False)
        ' Clears the counting flag and disables the timer before touching the sound. Unlike
        ' StartCountdown, this does not check that the file exists and relies on the spSound
        ' created there. All errors here are ignored.
        m_bCountingDown = False
        m_oTimer.Enabled = False
        Try
            If m_oCurrentShowSlide.Tags("CountdownSound") <> "" Then
                Dim sSoundFile As String = m_oCurrentShowSlide.Tags("CountdownSound")
                ' Media Player can play ogg files but we dont play them
                If sSoundFile.Substring(sSoundFile.Length - 4).ToUpper.Equals("AIFF") Or _
                sSoundFile.Substring(sSoundFile.Length - 2).ToUpper.Equals("AU") Or _
                sSoundFile.Substring(sSoundFile.Length - 3).ToUpper.Equals("MID") Or _
                sSoundFile.Substring(sSoundFile.Length - 4).ToUpper.Equals("MIDI") Or _
                sSoundFile.Substring(sSoundFile.Length - 3).ToUpper.Equals("MP3") Or _
                sSoundFile.Substring(sSoundFile.Length - 3).ToUpper.Equals("WAV") Or _
                sSoundFile.Substring(sSoundFile.Length - 3).ToUpper.Equals("WMA") Then
                    spSound.StopSound()
                End If
            End If
        Catch
        End Try
        Try
            ' Hides the slide's "Countdown" shape. A slide without that shape is ignored.
            m_oCurrentShowSlide.Shapes("Countdown").Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        Catch
        End Try
        ' Callers that pass True skip ending polling here. The default False ends it in its
        ' throttled form, as the maximum check in IncrementRespCounter does.
        If Not callback Then
            EndPolling(True)
        End If

    End Sub
#End Region
End Class


End Namespace
