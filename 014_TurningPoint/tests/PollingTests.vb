Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports PowerPointHost
Imports ReceiverSim

''' <summary>
''' The add-in's core job: a question slide polls the keypads while the slide show is on it, and
''' closing the poll puts the responses into the slide's chart, its response counter and the
''' session. The keypads answer through a simulated (unlicensed) HID receiver of stubs/Receiver.
''' </summary>
Public Class PollingTests
    Implements IClassFixture(Of HostFixture)
    Private ReadOnly Host As AddinHost

    Public Sub New(f As HostFixture)
        Host = f.Host
        Host.Execute("new")
    End Sub



    ''' <summary>Runs a call that may show a message box, answered OK as a user would.</summary>
    Private Shared Sub AnsweringOK(modal As Action)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                                   If box IsNot Nothing Then box.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                               End Sub
            t.Start()
            modal()
        End Using
    End Sub

    ''' <summary>
    ''' A simulated receiver in a folder of its own (RECEIVER_HID_DIR). The receivers are read again,
    ''' as after an activation; the unlicensed one is announced (answered OK).
    ''' </summary>
    Friend Shared Function StartReceiver() As SimulatedReceiver
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rx" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Environment.SetEnvironmentVariable("RECEIVER_HID_DIR", folder)
        Dim sim As New SimulatedReceiver(folder, "123456", "041", "2.3", TextWriter.Null)
        sim.FeedTimeout = 90000
        sim.Start()
        ' Keypads of earlier tests stay in the session's device list until Reset Session, and an
        ' unlicensed receiver takes five at most: each receiver test starts with an empty list.
        CType(Module_("m_oResponseDevices"), TurningPoint.ResponseDevices).DeviceData.Initialize()
        AnsweringOK(Sub() CType(Module_("m_oResponseDevices"), TurningPoint.ResponseDevices).RefreshDevices())
        Return sim
    End Function

    ''' <summary>Ends the show and the receiver (its folder deleted); the add-in reads the devices again.</summary>
    Friend Shared Sub StopReceiver(host As AddinHost, sim As SimulatedReceiver)
        host.Execute("show end")
        sim.Stop()
        Directory.Delete(Environment.GetEnvironmentVariable("RECEIVER_HID_DIR"), True)
        CType(Module_("m_oResponseDevices"), TurningPoint.ResponseDevices).RefreshDevices()
    End Sub

    <Fact>
    Public Sub KeypadAnswersReachChartCounterAndSession()
        Dim sim As SimulatedReceiver = StartReceiver()
        Dim devices As TurningPoint.ResponseDevices = Module_("m_oResponseDevices")
        Try
            Host.Execute("press FourAnswer")
            Host.Execute("select slide 1")
            Host.Execute("press Tube")
            Host.Execute("press FourAnswer")
            Host.Execute("show start")
            Assert.True(devices.PollingOpen)
            For Each entry As String In {"A1B2C3 1", "A1B2C4 2", "A1B2C5 2", "A1B2C6 4"}
                sim.Feed(entry)
            Next
            ' The response counter on the slide counts them as they come.
            Dim slide As PowerPoint.Slide = Host.App.ActivePresentation.Slides(1)
            Dim counter As PowerPoint.TextRange = slide.Shapes("ResponseCounter").GroupItems("RCCan").TextFrame.TextRange
            Pump(Function() counter.Text.StartsWith("4" & vbCr))
            Assert.Equal("4" & vbCr & "of" & vbCr & "30", counter.Text)
            ' The first click shows the chart (its build) and closes the poll.
            Host.Execute("show next")
            Assert.False(devices.PollingOpen)

            Assert.Equal("1;2;2;4;", slide.Tags("Responses"))
            Assert.Equal("1" & vbTab & "2" & vbTab & "0" & vbTab & "1", slide.Tags("ChartStringStd"))
            Dim sheet As Graph.DataSheet = CType(slide.Shapes("TPChart").OLEFormat.Object, Graph.Chart).Application.DataSheet
            Assert.Equal({0.25, 0.5, 0.0, 0.25}, Enumerable.Range(2, 4).Select(Function(c) CDbl(sheet.Cells(2, c).Value)))

            Dim question As Xml.XmlElement = Module_("m_oData").CurrentSession.SelectSingleNode("/session/questions/question[@slideid='" & slide.Tags("SlideGUID") & "']")
            Assert.Equal({"A1B2C3=1", "A1B2C4=2", "A1B2C5=2", "A1B2C6=4"},
                         question.SelectNodes("responses/response").Cast(Of Xml.XmlElement).Select(Function(r) r.GetAttribute("id") & "=" & r.InnerText))
            ' The next click goes to the next question slide, which opens its own poll.
            Host.Execute("show next")
            Assert.Equal(2, Host.App.SlideShowWindows(1).View.Slide.SlideIndex)
            Assert.True(devices.PollingOpen)
            Host.Execute("show end")
            Assert.False(devices.PollingOpen)
        Finally
            StopReceiver(Host, sim)
        End Try
    End Sub
End Class
