Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports PowerPointHost

''' <summary>
''' The jobs in the running host: the settings window, the backup list of session
''' management and the presenter commands during a slide show. Modal windows are answered from a
''' WinForms timer (Drive).
''' </summary>
Public Class HandlerTests
    Implements IClassFixture(Of HostFixture)
    Private ReadOnly Host As AddinHost

    Public Sub New(f As HostFixture)
        Host = f.Host
        Host.Execute("new")
    End Sub



    ''' <summary>
    ''' Runs a modal call while a timer carries out the steps in turn; a step returns False while
    ''' its window is not there yet. A step that opens another modal window is answered by the next.
    ''' </summary>
    Friend Shared Sub Drive(modal As Action, ParamArray steps() As Func(Of Boolean))
        Dim nextStep As Integer = 0, done As Integer = 0
        Dim fault As Exception = Nothing
        Dim deadline As DateTime = DateTime.Now.AddSeconds(90)
        ' One timer per step: Mono does not raise a timer's Tick again while its handler runs.
        Dim timers As New List(Of Timer)
        For k As Integer = 0 To steps.Length - 1
            Dim index As Integer = k
            Dim t As New Timer With {.Interval = 50}
            AddHandler t.Tick,
                Sub()
                    If fault Is Nothing AndAlso nextStep = index Then
                        nextStep += 1
                        Try
                            If steps(index)() Then
                                done += 1
                                t.Stop()
                            ElseIf nextStep = index + 1 Then
                                nextStep = index
                            End If
                        Catch ex As Exception
                            fault = ex
                        End Try
                    End If
                End Sub
            timers.Add(t)
        Next
        ' A watchdog closes what is left open, so that a failing run does not hang.
        Dim watchdog As New Timer With {.Interval = 500}
        AddHandler watchdog.Tick,
            Sub()
                If fault Is Nothing AndAlso DateTime.Now < deadline Then Return
                timers.Where(Function(x) x IsNot watchdog).ToList().ForEach(Sub(x) x.Stop())
                ' The newest window, one a tick: a question asked while a window closes is closed next.
                Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                If top IsNot Nothing Then top.BeginInvoke(New Action(AddressOf top.Close))
            End Sub
        timers.Add(watchdog)
        timers.ForEach(Sub(x) x.Start())
        Try
            modal()
        Finally
            timers.ForEach(Sub(x) x.Stop())
        End Try
        If fault IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(fault).Throw()
        Assert.Equal(steps.Length, done)
    End Sub

    ''' <summary>The open modal window of the given type, or Nothing.</summary>
    Friend Shared Function Dialog(typeName As String) As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = typeName)
    End Function

    ''' <summary>Presses a button of the newest message box; False while none is open.</summary>
    Friend Shared Function AnswerBox(button As String) As Boolean
        Dim box As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
        If box Is Nothing Then Return False
        CType(Ctl(box, button), Button).PerformClick()
        Return True
    End Function

    Friend Shared Function Ctl(root As Control, name As String) As Control
        Dim c As Control = root.Controls.Find(name, True).FirstOrDefault()
        If c IsNot Nothing Then Return c
        Return All(root).First(Function(x) x.Text.Replace("&", "") = name)
    End Function

    Friend Shared Iterator Function All(root As Control) As IEnumerable(Of Control)
        For Each c As Control In root.Controls
            Yield c
            For Each d As Control In All(c)
                Yield d
            Next
        Next
    End Function

    ''' <summary>Raises a control's protected On... event method, as a user's input does.</summary>
    Friend Shared Sub Raise(c As Control, method As String, e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Type() {e.GetType()}, Nothing).Invoke(c, New Object() {e})
    End Sub

#Region "Settings window"
    ''' <summary>Selects a row of SettingsView and clicks its value cell (SettingsView_MouseUp opens the editor).</summary>
    Friend Shared Function ClickRow(f As Form, name As String) As ListViewItem
        Dim view As ListView = CType(Ctl(f, "SettingsView"), ListView)
        Dim item As ListViewItem = view.Items(name)
        Assert.True(item IsNot Nothing, name & " is not in " & String.Join(",", view.Items.Cast(Of ListViewItem).Select(Function(i) i.Name)))
        item.Selected = True
        Dim r As Drawing.Rectangle = item.SubItems(1).Bounds
        Raise(view, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, r.X + 10, r.Y + r.Height \ 2, 0))
        Return item
    End Function

    Friend Shared Sub TypeValue(f As Form, text As String)
        Dim box As TextBox = CType(Ctl(f, "txtSettings"), TextBox)
        Assert.True(box.Visible)
        box.Text = text
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    Friend Shared Sub SelectNode(f As Form, tag As String)
        Dim tree As TreeView = CType(Ctl(f, "TVSelection"), TreeView)
        Dim node As TreeNode = tree.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) CStr(n.Tag) = tag)
        Assert.True(node IsNot Nothing, String.Join(",", tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text & "=" & CStr(n.Tag))))
        tree.SelectedNode = node
    End Sub

    <Fact>
    Public Sub SettingsWindowAppliesValuesAndKeepsThem()
        Dim pres As PowerPoint.Presentation = Host.App.ActivePresentation
        Host.Press("YesNo")
        Host.Press("YesNo")
        Assert.Equal(2, pres.Slides.Count)
        Dim oldSeconds As String = Module_("m_oSettings").PresentationSettings.CountdownSeconds.ToString()
        Dim auto As String = Module_("m_oSettings").PresentationSettings.AutoAdvance.ToString()
        Dim slideAuto As String = If(auto = "True", "False", "True")
        Dim seconds As String = If(oldSeconds = "30", "45", "30")
        Dim settings As Form = Nothing
        Dim combo As ComboBox = Nothing, chosen As Boolean = False

        Drive(Sub() Host.Press("Settings"),
            Function()
                settings = Dialog("frmSettings")
                If settings Is Nothing Then Return False
                ' Presentation: a typed value the setter refuses (over 999) is not kept; another is
                ' kept on the presentation and every polling slide.
                SelectNode(settings, "Pres")
                Dim row As ListViewItem = ClickRow(settings, "CountdownSeconds")
                TypeValue(settings, "5000")
                Assert.Equal(oldSeconds, row.SubItems(1).Text)
                ClickRow(settings, "CountdownSeconds")
                TypeValue(settings, seconds)
                Assert.Equal(seconds, row.SubItems(1).Text)
                Assert.Equal(seconds, pres.Slides(2).Tags("CountdownSeconds"))
                ' The current slide: a choice in the combo is written to that slide alone.
                SelectNode(settings, "Q")
                ClickRow(settings, "AutoAdvance")
                combo = CType(Ctl(settings, "SettingCombo1"), ComboBox)
                Assert.True(combo.Visible)
                combo.SelectedIndex = combo.FindStringExact(slideAuto)
                chosen = True
                Return True
            End Function,
            Function()
                ' tmrApply writes the choice once the list has closed.
                If Not chosen OrElse combo.Visible Then Return False
                Assert.Equal(slideAuto, pres.Slides(1).Tags("AutoAdvance"))
                Assert.NotEqual(slideAuto, pres.Slides(2).Tags("AutoAdvance"))
                ' Apply All sends the presentation's value to every slide.
                SelectNode(settings, "Pres")
                ClickRow(settings, "AutoAdvance")
                CType(Ctl(settings, "btnApplyAll"), Button).PerformClick()
                Assert.Equal(auto, pres.Slides(1).Tags("AutoAdvance"))
                CType(Ctl(settings, "btnDone"), Button).PerformClick()
                Return True
            End Function)

        ' The presentation's own value and the user's settings.xml (what a restarted add-in reads) keep
        ' it, and so does the deck saved and reopened.
        Assert.Equal(seconds, pres.Tags("CountdownSeconds"))
        Assert.Equal(seconds, Xml.Linq.XDocument.Load(UserSettings).Root.Element("countdownseconds").Value)
        Dim saved As String = Path.GetTempFileName()
        Host.Execute("save " & saved)
        Host.Execute("open " & saved)
        ' Reopened, the window shows what was applied.
        Drive(Sub() Host.Press("Settings"),
            Function()
                settings = Dialog("frmSettings")
                If settings Is Nothing Then Return False
                SelectNode(settings, "Pres")
                Assert.Equal(seconds, CType(Ctl(settings, "SettingsView"), ListView).Items("CountdownSeconds").SubItems(1).Text)
                settings.Close()
                Return True
            End Function)
    End Sub

    <Fact>
    Public Sub SettingsWindowClearedPointValueTakesThePresentationValue()
        Dim pres As PowerPoint.Presentation = Host.App.ActivePresentation
        Host.Press("FillInTheBlankSlide")
        Dim presValue As String = CStr(Module_("m_oSettings").PresentationSettings.CorrectPointValue)
        Drive(Sub() Host.Press("Settings"),
            Function()
                Dim settings As Form = Dialog("frmSettings")
                If settings Is Nothing Then Return False
                Try
                    ' The slide's own value, then the value cleared: the slide goes back to the
                    ' presentation's.
                    SelectNode(settings, "F")
                    Dim row As ListViewItem = ClickRow(settings, "CorrectPointValue")
                    TypeValue(settings, "50")
                    Assert.Equal("50", pres.Slides(1).Tags("CorrectPointValue"))
                    ClickRow(settings, "CorrectPointValue")
                    TypeValue(settings, "")
                    Assert.Equal("", pres.Slides(1).Tags("CorrectPointValue"))
                    Assert.Equal(presValue, row.SubItems(1).Text)
                Finally
                    settings.Close()
                End Try
                Return True
            End Function)
    End Sub

    <Fact>
    Public Sub SettingsWindowZeroBasedNumbersTheAnswersFromZero()
        Dim pres As PowerPoint.Presentation = Host.App.ActivePresentation
        Host.Press("FourAnswer")
        Dim settings As Form = Nothing
        Dim combo As ComboBox = Nothing
        Drive(Sub() Host.Press("Settings"),
            Function()
                settings = Dialog("frmSettings")
                If settings Is Nothing Then Return False
                SelectNode(settings, "Q")
                ClickRow(settings, "ZeroBased")
                combo = CType(Ctl(settings, "SettingCombo1"), ComboBox)
                combo.SelectedIndex = combo.FindStringExact("True")
                Return True
            End Function,
            Function()
                ' tmrApply writes the choice once the list has closed.
                If combo.Visible Then Return False
                settings.Close()
                Return True
            End Function)
        ' The bullets are the digits 0, 1, ... (symbols), not numbers counted from 1.
        Dim answers As PowerPoint.TextRange = pres.Slides(1).Shapes("TPAnswers").TextFrame.TextRange
        Assert.Equal("True", pres.Slides(1).Tags("ZeroBased"))
        Assert.Equal(PowerPoint.PpBulletType.ppBulletUnnumbered, answers.ParagraphFormat.Bullet.Type)
        Assert.Equal(AscW("0"), answers.Paragraphs(1).ParagraphFormat.Bullet.Character)
    End Sub
#End Region

#Region "Presenter commands"
    <Fact>
    Public Sub PresenterCommandsDriveTheSlideShow()
        Dim pres As PowerPoint.Presentation = Host.App.ActivePresentation
        For i As Integer = 1 To 4
            pres.Slides.Add(i, PowerPoint.PpSlideLayout.ppLayoutText)
        Next
        Dim ps As Object = Module_("m_oSettings").PresentationSettings
        Try
            ' The vPad presenter is enabled on its port in the settings read at start (HostFixture):
            ' a datagram on the port is queued (m_aPresenterCommands) and carried out by the timer;
            ' an unknown word is passed over.
            Host.Execute("show start")
            Dim view As PowerPoint.SlideShowView = Host.App.SlideShowWindows(1).View
            Assert.Equal(1, view.Slide.SlideIndex)
            Dim listener As FieldInfo = Module_("vPadPresHost").GetType().GetField("oUdpClient", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim bound As Func(Of Boolean) = Function() CType(listener.GetValue(Module_("vPadPresHost")), Net.Sockets.UdpClient)?.Client IsNot Nothing
            Pump(bound)
            Assert.True(bound(), "nothing listens on the presenter port")
            Using udp As New Net.Sockets.UdpClient()
                For Each word As String In {"next", "jump", "next", "previous"}
                    udp.Send(Text.Encoding.ASCII.GetBytes(word), word.Length, "127.0.0.1", HostFixture.PresenterPort)
                    If word = "jump" Then Continue For
                    Dim before As Integer = view.Slide.SlideIndex
                    Pump(Function() view.Slide.SlideIndex <> before)
                Next
            End Using
            Assert.Equal(2, view.Slide.SlideIndex)

            ' The presenter's keypad, set up in the presenter window (key 3 is Next, key 7 is given
            ' Next): its keys (NewPresenterCommand into m_oRDPresenterCommands) are carried out by the timer.
            Drive(Sub() CType(Activator.CreateInstance(GetType(TurningPoint.Connect).Assembly.GetType("TurningPoint.frmPresenter")), Form).ShowDialog(),
                  Function()
                      Dim setup As Form = Dialog("frmPresenter")
                      If setup Is Nothing Then Return False
                      Ctl(setup, "txtDeviceID").Text = "1A2B3C"
                      CType(Ctl(setup, "cboB7"), ComboBox).SelectedItem = Module_("DISPLAYTEXT")("Pres-NextAnim")
                      CType(Ctl(setup, "btnDone"), Button).PerformClick()
                      Return True
                  End Function)
            Dim keyPressed As MethodInfo = CM.GetMethod("m_oResponseDevices_NewPresenterCommand", BindingFlags.Static Or BindingFlags.NonPublic)
            keyPressed.Invoke(Nothing, New Object() {3})
            Pump(Function() view.Slide.SlideIndex > 2)
            Assert.Equal(3, view.Slide.SlideIndex)
            keyPressed.Invoke(Nothing, New Object() {7})
            Pump(Function() view.Slide.SlideIndex > 3)
            Assert.Equal(4, view.Slide.SlideIndex)
        Finally
            ps.EnablePresentervPad = False
            Host.Execute("show end")
        End Try
    End Sub

    ''' <summary>The presenter window's setup outlives a rewrite of the user's settings file, as every LMS log-in makes.</summary>
    <Fact>
    Public Sub PresenterSetupOutlivesASettingsRewrite()
        Dim presenter As Type = GetType(TurningPoint.Connect).Assembly.GetType("TurningPoint.frmPresenter")
        Drive(Sub() CType(Activator.CreateInstance(presenter), Form).ShowDialog(),
              Function()
                  Dim setup As Form = Dialog("frmPresenter")
                  If setup Is Nothing Then Return False
                  Ctl(setup, "txtDeviceID").Text = "1A2B3C"
                  CType(Ctl(setup, "cboB7"), ComboBox).SelectedItem = Module_("DISPLAYTEXT")("Pres-NextAnim")
                  CType(Ctl(setup, "btnDone"), Button).PerformClick()
                  Return True
              End Function)
        Module_("m_oSettings").UpdateSettings(False)
        Drive(Sub() CType(Activator.CreateInstance(presenter), Form).ShowDialog(),
              Function()
                  Dim setup As Form = Dialog("frmPresenter")
                  If setup Is Nothing Then Return False
                  Try
                      Assert.Equal("1A2B3C", Ctl(setup, "txtDeviceID").Text)
                      Assert.Equal(Module_("DISPLAYTEXT")("Pres-NextAnim"), Ctl(setup, "cboB7").Text)
                  Finally
                      setup.Close()
                  End Try
                  Return True
              End Function)
    End Sub
#End Region

#Region "Session management"
    <Fact>
    Public Sub BackupListClearsTheChosenBackupSessions()
        Dim backup As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TurningPoint", "Sessions", "Backup")
        Directory.CreateDirectory(backup)
        Dim stamp As String = DateTime.Now.Ticks.ToString()
        Dim gone As String = Path.Combine(backup, "A" & stamp & ".tpz"), kept As String = Path.Combine(backup, "B" & stamp & ".tpz")
        File.WriteAllText(gone, "") : File.WriteAllText(kept, "")
        Dim list As ListView = Nothing
        Try
            Drive(Sub() Host.Press("ExSessionXML"),
                  Function()
                      Dim f As Form = Dialog("frmSessionMgmt")
                      If f Is Nothing Then Return False
                      CType(Ctl(f, "optBackup"), RadioButton).PerformClick()
                      list = CType(Ctl(f, "BackupView"), ListView)
                      Assert.True(list.Visible)
                      Assert.True(list.Items(Path.GetFileName(gone)) IsNot Nothing, String.Join("|", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Name)))
                      list.Items(Path.GetFileName(gone)).Selected = True
                      CType(Ctl(f, "BtnClearBkUpSession"), Button).PerformClick()
                      Assert.False(File.Exists(gone))
                      Assert.True(File.Exists(kept))
                      Assert.Null(list.Items(Path.GetFileName(gone)))
                      Assert.NotNull(list.Items(Path.GetFileName(kept)))
                      f.Close()
                      Return True
                  End Function,
                  Function() AnswerBox("Yes"))
        Finally
            File.Delete(gone) : File.Delete(kept)
        End Try
    End Sub

    ''' <summary>
    ''' Real-time registration of the participant list chosen in the participant pane: ten named
    ''' participants are one page of the grid, so paging stays off (a full last page is not added a second time).
    ''' </summary>
    <Fact>
    Public Sub RegistrationShowsTenParticipantsOnOnePage()
        Dim name As String = "reg" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim list As String = Path.Combine(Path.GetTempPath(), name & ".tpl")
        Dim people = Enumerable.Range(1, 10).Select(Function(i) <participant id=<%= "A1B2D" & i %>><lastname>Last<%= i %></lastname><firstname>First<%= i %></firstname></participant>)
        Dim doc = <participantlist plistversion="2008">
                      <headeritems count="3"><item type="field">Device ID</item><item type="field">Last Name</item><item type="field">First Name</item></headeritems>
                      <participants count="10"><%= people %></participants>
                  </participantlist>
        doc.Save(list)
        Dim paging As Boolean = True
        Try
            SessionFileTests.Answering(list, Sub() Host.Execute("press ImportPartList"))
            Dim pane As String = "pane" & (Host.TaskPanes.Panes.FindLastIndex(Function(p) p.ContentControl.GetType().Name = "PartTaskPane") + 1)
            Host.Execute("set " & pane & " lstAllLists " & name)
            Host.Execute("click " & pane & " btnSet")
            Drive(Sub() Host.Press("RealTimeRegistration"),
                  Function()
                      Dim f As Form = Dialog("frmRegistration")
                      If f Is Nothing Then Return False
                      paging = Ctl(f, "btnForward").Enabled
                      f.Close()
                      Return True
                  End Function,
                  Function() AnswerBox("No"))
        Finally
            SessionFileTests.Answering("", Sub() Module_("m_oAnsTaskPane").SetPlistToAuto())
            File.Delete(list)
            File.Delete(Path.Combine(Module_("m_oSettings").GetPath(9), name & ".tpl"))
        End Try
        Assert.False(paging)
    End Sub
#End Region

End Class
