Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Microsoft.Office.Interop
Imports PowerPointHost
Imports ReceiverSim

''' <summary>
''' The session-file jobs as the ribbon runs them: Save Session packs the current session folder
''' into a .tpz (a zip holding TPSession.xml, the file the reports program reads), Continue Session
''' unpacks one into the current session and goes on with it. File dialogs are answered with a
''' file name as a user types it; message boxes with No (else OK).
''' </summary>
Public Class SessionFileTests
    Implements IClassFixture(Of HostFixture)
    Private ReadOnly Host As AddinHost

    Public Sub New(f As HostFixture)
        Host = f.Host
        Host.Execute("new")
    End Sub


    ''' <summary>Runs a step that may ask for a file (the name is typed and the dialog accepted) or show a message box.</summary>
    Friend Shared Sub Answering(file As String, modal As Action)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    Dim dlg As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                    If dlg Is Nothing Then Return
                    Dim buttons = dlg.Controls.OfType(Of Button)
                    If dlg.GetType().Name = "MessageBoxForm" Then
                        If buttons.Any(Function(b) b.Text.Replace("&", "") = "No") Then buttons.First(Function(b) b.Text.Replace("&", "") = "No").PerformClick() Else buttons.First().PerformClick()
                    Else
                        dlg.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                        buttons.First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                    End If
                End Sub
            t.Start()
            modal()
        End Using
    End Sub

    ''' <summary>
    ''' Polls the first slide of the active presentation during a slide show with keypad entries
    ''' ("KEYPADID KEY") from a simulated receiver, then saves the session (Save Session) as tpz.
    ''' </summary>
    Friend Shared Sub PollAndSave(host As AddinHost, tpz As String, ParamArray entries() As String)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rx" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Environment.SetEnvironmentVariable("RECEIVER_HID_DIR", folder)
        Dim sim As New SimulatedReceiver(folder, "123456", "041", "2.3", TextWriter.Null) With {.FeedTimeout = 90000}
        sim.Start()
        Dim devices As TurningPoint.ResponseDevices = Module_("m_oResponseDevices")
        Try
            Answering("", Sub() devices.RefreshDevices())
            host.Execute("show start")
            For Each entry As String In entries
                sim.Feed(entry)
            Next
            Pump(Function() devices.ResponseCount = entries.Length)
            host.Execute("show next")
            host.Execute("show end")
            Answering(tpz, Sub() host.Execute("press SaveSession"))
        Finally
            host.Execute("show end")
            sim.Stop()
            Directory.Delete(folder, True)
            devices.RefreshDevices()
        End Try
    End Sub

    <Fact>
    Public Sub SaveSessionWritesTheSessionZip()
        Dim tpz As String = Path.Combine(Path.GetTempPath(), "Quiz" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".tpz")
        Try
            Host.Execute("press FourAnswer")
            PollAndSave(Host, tpz, "A1B2C3 2", "A1B2C4 3")

            Dim session As XElement
            Using zip As ZipArchive = ZipFile.OpenRead(tpz)
                session = XElement.Load(zip.GetEntry("TPSession.xml").Open())
            End Using
            Dim q As XElement = session.Element("questions").Elements("question").Last()
            Assert.Equal(Host.App.ActivePresentation.Slides(1).Tags("SlideGUID"), q.@slideid)
            Assert.Equal("Q", q.@type)
            Assert.Equal("4", q.Element("answers").@count)
            Assert.Equal({"A1B2C3=2", "A1B2C4=3"}, q.Element("responses").Elements("response").Select(Function(r) r.@id & "=" & r.Value))
        Finally
            File.Delete(tpz)
        End Try
    End Sub

    <Fact>
    Public Sub ContinueSessionReopensTheSavedSession()
        Host.Execute("press FourAnswer")
        Dim slideGuid As String = Host.App.ActivePresentation.Slides(1).Tags("SlideGUID")
        Dim folder As String = Path.Combine(Path.GetTempPath(), "cs" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Host.Execute("save " & Path.Combine(folder, "Quiz.pptx"))
        Dim values As String = "Correct|smicln|Incorrect|smicln|Incorrect|smicln|Incorrect"
        Dim session = <session id="0123456789ABCDEF0123456789ABCDEF" name="" application="TurningPoint" xmlversion="2008" simulated="False">
                          <questions count="1">
                              <question slideid=<%= slideGuid %> id=<%= slideGuid %> order="1" value="1" type="Q" demo="False" anonymous="False" zerobased="False" cvalue="7" ivalue="0">
                                  <keywords value=<%= values %>/>
                                  <text>Make a selection</text>
                                  <answers count="4">
                                      <%= From i In Enumerable.Range(1, 4) Select <answer value=<%= Split(values, "|smicln|")(i - 1) %>><text>Choice <%= i %></text><alias/></answer> %>
                                  </answers>
                                  <responses starttime="0" endtime="100">
                                      <response id="A1B2C3" time="10" points="100">1</response>
                                      <response id="A1B2C4" time="12" points="0">3</response>
                                  </responses>
                              </question>
                          </questions>
                          <ranking/><userfeedback count="0"/><comparativelinks count="0"/>
                      </session>
        Continued(folder, session,
                  Sub()
                      Assert.Equal(1, Host.App.Presentations.Count)
                      Dim slide As PowerPoint.Slide = Host.App.ActivePresentation.Slides(1)
                      Assert.Equal(slideGuid, slide.Tags("SlideGUID"))
                      Assert.Equal(values, slide.Tags("Values"))
                      Dim current As Xml.XmlDocument = Module_("m_oData").CurrentSession
                      Assert.Equal(2, current.SelectNodes("/session/questions/question[@slideid='" & slideGuid & "']/responses/response").Count)
                  End Sub)
    End Sub

    ''' <summary>
    ''' Packs Quiz.pptx of the folder with the session into Quiz.tpz and continues it (Continue
    ''' Session), checks, then starts a new session and deletes the folder.
    ''' </summary>
    Private Sub Continued(folder As String, session As XElement, check As Action)
        Dim tpz As String = Path.Combine(folder, "Quiz.tpz")
        Using zip As ZipArchive = ZipFile.Open(tpz, ZipArchiveMode.Create)
            zip.CreateEntryFromFile(Path.Combine(folder, "Quiz.pptx"), "Quiz.pptx")
            Using w As New StreamWriter(zip.CreateEntry("TPSession.xml").Open())
                session.Save(w)
            End Using
        End Using
        Try
            Answering(tpz, Sub() Host.Execute("press ContinueSession"))
            check()
        Finally
            ' A new session with the automatic participant list, as the add-in starts, for the tests that follow.
            Answering("", Sub() Host.Execute("press Session"))
            Answering("", Sub() Module_("m_oAnsTaskPane").SetPlistToAuto())
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>Key 0 picks the tenth answer of a question without zero-based display.</summary>
    <Fact>
    Public Sub ContinueSessionScoresTheTenthAnswer()
        Host.Execute("press FourAnswer")
        Dim slideGuid As String = Host.App.ActivePresentation.Slides(1).Tags("SlideGUID")
        Dim folder As String = Path.Combine(Path.GetTempPath(), "cs" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Host.Execute("save " & Path.Combine(folder, "Quiz.pptx"))
        Dim session = <session id="0123456789ABCDEF0123456789ABCDEF" name="" application="TurningPoint" xmlversion="2008" simulated="False">
                          <questions count="1">
                              <question slideid=<%= slideGuid %> id=<%= slideGuid %> order="1" value="1" type="Q" demo="False" anonymous="False" zerobased="False" cvalue="7" ivalue="0">
                                  <text>Make a selection</text>
                                  <answers count="10">
                                      <%= From i In Enumerable.Range(1, 10) Select <answer value=<%= If(i = 10, "Correct", "Incorrect") %>><text>Choice <%= i %></text><alias/></answer> %>
                                  </answers>
                                  <responses starttime="0" endtime="100">
                                      <response id="A1B2C3" time="10" points="7">0</response>
                                  </responses>
                              </question>
                          </questions>
                          <ranking/><userfeedback count="0"/><comparativelinks count="0"/>
                      </session>
        Continued(folder, session,
                  Sub()
                      Dim devices As TurningPoint.ResponseDevices = Module_("m_oResponseDevices")
                      Assert.Equal(1, devices.DeviceData.DeviceInfoList(devices.DeviceData.DeviceIDs.IndexOf("A1B2C3")).TotalCorrect)
                  End Sub)
    End Sub

    ''' <summary>Cancelling the Continue Session dialog leaves the real-time backup of the current session watching.</summary>
    <Fact>
    Public Sub CancelledContinueSessionKeepsTheRealTimeBackup()
        Dim settings As Object = Module_("m_oSettings").PresentationSettings
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rt" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Try
            settings.RealTimeBackupPath = folder
            settings.RealTimeBackup = True
            Dim watcher As FileSystemWatcher = Module_("m_oSessionWatcher")
            Assert.True(watcher.EnableRaisingEvents)
            ' The unsaved presentation is not saved (No); the file dialog is cancelled.
            HandlerTests.Drive(Sub() Host.Execute("press ContinueSession"),
                               Function()
                                   If HandlerTests.AnswerBox("No") Then Return False
                                   Dim dlg As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                   If dlg Is Nothing Then Return False
                                   dlg.Controls.OfType(Of Button).First(Function(b) b.Text = "Cancel").PerformClick()
                                   Return True
                               End Function)
            Assert.True(watcher.EnableRaisingEvents)
        Finally
            settings.RealTimeBackup = False
            settings.RealTimeBackupPath = ""
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>Saving over an existing session file (the save dialog has asked to replace it) writes the new archive.</summary>
    <Fact>
    Public Sub SaveSessionReplacesAnExistingFile()
        Dim tpz As String = Path.Combine(Path.GetTempPath(), "Quiz" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".tpz")
        File.WriteAllText(tpz, "old")
        Try
            Dim sf As New TurningPoint.TPFileHandler.TPSessionFile()
            Assert.True(sf.SaveBackupData(New TurningPoint.TPSessionLibrary.TPSession(), False))
            Assert.True(sf.SilentSaveSession(tpz, False), sf.ErrorMessage)
            Using zip As ZipArchive = ZipFile.OpenRead(tpz)
                Assert.NotNull(zip.GetEntry("TPSession.xml"))
            End Using
        Finally
            File.Delete(tpz)
        End Try
    End Sub

    ''' <summary>A fill-in-the-blank question's keywords, or none, come back as they were saved.</summary>
    <Theory>
    <InlineData("cat", "dog")>
    <InlineData()>
    Public Sub FillInTheBlankKeywordsLoadAsSaved(ParamArray keywords() As String)
        Dim session As New TurningPoint.TPSessionLibrary.TPSession()
        Dim q = session.AddFillBlankQuestion()
        For Each k In keywords
            q.AddAnswer(k)
        Next
        Dim loaded As New TurningPoint.TPSessionLibrary.TPSession()
        loaded.Load(session.Save())
        Assert.Equal(keywords, loaded.Questions(0).Answers.Select(Function(a) a.Text))
    End Sub

    ''' <summary>Loading a session file of either version reports success.</summary>
    <Fact>
    Public Sub LoadingASessionReportsSuccess()
        Assert.True(New TurningPoint.TPSessionLibrary.TPSession().Load(<session xmlversion="2008"><questions/></session>.ToString()))
        Assert.True(New TurningPoint.TPSessionLibrary.TPSession().Load(<session><questions/></session>.ToString()))
    End Sub
End Class

