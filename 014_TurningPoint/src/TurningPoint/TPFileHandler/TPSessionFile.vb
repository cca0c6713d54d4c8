Imports System.Xml
Imports TurningPoint.TPSessionLibrary
Imports TurningPoint.TPFileHandler
Namespace TurningPoint.TPFileHandler
''' <summary>
''' Packs and unpacks .tpz session archives. Each session is kept unpacked in a fixed folder under
''' the working directory: "Current Session" or "TPTemp", chosen by IsCurrentSession. ErrorMessage
''' holds display text for the latest failure and is not cleared when a later call succeeds.
''' </summary>
Public Class TPSessionFile
    Inherits TPFile

#Region "Structures"
    Public ErrorMessage As String
#End Region

#Region "Variables"
    Private sWorkingDir As String
#End Region

#Region "Constructor/Destructor"
    Sub New()
        ErrorMessage = ""
        sWorkingDir = MyBase.m_sWorkingDirectory
    End Sub
#End Region

#Region "Open TP Sessions"
    ''' <summary>
    ''' Opens a TP Session file.
    ''' </summary>
    ''' <returns>TPSession object.</returns>
    ''' <remarks></remarks>
    Public Function OpenSession(Optional ByVal IsCurrentSession As Boolean = True) As TurningPoint.TPSessionLibrary.TPSession
        Dim Dialog As New OpenFileDialog
        Dialog.InitialDirectory = GetInitialDirectory(MyBase.m_sSessionsDirectory)
        Dialog.Filter = DISPLAYTEXT("Sessions") & " " & "(*.tpz)|*.tpz"
        If Dialog.ShowDialog() <> DialogResult.Cancel Then
            Try
                Return SilentOpenSession(Dialog.FileName, IsCurrentSession)
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Opens a TP Session File without the open dialog.
    ''' </summary>
    ''' <param name="FileName">Path of the TP Session file.</param>
    ''' <returns>TPSession object.</returns>
    ''' <remarks></remarks>
    Public Function SilentOpenSession(ByVal FileName As String, Optional ByVal IsCurrentSession As Boolean = True) As TurningPoint.TPSessionLibrary.TPSession
        Dim oDoc As XmlDocument
        Dim NewSession As New TurningPoint.TPSessionLibrary.TPSession
        Dim SessionFolder As String

        If Not IO.File.Exists(FileName) Then
            ErrorMessage = DISPLAYTEXT("FileNotFound")
            Return Nothing
        End If

        SessionFolder = SetFolderPath(IsCurrentSession)

        ' The target folder is wiped first so that files from an earlier session cannot mix with
        ' this archive's contents. Because this happens before unzipping, a failed open still
        ' leaves the folder emptied.
        If IO.Directory.Exists(SessionFolder) Then
            IO.Directory.Delete(SessionFolder, True)
        ElseIf IO.File.Exists(SessionFolder) Then
            IO.File.Delete(SessionFolder)
        End If

        IO.Directory.CreateDirectory(SessionFolder)

        Try
            oDoc = UnzipFile(FileName, SessionFolder)
        Catch ex As Exception
            Console.WriteLine(ex)
            Return Nothing
        End Try

        Try
            NewSession.Load(oDoc)
        Catch ex As Exception
            ErrorMessage = DISPLAYTEXT("ReadSessionError")
            Return Nothing
        End Try

        ' Names are set only after a successful load.
        SetFileNames(NewSession, FileName)
        Return NewSession


    End Function
#End Region

#Region "Save TP Sessions"
    ''' <summary>
    ''' Saves the current TP Session to an external file.
    ''' </summary>
    ''' <param name="IsCurrentSession">if true, Session is current; else, it's not</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveSession(Optional ByVal IsCurrentSession As Boolean = True) As Boolean
        Dim dialog As New SaveFileDialog
        SaveSession = False

        dialog.InitialDirectory = GetInitialDirectory(MyBase.m_sSessionsDirectory)
        ' Slashes and colons from the locale's short date and time are not valid in file names, so
        ' they become dashes; d/M/yyyy turns into d-M-yyyy.
        dialog.FileName = DISPLAYTEXT("NewSession") & " " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")
        dialog.Filter = DISPLAYTEXT("Sessions") & " " & "(*.tpz)|*.tpz"

        If dialog.ShowDialog() <> DialogResult.Cancel Then
            Try
                SaveSession = SilentSaveSession(dialog.FileName, IsCurrentSession)
                Return SaveSession
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Saves the TP Session folder without the save dialog.
    ''' </summary>
    ''' <param name="FileName">Save location.</param>
    ''' <param name="IsCurrentSession">if true, Session is current; else, it's not</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>
    ''' A true/false flag is returned, indicating success or failure.
    ''' </remarks>
    Public Function SilentSaveSession(ByVal FileName As String, Optional ByVal IsCurrentSession As Boolean = True) As Boolean
        Dim SessionFolder As String

        SessionFolder = SetFolderPath(IsCurrentSession)
        ' UnzipFile needs TPSession.xml to reopen an archive, so a folder without it is not
        ' packed.
        If Not IO.File.Exists(SessionFolder & "\TPSession.xml") Then
            ErrorMessage = DISPLAYTEXT("NoSessionData")
            Return False
        End If

        Try
            Return ZipFile(SessionFolder, FileName)
        Catch ex As Exception
            Return False
        End Try

    End Function


#End Region

#Region "Backup/Restore TP Sessions"
    ''' <summary>
    ''' Saves the TP Session data to the session folder.
    ''' </summary>
    ''' <param name="oSession">TPSession object to be saved.</param>
    ''' <param name="IsCurrentSession">if true, Session is current; else, it's not</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function SaveBackupData(ByVal oSession As TurningPoint.TPSessionLibrary.TPSession, Optional ByVal IsCurrentSession As Boolean = True) As Boolean
        Dim oDoc As New XmlDocument
        Dim SessionFolder As String

        SessionFolder = SetFolderPath(IsCurrentSession)

        If Not IO.Directory.Exists(SessionFolder) Then
            Try
                IO.Directory.CreateDirectory(SessionFolder)
            Catch ex As Exception
                Return False
            End Try
        End If

        ' The old XML is removed first. If serialising then fails, no stale TPSession.xml remains
        ' and SilentSaveSession refuses to pack the folder.
        If IO.File.Exists(SessionFolder & "\TPSession.xml") Then
            IO.File.Delete(SessionFolder & "\TPSession.xml")
        End If

        Try
            oDoc = oSession.Save
        Catch ex As Exception
            ErrorMessage = DISPLAYTEXT("WriteSessionError")
            Return False
        End Try


        Try
            oDoc.Save(SessionFolder & "\TPSession.xml")
        Catch ex As Exception
            ErrorMessage = DISPLAYTEXT("XMLSaveError")
            Return False
        End Try

        Return True
    End Function


#End Region

#Region "Compress and Decompress"
    ''' <summary>
    ''' Every entry name is checked before anything is extracted, so one entry that resolves outside
    ''' Destination (for example "..\x") rejects the whole archive with nothing written. The archive
    ''' must hold TPSession.xml at its root. Failures return Nothing with ErrorMessage set.
    ''' </summary>
    Private Function UnzipFile(ByVal FileToUnzip As String, ByVal Destination As String) As XmlDocument
        Dim tpzFile As New Chilkat.Zip()
        Dim SessionXMLDoc As New XmlDocument()
        tpzFile.UnlockComponent("CHILKAT_ZIP_UNLOCK_CODE")

        Try
            tpzFile.OpenZip(FileToUnzip)
            For i As Integer = 0 To tpzFile.NumEntries - 1
                Dim Entry As Chilkat.ZipEntry = tpzFile.GetEntryByIndex(i)
                If Entry IsNot Nothing AndAlso Not IsEntryInsideFolder(Entry.FileName, Destination) Then
                    tpzFile.CloseZip()
                    ErrorMessage = DISPLAYTEXT("ZipError")
                    Return Nothing
                End If
            Next
            tpzFile.Extract(Destination)
        Catch ex As Exception
            tpzFile.CloseZip()
            ErrorMessage = DISPLAYTEXT("ZipError")
            Return Nothing
        End Try

        Try
            SessionXMLDoc.XmlResolver = Nothing
            SessionXMLDoc.Load(Destination & "\TPSession.xml")
        Catch ex As Exception
            tpzFile.CloseZip()
            ErrorMessage = DISPLAYTEXT("XMLLoadError")
            Return Nothing
        End Try

        If SessionXMLDoc Is Nothing Then
            tpzFile.CloseZip()
            ErrorMessage = DISPLAYTEXT("NoSessionData")
            Return Nothing
        Else
            tpzFile.CloseZip()
            Return SessionXMLDoc
        End If
    End Function

    ''' <summary>
    ''' GetFullPath resolves ".." segments and rooted names before the prefix test. Root always ends
    ''' in exactly one separator, so "C:\W\Current Session2" is not taken as inside "C:\W\Current
    ''' Session". The second test accepts the folder itself, such as an entry named ".". Case is
    ''' ignored, as it is in Windows paths.
    ''' </summary>
    Private Function IsEntryInsideFolder(ByVal EntryName As String, ByVal Folder As String) As Boolean
        Dim Root As String = IO.Path.GetFullPath(Folder).TrimEnd("\"c, "/"c) & IO.Path.DirectorySeparatorChar
        Dim Target As String = IO.Path.GetFullPath(IO.Path.Combine(Folder, EntryName))
        Return Target.StartsWith(Root, StringComparison.OrdinalIgnoreCase) OrElse
            String.Equals(Target.TrimEnd("\"c, "/"c) & IO.Path.DirectorySeparatorChar, Root, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The archive is first built as a GUID-named file in the working directory and copied only
    ''' once it is complete. It sits beside the session folder, not inside it, so it is never
    ''' appended into itself. An existing Destination is overwritten; the save dialog has asked the
    ''' user to replace it.
    ''' </summary>
    Private Function ZipFile(ByVal FolderToZip As String, ByVal Destination As String) As Boolean
        Dim TpzFileName As String = sWorkingDir & "\" & Guid.NewGuid.ToString & ".zip"
        Dim TpzFile As New Chilkat.Zip()
        TpzFile.UnlockComponent("CHILKAT_ZIP_UNLOCK_CODE")

        Try
            TpzFile.NewZip(TpzFileName)
            ' True makes the append recurse into subfolders such as Screenshots.
            TpzFile.AppendFiles(FolderToZip, True)
            TpzFile.WriteZipAndClose()
        Catch ex As Exception
            TpzFile.CloseZip()
            ErrorMessage = DISPLAYTEXT("ZipError")
            Return False
        End Try

        Try
            System.IO.File.Copy(TpzFileName, Destination, True)
            System.IO.File.Delete(TpzFileName)
            TpzFile.CloseZip()
        Catch ex As Exception
            TpzFile.CloseZip()
            Try
                System.IO.File.Delete(TpzFileName)
            Catch
            End Try
            ErrorMessage = DISPLAYTEXT("WriteSessionError")
            Return False
        End Try

        Return True

    End Function
#End Region

#Region "TPSession Properties"
    ''' <summary>
    ''' Internal function; sets the file paths of the current TPSession
    ''' </summary>
    ''' <param name="oSession">TP Session about to be opened or saved.</param>
    ''' <param name="sFileName">Path of the current TP Session.</param>
    ''' <remarks></remarks>
    Private Sub SetFileNames(ByRef oSession As TurningPoint.TPSessionLibrary.TPSession, ByVal sFileName As String)
        oSession.LongFileName = sFileName
        ' Keeps the text after the last backslash. If there is no backslash, LastIndexOf gives -1
        ' and the whole string is kept.
        oSession.ShortFileName = sFileName.Substring(sFileName.LastIndexOf("\") + 1)
    End Sub

    ''' <summary>
    ''' Sets the folder path for the current or temporary TP Session
    ''' </summary>
    ''' <param name="IsCurrentSession">if true, Session is current; else, it's not</param>
    ''' <returns>String path</returns>
    ''' <remarks>
    ''' Called By : Many functions in this file
    ''' </remarks>
    Private Function SetFolderPath(ByVal IsCurrentSession As Boolean) As String
        If IsCurrentSession Then
            Return sWorkingDir & "\Current Session"
        End If
        Return sWorkingDir & "\" & "TPTemp"
    End Function

#End Region

#Region "Screenshots"
    ''' <summary>
    ''' Saves the specified screenshot to the current session's Screenshots folder.
    ''' </summary>
    ''' <param name="Bmp">Bitmap of the screenshot</param>
    ''' <param name="FileName">File name to save the screenshot</param>
    ''' <param name="OverwriteFile">If true, the screenshot will be overwritten if the file name already exists</param>
    ''' <param name="IsCurrentSession">if true, Session is current; else, it's not</param>
    ''' <returns>Boolean flag is returned to indicate success or failure.</returns>
    ''' <remarks></remarks>
    Public Function AddScreenshot(ByVal Bmp As Bitmap, ByVal FileName As String, Optional ByVal OverwriteFile As Boolean = True, Optional ByVal IsCurrentSession As Boolean = True) As Boolean
        Dim SessionFolder As String
        SessionFolder = SetFolderPath(IsCurrentSession)
        ' Names are upper-cased and their dashes dropped, so "ab-12" is saved as "AB12.jpg".
        ' Bitmap.Save replaces any file already at that path, so an existing name is refused
        ' when OverwriteFile is false.
        FileName = FileName.ToUpper.Replace("-", "") & ".jpg"

        If Not OverwriteFile AndAlso IO.File.Exists(SessionFolder & "\Screenshots\" & FileName) Then
            Return False
        End If


        If Not IO.Directory.Exists(SessionFolder & "\Screenshots") Then
            IO.Directory.CreateDirectory(SessionFolder & "\Screenshots")
        End If

        Try
            Bmp.Save(SessionFolder & "\Screenshots\" & FileName, Imaging.ImageFormat.Jpeg)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Gets all the screenshots in the current session's Screenshots folder.
    ''' </summary>
    ''' <returns>
    ''' A list of file names is returned, or else the function returns nothing.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetScreenshots(Optional ByVal IsCurrentSession As Boolean = True) As List(Of String)
        Dim SessionFolder As String
        Dim oList As New List(Of String)
        Dim sFile As String

        SessionFolder = SetFolderPath(IsCurrentSession)

        If IO.Directory.Exists(SessionFolder & "\Screenshots") Then
            ' The list holds full paths, not bare file names.
            For Each sFile In IO.Directory.GetFiles(SessionFolder & "\Screenshots")
                oList.Add(sFile)
            Next
            Return oList
        Else
            ' A missing folder gives Nothing, while an existing empty folder gives an empty list.
            ErrorMessage = DISPLAYTEXT("NoScreenshots")
            Return Nothing
        End If
    End Function

#End Region

End Class
End Namespace
