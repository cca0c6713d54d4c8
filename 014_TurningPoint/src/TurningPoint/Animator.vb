Imports TurningPoint.Animation.Property

Namespace TurningPoint.Animation
''' <summary>
''' Moves an IntegerProperty from one value to another over Duration milliseconds on the UI
''' thread, then raises animationStopped. With ReverseOnStop the next startAnimation runs the
''' other way, so one Animator expands and collapses a form in turn.
''' </summary>
Public Class Animator
    Public Event animationStopped()

    Public ReverseOnStop As Boolean

    Private ReadOnly m_oProperty As IntegerProperty
    Private m_iFrom As Integer
    Private m_iTo As Integer
    Private ReadOnly m_iDuration As Integer
    Private m_dtStart As Date
    Private WithEvents m_tmrStep As New System.Windows.Forms.Timer

    Public Sub New(ByVal AnimatedProperty As IntegerProperty, ByVal FromValue As Integer, ByVal ToValue As Integer, ByVal Duration As Integer)
        m_oProperty = AnimatedProperty
        m_iFrom = FromValue
        m_iTo = ToValue
        m_iDuration = Math.Max(1, Duration)
        m_tmrStep.Interval = 15
    End Sub

    Public Sub startAnimation()
        m_dtStart = Date.Now
        m_oProperty.Value = m_iFrom
        m_tmrStep.Start()
    End Sub

    Private Sub m_tmrStep_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_tmrStep.Tick
        Dim dFraction As Double = (Date.Now - m_dtStart).TotalMilliseconds / m_iDuration
        If dFraction >= 1 Then
            m_tmrStep.Stop()
            m_oProperty.Value = m_iTo
            If ReverseOnStop Then
                Dim iTemp As Integer = m_iFrom
                m_iFrom = m_iTo
                m_iTo = iTemp
            End If
            RaiseEvent animationStopped()
        Else
            m_oProperty.Value = m_iFrom + CInt((m_iTo - m_iFrom) * dFraction)
        End If
    End Sub
End Class
End Namespace
