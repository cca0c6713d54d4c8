' Checks paths and runs the file and folder dialogs for the application's session, participant
' list and template files. The module reports folder and file state as PathMsg values and creates
' the Sessions and Participants subfolders under a root. TPFile builds dialog filters and a
' fallback start folder from settings. TPFlatFile reads and writes whole text files through
' dialogs, and TPFolder picks a folder. The list and template classes turn participant lists or
' template XML into documents and hand them to the TPSingleFile open and save overloads, along
' with a remembered save path.
Namespace TurningPoint.TPFileHandler
Public Module TPFileCheck

    ''' <summary>
    ''' Each check function below returns PathOK or exactly one failure value of its own kind; none
    ''' of them returns the Drive values.
    ''' </summary>
    Public Enum PathMsg
        PathOK
        DirectoryNotFound
        DirectoryReadOnly
        FileNotFound
        FileReadOnly
        DriveOK
        DriveNotFound
        DriveReadOnly
    End Enum

    ''' <summary>
    ''' Set only by InitializeDirectories, and left unset for a subfolder that is missing under a
    ''' root that cannot be written.
    ''' </summary>
    Private m_sSessionsDirectory As String, m_sParticipantsDirectory As String

    ''' <summary>
    ''' GetAttributes works on directories as well as files, so this reads the folder's own
    ''' attribute bits. Any exception, whether from a missing path, a malformed path or denied
    ''' access, is reported as DirectoryNotFound instead of being thrown.
    ''' </summary>
    Public Function CheckFolderReadOnly(ByVal sFolder As String) As PathMsg
        Try
            ' Masking keeps only the ReadOnly bit, so other set attributes such as Directory or
            ' Hidden do not change the outcome.
            If (IO.File.GetAttributes(sFolder) And IO.FileAttributes.ReadOnly) _
                   = IO.FileAttributes.ReadOnly Then
                Return PathMsg.DirectoryReadOnly
            Else
                Return PathMsg.PathOK
            End If
        Catch ex As Exception
            Return PathMsg.DirectoryNotFound
        End Try
    End Function
    ''' <summary>
    ''' Directory.Exists returns False, rather than throwing, for empty, malformed or inaccessible
    ''' paths, so all of those count as DirectoryNotFound.
    ''' </summary>
    Public Function CheckFolderExists(ByVal sFolder As String) As PathMsg
        If IO.Directory.Exists(sFolder) Then Return PathMsg.PathOK
        Return PathMsg.DirectoryNotFound
    End Function
    ''' <summary>
    ''' Works like CheckFolderReadOnly but reports FileReadOnly, and turns any exception into
    ''' FileNotFound.
    ''' </summary>
    Public Function CheckFileReadOnly(ByVal sFile As String) As PathMsg
        Try
            If (IO.File.GetAttributes(sFile) And IO.FileAttributes.ReadOnly) _
                   = IO.FileAttributes.ReadOnly Then
                Return PathMsg.FileReadOnly
            Else
                Return PathMsg.PathOK
            End If
        Catch ex As Exception
            Return PathMsg.FileNotFound
        End Try
    End Function
    Public Function CheckFileExists(ByVal sFile As String) As PathMsg
        If IO.File.Exists(sFile) Then Return PathMsg.PathOK
        Return PathMsg.FileNotFound
    End Function

    ''' <summary>
    ''' Handles Sessions first, then Participants, by the same rule: an existing subfolder is
    ''' recorded, and a missing one is created only when the root passes the read-only check. For
    ''' example, root "C:\Data" gives "C:\Data\Sessions" and "C:\Data\Participants".
    ''' </summary>
    Public Sub InitializeDirectories(ByVal sRootPath As String)
        If CheckFolderExists(String.Concat(sRootPath, "\Sessions")) = _
               PathMsg.DirectoryNotFound Then
            ' If the root is read-only or cannot be read, nothing is created and the field keeps
            ' its earlier value. An exception from CreateDirectory is not caught here.
            If CheckFolderReadOnly(sRootPath) = PathMsg.PathOK Then
                IO.Directory.CreateDirectory(String.Concat(sRootPath, "\Sessions"))
                m_sSessionsDirectory = String.Concat(sRootPath, "\Sessions")
            End If
        Else
            m_sSessionsDirectory = String.Concat(sRootPath, "\Sessions")
        End If

        If CheckFolderExists(String.Concat(sRootPath, "\Participants")) = _
               PathMsg.DirectoryNotFound Then
            If CheckFolderReadOnly(sRootPath) = PathMsg.PathOK Then
                IO.Directory.CreateDirectory(String.Concat(sRootPath, "\Participants"))
                m_sParticipantsDirectory = String.Concat(sRootPath, "\Participants")
            End If
        Else
            m_sParticipantsDirectory = String.Concat(sRootPath, "\Participants")
        End If
    End Sub

    ''' <summary>
    ''' A missing file is ignored rather than raising an error.
    ''' </summary>
    Public Sub RemoveFile(ByVal sFilePath As String)
        If IO.File.Exists(sFilePath) Then IO.File.Delete(sFilePath)
    End Sub
    ''' <summary>
    ''' Does nothing when the source is missing, and leaves an existing destination untouched unless
    ''' Overwrite is True.
    ''' </summary>
    Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, ByVal Overwrite As Boolean)
        If IO.File.Exists(Source) Then
            If IO.File.Exists(Destination) Then
                If Overwrite Then
                    ' File.Copy is called without its overwrite flag and would throw on an
                    ' existing destination, so the old file is deleted first.
                    IO.File.Delete(Destination)
                Else
                    Exit Sub
                End If
            End If
            IO.File.Copy(Source, Destination)
        End If
    End Sub
End Module

Public MustInherit Class TPFile

    Public Enum FileType
        Session                'tpz
        ParticipantList        'tpl
        Test                   'txlt
        AnswerKey              'txt,tpa
        FlatFile               'txt,csv
        PListTemplate          'tpc
        TPQuestions
        HTMLFile
        CSVFile
    End Enum

    Public Enum SaveError
        PathOK
        DirectoryNotFound
        DirectoryReadOnly
        FileNotFound
        FileReadOnly
        DriveOK
        DriveNotFound
        DriveReadOnly
    End Enum
    Public eSaveError As SaveError = SaveError.PathOK

    'Folder Paths
    Public m_sParticipantsDirectory As String = m_oSettings.GetPath(Settings.TurningPointPaths.Participants)
    ''' <summary>
    ''' These settings paths, like the participants path above, are read once per instance when it
    ''' is constructed. Later changes to the settings do not reach an existing object.
    ''' </summary>
    Public m_sWorkingDirectory As String = m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData)
    Public m_sSessionsDirectory As String = m_oSettings.GetPath(Settings.TurningPointPaths.Sessions)


#Region "Functions"
    ''' <summary>
    ''' Each filter is a "label (patterns)|patterns" pair in the form the file dialogs expect, with
    ''' the label looked up through DISPLAYTEXT. A type with no Case here returns "".
    ''' </summary>
    Public Function GetDialogFilter(ByVal eFileType As FileType) As String
        Dim sDialogFilter As String = ""

        Select Case eFileType
            Case FileType.Session
                sDialogFilter = DISPLAYTEXT("Sessions") & " " & "(*.tpz)|*.tpz"
            Case FileType.ParticipantList
                sDialogFilter = DISPLAYTEXT("ParticipantLists") & " " & "(*.tpl;*tpp)|*.tpl;*.tpp"
            Case FileType.Test
                sDialogFilter = DISPLAYTEXT("Tests") & " " & "(*.txlt)|*.txlt"
            Case FileType.AnswerKey
                sDialogFilter = DISPLAYTEXT("AnswerKeys") & " " & "(*.tpa;*.txt)|*.tpa;*.txt"
            Case FileType.FlatFile
                sDialogFilter = DISPLAYTEXT("TextFiles") & " " & "(*.csv;*.txt)|*.csv;*.txt"
            Case FileType.PListTemplate
                sDialogFilter = DISPLAYTEXT("PartListTemplates") & " " & "(*.tpc)|*.tpc"
            Case FileType.TPQuestions
                sDialogFilter = DISPLAYTEXT("TPQuestionFiles") & " " & "(*.tpq)|*.tpq"
            Case FileType.HTMLFile
                sDialogFilter = DISPLAYTEXT("HTMLReps") & " " & "(*.html)|*.html"
            Case FileType.CSVFile
                sDialogFilter = DISPLAYTEXT("CSVReps") & " " & "(*.csv)|*.csv"
        End Select

        Return sDialogFilter
    End Function
    Public Function GetInitialDirectory(ByVal InitialDirectory As String) As String
        ' Only an empty argument is replaced, and only when the application path exists; otherwise
        ' the input comes back unchanged. A non-empty path is returned without checking that it
        ' exists.
        If InitialDirectory = "" Then
            Dim sAppPath As Object = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath)
            If IO.Directory.Exists(sAppPath) Then
                InitialDirectory = sAppPath
            End If
        End If
        Return InitialDirectory
    End Function
#End Region ' Functions

End Class ' TPFile

Public Class TPFlatFile : Inherits TPSingleFile

    Public sFilePath As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns the whole text of the chosen file. It returns Nothing on cancel, on an empty file
    ''' name, or when reading throws.
    ''' </summary>
    Public Function Open(ByVal eFileType As FileType) As String
        Dim OFD As New OpenFileDialog
        Dim sFileData As String

        Dim mReturnDialogResult As DialogResult = New DialogResult
        Dim mOFDResult As DialogResult = mReturnDialogResult

        OFD.Filter = GetDialogFilter(eFileType)
        OFD.InitialDirectory = GetInitialDirectory(m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath))
        mOFDResult = OFD.ShowDialog

        ' Any result other than Cancel, such as OK, goes on to read the file.
        If mOFDResult <> Windows.Forms.DialogResult.Cancel Then
            If Not OFD.FileName Is Nothing AndAlso OFD.FileName <> "" Then
                Try
                    ' Assigned before the read, so sFilePath holds the chosen name even when
                    ' ReadAllText fails and Nothing is returned.
                    sFilePath = OFD.FileName
                    sFileData = System.IO.File.ReadAllText(OFD.FileName)
                Catch ex As Exception
                    sFileData = Nothing
                End Try
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If

        Return sFileData
    End Function

    ''' <summary>
    ''' Writes sText to the chosen file, replacing any existing content through WriteAllText.
    ''' </summary>
    Public Function Save(ByVal eFileType As FileType, ByVal sText As String) As Boolean
        Dim SFD As New SaveFileDialog

        Dim mReturnDialogResult As DialogResult = New DialogResult
        Dim mSFDResult As DialogResult = mReturnDialogResult

        SFD.Filter = GetDialogFilter(eFileType)
        SFD.InitialDirectory = GetInitialDirectory(m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath))
        mSFDResult = SFD.ShowDialog

        If mSFDResult <> DialogResult.Cancel Then
            If Not SFD.FileName Is Nothing AndAlso SFD.FileName <> "" Then
                Try
                    System.IO.File.WriteAllText(SFD.FileName, sText)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End If
        End If
        ' Nothing converts to False in a Boolean function, so a cancel or an empty name looks the
        ' same to the caller as a failed write.
        Return Nothing
    End Function

End Class

Public Class TPFolder


    ''' <summary>
    ''' Starts the browser at the application path when that path exists. It returns "" on cancel.
    ''' </summary>
    Public Function SelectFolder(Optional ByVal sPromptMsg As String = "") As String
        Dim sSelectedFolder As String = ""
        Dim FBD As New FolderBrowserDialog

        'Values
        Dim Path As Object
        Path = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath)
        If Path <> "" AndAlso IO.Directory.Exists(Path) Then FBD.SelectedPath = Path
        FBD.ShowNewFolderButton = True
        FBD.Description = sPromptMsg

        'Dialog
        Dim mFBDResult As DialogResult = FBD.ShowDialog()
        If mFBDResult <> DialogResult.Cancel Then
            sSelectedFolder = FBD.SelectedPath
        Else
            Return ""
        End If
        ' The chosen folder is checked again, so a path that no longer exists also yields "".
        If IO.Directory.Exists(sSelectedFolder) Then
            Return sSelectedFolder
        Else
            Return ""
        End If
    End Function

End Class

Public Class TPPListFile : Inherits TPSingleFile

    ''' <summary>
    ''' Starts at the configured participants path. It is passed to the base Open and Save calls and
    ''' replaced by the two-argument SilentSave.
    ''' </summary>
    Private _ParticipantListSavePath As String = m_oSettings.GetPath(Settings.TurningPointPaths.Participants)

    Public Property ParticipantListSavePath() As String
        Get
            Return _ParticipantListSavePath
        End Get
        Set(ByVal value As String)
            _ParticipantListSavePath = value
        End Set
    End Property


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Any exception while loading the returned document into the list makes this return Nothing
    ''' instead of a partial list.
    ''' </summary>
    Public Overloads Function Open() As TPSessionLibrary.TPParticipantList
        Dim xDoc As New Xml.XmlDocument
        Dim oPartList As New TPSessionLibrary.TPParticipantList

        xDoc = Open(FileType.ParticipantList, m_sParticipantsDirectory, _ParticipantListSavePath)
        Try
            oPartList.Load(xDoc)
            Return oPartList
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Because sFileName is ByRef, the caller gets back the generated default name when it passed
    ''' none.
    ''' </summary>
    Public Overloads Function Save(ByVal oPartList As TPSessionLibrary.TPParticipantList, Optional ByRef sFileName As String = "") As Boolean
        Dim xDoc As New Xml.XmlDocument
        xDoc = oPartList.Save()
        ' Slashes and colons from the short date and time are replaced with hyphens, since Windows
        ' file names cannot contain them.
        If sFileName = "" Then sFileName = "New List " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")
        ' A document with no child nodes is never written, and it returns Nothing, which is False,
        ' just like a failed base save.
        If Not xDoc Is Nothing AndAlso xDoc.HasChildNodes() AndAlso
            Save(xDoc, FileType.ParticipantList, m_sParticipantsDirectory, sFileName, _ParticipantListSavePath) Then
            Return True
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes to the remembered path without a dialog. It returns False if that path is empty, the
    ''' list produces no content, or the XML save throws.
    ''' </summary>
    Public Function SilentSave(ByVal oPartList As TPSessionLibrary.TPParticipantList) As Boolean
        If Not _ParticipantListSavePath Is Nothing AndAlso _ParticipantListSavePath <> "" Then
            Dim partDoc As New Xml.XmlDocument
            partDoc = oPartList.Save()
            If Not partDoc Is Nothing AndAlso partDoc.HasChildNodes Then
                Try
                    partDoc.Save(_ParticipantListSavePath)
                    Return True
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
    ''' Unlike the overload above, this one accepts a document without child nodes and does not
    ''' catch write exceptions.
    ''' </summary>
    Public Function SilentSave(ByVal oPartList As TPSessionLibrary.TPParticipantList, ByVal SavePath As String) As Boolean
        Dim xDoc As New Xml.XmlDocument

        xDoc = oPartList.Save() 'write new values

        If Not xDoc Is Nothing Then
            'save file
            If IO.Directory.Exists(SavePath.Remove(SavePath.LastIndexOf("\"))) = False Then Return False
            ' Writing to "C:\Lists\a.tpl.tmp" first means a failed XML write leaves the old file
            ' in place. Only after that does it delete the old file and rename the temporary one.
            xDoc.Save(SavePath & ".tmp")
            If IO.File.Exists(SavePath) Then
                IO.File.Delete(SavePath)
            End If
            IO.File.Move(SavePath & ".tmp", SavePath)
            ' Remembered so that later single-argument SilentSave calls write to the same file.
            _ParticipantListSavePath = SavePath
            Return True
        Else
            Return False
        End If
    End Function


End Class

Public Class TPPListTemplateFile : Inherits TPSingleFile
    Private _sTemplateSavePath As String

    ''' <summary>
    ''' Starts as Nothing, and is passed along to the base Open and Save calls below.
    ''' </summary>
    Public ReadOnly Property GetTemplateSavePath
        Get
            Return _sTemplateSavePath
        End Get
    End Property
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Opens templates starting from the ExportSchemes settings path rather than the participants
    ''' folder.
    ''' </summary>
    Public Overloads Function Open() As Xml.XmlDocument
        Dim sInitialDirectory As Object
        sInitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.ExportSchemes)
        Return Open(FileType.PListTemplate, sInitialDirectory, _sTemplateSavePath)
    End Function
    Public Overloads Function SilentOpen(ByVal sFilePath As Object) As Xml.XmlDocument
        Return MyBase.SilentOpen(sFilePath)
    End Function
    Public Overloads Function Save(ByVal oDoc As Xml.XmlDocument, Optional ByVal sFileName As String = "") As Boolean
        Dim sInitialDirectory As Object
        sInitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.ExportSchemes)
        sInitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.ExportSchemes)
        Return Save(oDoc, FileType.PListTemplate, sInitialDirectory, sFileName, _sTemplateSavePath)
    End Function

    Public Overloads Function SilentSave(ByVal oDoc As Xml.XmlDocument) As Boolean
        Return MyBase.SilentSave(oDoc)
    End Function

End Class

End Namespace
