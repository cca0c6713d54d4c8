Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports PowerPointHost
Imports TurningPoint
Imports TurningPoint.LMS
Imports TurningPoint.LMS.API
Imports TurningPoint.TPSessionLibrary

''' <summary>
''' The stand-in servers (stubs/Servers, out/stubs/Servers/Servers.exe) on a free port with the
''' given data; Dispose stops them.
''' </summary>
Public Class StandInServers
    Implements IDisposable
    Public ReadOnly Url As String
    Public ReadOnly RecordFile As String
    ' The server's data and the files the tests write (one folder per run: runs may overlap).
    Public ReadOnly Folder As String
    Private ReadOnly Server As Process

    Public Sub New(name As String, data As XElement)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Folder = Path.Combine(Path.GetTempPath(), name & "-" & port)
        Directory.CreateDirectory(Folder)
        data.Save(Path.Combine(Folder, "data.xml"))
        RecordFile = Path.Combine(Folder, "record.log")
        Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "stubs", "Servers", "Servers.exe"))
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ -port " & port & " -data """ & Path.Combine(Folder, "data.xml") & """ -record """ & RecordFile & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Server = Process.Start(psi)
        Server.StandardOutput.ReadLine() ' "Listening on ..."
        Url = "http://127.0.0.1:" & port
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Server.HasExited Then Server.Kill()
    End Sub
End Class

''' <summary>
''' The LMS stand-in with the data written here, and the add-in started in the host example (the
''' LMS wizard reads its settings).
''' </summary>
Public Class LmsFixture
    Inherits StandInServers
    ' The one add-in host of the test process (HostFixture): the add-in's module state is process-wide.
    Public ReadOnly Host As AddinHost = New HostFixture().Host

    Public Shared ReadOnly Data As XElement =
        <ServerData>
            <Lms moodleKey="UExBQ0VIT0xERVJLRVkxMg==">
                <Teacher user="jsmith" password="teach123" id="100" firstName="Jane" lastName="Smith"/>
                <Institution id="1" name="Central High School"/>
                <Course id="201" name="Biology 101" teacher="jsmith" institution="1">
                    <Student id="301" user="alee" firstName="Ann" lastName="Lee" device="1A2B3C" sis="S1001"/>
                    <Student id="302" user="bortiz" firstName="Ben" lastName="Ortiz" device="1A2B3D" sis="S1002"/>
                    <Student id="303" user="cdiaz" firstName="Cara" lastName="Diaz" device="1A2B3E" sis="S1003"/>
                    <GradeColumn id="501" name="Quiz 1" max="10"/>
                    <Test id="601" eventId="701" name="Cells Unit Test" subject="11" grade="9"/>
                </Course>
                <Course id="202" name="Chemistry 110" teacher="jsmith" institution="1">
                    <Student id="311" user="dkim" firstName="Dan" lastName="Kim" device="2B3C4D" sis="S2001"/>
                    <Student id="312" user="enovak" firstName="Eve" lastName="Novak" device="2B3C4E" sis="S2002"/>
                    <Test id="602" eventId="702" name="Atoms Quiz" subject="12" grade="10"/>
                </Course>
                <Subject id="11" name="Biology"/>
                <Subject id="12" name="Chemistry"/>
                <GradeLevel id="9" name="Grade 9" sequence="9"/>
                <GradeLevel id="10" name="Grade 10" sequence="10"/>
            </Lms>
        </ServerData>

    Public Sub New()
        MyBase.New("lmstests", Data)
    End Sub
End Class

''' <summary>
''' Each job of the LMS wizard (Tools > Integrations: frmLMS, as TPLMS.DisplayForm opens it) pressed
''' through the form's own buttons and fields against the stand-in server. Message boxes and file
''' dialogs the wizard opens are answered by a timer, as a user would (first button; a file name).
''' </summary>
Public Class LmsTests
    Implements IClassFixture(Of LmsFixture), IDisposable
    Private ReadOnly Fx As LmsFixture
    ' The texts of the message boxes shown, and the file name to give to the next file dialog.
    Private ReadOnly Messages As New List(Of String)
    Private SaveAs As String
    ' What to do in the Performance Matters test finder when it opens, and the tests it listed.
    Private Finder As Action(Of Form)
    Private ReadOnly FoundTests As New List(Of String)
    Private WithEvents Answerer As New System.Windows.Forms.Timer() With {.Interval = 100}

    Public Sub New(f As LmsFixture)
        Fx = f
        Answerer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answerer.Stop()
        For Each w In Application.OpenForms.OfType(Of frmLMS)().ToList()
            w.Close()
        Next
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles Answerer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible Then Continue For
            Dim text = TryCast(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(f), String)
            If text IsNot Nothing Then
                Messages.Add(text)
                All(f).OfType(Of Button)().First().PerformClick()
            ElseIf TypeOf f Is LMS.Extended.frmFindPMTest AndAlso Finder IsNot Nothing Then
                Dim act = Finder
                Finder = Nothing
                act(f)
            ElseIf f.GetType().Name = "DialogForm" AndAlso SaveAs IsNot Nothing Then
                All(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = SaveAs
                All(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save" OrElse b.Text.Replace("&", "") = "Open").PerformClick()
            End If
        Next
    End Sub

    Private Shared Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In All(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>A control or field of the wizard by its name.</summary>
    Private Shared Function F(form As Object, name As String) As Object
        Dim t = form.GetType()
        Const flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p = t.GetProperty(name, flags)
        If p IsNot Nothing Then Return p.GetValue(form)
        Return t.GetField(name, flags).GetValue(form)
    End Function

    ''' <summary>Opens the wizard, picks the LMS, types the server and presses Next (step 0).</summary>
    Private Function OpenWizard(lmsName As String) As frmLMS
        ' The wizard's workers report back through the window's message loop, as in PowerPoint.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim w As New frmLMS("TurningPoint")
        w.Show()
        Dim service = TPLMSServiceManager.getTPLMSServiceInstance()
        F(w, "cboLMS").SelectedIndex = service.getAvailableTemplates().FindIndex(Function(d) d.Name = lmsName)
        F(w, "txtServer").Text = Fx.Url
        F(w, "btnNext").PerformClick()
        Return w
    End Function

    Private Sub Login(w As frmLMS, password As String)
        F(w, "txtUserName").Text = "jsmith"
        F(w, "txtPassword").Text = password
        F(w, "btnNext").PerformClick()
    End Sub

    ''' <summary>Logs in and chooses import or export on the action step; the course list is loaded.</summary>
    Private Function ToCourses(lms As String, import As Boolean) As frmLMS
        Dim w = OpenWizard(lms)
        Login(w, "teach123")
        Assert.Equal(2, CInt(F(w, "iStepNum")))
        F(w, If(import, "rdoImport", "rdoExport")).PerformClick()
        F(w, "btnNext").PerformClick()
        Pump(Function() Not CBool(F(w, "IsUpdatingCourses")))
        Return w
    End Function

    Private Shared Sub SelectCourse(w As frmLMS, name As String)
        Dim lst As ListBox = F(w, "lstCourses")
        lst.ClearSelected()
        lst.SelectedIndex = lst.Items.IndexOf(name)
    End Sub

    ''' <summary>
    ''' A wrong password keeps the wizard on the login step: Blackboard's adapter answers False (no
    ''' message), Performance Matters already fails on its institution list (it signs in for it),
    ''' the others throw their login error, which the wizard shows.
    ''' </summary>
    <Theory>
    <InlineData("Blackboard", "")>
    <InlineData("WebCT", "Unable to login. Please verify the server name and username/password.")>
    <InlineData("Desire2Learn", "Unable to login. Please verify the server name and username/password.")>
    <InlineData("Moodle", "Unable to login. Please verify the server name and username/password.")>
    <InlineData("Performance Matters", "Unable to get institutions." & vbCrLf & "(Unable to login.")>
    <InlineData("AlvaTra Web Registration", "Unable to login. Please verify the server name and username/password.")>
    Public Sub LoginRefusesWrongPasswordAndListsCourses(lms As String, refusal As String)
        Dim w = OpenWizard(lms)
        Assert.Equal(1, CInt(F(w, "iStepNum")))
        Login(w, "wrong")
        Assert.Equal(1, CInt(F(w, "iStepNum")))
        If refusal = "" Then Assert.Empty(Messages) Else Assert.StartsWith(refusal, Messages.Single())
        Login(w, "teach123")
        Assert.Equal(2, CInt(F(w, "iStepNum")))
        F(w, "rdoImport").PerformClick()
        F(w, "btnNext").PerformClick()
        Pump(Function() Not CBool(F(w, "IsUpdatingCourses")))
        Dim courses = CType(F(w, "lstCourses"), ListBox).Items.Cast(Of String)().ToList()
        Assert.Equal({"Biology 101", "Chemistry 110"}, courses)
    End Sub

    ''' <summary>
    ''' "Save this information" keeps the LMS and user name in the user's settings.xml (what the next
    ''' start reads) and fills them in the next wizard; a log-in without it clears them.
    ''' </summary>
    <Fact>
    Public Sub LoginKeepsTheLmsInfoOnlyWhenAsked()
        Dim w = OpenWizard("Moodle")
        F(w, "chkSaveInfo").Checked = True
        Login(w, "teach123")
        Dim saved = Xml.Linq.XDocument.Load(UserSettings).Root
        Assert.Equal({"jsmith", "True"}, {saved.Element("lmsusername").Value, saved.Element("lmssavelmsinfo").Value})
        w.Close()
        w = OpenWizard("Moodle")
        Assert.Equal("jsmith", F(w, "txtUserName").Text)
        F(w, "chkSaveInfo").Checked = False
        Login(w, "teach123")
        saved = Xml.Linq.XDocument.Load(UserSettings).Root
        Assert.Equal({"", "False"}, {saved.Element("lmsusername").Value, saved.Element("lmssavelmsinfo").Value})
    End Sub

    <Theory>
    <InlineData("Blackboard")>
    <InlineData("WebCT")>
    <InlineData("Desire2Learn")>
    <InlineData("Moodle")>
    <InlineData("Performance Matters")>
    <InlineData("AlvaTra Web Registration")>
    Public Sub ImportsCourseRosterAsParticipantList(lms As String)
        Dim w = ToCourses(lms, True)
        SelectCourse(w, "Chemistry 110")
        SaveAs = Path.Combine(Fx.Folder, "lms-" & lms.Replace(" ", "") & ".tpl")
        File.Delete(SaveAs)
        F(w, "btnNext").PerformClick()
        Assert.True(File.Exists(SaveAs))
        Dim list As New TPParticipantList()
        Dim doc As New Xml.XmlDocument()
        doc.Load(SaveAs)
        list.Load(doc)
        Assert.Equal({"2B3C4D Dan Kim", "2B3C4E Eve Novak"},
                     list.Participants.Select(Function(p) p.DeviceID & " " & p.FirstName & " " & p.LastName).OrderBy(Function(x) x))
    End Sub

    ''' <summary>
    ''' A session on the roster of Biology 101 imported through the wizard (Ann, Ben, Cara): one
    ''' graded question; the given device answers right, Ann or Ben wrong, Cara not at all. Saved
    ''' as a session file (.tpz) as the add-in saves sessions.
    ''' </summary>
    Private Function SaveSessionFor(lms As String, rightDevice As String) As String
        Dim w = ToCourses(lms, True)
        SelectCourse(w, "Biology 101")
        Dim tpl = Path.Combine(Fx.Folder, "lms-bio-" & lms.Replace(" ", "") & ".tpl")
        SaveAs = tpl
        File.Delete(tpl)
        F(w, "btnNext").PerformClick()
        SaveAs = Nothing
        Dim doc As New Xml.XmlDocument()
        doc.Load(tpl)
        Dim session As New TPSession()
        session.ParticipantList.Load(doc)
        Dim q = session.AddSingleQuestion()
        q.AddAnswer("A", eValueType.Correct, 7)
        q.AddAnswer("B", eValueType.Incorrect, 0)
        q.AddResponse("1A2B3C", If(rightDevice = "1A2B3C", "1", "2"), Now)
        q.AddResponse("1A2B3D", If(rightDevice = "1A2B3D", "1", "2"), Now)
        q.Score()
        Dim sf As New TPFileHandler.TPSessionFile()
        Dim tpz = Path.Combine(Fx.Folder, "lms-" & lms.Replace(" ", "") & ".tpz")
        File.Delete(tpz)
        Assert.True(sf.SaveBackupData(session, False))
        Assert.True(sf.SilentSaveSession(tpz, False))
        Return tpz
    End Function

    Private Shared Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Export: Biology 101, Next to the export options, Other Session with the saved session chosen
    ''' in the open dialog, "add grades" checked.
    ''' </summary>
    Private Function ExportWizard(lms As String, tpz As String) As frmLMS
        Dim w = ToCourses(lms, False)
        SelectCourse(w, "Biology 101")
        F(w, "btnNext").PerformClick()
        Pump(Function() Not CBool(F(w, "loadImage").Visible))
        Assert.Equal(4, CInt(F(w, "iStepNum")))
        SaveAs = tpz
        Click(F(w, "rdoOther"))
        SaveAs = Nothing
        If Not CBool(F(w, "chkAddGrade").Checked) Then Click(F(w, "chkAddGrade"))
        Return w
    End Function

    Private Sub Finish(w As frmLMS)
        Messages.Clear()
        F(w, "btnNext").PerformClick()
        Assert.Equal({"Data exported successfully."}, Messages)
        Assert.False(w.Visible)
    End Sub

    ''' <summary>The server's state after the calls: a node of its LMS data (Servers writes it to record.log.lms.xml).</summary>
    Private Function State(xpath As String) As Xml.XmlElement
        Dim doc As New Xml.XmlDocument()
        doc.Load(Fx.RecordFile & ".lms.xml")
        Return doc.SelectSingleNode(xpath)
    End Function

    Private Function Scores(column As String) As String
        Dim c = State("//Course[@id='201']/GradeColumn[@name='" & column & "']")
        Return String.Join(" ", c.SelectNodes("Score").Cast(Of Xml.XmlElement)().Select(Function(s) s.GetAttribute("student") & "=" & s.GetAttribute("value")).OrderBy(Function(x) x))
    End Function

    <Theory>
    <InlineData("Blackboard", False)>
    <InlineData("WebCT", False)>
    <InlineData("Desire2Learn", True)>
    <InlineData("Moodle", True)>
    Public Sub UploadsGradesToNewAndExistingColumn(lms As String, canUpdate As Boolean)
        Dim col = "Quiz " & lms
        Dim w = ExportWizard(lms, SaveSessionFor(lms, "1A2B3C"))
        ' Only the adapters that list grade columns offer an existing one.
        Assert.Equal(canUpdate, CBool(F(w, "rdoExistingCol").Enabled))
        F(w, "rdoNewCol").PerformClick()
        F(w, "txtCol").Text = col
        Finish(w)
        Assert.Equal("301=100 302=0 303=0", Scores(col))
        If canUpdate Then
            Dim columns = State("//Course[@id='201']").SelectNodes("GradeColumn").Count
            w = ExportWizard(lms, SaveSessionFor(lms, "1A2B3D"))
            F(w, "rdoExistingCol").PerformClick()
            Dim cbo As ComboBox = F(w, "cboExistingCols")
            cbo.SelectedIndex = cbo.FindStringExact(col)
            Finish(w)
            Assert.Equal("301=0 302=100 303=0", Scores(col))
            Assert.Equal(columns, State("//Course[@id='201']").SelectNodes("GradeColumn").Count)
        End If
    End Sub

    ''' <summary>A column name with an ampersand reaches Blackboard as typed (the export's XML escapes it).</summary>
    <Fact>
    Public Sub BlackboardUploadsToAColumnNamedWithAnAmpersand()
        Dim w = ExportWizard("Blackboard", SaveSessionFor("Blackboard", "1A2B3C"))
        F(w, "rdoNewCol").PerformClick()
        F(w, "txtCol").Text = "Labs & Quizzes"
        Finish(w)
        Assert.Equal("301=100 302=0 303=0", Scores("Labs & Quizzes"))
    End Sub

    <Fact>
    Public Sub PerformanceMattersFindsTestByGradeAndSubjectAndUploadsResults()
        Dim w = ExportWizard("Performance Matters", SaveSessionFor("Performance Matters", "1A2B3D"))
        F(w, "rdoExistingCol").PerformClick()
        ' The test finder: grade 10 and Chemistry find the Atoms Quiz (of the other course).
        Finder = Sub(ft As Form)
                     Dim grades As CheckedListBox = F(ft, "lstGrades")
                     Dim g = grades.Items.Cast(Of Object)().ToList().FindIndex(Function(x) x.ToString() = "Grade 10")
                     grades.SetItemChecked(g, True)
                     grades.SelectedIndex = g
                     Dim subjects As ComboBox = F(ft, "cboSubject")
                     subjects.SelectedIndex = subjects.FindStringExact("Chemistry")
                     F(ft, "btnFindTests").PerformClick()
                     Dim found As ListView = F(ft, "lstTestResults")
                     FoundTests.AddRange(found.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                     found.Items(0).Selected = True
                     F(ft, "btnSelectTest").PerformClick()
                 End Sub
        F(w, "btnFindTest").PerformClick()
        Assert.Equal({"Atoms Quiz"}, FoundTests)
        Assert.Equal("Atoms Quiz", F(w, "cboExistingCols").SelectedItem.ToString())
        Finish(w)
        Dim results = State("//TestResults[@name='Atoms Quiz']")
        Assert.Equal("S1001=0 S1002=100 S1003=0", String.Join(" ", results.SelectNodes("Student").Cast(Of Xml.XmlElement)().Select(Function(s) s.GetAttribute("sis") & "=" & s.GetAttribute("points"))))
    End Sub

    <Theory>
    <InlineData("Blackboard")>
    <InlineData("WebCT")>
    Public Sub EmailsGradeReports(lms As String)
        Dim w = ExportWizard(lms, SaveSessionFor(lms, "1A2B3C"))
        F(w, "rdoNewCol").PerformClick()
        F(w, "txtCol").Text = "Mailed " & lms
        Click(F(w, "chkReports"))
        F(w, "txtYourEmail").Text = "jsmith@school.edu"
        Click(F(w, "chkCommonMsg"))
        F(w, "txtCommonMsg").Text = "Report of " & lms
        F(w, "rdoTop").PerformClick()
        Finish(w)
        Dim doc As New Xml.XmlDocument()
        doc.Load(Fx.RecordFile & ".lms.xml")
        Dim mails = doc.SelectNodes("//Mail").Cast(Of Xml.XmlElement)().Where(Function(m) m.InnerXml.Contains("Report of " & lms)).ToList()
        ' One delivered report per student, with the common message on top and the student's score.
        Assert.Equal({"alee", "bortiz", "cdiaz"}, mails.Where(Function(m) m.GetAttribute("delivered") = "true").Select(Function(m) m.GetAttribute("to")))
        Assert.Contains("Report of " & lms & vbLf, mails(0).InnerText.Replace(vbCr, ""))
        Assert.Contains("Your score is 100 out of 100", mails(0).InnerText)
    End Sub

    <Theory>
    <InlineData("Desire2Learn")>
    <InlineData("Moodle")>
    <InlineData("Performance Matters")>
    <InlineData("AlvaTra Web Registration")>
    Public Sub EmailNotSupportedElsewhere(lms As String)
        Dim service = TPLMSServiceManager.getTPLMSServiceInstance()
        Dim d = service.getAvailableTemplates().Find(Function(x) x.Name = lms)
        Assert.DoesNotContain(LMSTask.EmailGrades, service.getAvailableTasks(d))
        Dim ex = Assert.Throws(Of LMSException)(Sub() service.emailGrades(d, Nothing, Nothing, New TPSession(), New LMSReportDescriptor("jsmith@school.edu", "", ""), False))
        Assert.Contains("not supported", ex.Message)
    End Sub
End Class
