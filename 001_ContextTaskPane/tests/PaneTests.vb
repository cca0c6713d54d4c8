Imports System.Reflection
Imports ContextTaskPane

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Hosts each pane in a form (as the task pane does), drives its controls and answers its
''' dialogs through a UI timer.
''' </summary>
Friend Module PaneHost

    Function Host(ByVal pane As UserControl) As Form
        Dim f As New Form With {.Width = 300, .Height = 900}
        pane.Dock = DockStyle.Fill
        f.Controls.Add(pane)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Function SlideOpt(ByVal pane As TPActionPane, ByVal name As String) As ToolStripItem
        Return Find(Of ToolStrip)(pane, "tsSlideOpts").Items(name)
    End Function

    ''' <summary>
    ''' When a form of the given type shows: fill its text box, then press its button. The file
    ''' dialog's form is handled through the dialog that owns it.
    ''' </summary>
    Sub AnswerNextDialog(ByVal formType As String, ByVal textName As String, ByVal text As String, ByVal buttonName As String)
        Dim t As New Timer With {.Interval = 200}
        Dim seen As Form = Nothing
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                    If f.GetType.Name = formType AndAlso f.Visible Then
                        ' Answer on the tick after the form was first seen, once it has loaded.
                        If seen IsNot f Then seen = f : Exit For
                        t.Stop()
                        If formType = "DialogForm" Then
                            Dim owner As Object = f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                            Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                            CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(owner), ComboBox).Text = text
                            CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(owner), Button).PerformClick()
                        Else
                            If textName IsNot Nothing Then Find(Of Control)(f, textName).Text = text
                            Find(Of Button)(f, buttonName).PerformClick()
                        End If
                        Exit For
                    End If
                Next
            End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Points the panes' settings.xml (user application data) at a new root folder, whose
    ''' TurningPoint\Participants folder holds the given roster files. Returns that folder.
    ''' </summary>
    Function NewParticipantsFolder(ByVal ParamArray rosters() As String) As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "ctp-" & Guid.NewGuid.ToString("N"))
        Dim folder As String = Path.Combine(root, "TurningPoint", "Participants")
        Directory.CreateDirectory(folder)
        For Each r As String In rosters
            File.WriteAllText(Path.Combine(folder, r), "Device ID" & vbTab & "Last Name" & vbCrLf & "1A2B3C" & vbTab & "Smith" & vbCrLf)
        Next
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(root, "config"))
        Dim settingsDir As String = Path.Combine(root, "config", "AlvaTra", "TurningPoint")
        Directory.CreateDirectory(settingsDir)
        File.WriteAllText(Path.Combine(settingsDir, "settings.xml"), "<settings><tpsavepath>" & root & "</tpsavepath></settings>")
        Return folder
    End Function

    Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10)
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub
End Module

Public Class AnswerPaneTests

    ' The pane lists the rosters of the participants folder when it loads, so one must exist.
    Public Sub New()
        NewParticipantsFolder()
    End Sub

    Private Shared Function AnsCombo(ByVal pane As TPActionPane, ByVal n As Integer) As ComboBox
        Return Find(Of ComboBox)(pane, "cboAns" & n & "Vals")
    End Function

    Private Shared Function Described(ByVal events As List(Of TPActionPane.AnswerValueChangedEventArgs)) As String
        Return String.Join(",", events.Select(Function(e) e.AnswerNumber & "=" & e.NewValue & IIf(e.ChangeCode = TPActionPane.AnswerValueChangeCode.Delete, "/Delete", "")))
    End Function

    <Fact>
    Public Sub AnswerValuesAreSetAndClearedWithTheirEvents()
        Dim pane As New TPActionPane
        Dim events As New List(Of TPActionPane.AnswerValueChangedEventArgs)
        AddHandler pane.AnswerValueChanged, Sub(e) events.Add(e)
        Using f As Form = Host(pane)
            pane.setNumberOfAnswers(3)
            ' Marking answer 2 correct makes the answers still without a value incorrect.
            AnsCombo(pane, 2).SelectedIndex = 1
            Assert.Equal("1=Incorrect,3=Incorrect,2=Correct", Described(events))

            events.Clear()
            AnswerNextDialog("TPInputBox", "txtInput", "7.5", "btnOk")
            AnsCombo(pane, 3).SelectedIndex = AnsCombo(pane, 3).Items.Count - 1
            Assert.Equal("3=7.5", Described(events))
            Assert.Equal("7.5", AnsCombo(pane, 3).Text)

            events.Clear()
            Find(Of Button)(pane, "btnClearAll").PerformClick()
            Assert.Equal("1=No Value/Delete,2=No Value/Delete,3=No Value/Delete", Described(events))
        End Using
    End Sub

    <Fact>
    Public Sub RefusedOrCancelledChoicesKeepTheStoredValue()
        Dim pane As New TPActionPane
        Dim events As New List(Of TPActionPane.AnswerValueChangedEventArgs)
        AddHandler pane.AnswerValueChanged, Sub(e) events.Add(e)
        Using f As Form = Host(pane)
            pane.setNumberOfAnswers(2)
            AnsCombo(pane, 1).SelectedIndex = 1
            events.Clear()
            ' No Value is refused while another answer is correct.
            AnsCombo(pane, 2).SelectedIndex = 0
            Assert.Equal("Incorrect", AnsCombo(pane, 2).Text)
            Assert.DoesNotContain(events, Function(e) e.NewValue = "No Value")

            events.Clear()
            AnswerNextDialog("TPInputBox", Nothing, Nothing, "btnCancel")
            AnsCombo(pane, 2).SelectedIndex = AnsCombo(pane, 2).Items.Count - 1
            Assert.Equal("Incorrect", AnsCombo(pane, 2).Text)
            Assert.Empty(events)
        End Using
    End Sub

    <Fact>
    Public Sub SlideOptionsReportUserChangesOnly()
        Dim pane As New TPActionPane
        Dim raised As New List(Of String)
        AddHandler pane.DemographicChanged, Sub(e) raised.Add("Demographic " & e.Demographic)
        AddHandler pane.PriorityRankingChanged, Sub(e) raised.Add("Ranking " & e.Ranking)
        AddHandler pane.MultipleResponseChanged, Sub(e) raised.Add("Responses " & e.Responses)
        AddHandler pane.CorrectPointValueChanged, Sub(e) raised.Add("Correct " & e.CorrectPointValue)
        AddHandler pane.FIBValueChanged, Sub(e) raised.Add("FIB " & e.sValue)
        AddHandler pane.FIBKeywordsChanged, Sub(e) raised.Add("Keywords " & e.sKeywords)
        AddHandler pane.AnswerValueChanged, Sub(e) raised.Add("Answer " & e.AnswerNumber)
        AddHandler pane.OpenSettingsEvent, Sub() raised.Add("Settings")
        AddHandler pane.NumericDetailsSelected, Sub() raised.Add("Range")
        Using f As Form = Host(pane)
            ' What the add-in sets when a slide is selected raises nothing.
            pane.setNumberOfAnswers(3)
            pane.SetAllAnswerValues("Correct|smicln|5|smicln|Incorrect")
            pane.setDemographic(True)
            pane.setPriorityRanking(False, 4)
            pane.setDefaultValues("10", "0")
            pane.FillFIBCombo("Correct")
            Assert.Empty(raised)
            Assert.Equal({"Correct", "5", "Incorrect"}, {1, 2, 3}.Select(Function(n) AnsCombo(pane, n).Text).ToArray)
            Assert.Equal(4D, Find(Of NumericUpDown)(pane, "nudResponses").Value)
            Assert.Equal("Correct", Find(Of ComboBox)(pane, "cboFIBVal").Text)

            SlideOpt(pane, "btnDemographic").PerformClick()
            SlideOpt(pane, "btnPriorityRanking").PerformClick()
            Find(Of NumericUpDown)(pane, "nudResponses").Value = 2
            Dim txtCorrect As TextBox = Find(Of TextBox)(pane, "txtCorrectVal")
            txtCorrect.Focus()
            txtCorrect.Text = "20"
            txtCorrect.Text = "20x"
            Find(Of ComboBox)(pane, "cboFIBVal").SelectedIndex = 2
            Dim txtKeywords As TextBox = Find(Of TextBox)(pane, "txtKeywords")
            pane.Controls("gbFIBSlide").Visible = True
            txtKeywords.Focus()
            txtKeywords.Text = "cat;kitten"
            SlideOpt(pane, "btnSettings").PerformClick()
            Find(Of Button)(pane, "btnSetNRVals").Visible = True
            Find(Of Button)(pane, "btnSetNRVals").PerformClick()
            Assert.Equal({"Demographic False", "Ranking True", "Responses 2", "Correct 20", "FIB Incorrect", "Keywords cat;kitten", "Settings", "Range"}, raised.ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub ParticipantListComboReportsTheChosenList()
        Dim folder As String = NewParticipantsFolder("Class A.tpl", "Class B.tpp", "notes.txt")
        Dim pane As New TPActionPane
        Dim changes As New List(Of TPActionPane.ChangePListEventArgs)
        AddHandler pane.ChangePList, Sub(e) changes.Add(e)
        Using f As Form = Host(pane)
            Dim cbo As ComboBox = Find(Of ComboBox)(pane, "cboPList")
            Assert.Equal({"(Anonymous)", "(Auto)", "Class A", "Class B"}, cbo.Items.Cast(Of String).ToArray)
            Assert.Equal("(Auto)", pane.GetCurrentParticipantList)

            cbo.SelectedIndex = 3
            Assert.Equal(4, changes.Single.NewIndex)
            Assert.True(File.Exists(changes.Single.NewList))
            Assert.EndsWith("Class B.tpp", changes.Single.NewList)

            ' Showing the add-in's list raises nothing; a list whose file is gone has no path.
            changes.Clear()
            pane.UpdatePartListCombo("Class A")
            Assert.Equal("Class A", pane.GetCurrentParticipantList)
            Assert.Empty(changes)
            File.Delete(Path.Combine(folder, "Class B.tpp"))
            cbo.SelectedIndex = 3
            Assert.Null(changes.Single.NewList)

            changes.Clear()
            pane.SetPlistToAuto()
            Assert.Equal(2, changes.Single.NewIndex)
            Assert.Equal("(Auto)", changes.Single.NewList)
        End Using
    End Sub
End Class

Public Class PartTaskPaneTests

    <Fact>
    Public Sub ListsAreChosenImportedAndFollowed()
        Dim folder As String = NewParticipantsFolder("Period 1.tpl", "Period 2.tpp")
        Dim outside As String = Path.Combine(Path.GetDirectoryName(folder), "Period 3.tpl")
        File.WriteAllText(outside, "Device ID" & vbCrLf & "AAAAAA" & vbCrLf)
        Dim pane As New PartTaskPane
        Dim changes As New List(Of PartTaskPane.SelectedListChangedEventArgs)
        AddHandler pane.SelectedListChanged, Sub(e) changes.Add(e)
        Using f As Form = Host(pane)
            Dim lst As ListBox = Find(Of ListBox)(pane, "lstAllLists")
            Assert.Equal({"(Anonymous)", "(Auto)", "Period 1", "Period 2"}, lst.Items.Cast(Of String).ToArray)
            Assert.Equal("(Auto)", Find(Of Label)(pane, "lblCurPList").Text)

            lst.SelectedItem = "Period 2"
            Find(Of Button)(pane, "btnSet").PerformClick()
            Assert.Equal(4, changes.Last.NewIndex)
            Assert.True(File.Exists(changes.Last.NewList))
            Assert.Equal("Period 2", Find(Of Label)(pane, "lblCurPList").Text)

            lst.SelectedItem = "(Anonymous)"
            GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lst, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
            Assert.Equal(1, changes.Last.NewIndex)
            Assert.Equal("(Anonymous)", changes.Last.NewList)

            AnswerNextDialog("DialogForm", Nothing, outside, Nothing)
            Find(Of Button)(pane, "btnImport").PerformClick()
            Assert.True(File.Exists(Path.Combine(folder, "Period 3.tpl")))
            Assert.Contains("Period 3", lst.Items.Cast(Of String))

            pane.EnableFileWatcher()
            File.WriteAllText(Path.Combine(folder, "Period 4.tpl"), "Device ID" & vbCrLf)
            WaitFor(Function() lst.Items.Contains("Period 4"))
            Assert.Contains("Period 4", lst.Items.Cast(Of String))
            ' The write raises more than one file event: let them all be handled while the pane
            ' is still shown, as it is in the add-in, before the watcher stops.
            WaitFor(Function() False, 2)
            pane.DisableFileWatcher()
        End Using
    End Sub

    <Fact>
    Public Sub RefreshFromAMissingFolderReturnsAfterItsMessage()
        NewParticipantsFolder("Period 1.tpl")
        Dim missing As String = Path.Combine(Path.GetTempPath(), "ctp-" & Guid.NewGuid.ToString("N"), "Participants")
        Dim pane As New PartTaskPane
        ' What the add-in does when the current list is gone (no responses yet).
        AddHandler pane.SelectedListRenamedOrErased, Sub(e) pane.ExternalSetToPrevious(True)
        Dim shown As Integer = 0
        Dim ticksAfter As Integer = 0
        ' Answers the pane's error messages. So that the test fails instead of hanging, a third
        ' message makes the folder, and a refresh still waiting 5 s after the first is let go.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                For Each m As Form In Application.OpenForms.Cast(Of Form).ToArray
                    If m.GetType.Name = "MessageBoxForm" AndAlso m.Visible AndAlso m.Tag Is Nothing Then
                        shown += 1 : m.Tag = "answered" : m.DialogResult = DialogResult.OK
                    End If
                Next
                If shown > 0 Then ticksAfter += 1
                If shown >= 3 Then Directory.CreateDirectory(missing)
                If ticksAfter >= 50 Then GetType(PartTaskPane).GetField("m_bDone", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(pane, True)
            End Sub
        Using f As Form = Host(pane)
            t.Start()
            Try
                pane.ExternalFillLists(missing)
            Finally
                t.Stop()
            End Try
            Assert.Equal(1, shown)
            Assert.True(ticksAfter < 50, "the refresh kept waiting after the failed fill")
            Assert.Equal("(Auto)", Find(Of Label)(pane, "lblCurPList").Text)
        End Using
    End Sub
End Class
