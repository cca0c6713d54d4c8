Imports PriteRo.PriteRo

Namespace TurningPoint
''' <summary>
''' Input source for polling without receivers: "Keyboard keys" (each digit pressed during the
''' show is one more simulated keypad's answer) and "Simulated data" (random answers arrive on a
''' timer while polling is open). Responses are handed to ResponseDevices.ResponseHandler, which
''' stores them as it stores receiver responses.
''' </summary>
Public Class KeySimData

    Public Event NewResponse(ByVal DeviceID As String, ByVal Response As String)

    Private m_bPollingOpen As Boolean
    Private m_bSimulated As Boolean
    Private m_iNumResponses As Integer = 1
    Private m_bAllowDuplicates As Boolean
    Private m_iMinAnswer As Integer = 1
    Private m_iMaxAnswer As Integer = 10
    Private m_bZeroBased As Boolean
    Private m_iResponseCount As Integer
    Private m_iNextDevice As Integer
    Private m_lPollingStartTime As Long
    Private m_lPollingEndTime As Long
    Private m_oRandom As New Random
    Private WithEvents m_tmrSimulate As New System.Windows.Forms.Timer

    ''' <summary>Simulated keypads, at most this many in one poll.</summary>
    Public Const kSimulatedDevices As Integer = 30

    Public ReadOnly Property PollingOpen() As Boolean
        Get
            Return m_bPollingOpen
        End Get
    End Property

    ''' <summary>Keypads that have answered this question, counted as ResponseDevices stores them.</summary>
    Public ReadOnly Property ResponseCount() As Integer
        Get
            Return m_oResponseDevices.ResponseCount
        End Get
    End Property

    Public ReadOnly Property PollingStartTime() As Long
        Get
            Return m_lPollingStartTime
        End Get
    End Property

    Public ReadOnly Property PollingEndTime() As Long
        Get
            Return m_lPollingEndTime
        End Get
    End Property

    ''' <summary>
    ''' Opens polling. Simulated picks random answers from MinAnswer..MaxAnswer (0..MaxAnswer-1
    ''' when ZeroBased); NumResponses answers per keypad, duplicates only when AllowDuplicates.
    ''' </summary>
    Public Sub StartPolling(ByVal Simulated As Boolean, ByVal NumResponses As Integer, ByVal AllowDuplicates As Boolean, _
                            ByVal MinAnswer As Integer, ByVal MaxAnswer As Integer, ByVal ZeroBased As Boolean)
        m_bSimulated = Simulated
        m_iNumResponses = Math.Max(1, NumResponses)
        m_bAllowDuplicates = AllowDuplicates
        m_iMinAnswer = Math.Max(1, MinAnswer)
        m_iMaxAnswer = Math.Max(m_iMinAnswer, MaxAnswer)
        m_bZeroBased = ZeroBased
        m_iResponseCount = 0
        m_iNextDevice = 0
        m_lPollingStartTime = Date.Now.Ticks
        m_lPollingEndTime = 0
        m_oResponseDevices.StartResponseData(IIf(ZeroBased, ResponseDevices.SlideTypes.StandardZero, ResponseDevices.SlideTypes.Standard), _
                                             m_iNumResponses, AllowDuplicates, MinAnswer, MaxAnswer)
        m_bPollingOpen = True
        If m_bSimulated Then
            m_tmrSimulate.Interval = 250
            m_tmrSimulate.Start()
        End If
    End Sub

    Public Sub EndPolling()
        m_tmrSimulate.Stop()
        If m_bPollingOpen Then m_lPollingEndTime = Date.Now.Ticks
        m_bPollingOpen = False
    End Sub

    Public Sub ResetPollingTime()
        m_lPollingStartTime = Date.Now.Ticks
    End Sub

    Public Sub Clear()
        EndPolling()
        m_iResponseCount = 0
        m_iNextDevice = 0
        m_lPollingStartTime = 0
        m_lPollingEndTime = 0
    End Sub

    ''' <summary>
    ''' One key press: the next simulated keypad answers Response.
    ''' </summary>
    Public Sub AddResponse(ByVal Response As String)
        If Not m_bPollingOpen Then Exit Sub
        m_iNextDevice += 1
        Send(DeviceName(m_iNextDevice), Response)
    End Sub

    Private Function DeviceName(ByVal Index As Integer) As String
        Return "SIM" & Index.ToString("000")
    End Function

    Private Sub Send(ByVal DeviceID As String, ByVal Response As String)
        m_oResponseDevices.ResponseHandler(Me, New TTDeviceDataArgs("KeySim", DeviceID, Response))
        m_iResponseCount += 1
        RaiseEvent NewResponse(DeviceID, Response)
    End Sub

    ''' <summary>
    ''' Each tick one simulated keypad gives its NumResponses answers, until every keypad has.
    ''' </summary>
    Private Sub m_tmrSimulate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_tmrSimulate.Tick
        If Not m_bPollingOpen Then
            m_tmrSimulate.Stop()
            Exit Sub
        End If
        If m_iResponseCount >= kSimulatedDevices * m_iNumResponses Then
            m_tmrSimulate.Stop()
            Exit Sub
        End If
        Dim iDevice As Integer = (m_iResponseCount \ m_iNumResponses) + 1
        Dim iSpan As Integer = m_iMaxAnswer - m_iMinAnswer + 1
        Dim iFirst As Integer = m_oRandom.Next(iSpan)
        For iRound As Integer = 0 To m_iNumResponses - 1
            ' Without duplicates a keypad's later answers step on from its first one.
            Dim iAnswer As Integer = m_iMinAnswer + If(m_bAllowDuplicates, m_oRandom.Next(iSpan), (iFirst + iRound) Mod iSpan)
            If m_bZeroBased Then iAnswer -= 1
            Send(DeviceName(iDevice), iAnswer.ToString)
        Next
    End Sub
End Class
End Namespace
