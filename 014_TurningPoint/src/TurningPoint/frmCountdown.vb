' Shows a countdown in seconds on a label, driven by a TPCountdownTimer whose TimeChanged and
' TimerStopped events update the window. The constructor picks the duration and shows the starting
' value, and Load starts the timer. The Add, Subtract and Start/Stop buttons change the running
' timer. When the time reaches zero, either when the timer stops or after a subtraction, polling
' ends and the form closes. Closing the form stops the timer and clears m_ofrmCountdown.
Namespace TurningPoint
Public Class frmCountdown

    Private WithEvents m_oTimer As TPCountdownTimer

    ''' <summary>
    ''' Length of the label text after the last update, so the font is resized only when the digit
    ''' count changes, for example from 10 to 9.
    ''' </summary>
    Private iTextLength As Integer

    ''' <summary>
    ''' Selects the smaller set of font sizes in AdjustFontSize; Load sets it to True before the
    ''' first resize.
    ''' </summary>
    Private bMenuVisible As Boolean
    Private bIsAnimating As Boolean

    Public Sub New(Optional ByVal QuestionCountdownTime As Double = 0)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)


        ' A zero or negative argument falls back to the presentation's CountdownSeconds setting.
        If QuestionCountdownTime > 0 Then

            m_oTimer = New TPCountdownTimer(QuestionCountdownTime)
        Else
            m_oTimer = New TPCountdownTimer(m_oSettings.PresentationSettings.CountdownSeconds)

        End If
        ' Rounds to a whole number for the first display; TimeChanged later assigns TimeLeft
        ' directly.
        Me.lblTime.Text = FormatNumber(m_oTimer.TimeLeft, 0)
        iTextLength = Me.lblTime.Text.Length

        m_bCountdownPreviouslyViewed = True

        SetFormText()
    End Sub

    Private Sub frmCountdown_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If m_oTimer.IsRunning Then
            m_oTimer.StopTimer()
        End If
        If Not m_ofrmCountdown Is Nothing Then
            m_ofrmCountdown = Nothing
        End If
    End Sub

    Private Sub frmCountdown_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oTimer.StartTimer()

        bMenuVisible = True
        AdjustFontSize()

    End Sub

    Public Sub SetFormText()
        Me.Text = DISPLAYTEXT("CountdownTimer")
    End Sub

    Private Sub m_oTimer_TimeChanged() Handles m_oTimer.TimeChanged
        ' Only positive values are shown; zero is handled by TimerStopped, which closes the form.
        If m_oTimer.TimeLeft > 0 Then
            Me.lblTime.Text = m_oTimer.TimeLeft
            If lblTime.Text.Length <> iTextLength Then
                AdjustFontSize()
            End If
            iTextLength = Me.lblTime.Text.Length
        End If
    End Sub

    Private Sub m_oTimer_TimerStopped() Handles m_oTimer.TimerStopped
        ' A stop at zero ends polling and closes the form; a stop with time left is a pause, so
        ' the button shows the play image.
        If m_oTimer.TimeLeft = 0 Then
            EndPolling(False)
            Me.Close()
        Else
            Me.btnStartStop.Image = My.Resources.CountdownPlayWhite
        End If
    End Sub


    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        btnAdd.SuspendLayout()
        m_oTimer.AddTime(5)
        btnAdd.ResumeLayout()
    End Sub

    Private Sub btnSubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubtract.Click
        btnSubtract.SuspendLayout()
        m_oTimer.SubtractTime(5)

        ' Mirrors TimerStopped: if removing 5 seconds leaves exactly zero, polling ends and the
        ' form closes.
        If m_oTimer.TimeLeft = 0 Then
            EndPolling(False)
            Me.Close()
        End If

        btnSubtract.ResumeLayout()
    End Sub

    Private Sub btnStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartStop.Click
        ToggleTimer()

    End Sub

    ''' <summary>
    ''' The button image shows the next action: pause while running, play while stopped.
    ''' </summary>
    Public Sub ToggleTimer()
        If m_oTimer.IsRunning Then
            m_oTimer.StopTimer()
            Me.btnStartStop.Image = My.Resources.CountdownPlayWhite
        Else
            m_oTimer.StartTimer()
            Me.btnStartStop.Image = My.Resources.CountdownPauseWhite
        End If
    End Sub

    Private Sub AdjustFontSize()
        Dim newFont As Font
        ' The font shrinks as the digit count grows. With the menu visible, one digit uses 68
        ' points, two use 48 and three use 38; without it, they use 82, 64 and 52. Going from 10
        ' to 9 changes the length from 2 to 1, so the font grows from 48 to 68.
        Select Case Me.lblTime.Text.Length
            Case 1
                If bMenuVisible Then
                    newFont = New Font(Me.lblTime.Font.FontFamily, 68, Me.lblTime.Font.Style)
                Else
                    newFont = New Font(Me.lblTime.Font.FontFamily, 82, Me.lblTime.Font.Style)
                End If
            Case 2
                If bMenuVisible Then
                    newFont = New Font(Me.lblTime.Font.FontFamily, 48, Me.lblTime.Font.Style)

                Else
                    newFont = New Font(Me.lblTime.Font.FontFamily, 64, Me.lblTime.Font.Style)
                End If
            Case 3
                If bMenuVisible Then
                    newFont = New Font(Me.lblTime.Font.FontFamily, 38, Me.lblTime.Font.Style)

                Else
                    newFont = New Font(Me.lblTime.Font.FontFamily, 52, Me.lblTime.Font.Style)
                End If


        End Select
        Me.lblTime.Font = newFont

    End Sub


End Class
End Namespace
