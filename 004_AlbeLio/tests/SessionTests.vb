Imports System.Reflection
Imports AlbeLio

''' <summary>The Sessions tab: listing, sorting, selecting, deleting and clearing session files.</summary>
Public Class SessionTests

    Private ReadOnly Sessions As String

    Public Sub New()
        Ui.Prepare()
        Sessions = Path.Combine(Ui.Docs, "Sessions")
        If Directory.Exists(Sessions) Then Directory.Delete(Sessions, True)
        Directory.CreateDirectory(Path.Combine(Sessions, "Backup"))
        Ui.Messages.Clear()
        Ui.AnswerYes = True
    End Sub

    Private Shared Function Names(ByVal f As frmMain) As String()
        Return Ui.Find(Of ListView)(f, "SessionView").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    Private Shared Sub SelectSession(ByVal f As frmMain, ByVal Name As String)
        Dim view = Ui.Find(Of ListView)(f, "SessionView")
        For Each item As ListViewItem In view.Items
            item.Selected = (item.Text = Name)
        Next
    End Sub

    <Fact>
    Public Sub ListsTpzFilesAndSortsByName()
        TestSession.WriteTpz(Path.Combine(Sessions, "Quiz.tpz"))
        TestSession.WriteTpz(Path.Combine(Sessions, "Alpha.tpz"))
        File.WriteAllText(Path.Combine(Sessions, "notes.txt"), "x")
        Ui.WithMainForm(Sub(f)
                            Assert.Equal({"Alpha", "Quiz"}, Names(f).OrderBy(Function(n) n).ToArray())
                            Dim click = GetType(frmMain).GetMethod("SessionView_ColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                            click.Invoke(f, {f, New ColumnClickEventArgs(0)})
                            Assert.Equal({"Alpha", "Quiz"}, Names(f))
                            click.Invoke(f, {f, New ColumnClickEventArgs(0)})
                            Assert.Equal({"Quiz", "Alpha"}, Names(f))
                        End Sub)
    End Sub

    <Fact>
    Public Sub SelectingASessionUnzipsItAndFillsTheReportTree()
        TestSession.WriteTpz(Path.Combine(Sessions, "Quiz.tpz"))
        Ui.WithMainForm(Sub(f)
                            SelectSession(f, "Quiz")
                            Assert.True(f.CopyTPZtoCurrentReport())
                            Assert.True(File.Exists(Path.Combine(Ui.AppData, "Current Report", "TPSession.xml")))
                            Dim tree = Ui.Find(Of TreeView)(f, "ReportTree")
                            Assert.Contains(tree.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()), Function(n) n.Name = "nResQues")
                            Assert.Equal("Quiz", TPReportsOther.m_sSessionName)
                        End Sub)
    End Sub

    <Fact>
    Public Sub ASessionFileThatIsNotAZipIsReported()
        File.WriteAllText(Path.Combine(Sessions, "Broken.tpz"), "this is not a zip")
        Ui.WithMainForm(Sub(f)
                            SelectSession(f, "Broken")
                            Assert.False(f.CopyTPZtoCurrentReport())
                        End Sub)
        Assert.Contains("Reports: OK", Ui.Messages)
    End Sub

    <Fact>
    Public Sub ASessionThatFailsToLoadCanStillBeDeleted()
        File.WriteAllText(Path.Combine(Sessions, "Broken.tpz"), "this is not a zip")
        Ui.WithMainForm(Sub(f)
                            SelectSession(f, "Broken")
                            Assert.False(f.CopyTPZtoCurrentReport())
                            ' The Delete button of the Sessions tab.
                            Dim bar = Ui.Find(Of ToolBar)(f, "ToolBar5")
                            Dim click = GetType(frmMain).GetMethod("ToolBar5_ButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                            click.Invoke(f, {bar, New ToolBarButtonClickEventArgs(bar.Buttons(1))})
                        End Sub)
        Assert.False(File.Exists(Path.Combine(Sessions, "Broken.tpz")))
    End Sub

    <Fact>
    Public Sub DeletingASessionSendsItToTheTrash()
        TestSession.WriteTpz(Path.Combine(Sessions, "Quiz.tpz"))
        Ui.WithMainForm(Sub(f)
                            SelectSession(f, "Quiz")
                            f.DeleteSession()
                            Assert.True(Names(f).Length = 0, String.Join("|", Ui.Messages))
                        End Sub)
        Assert.False(File.Exists(Path.Combine(Sessions, "Quiz.tpz")))
        Assert.True(File.Exists(Path.Combine(Ui.Root, "xdg", "Trash", "files", "Quiz.tpz")))
    End Sub

    <Fact>
    Public Sub ClearBackupsRemovesEveryBackupOnlyWhenConfirmed()
        TestSession.WriteTpz(Path.Combine(Sessions, "Backup", "Old1.tpz"))
        TestSession.WriteTpz(Path.Combine(Sessions, "Backup", "Old2.tpz"))
        Ui.AnswerYes = False
        Ui.WithMainForm(Sub(f)
                            Ui.Find(Of RadioButton)(f, "optBackup").PerformClick()
                            Ui.Find(Of Button)(f, "BtnClearBkUpSession").PerformClick()
                        End Sub)
        Assert.Equal(2, Directory.GetFiles(Path.Combine(Sessions, "Backup")).Length)
        Ui.AnswerYes = True
        Ui.WithMainForm(Sub(f)
                            Ui.Find(Of RadioButton)(f, "optBackup").PerformClick()
                            Ui.Find(Of Button)(f, "BtnClearBkUpSession").PerformClick()
                        End Sub)
        Assert.Empty(Directory.GetFiles(Path.Combine(Sessions, "Backup")))
    End Sub

End Class
