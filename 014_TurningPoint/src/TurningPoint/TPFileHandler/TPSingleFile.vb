' Reads and writes a single XML file through open and save dialogs or a given path. Open and
' SilentOpen remember the path in _FileSavePath, and SilentSave writes back to that path. Save
' asks for a new path every time and leaves _FileSavePath untouched, so SilentSave works only
' after an Open or SilentOpen. Both save routes write through WriteXML as indented UTF-8. Errors
' become Nothing or False instead of exceptions.
Imports System.Xml
Imports System.Text
Namespace TurningPoint.TPFileHandler
Public Class TPSingleFile
    Inherits TPFile

#Region "Variables"
    ''' <summary>
    ''' Empty until Open or SilentOpen sets it, and SilentSave refuses to write while it is empty.
    ''' </summary>
    Dim _FileSavePath As String = ""
#End Region

#Region "Constructors/Deconstructors"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets the save path of the file.
    ''' </summary>
    ''' <value>String object with the file save path.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property GetFileSavePath() As String
        Get
            Return _FileSavePath
        End Get
    End Property

    Public ReadOnly Property ShortFileName() As String
        Get
            ' The text after the last backslash, e.g. "C:\Quizzes\Week1.tpq" gives "Week1.tpq",
            ' which then loses its extension and becomes "Week1". A path with no backslash is kept
            ' whole, because LastIndexOf returns -1 and -1 + 1 is 0.
            Dim Filename As String = _FileSavePath.Substring(_FileSavePath.LastIndexOf("\") + 1)
            If Filename <> "" Then
                Return Filename.Remove(Filename.LastIndexOf("."))
            Else
                Return ""
            End If
        End Get
    End Property
#End Region

#Region "Open"
    Public Function Open(ByVal eType As FileType, Optional ByVal sInitialDirectory As String = "", Optional ByRef sSavePath As String = "") As XmlDocument
        Dim Dialog As New OpenFileDialog
        Dim DiagResult As DialogResult = Nothing
        Dim oDoc As New XmlDocument

        Dialog.Filter = GetDialogFilter(eType)
        Dialog.InitialDirectory = GetInitialDirectory(sInitialDirectory)

        DiagResult = Dialog.ShowDialog()
        If DiagResult <> DialogResult.Cancel Then
            If Dialog.FileName IsNot Nothing AndAlso Dialog.FileName <> "" Then
                Try
                    oDoc.XmlResolver = Nothing
                    oDoc.Load(Dialog.FileName)
                    ' The path is stored only after Load succeeds, so a file that fails to parse
                    ' leaves the earlier SilentSave target in place.
                    sSavePath = Dialog.FileName
                    _FileSavePath = sSavePath
                    Return oDoc
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Silent Open"
    Public Function SilentOpen(ByVal sFilePath As String) As XmlDocument
        Dim oDoc As New XmlDocument
        ' The path is stored before the existence check, so a missing file still becomes the
        ' target of a later SilentSave.
        _FileSavePath = sFilePath
        If IO.File.Exists(sFilePath) Then
            Try
                oDoc.XmlResolver = Nothing
                oDoc.Load(sFilePath)
                Return oDoc
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Save"
    Public Function Save(ByVal oDoc As XmlDocument, ByVal eType As FileType, Optional ByVal sInitialDirectory As String = "", Optional ByRef sFileName As String = "", Optional ByRef sSavePath As String = "") As Boolean
        Dim Dialog As New SaveFileDialog
        Dim DiagResult As DialogResult = Nothing


        Dialog.Filter = GetDialogFilter(eType)
        ' The cleaned name is also handed back through the ByRef argument, e.g. "Quiz:1" becomes
        ' "Quiz_1".
        sFileName = ReplaceInvalidFileChars(sFileName, "_")
        Dialog.FileName = sFileName

        If eType = FileType.ParticipantList Then
            ' With a default extension, a name typed without one is saved as ".tpl".
            Dialog.DefaultExt = ".tpl"
        End If

        Dialog.InitialDirectory = GetInitialDirectory(sInitialDirectory)
        DiagResult = Dialog.ShowDialog()

        If DiagResult <> DialogResult.Cancel Then
            If Dialog.FileName IsNot Nothing AndAlso Dialog.FileName <> "" Then
                Try
                    ' A document that is Nothing or has no child nodes is not written at all, and
                    ' the call returns False.
                    If oDoc IsNot Nothing AndAlso oDoc.HasChildNodes Then
                        sSavePath = Dialog.FileName
                        If eType = FileType.ParticipantList Then
                            If sSavePath <> "" Then
                                ' The name is replaced only if the caller supplied one, using the
                                ' chosen file name without its extension, e.g. "D:\Lists\Class
                                ' A.tpl" gives "Class A".
                                If sFileName <> "" Then
                                    sFileName = sSavePath.Substring(sSavePath.LastIndexOf("\") + 1)
                                    sFileName = sFileName.Remove(sFileName.LastIndexOf("."))
                                End If
                            End If
                        End If
                        Return WriteXML(oDoc, Dialog.FileName)
                    Else
                        Return False
                    End If
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Replaces invalid characters from the input string
    ''' </summary>
    ''' <param name="StringToValidate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReplaceInvalidFileChars(ByVal StringToValidate As String, ByVal ReplacementChar As String) As String
        Dim InvalidChars() As Char
        Dim i As Integer
        InvalidChars = IO.Path.GetInvalidFileNameChars
        ' Each character that is invalid in a file name is replaced in turn, so the result
        ' contains none of them.
        For i = 0 To InvalidChars.Length - 1
            StringToValidate = StringToValidate.Replace(InvalidChars(i).ToString, ReplacementChar)
        Next
        Return StringToValidate
    End Function
#End Region

#Region "Silent Save"
    Public Function SilentSave(ByVal oDoc As XmlDocument) As Boolean
        If oDoc IsNot Nothing AndAlso GetFileSavePath IsNot Nothing AndAlso GetFileSavePath <> "" Then
            Try
                ' Any existing file is deleted first, then WriteXML creates a new one at the same
                ' path.
                If IO.File.Exists(GetFileSavePath) Then
                    IO.File.Delete(GetFileSavePath)
                End If
                Return WriteXML(oDoc, _FileSavePath)
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    Private Function WriteXML(ByVal oDoc As XmlDocument, ByVal SavePath As String) As Boolean
        ' The writer creates or overwrites the file at SavePath straight away, and Chr(32) makes
        ' the indentation use spaces.
        Dim writer As New XmlTextWriter(SavePath, System.Text.Encoding.UTF8)
        writer.Formatting = Formatting.Indented
        writer.IndentChar = Chr(32)
        Try
            oDoc.Save(writer)
            writer.WriteEndDocument()
            writer.Flush()
            writer.Close()
            Return True
        Catch ex As Exception
            writer.WriteEndDocument()
            writer.Flush()
            writer.Close()
            Return False
        End Try
    End Function
#End Region

End Class
End Namespace
