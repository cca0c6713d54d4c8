Imports System.IO.Compression
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Microsoft.Office.Interop
Imports PowerPointHost
Imports TurningPoint.Tests.HandlerTests
Imports TurningPoint.Tests.SessionFileTests

''' <summary>
''' Two sessions saved as a user makes them (a participant list chosen in the participant pane,
''' one question polled with keypad answers from a simulated receiver, Save Session; the second
''' with Include PowerPoint in Session), in the Sessions folder the session-management forms list.
''' </summary>
Public Class SessionMgmtFixture
    Implements IDisposable
    Public ReadOnly Host As AddinHost = New HostFixture().Host
    Public ReadOnly Name As String = "smt" & Guid.NewGuid().ToString("N").Substring(0, 6)
    ' The add-in's folders (Settings.TurningPointPaths, a Friend enum: Sessions 6, Participants 9).
    Public ReadOnly Sessions As String = Module_("m_oSettings").GetPath(6)
    Public ReadOnly Participants As String = Module_("m_oSettings").GetPath(9)
    ''' <summary>Where the jobs' results are written.</summary>
    Public ReadOnly Out As String = Path.Combine(Path.GetTempPath(), Name)

    Public Sub New()
        Directory.CreateDirectory(Out)
        Dim list As String = Path.Combine(Out, Name & ".tpl")
        WriteList(list)
        For Each s In {"1", "2"}
            CloseAll(Host) ' One open presentation: the session keeps a copy of each.
            Host.Execute("new")
            Answering("", Sub() Host.Execute("press Session")) ' Reset: a new session
            ' Participants > Import Participant List (the second time it is not copied over again), then in the
            ' participant pane: choose the list, Use Selected List.
            Answering(list, Sub() Host.Execute("press ImportPartList"))
            Dim pane As String = "pane" & (Host.TaskPanes.Panes.FindLastIndex(Function(p) p.ContentControl.GetType().Name = "PartTaskPane") + 1)
            Host.Execute("press FourAnswer")
            Host.Execute("set " & pane & " lstAllLists " & Name)
            Host.Execute("click " & pane & " btnSet")
            Module_("m_oSettings").PresentationSettings.IncludePPT = (s = "2")
            If s = "1" Then PollAndSave(Host, Session(s), "A1B2C3 1", "A1B2C4 2") Else PollAndSave(Host, Session(s), "A1B2C3 3", "A1B2C6 4")
            Module_("m_oSettings").PresentationSettings.IncludePPT = False
        Next
    End Sub

    ''' <summary>Session "1" or "2" (any other name: a file of that name in the Sessions folder).</summary>
    Public Function Session(s As String) As String
        Return Path.Combine(Sessions, Name & "-" & s & ".tpz")
    End Function

    Public Shared Sub CloseAll(host As AddinHost)
        Do While host.App.Presentations.Count > 0
            host.App.Presentations(1).Close()
        Loop
    End Sub

    Public Shared Sub WriteList(file As String)
        Dim list = <participantlist plistversion="2008">
                       <headeritems count="3"><item type="field">Device ID</item><item type="field">Last Name</item><item type="field">First Name</item></headeritems>
                       <participants count="3">
                           <participant id="A1B2C3"><lastname>Lee</lastname><firstname>Ann</firstname></participant>
                           <participant id="A1B2C4"><lastname>Ortiz</lastname><firstname>Ben</firstname></participant>
                           <participant id="A1B2C5"><lastname>Diaz</lastname><firstname>Cara</firstname></participant>
                       </participants>
                   </participantlist>
        list.Save(file)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A new session with the automatic participant list, as the add-in starts.
        Answering("", Sub() Host.Execute("press Session"))
        Answering("", Sub() Module_("m_oAnsTaskPane").SetPlistToAuto())
        For Each f In Directory.GetFiles(Sessions, Name & "*").Concat(Directory.GetFiles(Participants, Name & "*"))
            File.Delete(f)
        Next
        Directory.Delete(Out, True)
    End Sub
End Class

''' <summary>
''' Each Session Management item of the ribbon, and the participant-list import and delete, on the
''' fixture's sessions: the window it opens is driven through its own controls (HandlerTests.Drive),
''' file dialogs get a file name typed, and the written result is read back.
''' </summary>
Public Class SessionMgmtTests
    Implements IClassFixture(Of SessionMgmtFixture)
    Private ReadOnly Fx As SessionMgmtFixture

    Public Sub New(f As SessionMgmtFixture)
        Fx = f
    End Sub

    ''' <summary>A step: types the file name into the open file dialog and accepts it.</summary>
    Private Shared Function FileName(file As String) As Func(Of Boolean)
        Return Function()
                   Dim d As Form = Dialog("DialogForm")
                   If d Is Nothing Then Return False
                   d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   d.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>A step on the window of the type when it is the newest open dialog (and ready): False till then.</summary>
    Private Shared Function OnForm(typeName As String, act As Action(Of Form), Optional ready As Func(Of Form, Boolean) = Nothing) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                   If f Is Nothing OrElse f.GetType().Name <> typeName OrElse (ready IsNot Nothing AndAlso Not ready(f)) Then Return False
                   act(f)
                   Return True
               End Function
    End Function

    Private Shared Function Click(name As String) As Action(Of Form)
        Return Sub(f) CType(Ctl(f, name), Button).PerformClick()
    End Function

    ''' <summary>Selects the rows of a list view by their text.</summary>
    Private Shared Sub Pick(f As Form, view As String, ParamArray rows() As String)
        For Each item As ListViewItem In CType(Ctl(f, view), ListView).Items
            item.Selected = rows.Contains(item.Text)
        Next
    End Sub

    ''' <summary>One of the session forms (Extract ..., Merge Sessions): the session(s), the button, the file name, then Finish.</summary>
    Private Sub Extract(ribbon As String, button As String, file As String, ParamArray sessions() As String)
        Dim steps As New List(Of Func(Of Boolean)) From {
            OnForm("frmSessionMgmt", Sub(f)
                                         Pick(f, "SessionView", sessions.Select(Function(s) Path.GetFileName(Fx.Session(s))).ToArray())
                                         CType(Ctl(f, button), Button).PerformClick()
                                     End Sub),
            FileName(file),
            OnForm("frmSessionMgmt", Click("btnCancel"), Function(f) IO.File.Exists(file))}
        ' The extract items tell of their success in a message box (merging does not).
        If ribbon <> "MergeSessionFiles" Then steps.Insert(2, Function() AnswerBox("OK"))
        Drive(Sub() Fx.Host.Execute("press " & ribbon), steps.ToArray())
    End Sub

    Private Shared Function Menu(f As Form, menuName As String, item As String) As ToolStripItem
        Return CType(CType(Ctl(f, "MenuStrip1"), MenuStrip).Items(menuName), ToolStripMenuItem).DropDownItems(item)
    End Function

    Private Shared Function SessionXml(tpz As String) As XElement
        Using zip As ZipArchive = ZipFile.OpenRead(tpz)
            Return XElement.Load(zip.GetEntry("TPSession.xml").Open())
        End Using
    End Function

    Private Shared Sub WriteSession(tpz As String, session As XElement)
        Using zip As ZipArchive = ZipFile.Open(tpz, ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("TPSession.xml").Open())
                session.Save(w)
            End Using
        End Using
    End Sub

    Private Shared Function Responses(session As XElement) As String()
        Return session.Descendants("response").Select(Function(r) r.@id & "=" & r.Value).ToArray()
    End Function

    <Fact>
    Public Sub ExportSessionDataWritesQuestionsAnswersAndResponses()
        Dim file As String = Path.Combine(Fx.Out, "export.txt")
        Drive(Sub() Fx.Host.Execute("press ExportSessionData"),
              OnForm("frmSessionMgmt", Sub(f)
                                           ' The current session (the fixture's second poll) heads the list.
                                           Assert.Equal("Current Session", CType(Ctl(f, "SessionView"), ListView).Items(0).Text)
                                           Pick(f, "SessionView", Path.GetFileName(Fx.Session("1")))
                                           For i As Integer = 1 To 4
                                               CType(Ctl(f, "btnNext"), Button).PerformClick()
                                           Next
                                           Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.S))
                                       End Sub),
              FileName(file),
              Function() AnswerBox("OK"),
              OnForm("frmSessionMgmt", Click("btnFinish")))
        Assert.Contains("""Make a selection"",""Choice 1"",""Choice 2"",""Choice 3"",""Choice 4"",""1"",""2""", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub ExportSessionDataRefusesToMoveAJoinToTheTopOrBottomByKey()
        Dim before As String() = Nothing, tags As String() = Nothing
        Dim keys As Action(Of Form) =
            Sub(f)
                Pick(f, "SessionView", Path.GetFileName(Fx.Session("1")))
                For i As Integer = 1 To 3
                    CType(Ctl(f, "btnNext"), Button).PerformClick()
                Next
                Dim view As ListView = CType(Ctl(f, "DataView"), ListView)
                Dim bar As ToolBar = CType(Ctl(f, "ToolBar2"), ToolBar)
                Dim choose As Action(Of String) = Sub(tag) view.Items.Cast(Of ListViewItem).ToList().ForEach(Sub(i) i.Selected = CStr(i.Tag) = tag)
                ' A blank above the score, joined to it (Insert Blank Space, then Join).
                choose("Sp")
                Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(0)))
                choose("B")
                Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(1)))
                choose("J")
                before = view.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)).ToArray()
                Raise(view, "OnKeyDown", New KeyEventArgs(Windows.Forms.Keys.Alt Or Windows.Forms.Keys.PageDown))
                Raise(view, "OnKeyDown", New KeyEventArgs(Windows.Forms.Keys.Alt Or Windows.Forms.Keys.PageUp))
                tags = view.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)).ToArray()
                f.Close()
            End Sub
        ' Each key is refused with a message, and the join stays between the blank and the score.
        Drive(Sub() Fx.Host.Execute("press ExportSessionData"), OnForm("frmSessionMgmt", keys), Function() AnswerBox("OK"), Function() AnswerBox("OK"))
        Assert.Equal("B J Sp", String.Join(" ", before.Skip(Array.IndexOf(before, "J") - 1).Take(3)))
        Assert.Equal(before, tags)
    End Sub

    <Fact>
    Public Sub ExportCsvWritesEachKeypadsScores()
        Dim file As String = Path.Combine(Fx.Out, "moodle.csv")
        Drive(Sub() Fx.Host.Execute("press ExportCSV"),
              OnForm("frmQuickExport", Sub(f)
                                           Pick(f, "SessionView", Path.GetFileName(Fx.Session("2")))
                                           CType(Ctl(f, "cboExportFormat"), ComboBox).SelectedItem = "Moodle"
                                           CType(Ctl(f, "btnSave"), Button).PerformClick()
                                       End Sub),
              FileName(file),
              Function() AnswerBox("OK"))
        Assert.Equal({"A1B2C3,0,0", "A1B2C4,0,0", "A1B2C5,0,0", "A1B2C6,0,0"}, IO.File.ReadAllLines(file).OrderBy(Function(l) l))
    End Sub

    <Fact>
    Public Sub ParticipantMergeWritesOneRowPerParticipantAndAColumnPerSessionColumn()
        Dim book As String = Path.Combine(Fx.Out, "merge")
        Environment.SetEnvironmentVariable("OFFICE_STUB_OUT", book)
        Try
            Drive(Sub() Fx.Host.Execute("press ParticipantMerge"),
                  OnForm("frmPartMerge", Sub(f)
                                             For Each s In {"1", "2"}
                                                 Ctl(f, "txtColumn").Text = "Week " & s
                                                 CType(Ctl(f, "btnColumn"), Button).PerformClick()
                                                 Pick(f, "lvSessions", Fx.Name & "-" & s)
                                                 Raise(Ctl(f, "lvSessions"), "OnDoubleClick", EventArgs.Empty)
                                             Next
                                             CType(Ctl(f, "btnMerge"), Button).PerformClick()
                                         End Sub),
                  OnForm("frmPartMerge", Click("btnExit"), Function(f) Ctl(f, "btnMerge").Text = "Merge"))
        Finally
            Environment.SetEnvironmentVariable("OFFICE_STUB_OUT", Nothing)
        End Try
        Dim sheet As Excel.Worksheet = New Excel.Application().Workbooks.Open(Directory.GetFiles(book, "*.xlsx").Single()).Worksheets(1)
        Assert.Equal({"Merge Value", "Last Name", "First Name", "Week 1", "Week 2", "Total"}, Enumerable.Range(1, 6).Select(Function(c) CStr(sheet.Cells(5, c).Value)))
        Assert.Equal({"A1B2C3 Lee", "A1B2C4 Ortiz", "A1B2C5 Diaz", "A1B2C6 "}, Enumerable.Range(6, 4).Select(Function(r) sheet.Cells(r, 1).Value & " " & sheet.Cells(r, 2).Value))
    End Sub

    <Fact>
    Public Sub ParticipantMergeAfterClearLeavesOutTheClearedSessions()
        Dim book As String = Path.Combine(Fx.Out, "cleared")
        Environment.SetEnvironmentVariable("OFFICE_STUB_OUT", book)
        Dim add As Action(Of Form, String) = Sub(f, s)
                                                 Ctl(f, "txtColumn").Text = "Week 1"
                                                 CType(Ctl(f, "btnColumn"), Button).PerformClick()
                                                 Pick(f, "lvSessions", Fx.Name & "-" & s)
                                                 Raise(Ctl(f, "lvSessions"), "OnDoubleClick", EventArgs.Empty)
                                             End Sub
        Try
            Drive(Sub() Fx.Host.Execute("press ParticipantMerge"),
                  OnForm("frmPartMerge", Sub(f)
                                             add(f, "2")
                                             ' Clear (the toolbar's fourth button), answered Yes below.
                                             Dim bar As ToolBar = CType(Ctl(f, "tbrAddRemove"), ToolBar)
                                             Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(3)))
                                         End Sub),
                  Function() AnswerBox("Yes"),
                  OnForm("frmPartMerge", Sub(f)
                                             add(f, "1")
                                             CType(Ctl(f, "btnMerge"), Button).PerformClick()
                                         End Sub, Function(f) CType(Ctl(f, "tvColumns"), TreeView).Nodes.Count = 0),
                  OnForm("frmPartMerge", Click("btnExit"), Function(f) Ctl(f, "btnMerge").Text = "Merge"))
        Finally
            Environment.SetEnvironmentVariable("OFFICE_STUB_OUT", Nothing)
        End Try
        ' Session 2's participant A1B2C6 was cleared with its column.
        Dim sheet As Excel.Worksheet = New Excel.Application().Workbooks.Open(Directory.GetFiles(book, "*.xlsx").Single()).Worksheets(1)
        Assert.Equal({"A1B2C3", "A1B2C4", "A1B2C5", ""}, Enumerable.Range(6, 4).Select(Function(r) CStr(sheet.Cells(r, 1).Value) & ""))
    End Sub

    <Fact>
    Public Sub MergeSessionsWritesOneSessionWithBothPolls()
        Dim merged As String = Fx.Session("merged")
        Extract("MergeSessionFiles", "BtnMerge", merged, "1", "2")
        Dim session As XElement = SessionXml(merged)
        Assert.Equal(Path.GetFileNameWithoutExtension(merged), session.@name)
        Assert.Equal("2", session.Element("questions").@count)
        Assert.Equal({"A1B2C3=1", "A1B2C3=3", "A1B2C4=2", "A1B2C6=4"}, Responses(session).OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub ExtractParticipantListWithNoPresentationOpen()
        Dim file As String = Path.Combine(Fx.Out, "list.tpl")
        ' PowerPoint with its presentations closed: their task panes are gone.
        SessionMgmtFixture.CloseAll(Fx.Host)
        Try
            Extract("ExPartList", "BtnExtractPartList", file, "2")
        Finally
            Fx.Host.Execute("new")
        End Try
        Assert.Equal({"A1B2C3", "A1B2C4", "A1B2C5", "A1B2C6"}, XElement.Load(file).Descendants("participant").Select(Function(p) p.@id))
    End Sub

    <Fact>
    Public Sub ExtractParticipantListOverAListKeepsItWhenTheSessionHasNone()
        Dim file As String = Path.Combine(Fx.Out, "kept.tpl")
        SessionMgmtFixture.WriteList(file)
        ' Session 1 without its participant list.
        Dim session As XElement = SessionXml(Fx.Session("1"))
        session.Element("participantlist").Remove()
        WriteSession(Fx.Session("nolist"), session)
        Drive(Sub() Fx.Host.Execute("press ExPartList"),
              OnForm("frmSessionMgmt", Sub(f)
                                           Pick(f, "SessionView", Path.GetFileName(Fx.Session("nolist")))
                                           CType(Ctl(f, "BtnExtractPartList"), Button).PerformClick()
                                       End Sub),
              FileName(file),
              Function() AnswerBox("OK"), ' replace the file
              Function() AnswerBox("OK"), ' the session has no participant list
              OnForm("frmSessionMgmt", Click("btnCancel")))
        Assert.Equal({"A1B2C3", "A1B2C4", "A1B2C5"}, XElement.Load(file).Descendants("participant").Select(Function(p) p.@id))
    End Sub

    <Fact>
    Public Sub ExtractParticipantListFromAListWithoutHeaderItems()
        Dim file As String = Path.Combine(Fx.Out, "noheaders.tpl")
        ' Session 1 whose participant list has no headeritems element.
        Dim session As XElement = SessionXml(Fx.Session("1"))
        session.Element("participantlist").Element("headeritems").Remove()
        WriteSession(Fx.Session("noheaders"), session)
        Extract("ExPartList", "BtnExtractPartList", file, "noheaders")
        Assert.Equal({"A1B2C3", "A1B2C4", "A1B2C5"}, XElement.Load(file).Descendants("participant").Select(Function(p) p.@id))
    End Sub

    <Fact>
    Public Sub ExtractPowerPointWritesTheSessionsPresentation()
        ' Each presentation of the session is offered in its own save dialog: deck1.pptx, deck2.pptx ...
        Dim decks As Integer = 0
        Drive(Sub() Fx.Host.Execute("press ExPPTPres"),
              OnForm("frmSessionMgmt", Sub(f)
                                           Pick(f, "SessionView", Path.GetFileName(Fx.Session("2")))
                                           CType(Ctl(f, "BtnExtractPPP"), Button).PerformClick()
                                       End Sub),
              Function()
                  If AnswerBox("OK") Then Return False ' "saved", then the next presentation's dialog
                  If FileName(Path.Combine(Fx.Out, "deck" & decks + 1 & ".pptx"))() Then
                      decks += 1
                      Return False
                  End If
                  Return decks > 0 AndAlso Application.OpenForms.Cast(Of Form).Last(Function(x) x.Visible AndAlso x.Modal).Name = "frmSessionMgmt"
              End Function,
              OnForm("frmSessionMgmt", Click("btnCancel")))
        Dim guid As String = SessionXml(Fx.Session("2")).Descendants("question").Single().@slideid
        Assert.Contains(guid, Directory.GetFiles(Fx.Out, "deck*.pptx").Select(Function(d) XElement.Load(d).Element("slide").Element("tags").Elements("tag").Single(Function(t) t.@name = "SLIDEGUID").@value))
    End Sub

    <Fact>
    Public Sub ExtractSessionXmlWritesTheSessionFile()
        Dim file As String = Path.Combine(Fx.Out, "session.xml")
        Extract("ExSessionXML", "BtnExtractSessionXML", file, "1")
        Assert.Equal({"A1B2C3=1", "A1B2C4=2"}, Responses(XElement.Load(file)))
    End Sub

    <Fact>
    Public Sub SendSessionMailsTheSessionToTheAddressTyped()
        Dim mail As String = Path.Combine(Fx.Out, "mail")
        ' The mail server's port comes from the configuration (system.net/mailSettings), its address from Tools > Change SMTP Server.
        Dim smtp As New Servers.SmtpServer(CType(Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp"), Net.Configuration.SmtpSection).Network.Port, mail)
        smtp.Start()
        ' The add-in leaves the closed dialog undisposed; Mono's finalizer would dispose it at unload and fail there.
        Dim feedback As Form = Nothing
        Try
            Drive(Sub() Fx.Host.Execute("press SendSession"),
                  OnForm("frmUserFeedback", Sub(f)
                                                feedback = f
                                                Menu(f, "ToolsToolStripMenuItem", "ChangeSMTPSeverToolStripMenuItem").PerformClick()
                                            End Sub),
                  OnForm("TPInputBox", Sub(f)
                                           Ctl(f, "txtInput").Text = "127.0.0.1"
                                           CType(Ctl(f, "btnOk"), Button).PerformClick()
                                       End Sub),
                  OnForm("frmUserFeedback", Sub(f) Menu(f, "FileToolStripMenuItem", "mnuAttachSessions").PerformClick()),
                  FileName(Fx.Session("1")),
                  OnForm("frmUserFeedback", Sub(f)
                                                Ctl(f, "txtTo").Text = "teacher@school.example"
                                                Ctl(f, "txtFrom").Text = "me@school.example"
                                                Ctl(f, "txtSubject").Text = "Quiz"
                                                Ctl(f, "txtBody").Text = "The session."
                                                CType(Ctl(f, "btnSend"), Button).PerformClick()
                                            End Sub),
                  Function() AnswerBox("OK"),
                  OnForm("frmUserFeedback", Click("btnClose")))
        Finally
            If feedback IsNot Nothing Then feedback.Dispose()
            smtp.Stop()
        End Try
        Assert.Contains("To: teacher@school.example", IO.File.ReadAllText(Path.Combine(mail, "1.eml")))
        Assert.Equal(IO.File.ReadAllBytes(Fx.Session("1")), IO.File.ReadAllBytes(Path.Combine(mail, "1-" & Path.GetFileName(Fx.Session("1")))))
        ' Once sent, the session file is no longer held open by the mail.
        Using IO.File.Open(Fx.Session("1"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
    End Sub

    <Fact>
    Public Sub EditSessionSavesOverTheSessionAndKeepsABackup()
        ' Session 1 with A1B2C3's entry "12": answers 1 and 2 chosen, whose points are summed.
        Dim edited As String = Fx.Session("edit")
        Dim session As XElement = SessionXml(Fx.Session("1"))
        session.Descendants("response").First(Function(r) r.@id = "A1B2C3").Value = "12"
        WriteSession(edited, session)
        Dim original As Byte() = IO.File.ReadAllBytes(edited)
        Dim backup As String = Path.Combine(Fx.Sessions, "Backup", Path.GetFileName(edited))
        Try
            Drive(Sub() Fx.Host.Execute("press EditSession"),
                  OnForm("frmSessionMgmt", Sub(f)
                                               Pick(f, "SessionView", Path.GetFileName(edited))
                                               CType(Ctl(f, "btnNext"), Button).PerformClick()
                                               Pick(f, "EditQuesView", "1) Make a selection")
                                               Pick(f, "EditAnsView", "Choice 1", "Choice 2")
                                               ' Change answer to "Correct" (the answers' context menu).
                                               CType(f, TurningPoint.frmSessionMgmt).MenuItem5.PerformClick()
                                               CType(Ctl(f, "btnSaveEditedSession"), Button).PerformClick()
                                           End Sub),
                  FileName(edited),
                  Function() AnswerBox("OK"),
                  Function() AnswerBox("OK"),
                  OnForm("frmSessionMgmt", Click("btnFinish")))
            Assert.Equal(original, IO.File.ReadAllBytes(backup))
            Assert.Equal({"A1B2C3=200", "A1B2C4=100"}, SessionXml(edited).Descendants("response").Select(Function(r) r.@id & "=" & r.@points))
        Finally
            IO.File.Delete(backup)
        End Try
    End Sub

    <Fact>
    Public Sub LoadSessionIntoTheBackupListSelectsIt()
        Dim loaded As String = Path.Combine(Fx.Sessions, "Backup", Path.GetFileName(Fx.Session("1")))
        Dim selected As String() = Nothing
        Try
            Drive(Sub() Fx.Host.Execute("press ExSessionXML"),
                  OnForm("frmSessionMgmt", Sub(f)
                                               CType(Ctl(f, "optBackup"), RadioButton).PerformClick()
                                               Dim bar As ToolBar = CType(Ctl(f, "ToolBar5"), ToolBar)
                                               Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(0)))
                                           End Sub),
                  FileName(Fx.Sessions & "\" & Path.GetFileName(loaded)),
                  OnForm("frmSessionMgmt", Sub(f)
                                               selected = CType(Ctl(f, "BackupView"), ListView).SelectedItems.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                                               f.Close()
                                           End Sub, Function(f) f.Cursor Is Cursors.Default))
            Assert.Equal({Path.GetFileName(loaded)}, selected)
        Finally
            IO.File.Delete(loaded)
        End Try
    End Sub

    <Fact>
    Public Sub LoadTwoExportSchemesCopiesBoth()
        Dim schemes As String = Fx.Sessions.Substring(0, Fx.Sessions.Length - "Sessions".Length) & "Export Schemes"
        Dim names As String() = {Fx.Name & "-a.tpx", Fx.Name & "-b.tpx"}
        ' The add-in takes a file's name after the last backslash.
        Dim folder As String = "/" & Fx.Out.TrimStart("/"c).Replace("/"c, "\"c)
        For Each n In names
            IO.File.WriteAllText(Path.Combine(Fx.Out, n), "<exportscheme />")
        Next
        Try
            Drive(Sub() Fx.Host.Execute("press ExportSessionData"),
                  OnForm("frmSessionMgmt", Sub(f)
                                               CType(Ctl(f, "ChkUseSchemes"), CheckBox).Checked = True
                                               Dim bar As ToolBar = CType(Ctl(f, "ToolBar3"), ToolBar)
                                               Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(0)))
                                           End Sub),
                  FileName(String.Join(" ", names.Select(Function(n) """" & folder & "\" & n & """"))),
                  OnForm("frmSessionMgmt", Sub(f) f.Close()))
            Assert.All(names, Sub(n) Assert.True(IO.File.Exists(Path.Combine(schemes, n)), n))
        Finally
            For Each n In names
                IO.File.Delete(Path.Combine(schemes, n))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ImportThenDeleteParticipantList()
        Dim list As String = Path.Combine(Fx.Out, Fx.Name & "-import.tpl")
        Dim imported As String = Path.Combine(Fx.Participants, Path.GetFileName(list))
        SessionMgmtFixture.WriteList(list)
        Answering(list, Sub() Fx.Host.Execute("press ImportPartList"))
        Assert.Equal(IO.File.ReadAllText(list), IO.File.ReadAllText(imported))

        Drive(Sub() Fx.Host.Execute("press DeletePartList"),
              OnForm("frmDelete", Sub(f)
                                      CType(Ctl(f, "lstFiles"), ListBox).SelectedItem = Path.GetFileName(list)
                                      CType(Ctl(f, "btnDelete"), Button).PerformClick()
                                  End Sub),
              Function() AnswerBox("Yes"),
              OnForm("frmDelete", Click("btnClose")))
        Assert.False(IO.File.Exists(imported))
    End Sub

    ''' <summary>
    ''' The scores Participant Merge reads from each session (FillSessionInfo, GetColumnTotals): a
    ''' right fill-in-the-blank answer gets the question's points, and the totals go to each
    ''' participant's own merge value (the first participant has none).
    ''' </summary>
    <Fact>
    Public Sub SessionScoresGoToEachParticipantsMergeValue()
        Dim doc As New Xml.XmlDocument()
        doc.LoadXml("<session><participantlist><participants count=""2"">" &
                    "<participant id=""A1B2C3""><lastname>Lee</lastname></participant>" &
                    "<participant id=""A1B2C4""><lastname>Ortiz</lastname><custom name=""Badge"">S2</custom></participant>" &
                    "</participants></participantlist><questions count=""1"">" &
                    "<question type=""F"" cvalue=""10"" ivalue=""0""><keywords value=""Correct"">apple;pear</keywords>" &
                    "<responses><response id=""A1B2C3"">plum</response><response id=""A1B2C4"">apple</response></responses>" &
                    "</question></questions></session>")
        Dim oldField As String = TPSessionManagementOther.m_SearchField
        Dim oldData As Boolean = TPSessionManagementOther.m_bContainsQuestionData
        Try
            TPSessionManagementOther.m_SearchField = "Badge"
            Dim info As New TPSessionManagementOther.ReportInfo
            Dim totals As New TPSessionManagementOther.SessionTotals
            totals.Init()
            TPSessionManagementOther.FillSessionInfo(doc, info, totals)
            Assert.Equal({0.0, 10.0}, info.PartResps.Select(Function(p) p.Points))
            TPSessionManagementOther.GetColumnTotals(totals, info)
            Assert.Equal({"S2"}, totals.SearchFieldList.Cast(Of String))
            Assert.Equal({10}, totals.TotalPoints)
        Finally
            TPSessionManagementOther.m_SearchField = oldField
            TPSessionManagementOther.m_bContainsQuestionData = oldData
        End Try
    End Sub
End Class
