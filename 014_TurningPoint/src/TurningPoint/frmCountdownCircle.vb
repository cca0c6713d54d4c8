' Shows a small draggable countdown window over a PowerPoint slide show. The window is driven by a
' countdown timer object whose events update the seconds shown, swap the play and pause icons, and
' start, pause or stop an optional sound named in the current slide's "CountdownSound" tag. The
' constructor builds the timer from a given time or from the saved setting, then picks white or
' black controls from the slide's fill color. Load positions the window and starts the timer.
' Hovering shows the add, subtract and pause buttons, and a 100 ms animation timer hides them
' again once the cursor leaves oRect. When time runs out, the stopped handler ends polling and
' closes the form, and closing saves the window location for next time.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports QuartzTypeLib
Imports System.Threading

Namespace TurningPoint
Public Class frmCountdownCircle
    ''' <summary>
    ''' Flags lets these values be combined with Or, for example SndAsync Or SndFilename gives
    ''' &amp;H20001.
    ''' </summary>
    <Flags()> _
    Public Enum PlaySoundFlags
        SndApplication = &H80 'play using the application sound event association
        SndAlias = &H10000     'name is a registry alias
        SndAliasId = &H110000  'alias is a predefined id
        SndAsync = &H1         'play asynchronously
        SndFilename = &H20000  'name is a file name
        SndLoop = &H8          'loop the sound until next sndPlaySound
        SndMemory = &H4        'lpszSoundName points to a memory file
        SndNoDefault = &H2     'silence not default, if sound not found
        SndNoStop = &H10       'don't stop any currently playing sound
        SndNoWait = &H2000     'don't wait if the driver is busy
        SndPurge = &H40        'purge non-static events for task
        SndResource = &H40004  'name is a resource name or atom
        SndSync = &H0          'play synchronously (default)
    End Enum

    ''' <summary>
    ''' Declare Auto marshals the sound name as Unicode or ANSI to suit the platform.
    ''' </summary>
    Private Declare Auto Function PlaySound Lib "winmm.dll" ( _
    ByVal ByVallpszSoundName As String, _
    ByVal hModule As Integer, _
    ByVal dwFlags As Integer) As Integer

    ''' <summary>
    ''' Wraps one DirectShow filter graph from QuartzTypeLib, which is created lazily and released
    ''' on stop, so each instance plays at most one file at a time.
    ''' </summary>
    Public Class SoundProcess
        Private oPlayer As FilgraphManager

        Public Sub StartSound(ByVal sFile As String)
            Try
                If oPlayer Is Nothing Then
                    oPlayer = New FilgraphManager
                End If
                ' RenderFile builds the graph for the file's format and Run starts playback. Any
                ' error is swallowed, so an unplayable file leaves the countdown silent rather
                ' than failing.
                oPlayer.RenderFile(sFile)
                oPlayer.Run()
            Catch ex As Exception

            End Try
        End Sub

        Public Sub StopSound()
            Try
                If Not oPlayer Is Nothing Then
                    ' The reference is dropped after stopping, so the next StartSound builds a
                    ' fresh graph.
                    oPlayer.Stop()
                    oPlayer = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Pause and resume do nothing while no player exists, and they have no Try of their own;
        ''' the timer handlers that call them wrap them instead.
        ''' </summary>
        Public Sub PauseSound()
            If Not oPlayer Is Nothing Then
                oPlayer.Pause()
            End If
        End Sub

        Public Sub ResumeSound()
            If Not oPlayer Is Nothing Then
                oPlayer.Run()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Created by the started or resumed handler, and only when the slide names a sound file with a
    ''' recognized ending.
    ''' </summary>
    Private spSound As SoundProcess

    ''' <summary>
    ''' WithEvents wires the Handles clauses below to this instance; assigning a new timer in
    ''' RestartTimer moves those handlers to the new object.
    ''' </summary>
    Private WithEvents m_oTimer As TPCountdownTimer
    Private WithEvents m_oAnimationTimer As Windows.Forms.Timer
    Private oRect As RectangleF
    ''' <summary>
    ''' Digit count last shown, so the font is resized only when the count changes, as from 10 to 9.
    ''' </summary>
    Private iTextLength As Integer
    Private bMenuVisible As Boolean = False
    Private bIsAnimating As Boolean = False
    Private oTitleColor As Color = New Color
    Private oBackColor As Color = New Color

    ''' <summary>
    ''' Picks the white or black icon set; it is set by SetFormGUI and read every time the
    ''' start/stop image is swapped.
    ''' </summary>
    Private bUseWhiteControls As Boolean = True

    Private drag As Boolean
    Private mousex, mousey As Integer

    ''' <summary>
    ''' A time of zero or less falls back to the saved CountdownSeconds. The timer is only created
    ''' here; Load starts it.
    ''' </summary>
    Public Sub New(Optional ByVal QuestionCountdownTime As Double = 0)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        If QuestionCountdownTime > 0 Then
            m_oTimer = New TPCountdownTimer(QuestionCountdownTime)
        Else
            m_oTimer = New TPCountdownTimer(m_oSettings.PresentationSettings.CountdownSeconds)
        End If
        m_oAnimationTimer = New System.Windows.Forms.Timer
        m_oAnimationTimer.Interval = 100
        ' Zero decimals, so a TimeLeft of 30.0 shows as "30".
        lblTime.Text = FormatNumber(m_oTimer.TimeLeft, 0)
        iTextLength = lblTime.Text.Length
        SetFormGUI()
        SetFormText()
    End Sub

    ''' <summary>
    ''' Reports paused whenever the timer is not running. Setting it only forwards to the timer, and
    ''' the paused and resumed handlers then update the icon.
    ''' </summary>
    Public Property Paused() As Boolean
        Get
            Return Not m_oTimer.IsRunning
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_oTimer.PauseTimer()
            Else
                m_oTimer.ResumeTimer()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Replaces the timer outright instead of resetting it. The icon is set to pause first because
    ''' the new timer is resumed at once whenever it is not already running.
    ''' </summary>
    Public Sub RestartTimer(Optional ByVal QuestionCountdownTime As Double = 0)
        If QuestionCountdownTime > 0 Then
            m_oTimer = New TPCountdownTimer(QuestionCountdownTime)
        Else
            m_oTimer = New TPCountdownTimer(m_oSettings.PresentationSettings.CountdownSeconds)
        End If
        lblTime.Text = FormatNumber(m_oTimer.TimeLeft, 0)
        If bUseWhiteControls Then
            btnStartStop.Image = My.Resources.CountdownPauseWhite
        Else
            btnStartStop.Image = My.Resources.CountdownPauseBlack
        End If
        If Not m_oTimer.IsRunning Then
            m_oTimer.ResumeTimer()
        End If
    End Sub

    Private Sub frmCountdown_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saved so the next Load can put the window back where the user left it.
        m_oSettings.PresentationSettings.CountdownLocation = New Point(Me.Location.X, Me.Location.Y)
        If m_oTimer.IsRunning Then
            m_oTimer.StopTimer()
        End If
        If Not m_oAnimationTimer Is Nothing Then
            ' Stopped so no Tick runs against a closing form.
            m_oAnimationTimer.Stop()
        End If
        If Not m_ofrmCountdown Is Nothing Then
            ' Clears the shared reference to this window.
            m_ofrmCountdown = Nothing
        End If
    End Sub

    Private Sub frmCountdown_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oScreen As System.Windows.Forms.Screen = GetScreen()
        Dim bIsScreen As Boolean = False
        Dim oLTPoint As New Point
        ' Default spot is the bottom-right of the working area, 40 px above its bottom edge. For
        ' example, a 1920x1040 area at 0,0 with a 200x200 form gives (1720, 800).
        oLTPoint = New Point(oScreen.WorkingArea.Left + oScreen.WorkingArea.Width - Me.Width, oScreen.WorkingArea.Top + oScreen.WorkingArea.Height - Me.Height - 40)
        ' With a show bar present, the default is pushed down by the bar's height.
        If Not m_oShowbar Is Nothing Then oLTPoint = New Point(oLTPoint.X, oLTPoint.Y + m_oShowbar.Height)
        ' An empty Point means no location was saved. A saved point is used only if it lies inside
        ' some screen's working area, so a position on a screen that is no longer attached falls
        ' back to the default.
        If m_oSettings.PresentationSettings.CountdownLocation = New Point() Then
            Me.Location = oLTPoint
        Else
            For i As Integer = 0 To Screen.AllScreens.Length - 1
                If Screen.AllScreens(i).WorkingArea.Contains(m_oSettings.PresentationSettings.CountdownLocation) Then
                    bIsScreen = True
                    Exit For
                End If
            Next
            If bIsScreen Then
                Me.Location = m_oSettings.PresentationSettings.CountdownLocation
            Else
                Me.Location = oLTPoint
            End If
        End If

        ' Started only after placement, with the buttons hidden until the mouse first enters.
        m_oTimer.StartTimer()
        bMenuVisible = False
        AdjustFontSize()
        btnAdd.Visible = False
        btnSubtract.Visible = False
        btnStartStop.Visible = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub SetFormText()
        Me.Text = DISPLAYTEXT("CountdownTimer")
    End Sub

    Private Sub SetFormGUI()
        If Not m_oCurrentShowSlide Is Nothing Then
            ' PowerPoint packs red in the low byte, then green, then blue. For example, RGB
            ' &HFF8040 gives RR 64, GG 128 and BB 255, with Int dropping the fraction before each
            ' Mod.
            Dim RR As Integer = (m_oCurrentShowSlide.ColorScheme.Colors(PowerPoint.PpColorSchemeIndex.ppFill).RGB Mod 256)
            Dim GG As Integer = Int(m_oCurrentShowSlide.ColorScheme.Colors(PowerPoint.PpColorSchemeIndex.ppFill).RGB / 256) Mod 256
            Dim BB As Integer = Int(m_oCurrentShowSlide.ColorScheme.Colors(PowerPoint.PpColorSchemeIndex.ppFill).RGB / 256 / 256) Mod 256

            oBackColor = color.FromArgb(RR, GG, BB)
        Else
            ' With no current slide, orange is used as the background reference.
            oBackColor = color.orange
        End If

        'Why is it 8M and not 16M you ask? 
        'Simple: the algorithm used for this isn't exact. It can differ by a 
        'few tens of thousands of colors.
        If oBackColor.ToArgb < -8000000 OrElse oBackColor.ToArgb = 0 Then
            bUseWhiteControls = True
            btnStartStop.Image = My.Resources.CountdownPauseWhite
            btnAdd.Image = My.Resources.CountdownAddWhite
            btnSubtract.Image = My.Resources.CountdownSubtractWhite
            oTitleColor = Color.White
        Else
            bUseWhiteControls = False
            btnStartStop.Image = My.Resources.CountdownPauseBlack
            btnAdd.Image = My.Resources.CountdownAddBlack
            btnSubtract.Image = My.Resources.CountdownSubtractBlack
            oTitleColor = Color.Black
        End If

        lblTime.ForeColor = oTitleColor
    End Sub

    ''' <summary>
    ''' The tick stops itself and restarts only while the cursor is inside oRect, so it polls every
    ''' 100 ms. Once the cursor is outside, it hides the buttons and hands focus back to the slide
    ''' show window so keys reach the presentation.
    ''' </summary>
    Private Sub m_oAnimationTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oAnimationTimer.Tick
        m_oAnimationTimer.Stop()
        If oRect.Contains(PointToClient(Windows.Forms.Cursor.Position)) Then
            m_oAnimationTimer.Start()
        Else
            ToggleMenu(False)
            If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
                ControlModule.PPApp.ActivePresentation.SlideShowWindow.Activate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the form, the label and all three buttons. The bMenuVisible check keeps moves
    ''' between them from shifting the label again.
    ''' </summary>
    Private Sub frmCountdown_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTime.MouseEnter, btnSubtract.MouseEnter, btnAdd.MouseEnter, btnStartStop.MouseEnter, Me.MouseEnter
        If Not bMenuVisible Then
            ToggleMenu(True)
            m_oAnimationTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Showing lifts the label 18 px to make room for the buttons, and hiding drops it 18 px. Calls
    ''' must alternate so the shifts cancel and the label stays in place.
    ''' </summary>
    Private Sub ToggleMenu(ByVal bShowMenu As Boolean)
        If bShowMenu Then
            bMenuVisible = True
            If Not bIsAnimating Then
                Me.SuspendLayout()
                Me.lblTime.SuspendLayout()

                Me.lblTime.Top = Me.lblTime.Top - 18
                btnAdd.Visible = True
                btnSubtract.Visible = True
                btnStartStop.Visible = True

                Application.DoEvents()
                Me.lblTime.ResumeLayout()
                Me.ResumeLayout()

                bIsAnimating = False
            End If
        Else
            If Not bIsAnimating Then
                Me.SuspendLayout()
                Me.lblTime.SuspendLayout()

                Me.lblTime.Top = Me.lblTime.Top + 18
                btnAdd.Visible = False
                btnSubtract.Visible = False
                btnStartStop.Visible = False

                Application.DoEvents()
                Me.lblTime.ResumeLayout()
                Me.ResumeLayout()

                bIsAnimating = False
            End If
            bMenuVisible = False
        End If
    End Sub

    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown, lblTime.MouseDown, btnSubtract.MouseDown, btnAdd.MouseDown, btnStartStop.MouseDown
        ' Stores the cursor's offset from the form corner in screen coordinates, so every child
        ' control gives the same result. For example, a cursor at (500,300) over a form at
        ' (450,280) stores (50,20).
        drag = True
        mousex = Windows.Forms.Cursor.Position.X - Me.Left
        mousey = Windows.Forms.Cursor.Position.Y - Me.Top
    End Sub

    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove, lblTime.MouseMove, btnSubtract.MouseMove, btnAdd.MouseMove, btnStartStop.MouseMove
        If drag Then
            ' Keeps that offset: with the cursor at (600,400) the form moves to (550,380).
            Me.Top = Windows.Forms.Cursor.Position.Y - mousey
            Me.Left = Windows.Forms.Cursor.Position.X - mousex
        End If
    End Sub

    Private Sub Form1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp, lblTime.MouseUp, btnSubtract.MouseUp, btnAdd.MouseUp, btnStartStop.MouseUp
        drag = False
    End Sub

    Private Sub m_oTimer_TimerStarted() Handles m_oTimer.TimerStarted
        Try
            ' The sound plays only if the tagged path exists and ends in one of the listed audio
            ' extensions, compared in upper case.
            If Not m_oCurrentShowSlide Is Nothing AndAlso Not m_oCurrentShowSlide.Tags.Item("CountdownSound") = "" Then
                If System.IO.File.Exists(m_oCurrentShowSlide.Tags.Item("CountdownSound")) Then
                    Dim sEnding As String = m_oCurrentShowSlide.Tags.Item("CountdownSound")
                    If sEnding.Substring(sEnding.Length - 4).ToUpper.Equals("AIFF") Or sEnding.Substring(sEnding.Length - 2).ToUpper.Equals("AU") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("MID") Or sEnding.Substring(sEnding.Length - 4).ToUpper.Equals("MIDI") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("MP3") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("WAV") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("WMA") Then
                        spSound = New SoundProcess
                        spSound.StartSound(sEnding)
                    End If
                End If
            End If
        Catch ex As Exception
            ' An error while reading or checking the tag deletes it, so the stop, pause and resume
            ' handlers then find it empty and skip sound.
            m_oCurrentShowSlide.Tags.Delete("CountdownSound")
        End Try
    End Sub

    ''' <summary>
    ''' Stops the sound using the same ending test, without checking that the file exists.
    ''' </summary>
    Private Sub m_oTimer_TimerStopped() Handles m_oTimer.TimerStopped
        Try
            If Not m_oCurrentShowSlide Is Nothing AndAlso Not m_oCurrentShowSlide.Tags.Item("CountdownSound") = "" Then
                Dim sEnding As String = m_oCurrentShowSlide.Tags.Item("CountdownSound")
                If sEnding.Substring(sEnding.Length - 4).ToUpper.Equals("AIFF") Or sEnding.Substring(sEnding.Length - 2).ToUpper.Equals("AU") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("MID") Or sEnding.Substring(sEnding.Length - 4).ToUpper.Equals("MIDI") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("MP3") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("WAV") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("WMA") Then
                    spSound.StopSound()
                End If
            End If
        Catch ex As Exception

        End Try

        ' Only a time of zero or less ends the poll; a stop with time left, as when closing, leaves
        ' polling open. This check sits outside the Try, so a sound error never keeps it from running.
        If m_oTimer.TimeLeft <= 0 Then
            EndPolling(True)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Pauses any sound and switches the icon to play, which is the action the next click offers.
    ''' </summary>
    Private Sub m_oTimer_TimerPaused() Handles m_oTimer.TimerPaused
        Try
            If Not m_oCurrentShowSlide Is Nothing AndAlso Not m_oCurrentShowSlide.Tags.Item("CountdownSound") = "" Then
                Dim sEnding As String = m_oCurrentShowSlide.Tags.Item("CountdownSound")
                If sEnding.Substring(sEnding.Length - 4).ToUpper.Equals("AIFF") Or sEnding.Substring(sEnding.Length - 2).ToUpper.Equals("AU") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("MID") Or sEnding.Substring(sEnding.Length - 4).ToUpper.Equals("MIDI") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("MP3") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("WAV") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("WMA") Then
                    spSound.PauseSound()
                End If
            End If
        Catch ex As Exception

        End Try

        If bUseWhiteControls Then
            btnStartStop.Image = My.Resources.CountdownPlayWhite
        Else
            btnStartStop.Image = My.Resources.CountdownPlayBlack
        End If
    End Sub

    Private Sub m_oTimer_TimerResumed() Handles m_oTimer.TimerResumed
        Try
            If Not m_oCurrentShowSlide Is Nothing AndAlso Not m_oCurrentShowSlide.Tags.Item("CountdownSound") = "" Then
                Dim sEnding As String = m_oCurrentShowSlide.Tags.Item("CountdownSound")
                If sEnding.Substring(sEnding.Length - 4).ToUpper.Equals("AIFF") Or sEnding.Substring(sEnding.Length - 2).ToUpper.Equals("AU") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("MID") Or sEnding.Substring(sEnding.Length - 4).ToUpper.Equals("MIDI") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("MP3") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("WAV") Or sEnding.Substring(sEnding.Length - 3).ToUpper.Equals("WMA") Then
                    ' Resumes the existing player or, when start created none, begins playback
                    ' from the start of the file.
                    If Not spSound Is Nothing Then
                        spSound.ResumeSound()
                    Else
                        spSound = New SoundProcess
                        spSound.StartSound(sEnding)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        If bUseWhiteControls Then
            btnStartStop.Image = My.Resources.CountdownPauseWhite
        Else
            btnStartStop.Image = My.Resources.CountdownPauseBlack
        End If
    End Sub

    ''' <summary>
    ''' Only positive values are shown, so the label keeps its last positive number while the
    ''' stopped handler closes the form. A change in digit count, such as 100 to 99, resizes the
    ''' font from 42 to 48 pt.
    ''' </summary>
    Private Sub m_oTimer_TimeChanged() Handles m_oTimer.TimeChanged
        If m_oTimer.TimeLeft > 0 Then
            lblTime.Text = m_oTimer.TimeLeft
            If lblTime.Text.Length <> iTextLength Then
                AdjustFontSize()
            End If
            iTextLength = lblTime.Text.Length
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        btnAdd.SuspendLayout()

        ' Adds 5 seconds. Focus then returns to the slide show so keyboard control of the
        ' presentation continues.
        m_oTimer.AddTime(5)

        btnAdd.ResumeLayout()
        If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
            ControlModule.PPApp.ActivePresentation.SlideShowWindow.Activate()
        End If
    End Sub

    Private Sub btnSubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubtract.Click
        btnSubtract.SuspendLayout()

        ' Subtracts 5 seconds. For example, 4 seconds left becomes -1, so the timer is stopped and
        ' the form closed right here.
        m_oTimer.SubtractTime(5)
        If m_oTimer.TimeLeft <= 0 Then
            m_oTimer.StopTimer()

            Me.Close()
        End If

        btnSubtract.ResumeLayout()
        If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
            ControlModule.PPApp.ActivePresentation.SlideShowWindow.Activate()
        End If
    End Sub

    Private Sub btnStartStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartStop.Click
        ToggleTimer()
        If ControlModule.PPApp.SlideShowWindows.Count > 0 Then
            ControlModule.PPApp.ActivePresentation.SlideShowWindow.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Public so other code can flip the timer. The icon always shows the opposite of the new
    ''' state: play while paused, pause while running.
    ''' </summary>
    Public Sub ToggleTimer()
        If m_oTimer.IsRunning Then
            m_oTimer.PauseTimer()
            If bUseWhiteControls Then
                btnStartStop.Image = My.Resources.CountdownPlayWhite
            Else
                btnStartStop.Image = My.Resources.CountdownPlayBlack
            End If
        Else
            m_oTimer.ResumeTimer()
            If bUseWhiteControls Then
                btnStartStop.Image = My.Resources.CountdownPauseWhite
            Else
                btnStartStop.Image = My.Resources.CountdownPauseBlack
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the label's font family and style and sets only the size: 48 pt for one or two digits
    ''' and 42 pt for three.
    ''' </summary>
    Private Sub AdjustFontSize()
        Dim myFont As Font
        Select Case lblTime.Text.Length
            Case 1
                myFont = New Font(lblTime.Font.FontFamily, 48, lblTime.Font.Style)
            Case 2
                myFont = New Font(lblTime.Font.FontFamily, 48, lblTime.Font.Style)
            Case 3
                myFont = New Font(lblTime.Font.FontFamily, 42, lblTime.Font.Style)
        End Select
        lblTime.Font = myFont
    End Sub
End Class
End Namespace
