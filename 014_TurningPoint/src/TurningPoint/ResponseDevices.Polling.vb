Imports System.Text
Imports PriteRo.PriteRo

Namespace TurningPoint
''' <summary>
''' ResponseDevices' start and its polling commands: opening and closing a poll on the receivers
''' (and the vPad and web connections that share its settings), the question-comment list, and
''' the vPad protocol words the vPad data handler answers.
''' </summary>
Partial Public Class ResponseDevices

#Region "vPad protocol"
    ' Every vPad command is a word, then "_|" before each parameter, then "_]" (see
    ' kVPadParameterDelimiter and kVPadCommandDelimiter).
    Private Const kVPadSecure As String = "vp2SECURE"
    Private Const kVPadHello As String = "vp2HELLO"
    Private Const kVPadGoodbye As String = "vp2GOODBYE"
    Private Const kVPadData As String = "vp2DATA"
    Private Const kVPadQuestion As String = "vp2QUESTION"
    Private Const kVPadFlag As String = "vp2FLAG"
    Private Const kVPadCommand As String = "vp2COMMAND"
    Private Const kVPadUserInfo As String = "vp2USERINFO"
    Private Const kVPadInfo As String = "vp2INFO"
    Private Const kVPadPing As String = "vp2PING"
    Private Const kVPadGetQuestion As String = "vp2GETQUESTION"
    ' Log-in words of the first vPad version; they are answered with "incompatible version".
    Private Const kVPadRequestIDActivated As String = "vpREQUESTIDACTIVATED"
    Private Const kVPadRequestIDNotActivated As String = "vpREQUESTIDNOTACTIVATED"
    Private Const kVPadCheckIDActivated As String = "vpCHECKIDACTIVATED"
    Private Const kVPadCheckIDNotActivated As String = "vpCHECKIDNOTACTIVATED"
    ' vLinks (a classroom hub that forwards its own keypads over the vPad connection).
    Private Const kvLinksHello As String = "vl2HELLO"
    Private Const kvLinksData As String = "vl2DATA"
    Private Const kvLinksFeedback As String = "vl2FEEDBACK"
    Private Const kvLinksUserInfo As String = "vl2USERINFO"
    Private Const kvLinksCapacityChange As String = "vl2CAPACITY"
    ''' <summary>Sent by either side just before it closes a vPad connection.</summary>
    Friend Const kVPadDisconnectString As String = "#?$%Command:Disconnect%$?#"
#End Region

    ' The key pair of frmProxySettings and WebPadHost.
    Private ReadOnly bKey As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
    Private ReadOnly bIV As Byte() = {8, 7, 6, 5, 4, 3, 2, 1}

    ''' <summary>
    ''' Question comments received during the show, each "[DeviceID Time_]" then the text.
    ''' </summary>
    Public FeedbackList As New List(Of String)

    Public Sub New()
        DES = New DESEncryption(bKey, bIV)
        USERAPPDATA = m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData)
        COMMONAPPDATA = m_oSettings.GetPath(Settings.TurningPointPaths.CommonAppData)

        m_oRDSettings.Initialize()
        DeviceData.Initialize()
        _NewPollItems = New List(Of NewPollItem)
        FeedbackListLimit = New List(Of String)
        m_oChannels = New ArrayList
        m_ovLinksCaps = New List(Of Integer)
        m_ovLinksIndex = New List(Of Integer)
        oLicenses = New SortedList(Of String, String)
        m_oRPInfoCollection = New SortedList(Of String, RemotePollInfo)
        m_ovPadData = New List(Of vPadData)
        m_oRPMonitorData = New List(Of RPMonitorData)
        m_ovPads.Initialize()
        m_oRPMonitors.Initialize()
        m_oWebvPadList = New List(Of String)
        ReDim m_svPadBuffer(0)
        ReDim m_sRPMonitorBuffer(0)
        tsDisconnected = TimeSpan.FromSeconds(30)
        _LowAnswerNumber = 1
        _HighAnswerNumber = 10
        _ResponsesAllowedPerDevice = 1

        tmrUpdateDevices = New System.Windows.Forms.Timer
        tmrUpdateDevices.Interval = 250
        tmrProcessvPadData = New System.Windows.Forms.Timer
        tmrProcessvPadData.Interval = 100
        tmrProcessRPMonitorData = New System.Windows.Forms.Timer
        tmrProcessRPMonitorData.Interval = 500
        tmrManageRPInfo = New System.Windows.Forms.Timer
        tmrManageRPInfo.Interval = 5000

        ' The presenter listener takes its port, name and switch from the settings read next.
        oIPadPresHost = New iPhonePresenter
        GetRDSettings()

        m_oGarmeNex = New PriteRo.PriteRo
        UpdateDevices()

        InitializevPadHost(m_oRDSettings.vPadEnabled)
        InitializeRPMonitorHost(m_oRDSettings.EnableRPMonitor)
    End Sub

    ''' <summary>Re-reads the attached receivers, their licences and the capacity.</summary>
    Public Sub RefreshDevices()
        UpdateDevices()
    End Sub

    ''' <summary>
    ''' Between polls the receivers only take keypad log-ins (user data), like the activation
    ''' wizard's listening.
    ''' </summary>
    Public Sub ListenForUserData()
        If _PollingOpen Then Exit Sub
        Dim bListen As Boolean = False
        For i As Integer = 0 To m_oGarmeNex.Count - 1
            If Not CBool(m_oGarmeNex.LegacyDevice(i)) Then
                m_oGarmeNex.ReceiveMode(i) = Global.PriteRo.GarmeNexs.ReceiverModes.UserData
                bListen = True
            End If
        Next
        m_oGarmeNex.AcceptKeypadUserData = True
        If bListen Then m_oGarmeNex.StartPolling(-1)
    End Sub

    ''' <summary>
    ''' Opens a poll. NumResponses above 1 makes a multiple-response poll; Low..High is the range
    ''' of answers accepted (0..High-1 for StandardZero). Test collects raw items for the settings
    ''' window's poll test, Registration hands responses to the registration form. NumericResponse
    ''' and RevealType (essay) choose the receivers' text entry mode for Textual slides.
    ''' </summary>
    Public Sub StartPolling(ByVal SlideType As SlideTypes, ByVal NumResponses As Integer, ByVal AllowDuplicates As Boolean, _
                            ByVal LowAnswer As Integer, ByVal HighAnswer As Integer, ByVal Test As Boolean, _
                            ByVal Registration As Boolean, ByVal NumericResponse As Boolean, ByVal RevealType As Boolean)
        Dim iMode As Integer
        Dim iAdvanced As Integer = AdvancedReceiverModes.None

        _Test = Test
        _Registration = Registration
        If _Test Then _NewPollItems.Clear()
        StartResponseData(SlideType, NumResponses, AllowDuplicates, LowAnswer, HighAnswer)

        iMode = Global.PriteRo.GarmeNexs.ReceiverModes.KeyData Or Global.PriteRo.GarmeNexs.ReceiverModes.UserData Or _
                Global.PriteRo.GarmeNexs.ReceiverModes.QuestionData Or Global.PriteRo.GarmeNexs.ReceiverModes.PresenterData
        Select Case _PollMode
            Case PollingMode.pmText
                iMode = iMode Or Global.PriteRo.GarmeNexs.ReceiverModes.AlphaData
                If NumericResponse Then
                    iAdvanced = AdvancedReceiverModes.Numeric
                ElseIf RevealType Then
                    iAdvanced = AdvancedReceiverModes.Essay
                Else
                    iAdvanced = AdvancedReceiverModes.Alpha
                End If
            Case PollingMode.pmMulti
                iMode = iMode Or Global.PriteRo.GarmeNexs.ReceiverModes.MultiDigitData
                iAdvanced = AdvancedReceiverModes.MultRespNumeric
        End Select

        m_oGarmeNex.EndPolling()
        m_oGarmeNex.AllowDuplicates = _AllowDuplicates
        m_oGarmeNex.ZeroBased = _ZeroBased
        For i As Integer = 0 To m_oGarmeNex.Count - 1
            m_oGarmeNex.ReceiveMode(i) = iMode
            m_oGarmeNex.AdvancedReceiveMode(i) = iAdvanced
        Next
        m_oGarmeNex.AcceptKeypadUserData = True

        _PollingStartTime = Date.Now.Ticks
        _PollingEndTime = 0
        _PollingOpen = True
        m_oGarmeNex.StartPolling(iMode)

        If Not _Test Then SendPollMode()
        StartPolling_RWW()
    End Sub

    ''' <summary>
    ''' The question's response data as a poll opens: answer range, responses per device and poll
    ''' mode that ResponseHandler reads, and the devices' answers reset for the next question
    ''' (receiver polls and the keyboard / simulated input source).
    ''' </summary>
    Public Sub StartResponseData(ByVal SlideType As SlideTypes, ByVal NumResponses As Integer, ByVal AllowDuplicates As Boolean, _
                                 ByVal LowAnswer As Integer, ByVal HighAnswer As Integer)
        _ResponsesAllowedPerDevice = Math.Max(1, NumResponses)
        _AllowDuplicates = AllowDuplicates
        _LowAnswerNumber = LowAnswer
        _HighAnswerNumber = HighAnswer
        _ZeroBased = (SlideType = SlideTypes.StandardZero)
        Select Case SlideType
            Case SlideTypes.Textual
                _PollMode = PollingMode.pmText
            Case SlideTypes.Moment2Moment
                _PollMode = PollingMode.pmMtoM
            Case Else
                If _ResponsesAllowedPerDevice > 1 Then
                    _PollMode = PollingMode.pmMulti
                Else
                    _PollMode = PollingMode.pmSingle
                End If
        End Select
        DeviceData.ResetDevices()
        DeviceData.ResponseType = ResponseType.SingleDigit
    End Sub

    ''' <summary>
    ''' Web devices get the open poll's mode (when a poll opens, or when the web session starts while one is open).
    ''' </summary>
    Public Sub StartPolling_RWW()
        If Not _PollingOpen Then Exit Sub
        If m_oWebPadHost IsNot Nothing AndAlso m_oWebPadHost.IsConnected Then
            ' Web participants see the slide's question and answers.
            m_oWebPadHost.Question = GetSlideQuestion(m_oCurrentShowSlide)
            Dim oAnswers As New List(Of String)
            Try
                Dim oText As Microsoft.Office.Interop.PowerPoint.TextRange = m_oCurrentShowSlide.Shapes.Item("TPAnswers").TextFrame.TextRange
                For i As Integer = 1 To oText.Paragraphs(-1, -1).Count
                    oAnswers.Add(oText.Paragraphs(i, 1).Text.Replace(vbCr, "").Trim)
                Next
            Catch ex As Exception
            End Try
            m_oWebPadHost.Answers = oAnswers.ToArray
            m_oWebPadHost.StartPolling(_PollMode, _ResponsesAllowedPerDevice, _ZeroBased, _LowAnswerNumber, _HighAnswerNumber)
        End If
    End Sub

    ''' <summary>
    ''' Closes the poll: the receivers stop, vPads are told, and the keypads go back to listening
    ''' for log-ins.
    ''' </summary>
    Public Sub EndPolling()
        If _PollingOpen Then _PollingEndTime = Date.Now.Ticks
        _PollingOpen = False
        m_oGarmeNex.EndPolling()
        Dim eMode As PollingMode = _PollMode
        _PollMode = PollingMode.pmSilent
        If Not _Test AndAlso m_ivPadConnectionsAllocated > 0 Then SendPollMode()
        _PollMode = eMode
        _Test = False
        _Registration = False
        ListenForUserData()
    End Sub

    ''' <summary>Speed scoring restarts its clock when the countdown starts.</summary>
    Public Sub ResetPollingTime()
        _PollingStartTime = Date.Now.Ticks
    End Sub

    ''' <summary>Times of a poll read back from a saved session.</summary>
    Public Sub SetPollingStartTime(ByVal StartTime As Long)
        _PollingStartTime = StartTime
    End Sub

    Public Sub SetPollingEndTime(ByVal EndTime As Long)
        _PollingEndTime = EndTime
    End Sub

    Public Sub ClearFeedbackList()
        FeedbackList.Clear()
    End Sub

    ''' <summary>
    ''' The question as participants see it: the slide's question alias, else the text of its
    ''' TPQuestion shape.
    ''' </summary>
    Public Function GetSlideQuestion(ByVal CurSlide As Microsoft.Office.Interop.PowerPoint.Slide) As String
        If CurSlide Is Nothing Then Return ""
        Try
            If CurSlide.Tags.Item("QuestionAlias") <> "" Then Return CurSlide.Tags.Item("QuestionAlias")
            Return CurSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text.Replace(vbCr, " ").Trim
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' A vLinks hub shows the current question and its answers on its own display:
    ''' "vp2QNA_|question_|answer 1_|...answer n_]".
    ''' </summary>
    Private Sub SendvLinksQnA(ByVal CID As Integer)
        If m_oCurrentShowSlide Is Nothing Then Exit Sub
        Dim oText As New StringBuilder("vp2QNA" & kVPadParameterDelimiter & GetSlideQuestion(m_oCurrentShowSlide))
        Try
            Dim oAnswers As Microsoft.Office.Interop.PowerPoint.TextRange = m_oCurrentShowSlide.Shapes.Item("TPAnswers").TextFrame.TextRange
            For i As Integer = 1 To oAnswers.Paragraphs(-1, -1).Count
                oText.Append(kVPadParameterDelimiter & oAnswers.Paragraphs(i, 1).Text.Replace(vbCr, "").Trim)
            Next
        Catch ex As Exception
        End Try
        oText.Append(kVPadCommandDelimiter)
        Send(CID, oText.ToString, False)
    End Sub

    ''' <summary>A presenter card's key is carried out on the UI thread.</summary>
    Private Sub tmrUpdateDevices_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrUpdateDevices.Tick
        ProcessPresenterCardCmd()
    End Sub

End Class
End Namespace
