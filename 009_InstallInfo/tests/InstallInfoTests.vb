Imports System.Xml

Public Class InstallInfoTests
    Private Shared ReadOnly InfoFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Northwind Devices", "DraleZa", "Common", "info.xml")

    Private Shared Function RunProgram(args As String) As Integer
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "InstallInfo.exe")
        Dim psi As New Diagnostics.ProcessStartInfo("mono", """" & exe & """ " & args)
        psi.UseShellExecute = False
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            p.WaitForExit(60000)
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub OneArgumentWritesInstallPath()
        If File.Exists(InfoFile) Then File.Delete(InfoFile)
        RunProgram("""/opt/Some Place/App""")
        Dim doc As New XmlDocument()
        doc.Load(InfoFile)
        Assert.Equal("/opt/Some Place/App", doc.SelectSingleNode("/information/installpath").InnerText)
    End Sub

    <Fact>
    Public Sub AccentedInstallPathIsKept()
        If File.Exists(InfoFile) Then File.Delete(InfoFile)
        RunProgram("""/opt/Café Ünterricht/App""")
        Dim doc As New XmlDocument()
        doc.Load(InfoFile)
        Assert.Equal("/opt/Café Ünterricht/App", doc.SelectSingleNode("/information/installpath").InnerText)
    End Sub

    <Fact>
    Public Sub OtherArgumentCountWritesNothing()
        If File.Exists(InfoFile) Then File.Delete(InfoFile)
        RunProgram("one two")
        Assert.False(File.Exists(InfoFile))
    End Sub
End Class
