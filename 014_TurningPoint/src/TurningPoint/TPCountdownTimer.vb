Namespace TurningPoint
''' <summary>
''' Counts down in whole seconds on a Windows Forms timer, so ticks and events run on the UI thread.
''' The tick and the add and subtract methods keep TimeLeft between MinimumTime and MaximumTime.
''' </summary>
Public Class TPCountdownTimer

    WithEvents oTimer As System.Windows.Forms.Timer
    Private dTimeLeft As Double
    Private bIsRunning As Boolean
    Private dMinTime As Double
    Private dMaxTime As Double

    ''' <summary>
    ''' InitialTime is taken as given and is not clamped to the default range of 0 to 999.
    ''' </summary>
    Public Sub New(ByVal InitialTime As Double)
        dTimeLeft = InitialTime
        oTimer = New System.Windows.Forms.Timer
        ' One tick per 1000 ms, and each tick removes 1 from TimeLeft, which keeps it in seconds.
        oTimer.Interval = 1000
        dMinTime = 0
        dMaxTime = 999
    End Sub

    ''' <summary>
    ''' Returns the time left on the timer in seconds
    ''' </summary>
    Public ReadOnly Property TimeLeft() As Double
        Get
            Return dTimeLeft
        End Get
    End Property

    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return bIsRunning
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the minimum time that this timer can be set to
    ''' </summary>
    Public Property MinimumTime() As Double
        Get
            Return dMinTime
        End Get
        Set(ByVal value As Double)
            ' Changing either limit does not re-clamp the current TimeLeft.
            dMinTime = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the max time that this timer can be set to
    ''' </summary>
    Public Property MaximumTime() As Double
        Get
            Return dMaxTime
        End Get
        Set(ByVal value As Double)
            dMaxTime = value
        End Set
    End Property

#Region "Public Events"

    Public Event TimerStarted()
    Public Event TimerStopped()
    Public Event TimerPaused()
    Public Event TimerResumed()
    Public Event TimeChanged()

#End Region

#Region "Private members and functions"

    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        dTimeLeft = dTimeLeft - 1
        If dTimeLeft <= dMinTime Then
            ' StopTimer raises TimerStopped before TimeLeft is clamped. A fractional start such as
            ' 0.5 is still -0.5 inside that handler, and TimeChanged then sees the clamped value.
            StopTimer()
            dTimeLeft = dMinTime
        End If
        RaiseEvent TimeChanged()
    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Adds time to the current timer based on the max time value
    ''' </summary>
    Public Sub AddTime(ByVal TimeToAdd As Double)
        If dTimeLeft + TimeToAdd >= dMaxTime Then
            dTimeLeft = dMaxTime
        Else
            dTimeLeft = dTimeLeft + TimeToAdd
        End If
        RaiseEvent TimeChanged()
    End Sub

    ''' <summary>
    ''' Subtracts time from the current timer based on the minimum time valu
    ''' </summary>
    Public Sub SubtractTime(ByVal TimeToSubtract As Double)
        If dTimeLeft - TimeToSubtract <= dMinTime Then
            dTimeLeft = dMinTime
        Else
            dTimeLeft = dTimeLeft - TimeToSubtract
        End If
        RaiseEvent TimeChanged()
    End Sub

    ''' <summary>
    ''' Starts the timer from its current value
    ''' </summary>
    Public Sub StartTimer()
        If Not oTimer Is Nothing Then
            oTimer.Start()
            bIsRunning = True
            RaiseEvent TimerStarted()
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer
    ''' </summary>
    Public Sub StopTimer()
        If Not oTimer Is Nothing Then
            oTimer.Stop()
            bIsRunning = False
            RaiseEvent TimerStopped()
        End If
    End Sub

    ''' <summary>
    ''' Pauses the current timer
    ''' </summary>
    Public Sub PauseTimer()
        If Not oTimer Is Nothing Then
            ' Pause and stop both keep TimeLeft and differ only in the event raised, so StartTimer
            ' after a stop continues from the remaining time.
            oTimer.Stop()
            bIsRunning = False
            RaiseEvent TimerPaused()
        End If
    End Sub

    ''' <summary>
    ''' Resumes the timer from a paused state
    ''' </summary>
    Public Sub ResumeTimer()
        If Not oTimer Is Nothing Then
            oTimer.Start()
            bIsRunning = True
            RaiseEvent TimerResumed()
        End If
    End Sub

#End Region

End Class
End Namespace
