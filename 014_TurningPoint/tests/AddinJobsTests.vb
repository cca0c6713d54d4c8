Imports System.Reflection
Imports System.Xml.Linq
Imports Microsoft.Office.Interop
Imports PowerPointHost

''' <summary>
''' PowerPoint as the host example runs it: the stand-in PowerPoint is created, TurningPoint.Connect
''' gets OnConnection ... OnStartupComplete, and each job is pressed on the ribbon by control id on
''' a new presentation, then read back from the saved presentation file.
''' </summary>
Public Class HostFixture
    ''' <summary>One PowerPoint with the add-in per test process (the add-in's module state is process-wide).</summary>
    Private Shared ReadOnly Started As New Lazy(Of AddinHost)(AddressOf StartHost)
    Public ReadOnly Property Host As AddinHost
        Get
            Return Started.Value
        End Get
    End Property

    ''' <summary>The vPad presenter's port in the settings the add-in reads at start.</summary>
    Public Shared ReadOnly PresenterPort As Integer = FreeUdpPort()

    Private Shared Function FreeUdpPort() As Integer
        Using u As New Net.Sockets.UdpClient(0)
            Return CType(u.Client.LocalEndPoint, Net.IPEndPoint).Port
        End Using
    End Function

    Private Shared Function StartHost() As AddinHost
        ' The shared settings an install puts beside the add-in (default team count, point values ...),
        ' with the vPad presenter enabled; the user is new: the add-in makes his settings.xml.
        Dim common As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlvaTra", "TurningPoint")
        Directory.CreateDirectory(common)
        Dim install As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CommonAppData", "settings.xml")
        Dim installed As XDocument = XDocument.Load(install)
        installed.Root.Element("enablepresentervpad").Value = "True"
        installed.Root.Element("defaultport").Value = PresenterPort.ToString()
        installed.Save(Path.Combine(common, "settings.xml"))
        File.Delete(UserSettings)
        Dim h As New AddinHost()
        h.Out = TextWriter.Null
        Try
            h.Start(AppDomain.CurrentDomain.BaseDirectory)
        Finally
            ' Read at start: the install's own file is put back.
            File.Copy(install, Path.Combine(common, "settings.xml"), True)
        End Try
        Return h
    End Function
End Class

''' <summary>The add-in's module state and the host's message loop, as the tests reach them.</summary>
Friend Module AddinState
    ''' <summary>The user's settings.xml: read at start, kept by the add-in's settings.</summary>
    Friend ReadOnly UserSettings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlvaTra", "TurningPoint", "settings.xml")
    Friend ReadOnly CM As Type = GetType(TurningPoint.Connect).Assembly.GetType("TurningPoint.ControlModule")

    ''' <summary>A member of the add-in's ControlModule (a Friend module).</summary>
    Friend Function Module_(name As String) As Object
        Const flags As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim p As PropertyInfo = CM.GetProperty(name, flags)
        If p IsNot Nothing Then Return p.GetValue(Nothing)
        Return CM.GetField(name, flags).GetValue(Nothing)
    End Function

    ''' <summary>
    ''' Handles the host's messages until the condition holds or the time is up (a limit only a
    ''' broken job reaches, also on a busy machine).
    ''' </summary>
    Friend Sub Pump(until As Func(Of Boolean), Optional seconds As Integer = 90)
        Dim t As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until until() OrElse DateTime.Now > t
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub
End Module

Public Class AddinJobsTests
    Implements IClassFixture(Of HostFixture)
    Private ReadOnly Host As AddinHost

    Public Sub New(f As HostFixture)
        Host = f.Host
        Host.Execute("new")
    End Sub

    Private ReadOnly Property Pres As PowerPoint.Presentation
        Get
            Return Host.App.ActivePresentation
        End Get
    End Property

    ''' <summary>The saved presentation's slide (1-based) as the file holds it.</summary>
    Private Function SavedSlide(index As Integer) As XElement
        Dim f As String = Path.GetTempFileName()
        Host.Execute("save " & f)
        Return XDocument.Load(f).Root.Elements("slide").ElementAt(index - 1)
    End Function

    Private Shared Function Tag(e As XElement, name As String) As String
        Return e.Element("tags").Elements("tag").Where(Function(t) t.@name = name.ToUpperInvariant()).Select(Function(t) t.@value).FirstOrDefault()
    End Function

    Private Shared Function Shape(slide As XElement, name As String) As XElement
        Return slide.Descendants("shape").FirstOrDefault(Function(s) s.@name = name)
    End Function

    ''' <summary>The answer-values pane of the active presentation (host target pane&lt;n&gt;).</summary>
    Private Function AnswerPane() As String
        Dim key As String = Pres.Tags("taskpanekey")
        Dim panes = Host.TaskPanes.Panes
        Dim i As Integer = panes.FindLastIndex(Function(p) p.ContentControl.GetType().Name = "TPActionPane")
        Return "pane" & (i + 1)
    End Function

    <Fact>
    Public Sub StartShowsRibbonAndTaskPanes()
        Assert.Equal("Yes/No", Host.LabelOf(Host.Find("yesno")))
        Assert.NotEqual("", Pres.Tags("taskpanekey"))
        Assert.Contains(Host.TaskPanes.Panes, Function(p) p.Visible AndAlso p.ContentControl.GetType().Name = "TPActionPane")
        Assert.Contains(Host.TaskPanes.Panes, Function(p) p.ContentControl.GetType().Name = "PartTaskPane")
    End Sub

    <Fact>
    Public Sub InsertSlideAddsQuestionSlides()
        Host.Execute("press YesNo")
        Host.Execute("press TeamAssignmentSlide")
        Host.Execute("press HorseRaceSlide")
        Dim yesNo As XElement = SavedSlide(1)
        Assert.Equal("Q", Tag(yesNo, "SlideType"))
        Assert.NotEqual("", Tag(yesNo, "SlideGUID"))
        Assert.Equal("Yes|smicln|No", Tag(yesNo, "AnswersAlias"))
        Assert.NotNull(Shape(yesNo, "TPChart"))
        Dim team As XElement = SavedSlide(2)
        Assert.Equal("True", Tag(team, "TeamAssign"))
        Assert.Equal("TR", Tag(SavedSlide(3), "SlideType"))
        Assert.Equal("H", Tag(SavedSlide(3), "RaceType"))
    End Sub

    <Fact>
    Public Sub InsertObjectOnSelectedQuestionSlide()
        Host.Execute("press FourAnswer")
        Host.Execute("select slide 1")
        Host.Execute("press ThreeDColumnObject")
        Host.Execute("press Countdown")
        Host.Execute("press Tube")
        Host.Execute("press Mean")
        Dim s As XElement = SavedSlide(1)
        Assert.Equal("50", Tag(Shape(s, "TPChart"), "ChartType"))
        Assert.NotNull(Shape(s, "CountdownNew"))
        Assert.Equal("Style_Tube", Tag(Shape(s, "ResponseCounter"), "RCType"))
        Assert.NotNull(Shape(s, "StatObject0"))
    End Sub

    ''' <summary>A shape named Countdown without a Style tag (an older countdown, or a user's shape) is replaced by the new countdown.</summary>
    <Fact>
    Public Sub CountdownReplacesAnUntaggedCountdownShape()
        Host.Execute("press FourAnswer")
        Dim s As PowerPoint.Slide = Pres.Slides(1)
        s.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, 10, 10, 50, 50).Name = "Countdown"
        CType(Module_("m_oResponseReminders"), TurningPoint.ResponseReminders).AddCountDown(s, TurningPoint.ResponseReminders.CountdownStyle.Style_Timer)
        Assert.Equal("3", s.Shapes("Countdown").Tags("Style"))
    End Sub

    <Fact>
    Public Sub ChartRedrawOfADeletedSlideEndsQuietly()
        ' Edited answers of a horizontal chart are redrawn by a timer once the slide is left; here
        ' the slide is deleted before it fires.
        Host.Execute("press HorizontalSlide")
        Pres.Slides.Add(2, PowerPoint.PpSlideLayout.ppLayoutText)
        Host.Execute("select slide 1")
        Pres.Slides(1).Shapes("TPAnswers").Select()
        Pres.Slides(1).Shapes("TPAnswers").TextFrame.TextRange.Text = "Red" & vbCr & "Green" & vbCr & "Blue"
        Host.Execute("select slide 2")
        Dim redraw As System.Windows.Forms.Timer = CType(Module_("m_oCharts"), TurningPoint.Charts).tmrGraphUpdate
        Assert.True(redraw.Enabled)
        Pres.Slides(1).Delete()
        ' Both passes run; the second one's chart lookup of the deleted slide does not throw out of the timer's handler.
        Pump(Function() Not redraw.Enabled)
        Assert.False(redraw.Enabled)
    End Sub

    <Fact>
    Public Sub AnswerValuesPaneSetsTheCorrectAnswerAndItsIndicator()
        Host.Execute("press FourAnswer")
        Host.Execute("select slide 1")
        Host.Execute("set " & AnswerPane() & " cboAns2Vals Correct")
        Host.Execute("press Checkmark")
        Dim s As XElement = SavedSlide(1)
        Assert.Equal("Incorrect|smicln|Correct|smicln|Incorrect|smicln|Incorrect", Tag(s, "Values"))
        Assert.Equal("True", Tag(Shape(s, "CorShape1"), "CorShape"))
    End Sub

    <Fact>
    Public Sub AnswerValuesPaneShowsTheFirstSelectedSlidesValues()
        ' With no slide tracked, a shape selected on slide 2 brings slide 2's stored values into the
        ' pane in place of slide 1's.
        Host.Execute("press FourAnswer")
        Host.Execute("press FourAnswer")
        Pres.Slides(2).Tags.Add("Values", "Correct|smicln|Incorrect|smicln|Incorrect|smicln|Incorrect")
        Host.Execute("select slide 1")
        Host.Execute("select none")
        Pres.Slides(2).Shapes("TPAnswers").Select()
        Dim pane As System.Windows.Forms.Control = Host.TaskPanes.Panes.Last(Function(p) p.ContentControl.GetType().Name = "TPActionPane").ContentControl
        Assert.Equal("Correct", HandlerTests.Ctl(pane, "cboAns1Vals").Text)
    End Sub

    <Fact>
    Public Sub AnswerValuesPaneFollowsTheSlideKind()
        ' A deck opened on its fill-in-the-blank slide (no answers shape) shows the fill-in options;
        ' a chart put on its question slide keeps that slide's answer values shown.
        Host.Execute("press FillInTheBlankSlide")
        Host.Execute("press FourAnswer")
        Dim saved As String = Path.GetTempFileName()
        Host.Execute("save " & saved)
        Host.Execute("open " & saved)
        Dim pane As System.Windows.Forms.Control = Host.TaskPanes.Panes.Last(Function(p) p.ContentControl.GetType().Name = "TPActionPane").ContentControl
        Assert.True(pane.Controls("gbFIBSlide").Visible)
        Host.Execute("select slide 2")
        Host.Execute("press ThreeDColumnObject")
        Assert.True(pane.Controls("gbAnsVals").Visible)
    End Sub

    <Fact>
    Public Sub DeclinedChartWarningLeavesLaterPlainSlidesAlone()
        ' Title-only slides ask once whether to convert them; a text slide between them is converted without asking.
        For Each layout As PowerPoint.PpSlideLayout In {PowerPoint.PpSlideLayout.ppLayoutTitleOnly, PowerPoint.PpSlideLayout.ppLayoutText, PowerPoint.PpSlideLayout.ppLayoutTitleOnly}
            Pres.Slides.Add(Pres.Slides.Count + 1, layout)
        Next
        Pres.Slides.Range().Select()
        HandlerTests.Drive(Sub() Host.Execute("press VerticalObject"),
                           Function()
                               Dim f As Windows.Forms.Form = HandlerTests.Dialog("frmInsertChartWarning")
                               If f Is Nothing Then Return False
                               CType(HandlerTests.Ctl(f, "btnNo"), Windows.Forms.Button).PerformClick()
                               Return True
                           End Function)
        Assert.NotEqual("", Pres.Slides(2).Tags("SlideGUID"))
        Assert.Equal("", Pres.Slides(3).Tags("SlideGUID"))
    End Sub

    <Fact>
    Public Sub SettingsPaneToggleShowsTheHiddenPane()
        Dim pane = Host.TaskPanes.Panes(Integer.Parse(AnswerPane().Substring(4)) - 1)
        pane.Visible = False
        Host.Execute("press EnableSettingsPane")
        Assert.True(pane.Visible)
    End Sub

    <Fact>
    Public Sub ResetCurrentSlideClearsRaceStandings()
        Host.Execute("press HorseRaceSlide")
        Pres.Slides(1).Shapes("TPStandings").TextFrame.TextRange.Text = "1. Team A"
        Host.Execute("select slide 1")
        Host.Execute("press CurrentSlide")
        Assert.Equal("", Pres.Slides(1).Shapes("TPStandings").TextFrame.TextRange.Text)
    End Sub

    <Fact>
    Public Sub XmlImportKeepsEveryStandardAndTheAnswerValues()
        ' The ribbon's XML Importer, into a new presentation: two standards (the second with a short
        ' id), a value on the first answer only.
        Dim xml As String = Path.Combine(Path.GetTempPath(), "import" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".xml")
        Dim questions = <slides count="1">
                            <slide type="Q">
                                <question>Which number is even?</question>
                                <answer value="Correct">Two</answer>
                                <answer>Three</answer>
                                <standard id="standard12">Counts to ten</standard>
                                <standard id="A1">Adds numbers</standard>
                            </slide>
                        </slides>
        questions.Save(xml)
        Try
            SessionFileTests.Answering(xml, Sub() Host.Execute("press controlXMLDocument"))
            Dim s As PowerPoint.Slide = Pres.Slides(Pres.Slides.Count)
            Assert.Equal("Counts to ten|slsh|12|smicln|Adds numbers|slsh|A1", s.Tags("TPStandards"))
            Assert.Equal("Correct|smicln|Incorrect", s.Tags("Values"))
        Finally
            File.Delete(xml)
        End Try
    End Sub

    <Fact>
    Public Sub ExamViewImportEndsWithAnAnswerInAFontNotListed()
        ' The ribbon's XML Importer given an ExamView file, into a new presentation: the second
        ' answer is in a font that the file's font table does not list.
        Dim xml As String = Path.Combine(Path.GetTempPath(), "examview" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".xml")
        Dim questions = <examview>
                            <font-table><font-entry number="1"><name>Arial</name></font-entry></font-table>
                            <question type="MC">
                                <text>Which number is even?</text>
                                <choice-a>One</choice-a>
                                <choice-b><font number="2">Two</font></choice-b>
                                <answer>B</answer>
                            </question>
                        </examview>
        questions.Save(xml)
        Dim before As Integer = Host.App.Presentations.Count
        Try
            ' Without an end to the answer's tag loop, this call never returns.
            SessionFileTests.Answering(xml, Sub() Host.Execute("press controlXMLDocument"))
            Assert.Equal(before + 1, Host.App.Presentations.Count)
            Assert.Contains("Two", Pres.Slides(1).Tags("AnswersAlias"))
        Finally
            If Host.App.Presentations.Count > before Then Pres.Close()
            File.Delete(xml)
        End Try
    End Sub

    <Theory>
    <InlineData("A", "Correct|smicln|Incorrect|smicln|Incorrect")>
    <InlineData("C, A", "Correct|smicln|Incorrect|smicln|Correct")>
    Public Sub ExamViewImportMarksTheMultipleResponseAnswers(answer As String, values As String)
        Dim xml As String = Path.Combine(Path.GetTempPath(), "examview" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".xml")
        Dim questions = <examview>
                            <question type="MR">
                                <text>Which numbers are odd?</text>
                                <choice-a>One</choice-a>
                                <choice-b>Two</choice-b>
                                <choice-c>Three</choice-c>
                                <answer><%= answer %></answer>
                            </question>
                        </examview>
        questions.Save(xml)
        Dim before As Integer = Host.App.Presentations.Count
        Try
            SessionFileTests.Answering(xml, Sub() Host.Execute("press controlXMLDocument"))
            Assert.Equal(before + 1, Host.App.Presentations.Count)
            Assert.Equal(values, Pres.Slides(1).Tags("Values"))
        Finally
            If Host.App.Presentations.Count > before Then Pres.Close()
            File.Delete(xml)
        End Try
    End Sub

    ''' <summary>
    ''' The ribbon's QTI importer, into a new presentation, given a package with one quiz file of
    ''' one single-choice item; check looks at the new presentation before it is closed.
    ''' </summary>
    Private Sub ImportQti(question As String, answers As String(), check As Action, Optional metadata As Boolean = False)
        Dim zip As String = Path.Combine(Path.GetTempPath(), "qti" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".zip")
        Dim manifest = <manifest><resources><resource identifier="RESOURCE1" href="quiz.xml"/></resources></manifest>
        Dim quiz = <questestinterop>
                       <assessment title="Quiz">
                           <%= If(metadata, <qtimetadata/>, Nothing) %>
                           <section ident="s1">
                               <item ident="i1">
                                   <presentation>
                                       <material><mattext><%= question %></mattext></material>
                                       <response_lid ident="r1" rcardinality="Single">
                                           <render_choice>
                                               <%= answers.Select(Function(t, i) <response_label ident=<%= ChrW(97 + i) %>><material><mattext><%= t %></mattext></material></response_label>) %>
                                           </render_choice>
                                       </response_lid>
                                   </presentation>
                               </item>
                           </section>
                       </assessment>
                   </questestinterop>
        Using z As IO.Compression.ZipArchive = IO.Compression.ZipFile.Open(zip, IO.Compression.ZipArchiveMode.Create)
            Using s As Stream = z.CreateEntry("imsmanifest.xml").Open()
                manifest.Save(s)
            End Using
            Using s As Stream = z.CreateEntry("quiz.xml").Open()
                quiz.Save(s)
            End Using
        End Using
        Dim before As Integer = Host.App.Presentations.Count
        Try
            SessionFileTests.Answering(zip, Sub() Host.Execute("press QTIDocument"))
            Assert.Equal(before + 1, Host.App.Presentations.Count)
            check()
        Finally
            If Host.App.Presentations.Count > before Then Pres.Close()
            File.Delete(zip)
        End Try
    End Sub

    <Fact>
    Public Sub QtiImportReadsTheItemsAfterAnEmptyElement()
        ' The assessment opens with an empty metadata element before its section.
        ImportQti("Which colour is the sky?", {"Blue", "Red"},
                  Sub() Assert.Contains("Which colour is the sky?", SavedSlide(1).ToString()), metadata:=True)
    End Sub

    <Theory>
    <InlineData("Is a<parabola curved?")>
    <InlineData("Is a<variable named x?")>
    <InlineData("Is a<graph a picture?")>
    Public Sub QtiImportKeepsATagStartThatIsNeverClosed(question As String)
        ' Without an end to the shape's tag loop, the import never returns.
        ImportQti(question, {"Yes", "No"},
                  Sub() Assert.Equal(question, Pres.Slides(1).Shapes("TPQuestion").TextFrame.TextRange.Text))
    End Sub

    <Fact>
    Public Sub QtiImportPutsAHeaderRowIntoItsTable()
        ' The question holds a two-column table with a header row.
        ImportQti("Who is older?<table cols=""2""><tr><th>Name</th><th>Age</th></tr></table>", {"Ann", "Bob"},
                  Sub()
                      Dim table As PowerPoint.Table = Pres.Slides(1).Shapes.Cast(Of PowerPoint.Shape)().First(Function(sh) sh.HasTable = Microsoft.Office.Core.MsoTriState.msoTrue).Table
                      Assert.Equal({"Name", "Age"}, {table.Cell(1, 1), table.Cell(1, 2)}.Select(Function(c) c.Shape.TextFrame.TextRange.Text))
                      Assert.Equal("Who is older?[Table]", Pres.Slides(1).Shapes("TPQuestion").TextFrame.TextRange.Text)
                  End Sub)
    End Sub

    ''' <summary>
    ''' Saves the active presentation, opens the file again (PresentationOpen converts older decks),
    ''' checks the opened one and closes both.
    ''' </summary>
    Private Sub Reopened(check As Action)
        Dim made As PowerPoint.Presentation = Pres
        Dim f As String = Path.GetTempFileName()
        Host.Execute("save " & f)
        Try
            Host.Execute("open " & f)
            check()
        Finally
            If Pres IsNot made Then Pres.Close()
            made.Close()
            File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub OldDeckRankingSlideGetsItsOwnChartTitled()
        ' A ranking slide of a deck older than 2008, followed by another chart slide.
        Host.Execute("press FourAnswer")
        Host.Execute("press FourAnswer")
        Pres.Tags.Delete("TPVersion")
        For Each s As PowerPoint.Slide In Pres.Slides
            s.Tags.Delete("SlideGUID")
        Next
        Pres.Slides(1).Tags.Add("RankingChartSlide", "True")
        Pres.Slides(1).Tags.Add("XTitle", "Taste")
        Reopened(Sub()
                     Assert.Equal("R", Pres.Slides(1).Tags("SlideType"))
                     Assert.Equal("Taste", CType(Pres.Slides(1).Shapes("TPChart").OLEFormat.Object, Graph.Chart).ChartTitle.Text)
                     Assert.False(CType(Pres.Slides(2).Shapes("TPChart").OLEFormat.Object, Graph.Chart).HasTitle)
                 End Sub)
    End Sub

    <Fact>
    Public Sub MacDeckTakesEachEditedQuestionAsItsAlias()
        ' Slide 1: answers edited on the Mac; slide 2: only its question; slide 3, an essay
        ' question, has no answer list.
        Host.Execute("press FourAnswer")
        Host.Execute("press FourAnswer")
        Host.Execute("press EssaySlide")
        For i As Integer = 1 To 3
            Pres.Slides(i).Tags.Add("AutoUpdateAliases", "True")
            Pres.Slides(i).Shapes("TPQuestion").TextFrame.TextRange.Text = "Edited " & i
        Next
        Pres.Slides(1).Shapes("TPAnswers").TextFrame.TextRange.Text = "Red" & vbCr & "Blue"
        Pres.Slides(2).Shapes("TPAnswers").Tags.Add("AnswerText", Pres.Slides(2).Shapes("TPAnswers").TextFrame.TextRange.Text)
        Pres.Tags.Add("TPVersion", "2008M")
        Reopened(Sub() Assert.Equal({"Edited 1", "Edited 2", "Edited 3"}, Pres.Slides.Cast(Of PowerPoint.Slide).Select(Function(s) s.Tags("QuestionAlias"))))
    End Sub
End Class
