Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports PowerPointHost
Imports ReceiverSim
Imports TurningPoint

''' <summary>
''' The polling jobs in the running host: vPad connections, the keyboard and simulated input
''' sources, the presenter listener, the special slides during a show and the Insert Slide pies.
''' Modal windows are answered with HandlerTests.Drive.
''' </summary>
Public Class PollingJobsTests
    Implements IClassFixture(Of HostFixture)
    Private ReadOnly Host As AddinHost
    Private ReadOnly Devices As ResponseDevices

    Public Sub New(f As HostFixture)
        Host = f.Host
        Devices = Module_("m_oResponseDevices")
        Host.Execute("new")
    End Sub

    Private Function Slide(index As Integer) As PowerPoint.Slide
        Return Host.App.ActivePresentation.Slides(index)
    End Function

    ''' <summary>The session's responses to a slide's question, "id=answer".</summary>
    Friend Shared Function SessionAnswers(s As PowerPoint.Slide) As String()
        Return CType(Module_("m_oData").CurrentSession, Xml.XmlDocument).SelectNodes("/session/questions/question[@slideid='" & s.Tags("SlideGUID") & "']/responses/response") _
            .Cast(Of Xml.XmlElement).Select(Function(r) r.GetAttribute("id") & "=" & r.InnerText).ToArray()
    End Function

    Friend Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>Sends a line on a client connection and reads what comes back until it holds Expected.</summary>
    Private Shared Function Say(c As Net.Sockets.TcpClient, line As String, expected As String, Optional decode As Func(Of String, String) = Nothing) As String
        Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(line)
        c.GetStream().Write(bytes, 0, bytes.Length)
        Dim got As String = ""
        Pump(Function()
                 If c.Available > 0 Then
                     Dim b(c.Available - 1) As Byte
                     c.GetStream().Read(b, 0, b.Length)
                     got &= Text.Encoding.UTF8.GetString(b)
                 End If
                 Return If(decode Is Nothing, got, decode(got)).Contains(expected)
             End Function)
        Return If(decode Is Nothing, got, decode(got))
    End Function

    ''' <summary>The vPad host's secure replies decrypted with the add-in's key pair.</summary>
    Private Shared Function Secure(replies As String) As String
        Using des As New Security.Cryptography.DESCryptoServiceProvider With {.Key = {1, 2, 3, 4, 5, 6, 7, 8}, .IV = {8, 7, 6, 5, 4, 3, 2, 1}}
            Return String.Join("", Regex.Matches(replies, "vp2SECURE_\|(.*?)_\]").Cast(Of Match).Select(
                Function(m)
                    Dim b() As Byte = Convert.FromBase64String(m.Groups(1).Value)
                    Return Text.Encoding.UTF8.GetString(des.CreateDecryptor().TransformFinalBlock(b, 0, b.Length))
                End Function))
        End Using
    End Function

    ''' <summary>Presses a key in the slide show window, as the keyboard input source reads it.</summary>
    Private Shared Sub Key(digit As Char)
        Dim m As Message = Message.Create(IntPtr.Zero, &H100, New IntPtr(AscW(digit)), IntPtr.Zero)
        CType(Module_("m_oKeystrokes"), Keystrokes).PreFilterMessage(m)
    End Sub

    ''' <summary>Chooses the input source (0 receivers, 1 keyboard, 2 simulated); with answers in the session the add-in
    ''' asks to reset it (Yes) and to save it first (No).</summary>
    Private Sub InputSource(index As Integer)
        Dim reset As Boolean = False
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub() reset = HandlerTests.AnswerBox(If(reset, "No", "Yes")) OrElse reset
            t.Start()
            Host.Execute("press InputSource " & index)
        End Using
    End Sub

#Region "vPad"
    <Fact>
    Public Sub VPadAnswersReachTheChartAndOthersAreRefused()
        Dim oldPort As String = Devices.m_oRDSettings.vPadPortNum
        Devices.m_oRDSettings.vPadPortNum = FreePort().ToString()
        Dim pads As New List(Of Net.Sockets.TcpClient)
        Try
            Devices.InitializevPadHost(True)
            Host.Execute("press FourAnswer")
            Host.Execute("show start")
            For Each entry As String In {"AA0001 1", "AA0002 3", "AA0003 7"}
                Dim pad As New Net.Sockets.TcpClient("127.0.0.1", CInt(Devices.m_oRDSettings.vPadPortNum))
                pads.Add(pad)
                Dim id As String = entry.Split(" "c)(0)
                Say(pad, "vp2HELLO_|" & id & "_]", "vp2ACCEPT")
                ' Secure vPad: each reply is "<ticks>_]<command>"; 7 is out of a four-answer range.
                Dim expected As String = If(id = "AA0003", "vp2MSG_|Invalid response.", "vp2OK_]")
                Assert.Contains(expected, Say(pad, "vp2DATA_|" & id & "_|" & entry.Split(" "c)(1) & "_]", expected, AddressOf Secure))
            Next
            Host.Execute("show next")
            Assert.Equal("1;3;", Slide(1).Tags("Responses"))
            Assert.Equal("1" & vbTab & "0" & vbTab & "1" & vbTab & "0", Slide(1).Tags("ChartStringStd"))
            Assert.Contains("vp2MSG_|Polling is closed.", Say(pads(0), "vp2DATA_|AA0001_|2_]", "Polling", AddressOf Secure))
        Finally
            pads.ForEach(Sub(p) p.Close())
            Host.Execute("show end")
            Devices.StopListening()
            Devices.m_oRDSettings.vPadPortNum = oldPort
        End Try
    End Sub

    ''' <summary>A new vPad port (as the settings window sets it) restarts the host: a connected pad is let go and the new port answers.</summary>
    <Fact>
    Public Sub VPadPortChangeLetsAConnectedPadGo()
        Dim oldPort As String = Devices.m_oRDSettings.vPadPortNum
        Devices.m_oRDSettings.vPadPortNum = FreePort().ToString()
        Dim pads As New List(Of Net.Sockets.TcpClient)
        Try
            Devices.InitializevPadHost(True)
            pads.Add(New Net.Sockets.TcpClient("127.0.0.1", CInt(Devices.m_oRDSettings.vPadPortNum)))
            Say(pads(0), "vp2HELLO_|AA0001_]", "vp2ACCEPT")
            Dim handler As Object = CType(GetType(ResponseDevices.vPadHostAPI).GetField("ClientSockets", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Devices.m_ovPadHost), ArrayList)(0)
            Dim thread As Threading.Thread = handler.GetType().GetField("ClientThread").GetValue(handler)
            Devices.m_oRDSettings.vPadPortNum = FreePort().ToString()
            Devices.InitializevPadHost(True)
            Pump(Function() Not thread.IsAlive)
            Assert.False(thread.IsAlive)
            pads.Add(New Net.Sockets.TcpClient("127.0.0.1", CInt(Devices.m_oRDSettings.vPadPortNum)))
            Assert.Contains("vp2ACCEPT", Say(pads(1), "vp2HELLO_|AA0002_]", "vp2ACCEPT"))
        Finally
            pads.ForEach(Sub(p) p.Close())
            Devices.StopListening()
            Devices.m_oRDSettings.vPadPortNum = oldPort
        End Try
    End Sub
#End Region

#Region "Keyboard and simulated input"
    ''' <summary>Inserts a Priority Ranking slide ranking two answers, Red and Green.</summary>
    Private Sub PriorityRankingSlide()
        HandlerTests.Drive(Sub() Host.Execute("press PriorityRanking"),
                           Function()
                               Dim f As Form = HandlerTests.Dialog("TPInputBox")
                               If f Is Nothing Then Return False
                               HandlerTests.Ctl(f, "txtInput").Text = "2"
                               CType(HandlerTests.Ctl(f, "OK"), Button).PerformClick()
                               Return True
                           End Function)
        Slide(1).Shapes("TPAnswers").TextFrame.TextRange.Text = "Red" & vbCr & "Green"
    End Sub

    <Fact>
    Public Sub SimulatedKeypadsRankWithoutRepeats()
        PriorityRankingSlide()
        Try
            InputSource(2)
            Host.Execute("show start")
            ' Thirty simulated keypads, two ranks each; without duplicates each ranks both answers.
            Pump(Function() Devices.GetResponses().Split(";"c).Count(Function(r) r.Length = 2) = 30, 120)
            Host.Execute("show next")
            Dim answers() As String = SessionAnswers(Slide(1))
            Assert.Equal(30, answers.Length)
            Assert.All(answers, Sub(a) Assert.Matches("^SIM0\d\d=(12|21)$", a))
            Assert.Equal("True", CType(Module_("m_oData").CurrentSession, Xml.XmlDocument).SelectSingleNode("//question[@slideid='" & Slide(1).Tags("SlideGUID") & "']/@priorityranking").Value)
        Finally
            Host.Execute("show end")
            InputSource(0)
        End Try
    End Sub

    <Fact>
    Public Sub KeyboardAnswersFillDemographicComparisonAndComparativeLink()
        Host.Execute("press TeamAssignmentSlide")
        Host.Execute("press FourAnswer")
        Host.Execute("press FourAnswer")
        Host.Execute("select slide 3")
        HandlerTests.Drive(Sub() Host.Execute("press DemographicComparison"),
                           Function()
                               Dim f As Form = HandlerTests.Dialog("frmDemoCompare")
                               If f Is Nothing Then Return False
                               CType(HandlerTests.Ctl(f, "cboDemoSlides"), ComboBox).SelectedIndex = 0
                               CType(HandlerTests.Ctl(f, "cboQuesSlides"), ComboBox).SelectedIndex = 0
                               CType(HandlerTests.Ctl(f, "btnOK"), Button).PerformClick()
                               Return True
                           End Function)
        Host.Execute("select slide 4")
        HandlerTests.Drive(Sub() Host.Execute("press ComparativeLinks"),
                           Function()
                               Dim f As Form = HandlerTests.Dialog("frmCompareSlide")
                               If f Is Nothing Then Return False
                               CType(HandlerTests.Ctl(f, "cboLinkSlides"), ComboBox).SelectedIndex = 1
                               CType(HandlerTests.Ctl(f, "cboSlides"), ComboBox).SelectedIndex = 2
                               CType(HandlerTests.Ctl(f, "btnOK"), Button).PerformClick()
                               Return True
                           End Function)
        Try
            InputSource(1)
            Host.Execute("show start")
            ' Each key is the next keypad: teams 1 1 2 2, then the two questions.
            For Each keys As String In {"1122", "1223", "2243"}
                For Each k As Char In keys
                    Key(k)
                Next
                Host.Execute("show next")
                Host.Execute("show next")
            Next
            Assert.Equal({"SIM001=1", "SIM002=2", "SIM003=2", "SIM004=3"}, SessionAnswers(Slide(2)))
            ' Team 1 answered 1 and 2, team 2 answered 2 and 3 (columns run from the last answer).
            Dim sheet As Graph.DataSheet = CType(Slide(4).Shapes("TPChart").OLEFormat.Object, Graph.Chart).Application.DataSheet
            Assert.Equal({"Team 1", "0", "0", "0.5", "0.5", "Team 2", "0", "0.5", "0.5", "0"},
                         From r In {2, 3} From c In Enumerable.Range(1, 5) Select CStr(sheet.Cells(r, c).Value))
            Assert.Equal(MsoTriStateTrue, CInt(Slide(4).Shapes("TPChart").Visible))
            Host.Execute("show next")
            Assert.Equal({"First Slide", "1", "2", "1", "0", "Second Slide", "0", "2", "1", "1"},
                         Slide(5).Tags("CompCountString").Split({vbCrLf}, StringSplitOptions.None).Skip(1).SelectMany(Function(l) l.Split(vbTab(0))))
        Finally
            Host.Execute("show end")
            InputSource(0)
        End Try
    End Sub
    Private Const MsoTriStateTrue As Integer = -1
#End Region

#Region "Special slides from keypads"
    <Fact>
    Public Sub NumericEssayAndMomentToMomentFromKeypads()
        Dim sim As SimulatedReceiver = PollingTests.StartReceiver()
        Try
            HandlerTests.Drive(Sub() Host.Execute("press NumericResponse"),
                               Function()
                                   Dim f As Form = HandlerTests.Dialog("frmNumericResponse")
                                   If f Is Nothing Then Return False
                                   HandlerTests.Ctl(f, "txtCorrectAnswer").Text = "42"
                                   CType(HandlerTests.Ctl(f, "btnOK"), Button).PerformClick()
                                   Return True
                               End Function)
            Host.Execute("press EssaySlide")
            Host.Execute("press MomentToMoment")
            Host.Execute("show start")
            For Each poll As String() In {({"A1B2C3 42", "A1B2C4 3.5"}), ({"A1B2C3 Hello world", "A1B2C4 Forty-two, said the long essay"})}
                For Each entry As String In poll
                    sim.Feed(entry)
                Next
                Pump(Function() Devices.ResponseCount = 2)
                Host.Execute("show next")
                Host.Execute("show next")
            Next
            Assert.Equal({"A1B2C3=42", "A1B2C4=3.5"}, SessionAnswers(Slide(1)))
            Assert.Equal({"A1B2C3=Hello world", "A1B2C4=Forty-two, said the long essay"}, SessionAnswers(Slide(2)))
            ' Moment to moment: the mean of the keypads' latest keys, one value each polling cycle.
            sim.Feed("A1B2C3 4")
            sim.Feed("A1B2C4 2")
            Pump(Function() CStr(CallByName(Module_("m_oM2MInfo"), "Responses", CallType.Get)).EndsWith(vbTab & "3"))
            Host.Execute("show next")
            Dim m2m As Xml.XmlNode = CType(Module_("m_oData").CurrentSession, Xml.XmlDocument).SelectSingleNode("//question[@slideid='" & Slide(3).Tags("SlideGUID") & "']/responses/m2mdata")
            Assert.EndsWith(vbTab & "3", m2m.InnerText)
        Finally
            PollingTests.StopReceiver(Host, sim)
        End Try
    End Sub

    <Fact>
    Public Sub KeypadsRankOnAPriorityRankingSlide()
        Dim sim As SimulatedReceiver = PollingTests.StartReceiver()
        Try
            PriorityRankingSlide()
            Host.Execute("show start")
            sim.Feed("A1B2C3 12")
            sim.Feed("A1B2C4 21")
            Pump(Function() Devices.ResponseCount = 2)
            Host.Execute("show next")
            ' A multi-digit entry is kept newest key first.
            Assert.Equal({"A1B2C3=21", "A1B2C4=12"}, SessionAnswers(Slide(1)))
        Finally
            PollingTests.StopReceiver(Host, sim)
        End Try
    End Sub

    ''' <summary>
    ''' A ranking sliced by another question's answer (BuildSlicingChartStrings, as the comparison
    ''' slides call it): the keypad that chose the sliced answer ranked 1 first (kept newest key
    ''' first, "321"), so answer 1 gets the first priority weight, as the ranking's own chart counts.
    ''' </summary>
    <Fact>
    Public Sub SlicedRankingCountsEachRankWithItsWeight()
        Const flags As Reflection.BindingFlags = Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Dim field As Reflection.FieldInfo = CM.GetField("m_oDataSlicing", flags)
        Dim t As Type = field.FieldType
        Dim old As Object = field.GetValue(Nothing)
        Dim slicing As ValueType = CType(Activator.CreateInstance(t), ValueType) ' Not Object: Visual Basic copies a boxed structure held as Object.
        t.GetMethod("Clear").Invoke(slicing, Nothing)
        ' The sliced question: the first keypad chose answer 1, the second answer 2.
        t.GetMethod("Add").Invoke(slicing, {"guid", "Question", New String() {"Yes", "No"}, "1;2", False, False})
        t.GetField("SelectedQuestion").SetValue(slicing, 0)
        t.GetField("SelectedAnswer").SetValue(slicing, 0)
        Try
            field.SetValue(Nothing, slicing)
            Dim ps As Object = Module_("m_oSettings").PresentationSettings
            Dim strings As String() = CM.GetMethod("BuildSlicingChartStrings", flags).Invoke(Nothing, {Nothing, 3, "321;123", False, True})
            Assert.Equal(String.Join(vbTab, ps.PRResponse1, ps.PRResponse2, ps.PRResponse3), strings(0))
        Finally
            field.SetValue(Nothing, old)
        End Try
    End Sub

    <Fact>
    Public Sub QuestionAfterAHorseRaceGetsKeypadAnswers()
        Dim sim As SimulatedReceiver = PollingTests.StartReceiver()
        Try
            For Each control As String In {"TeamAssignmentSlide", "HorseRaceSlide", "FourAnswer", "FourAnswer"}
                Host.Execute("press " & control)
            Next
            Host.Execute("show start")
            ' Two keypads a team, then on through the race slide and its racers' builds to the question.
            For Each entry As String In {"A1B2C3 1", "A1B2C4 1", "A1B2C5 2", "A1B2C6 2"}
                sim.Feed(entry)
            Next
            Pump(Function() Devices.ResponseCount = 4)
            Do
                Host.Execute("show next")
            Loop Until Host.App.SlideShowWindows(1).View.Slide.SlideIndex = 3
            Assert.True(CBool(Module_("m_bRaceStarted")))
            For Each entry As String In {"A1B2C3 1", "A1B2C4 2", "A1B2C5 2", "A1B2C6 4"}
                sim.Feed(entry)
            Next
            Pump(Function() Devices.ResponseCount = 4)
            Host.Execute("show next")
            Assert.Equal("1" & vbTab & "2" & vbTab & "0" & vbTab & "1", Slide(3).Tags("ChartStringStd"))
            Assert.Equal({"A1B2C3=1", "A1B2C4=2", "A1B2C5=2", "A1B2C6=4"}, SessionAnswers(Slide(3)))
        Finally
            PollingTests.StopReceiver(Host, sim)
            ' The race lasts until Reset Session: on a later show's last slide it would insert the finish line.
            CM.GetField("m_bRaceStarted").SetValue(Nothing, False)
        End Try
    End Sub

    <Fact>
    Public Sub HorseRaceBeforeAnyPointsStartsOnAClick()
        Dim sim As SimulatedReceiver = PollingTests.StartReceiver()
        Try
            Host.Execute("press TeamAssignmentSlide")
            Host.Execute("press HorseRaceSlide")
            Host.Execute("show start")
            sim.Feed("A1B2C3 1")
            sim.Feed("A1B2C4 2")
            Pump(Function() Devices.ResponseCount = 2)
            Do
                Host.Execute("show next")
            Loop Until Host.App.SlideShowWindows(1).View.Slide.SlideIndex = 2
            ' Both teams are at zero: the leading lane still waits for the presenter's click.
            Dim race As PowerPoint.Sequence = Slide(2).TimeLine.MainSequence
            Dim lane As PowerPoint.Effect = Enumerable.Range(1, race.Count).Select(Function(i) race(i)).First(Function(e) e.Shape.Name = "lane1")
            Assert.Equal(PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, lane.Timing.TriggerType)
        Finally
            PollingTests.StopReceiver(Host, sim)
            CM.GetField("m_bRaceStarted").SetValue(Nothing, False)
            ' The two keypads leave the session's device list, as they came.
            Devices.DeviceData.Initialize()
        End Try
    End Sub
#End Region

#Region "Presenter"
    <Fact>
    Public Sub PresenterWithTheRightCodeDrivesTheShow()
        Dim port As Integer = FreePort()
        Dim combo As ComboBox = Nothing, chosen As Boolean = False
        HandlerTests.Drive(Sub() Host.Press("Settings"),
            Function()
                Dim f As Form = HandlerTests.Dialog("frmSettings")
                If f Is Nothing Then Return False
                HandlerTests.SelectNode(f, "RD")
                HandlerTests.ClickRow(f, "iPhone Presenter Port")
                HandlerTests.TypeValue(f, port.ToString())
                HandlerTests.ClickRow(f, "Enable iPhone Presenter")
                combo = CType(HandlerTests.Ctl(f, "SettingCombo1"), ComboBox)
                combo.SelectedIndex = combo.FindStringExact("True")
                chosen = True
                Return True
            End Function,
            Function()
                ' tmrApply writes the choice once the list has closed.
                If Not chosen OrElse combo.Visible Then Return False
                CType(HandlerTests.Ctl(combo.FindForm(), "btnDone"), Button).PerformClick()
                Return True
            End Function)
        For i As Integer = 1 To 2
            Host.App.ActivePresentation.Slides.Add(i, PowerPoint.PpSlideLayout.ppLayoutText)
        Next
        Dim presenter As New Net.Sockets.TcpClient()
        Try
            Pump(Function()
                     Try
                         presenter.Connect("127.0.0.1", port)
                     Catch ex As Net.Sockets.SocketException
                     End Try
                     Return presenter.Connected
                 End Function)
            Host.Execute("show start")
            Say(presenter, "<challenge code=""4712"" />", "challengeaccepted")
            Assert.True(CBool(Module_("m_bShowPresenterMenu")))  ' the ribbon shows Accept Device
            Assert.Contains("challengewaiting", Say(presenter, "<challengestatus />", "/>"))
            HandlerTests.Drive(Sub() Host.Execute("press AcceptDevice"),
                Function()
                    Dim f As Form = HandlerTests.Dialog("frmAuthentication")
                    If f Is Nothing Then Return False
                    Dim accept As Button = CType(HandlerTests.Ctl(f, "btnAccept"), Button)
                    For Each digit In {"cmbCode1=4", "cmbCode2=7", "cmbCode3=1", "cmbCode4=3"}
                        CType(HandlerTests.Ctl(f, digit.Split("="c)(0)), ComboBox).SelectedIndex = CInt(digit.Split("="c)(1))
                    Next
                    Assert.False(accept.Enabled)
                    CType(HandlerTests.Ctl(f, "cmbCode4"), ComboBox).SelectedIndex = 2
                    Assert.True(accept.Enabled)
                    accept.PerformClick()
                    Return True
                End Function)
            Say(presenter, "<challengestatus />", "challengemet")
            Say(presenter, "<moveforward />", "acknowledge")
            Assert.Equal(2, Host.App.SlideShowWindows(1).View.Slide.SlideIndex)
        Finally
            presenter.Close()
            Host.Execute("show end")
            Devices.m_oRDSettings.EnableiPhonePresenter = False
            Devices.UpdateRDSettings()
            Devices.oIPadPresHost.AcceptData = False
        End Try
    End Sub

    ''' <summary>The vPad presenter's listener on a port already taken reports it and stops instead of failing on every pass.</summary>
    <Fact>
    Public Sub PresenterListenerOnATakenPortStops()
        Using taken As New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Dgram, Net.Sockets.ProtocolType.Udp)
            ' Without address reuse (Mono turns it on for every socket) no other socket can bind the port.
            taken.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReuseAddress, False)
            taken.Bind(New Net.IPEndPoint(Net.IPAddress.Any, 0))
            Dim listener As New ResponseDevices.vPadUDP With {.LocalPort = CType(taken.LocalEndPoint, Net.IPEndPoint).Port}
            Dim errors As Integer = 0
            AddHandler listener.OnError, Sub(e) Threading.Interlocked.Increment(errors)
            listener.Active = True
            Try
                Pump(Function() errors > 0)
                Assert.False(listener.Active)
            Finally
                listener.Active = False
            End Try
        End Using
    End Sub
#End Region

#Region "Receiver settings and scores"
    ''' <summary>A locations section of the receivers' settings: its first receiver's channel is the first receiver's.</summary>
    <Fact>
    Public Sub LocationsSectionSetsTheFirstReceiversChannel()
        Dim file As String = Path.Combine(Path.GetDirectoryName(UserSettings), "responsedevices.xml")
        Dim kept As String = If(IO.File.Exists(file), IO.File.ReadAllText(file), Nothing)
        Try
            IO.File.WriteAllText(file, "<responsedevices><locations><location description=""ResponseCard(R) RF Receiver"" channel=""41"" /></locations></responsedevices>")
            Devices.GetRDSettings()
            Assert.Equal({"41", "26"}, Devices.m_oRDSettings.RecvChannel.Take(2))
        Finally
            If kept Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllText(file, kept)
            Devices.GetRDSettings()
        End Try
    End Sub

    ''' <summary>A wager with no points banked, then a right answer (10 points) changed to a wrong one: the keypad has no points.</summary>
    <Fact>
    Public Sub WageredAnswerChangedToWrongKeepsNoPoints()
        Dim keypad As New ResponseDevices.DeviceInfo("A1B2C3", "3", 0, 0, False, 0, True)
        keypad.SetValues("A1B2C3", "1", 0, 10, True, 1)
        keypad.SetValues("A1B2C3", "2", 0, 0, False, 1, False, True)
        Assert.Equal(0.0, keypad.TotalPoints)
    End Sub

    ''' <summary>A wager with no points banked, then a right answer (10 points) changed to one with no value: the keypad has no points.</summary>
    <Fact>
    Public Sub WageredAnswerChangedToNoValueKeepsNoPoints()
        Dim keypad As New ResponseDevices.DeviceInfo("A1B2C3", "3", 0, 0, False, 0, True)
        keypad.SetValues("A1B2C3", "1", 0, 10, True, 1)
        keypad.SetValues("A1B2C3", "4", 0, 0, False, 1)
        Assert.Equal(0.0, keypad.TotalPoints)
    End Sub
#End Region

#Region "Office language"
    ''' <summary>An answer, then polling closes on a question slide whose TPChart is a picture: the culture set for Office's language is put back.</summary>
    <Fact>
    Public Sub ClosingOnAPictureChartKeepsTheCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Host.Execute("press FourAnswer")
        Dim chart As PowerPoint.Shape = Slide(1).Shapes("TPChart")
        Dim picture As PowerPoint.Shape = Slide(1).Shapes.AddPicture(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FusionCharts", "2DBar.bmp"), Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, chart.Left, chart.Top, chart.Width, chart.Height)
        chart.Delete()
        picture.Name = "TPChart"
        Environment.SetEnvironmentVariable("OFFICE_STUB_LCID", If(culture.LCID = 1031, "1036", "1031"))
        Try
            InputSource(1)
            Host.Execute("show start")
            Key("2"c)
            Host.Execute("show next")
            Assert.Equal("1", Slide(1).Tags("TotalResponses"))
            Assert.Equal(culture.LCID, Threading.Thread.CurrentThread.CurrentCulture.LCID)
        Finally
            Environment.SetEnvironmentVariable("OFFICE_STUB_LCID", Nothing)
            Host.Execute("show end")
            InputSource(0)
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>A ranking slide without its group id is shown: the culture set for Office's language is put back.</summary>
    <Fact>
    Public Sub RankingSlideWithoutGroupKeepsTheCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Host.Execute("press FourAnswer")
        Slide(1).Tags.Add("SlideType", "R")
        Environment.SetEnvironmentVariable("OFFICE_STUB_LCID", If(culture.LCID = 1031, "1036", "1031"))
        Try
            Host.Execute("show start")
            Assert.Equal(culture.LCID, Threading.Thread.CurrentThread.CurrentCulture.LCID)
        Finally
            Environment.SetEnvironmentVariable("OFFICE_STUB_LCID", Nothing)
            Host.Execute("show end")
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
#End Region

#Region "Insert Slide"
    <Fact>
    Public Sub PieSlidesGetTheirOwnChart()
        Host.Execute("press ThreeDPieSlide")
        Host.Execute("press DistributedPieSlide")
        Assert.Equal(CStr(Charts.TPChartType.Pie), Slide(1).Shapes("TPChart").Tags("ChartType"))
        Assert.Equal(CStr(Charts.TPChartType.DisPie), Slide(2).Shapes("TPChart").Tags("ChartType"))
    End Sub

    ''' <summary>A Graph chart (3 series over 4 categories) built by category is one step a category.</summary>
    <Fact>
    Public Sub ChartBuiltByCategoryTakesOneStepPerCategory()
        Dim chart As PowerPoint.Shape = Host.App.ActivePresentation.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutText).Shapes.AddOLEObject(ClassName:="MSGraph.Chart")
        chart.AnimationSettings.ChartUnitEffect = PowerPoint.PpChartUnitEffect.ppAnimateByCategory
        Assert.Equal(4, CInt(CM.GetMethod("CountChartBuilds").Invoke(Nothing, {chart})))
    End Sub
#End Region
End Class

''' <summary>
''' Web polling: the presenter signs in at the ResponseWare stand-in (stubs/Servers, webpadhost.asmx)
''' and opens a session; participants join and answer through the server.
''' </summary>
Public Class WebPollingTests
    Implements IClassFixture(Of LmsFixture)
    Private ReadOnly Fx As LmsFixture

    Public Sub New(f As LmsFixture)
        Fx = f
        Fx.Host.Execute("new")
    End Sub

    ''' <summary>A participant's call to the server (what a browser or phone sends).</summary>
    Private Function Participant(op As String, ParamArray args() As String) As String
        Dim body As New Text.StringBuilder()
        For i As Integer = 0 To args.Length - 1 Step 2
            body.AppendFormat("<{0}>{1}</{0}>", args(i), Security.SecurityElement.Escape(args(i + 1)))
        Next
        Using w As New Net.WebClient()
            w.Headers.Add("Content-Type", "text/xml; charset=utf-8")
            w.Headers.Add("SOAPAction", """http://alvatra.com/webservices/" & op & """")
            Dim reply As String = w.UploadString(Fx.Url & "/webpadhost.asmx",
                "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><" & op & " xmlns=""http://alvatra.com/webservices/"">" & body.ToString() & "</" & op & "></soap:Body></soap:Envelope>")
            Return Regex.Match(reply, "<" & op & "Result>(.*?)</" & op & "Result>").Groups(1).Value
        End Using
    End Function

    <Fact>
    Public Sub ParticipantsAnswersReachTheChartAndSession()
        Dim devices As ResponseDevices = Module_("m_oResponseDevices")
        Dim session As String = Nothing
        Try
            HandlerTests.Drive(Sub() Fx.Host.Press("ResponseWareWeb"),
                Function()
                    Dim f As Form = HandlerTests.Dialog("frmRWPoll")
                    If f Is Nothing Then Return False
                    CType(HandlerTests.Ctl(f, "btnChangeURL"), Button).PerformClick()
                    HandlerTests.Ctl(f, "txtURL").Text = Fx.Url.Replace("http://", "")
                    CType(HandlerTests.Ctl(f, "optAllowGuests"), RadioButton).PerformClick()
                    HandlerTests.Ctl(f, "txtUserName").Text = "jsmith"
                    HandlerTests.Ctl(f, "txtPassword").Text = "teach123"
                    CType(HandlerTests.Ctl(f, "btnLogin"), Button).PerformClick()
                    If HandlerTests.Ctl(f, "pnlAgreement").Visible Then
                        CType(HandlerTests.Ctl(f, "chkAgree"), CheckBox).Checked = True
                        CType(HandlerTests.Ctl(f, "btnAccept"), Button).PerformClick()
                    End If
                    session = HandlerTests.Ctl(f, "lblSessionID").Text
                    CType(HandlerTests.Ctl(f, "btnClose"), Button).PerformClick()
                    Return True
                End Function)
            Assert.Matches("^\w{6}$", session)
            Fx.Host.Execute("press FourAnswer")
            Fx.Host.Execute("show start")
            For Each p In {"W1=1", "W2=3"}
                Dim id As String = p.Split("="c)(0)
                Assert.Equal("Joined", Participant("JoinSession", "SessionID", session, "DeviceID", id, "FirstName", "Ann", "LastName", id, "UserID", ""))
            Next
            ' The presenter accepts the new devices while polling, then their answers count.
            For Each p In {"W1=1", "W2=3"}
                Pump(Function() Participant("SendResponse", "SessionID", session, "DeviceID", p.Split("="c)(0), "Response", p.Split("="c)(1)) = "Success", 30)
            Next
            Pump(Function() devices.ResponseCount = 2, 30)
            Fx.Host.Execute("show next")
            Dim s As PowerPoint.Slide = Fx.Host.App.ActivePresentation.Slides(1)
            Assert.Equal("1" & vbTab & "0" & vbTab & "1" & vbTab & "0", s.Tags("ChartStringStd"))
            Assert.Equal({"W1=1", "W2=3"}, PollingJobsTests.SessionAnswers(s))
        Finally
            Fx.Host.Execute("show end")
            If devices.m_oWebPadHost IsNot Nothing Then devices.m_oWebPadHost.Disconnect()
        End Try
    End Sub

    ''' <summary>Only "ajsmith" has accepted the agreement: "jsmith" signing in is shown it.</summary>
    <Fact>
    Public Sub AgreementIsShownToAUserWhoHasNotAcceptedIt()
        Dim devices As ResponseDevices = Module_("m_oResponseDevices")
        Dim agreed As String = devices.m_oRDSettings.AgreedUsers
        Dim shown As Boolean
        Try
            devices.m_oRDSettings.AgreedUsers = ";ajsmith"
            HandlerTests.Drive(Sub() Fx.Host.Press("ResponseWareWeb"),
                Function()
                    Dim f As Form = HandlerTests.Dialog("frmRWPoll")
                    If f Is Nothing Then Return False
                    CType(HandlerTests.Ctl(f, "btnChangeURL"), Button).PerformClick()
                    HandlerTests.Ctl(f, "txtURL").Text = Fx.Url.Replace("http://", "")
                    CType(HandlerTests.Ctl(f, "optAllowGuests"), RadioButton).PerformClick()
                    HandlerTests.Ctl(f, "txtUserName").Text = "jsmith"
                    HandlerTests.Ctl(f, "txtPassword").Text = "teach123"
                    CType(HandlerTests.Ctl(f, "btnLogin"), Button).PerformClick()
                    shown = HandlerTests.Ctl(f, "pnlAgreement").Visible
                    CType(HandlerTests.Ctl(f, "btnClose"), Button).PerformClick()
                    Return True
                End Function)
            Assert.True(shown)
        Finally
            devices.m_oRDSettings.AgreedUsers = agreed
            If devices.m_oWebPadHost IsNot Nothing Then devices.m_oWebPadHost.Disconnect()
        End Try
    End Sub
End Class
