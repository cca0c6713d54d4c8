Imports Microsoft.Office.Interop
Imports PowerPointHost

''' <summary>
''' The add-in as PowerPoint runs it: the host example (stubs/PowerPointHost) creates the stand-in
''' PowerPoint, makes TurningPoint.Connect and calls OnConnection ... OnStartupComplete, then each
''' job is pressed on the ribbon by control id on a new presentation.
''' </summary>
Public Class HostFixture
    Implements IDisposable
    Public ReadOnly Host As New AddinHost()
    Public Sub New()
        Host.Out = TextWriter.Null
        Host.Start(AppDomain.CurrentDomain.BaseDirectory)
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Quit()
    End Sub
End Class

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

    Private Function Saved() As String
        Dim f As String = Path.GetTempFileName()
        Host.Execute("save " & f)
        Return File.ReadAllText(f)
    End Function

    <Fact>
    Public Sub StartBuildsRibbonAndTaskPanes()
        Assert.Equal("TurningPoint 2008", Host.RibbonRoot.Children(0).Children(0).Children(0).Label)
        Assert.NotNull(Host.Find("YesNo"))
        ' The new presentation got its task-pane key and its answer and participant panes.
        Assert.NotEqual("", Pres.Tags("taskpanekey"))
        Assert.Contains(Host.TaskPanes.Panes, Function(p) p.ContentControl.GetType().Name = "TPActionPane")
        Assert.Contains(Host.TaskPanes.Panes, Function(p) p.ContentControl.GetType().Name = "PartTaskPane")
    End Sub
End Class
