Imports System.IO
Imports System.IO.Compression

''' <summary>
''' A question bundle (.tqz): a zip holding QuestionData.xml and the images it names. Open asks
''' for the bundle with a file dialog and unpacks it into a folder of its own (FilePath); Files
''' lists the unpacked files, QuestionData.xml first. Cleanup deletes the folder.
''' </summary>
Public Class TPBundledFile
    Public Filter As String = ""
    Public FilePath As String = ""
    Public Files As New List(Of String)

    ''' <summary>
    ''' Returns the chosen bundle's name, or Nothing when the dialog is cancelled.
    ''' </summary>
    Public Function Open() As String
        Dim FileName As String
        Using oDlg As New OpenFileDialog
            oDlg.Filter = Filter
            If oDlg.ShowDialog() <> DialogResult.OK Then Return Nothing
            FileName = oDlg.FileName
        End Using

        FilePath = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(FileName) & "_" & Guid.NewGuid().ToString("N"))
        ZipFile.ExtractToDirectory(FileName, FilePath)

        Files = New List(Of String)
        For Each sFile As String In Directory.GetFiles(FilePath, "*", SearchOption.AllDirectories)
            Dim sRelative As String = sFile.Substring(FilePath.Length + 1).Replace("/", "\")
            If sRelative = "QuestionData.xml" Then
                Files.Insert(0, FilePath & "\" & sRelative)
            Else
                Files.Add(FilePath & "\" & sRelative)
            End If
        Next
        Return FileName
    End Function

    Public Sub Cleanup()
        If FilePath <> "" AndAlso Directory.Exists(FilePath) Then
            Directory.Delete(FilePath, True)
        End If
    End Sub
End Class
