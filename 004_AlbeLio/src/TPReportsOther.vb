' Converts saved sessions from an older database-backed format into XML session documents, then
' into a newer XML layout, and holds the shared structures, delimiters and globals that report
' code uses. tpzNeedsConverted decides whether a session folder still holds old database files.
' tpzConvert reads those tables through OLE DB, builds the document with CreateSessionDocument and
' CreateConvertPartList, writes TPSession.xml and deletes the old files.
' ConvertTPSessionTo2008Format then rewrites that file in place, rescoring responses and assigning
' participant IDs, and calls Backup2006Session, which archives the prior session file and zips the
' folder. These steps share module state (m_frmMain's progress bar, m_sSessionName,
' m_b2008Session, m_b2006BackupCreated), so the form and the session name must be set before they
' run.
Imports Chilkat
Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Public Module TPReportsOther

#Region "Module Variables"
    ''' <summary>
    ''' Main form whose PBar progress bar tpzConvert drives. It has to be assigned before that
    ''' conversion runs; otherwise the first PBar access throws inside its Try, and the conversion
    ''' ends with an error message.
    ''' </summary>
    Friend m_frmMain As frmMain
#End Region
#Region "Enums,Interfaces,Events"
    'Groups all of the devices together and what groups attended and didn't

    Public Structure GroupsStruct

        Dim Groups() As GroupDevices    'holds all of the groups
        Dim GroupIndex() As String      'tells the name of the group from what number
        Dim Attended() As Boolean       'tells which groups attended
        Dim DeviceIDList As ArrayList

        ''' <summary>
        ''' Only DeviceIDList is created here. Groups, GroupIndex and Attended stay Nothing until a
        ''' caller dimensions them, so they must be sized before they are indexed.
        ''' </summary>
        Public Sub Init()
            DeviceIDList = New ArrayList
        End Sub

    End Structure
    Public Structure PartListFields
        Dim Pfields() As String 'A four position array indexed by Fields Constants and holds info fields
        Dim FirstName As String
        Dim LastName As String
        Dim ID As String
        Dim UserData As String

        Dim Attended As Boolean 'Tells if a computer is linked into a participant record
    End Structure
    'Holds individual Participant's responses totals and Percent Correct
    Public Structure PartInfo
        Dim CTotal As Integer           'For Correct Answers
        Dim PTotal As Double            'For Point total questions
        Dim Responses As String         'Holds all the Responses for a particular participant
        Dim ResponseTimes As String     'Holds all Response times for a Participant
        Dim TotalRespTime As Double     'Holds converted Total Response time
        Dim ResponsesAndTimes As String 'Holds both
        Dim DeviceID As String
        Dim Attended As Boolean
    End Structure
    Public Structure ParticipantList
        Dim AttendanceCount As Integer      'Tells the total number of Actual participants marked "Attended". 
        Dim Anonymous As Boolean
        Dim DeviceIDList As List(Of String) 'Holds all of the DevieIDS in order they appear
        'Xml version has more field information
        Dim HasParticipants As Boolean 'Used to save memory.  If included then no part list
        Dim TotalParticipants As Integer
        Dim Participant() As PartListFields 'An array of our Participant Struct records
        Dim HeaderIndex As ArrayList        '2008.  Maintains Index
        Dim HeaderNameHash As Hashtable
        Dim HeaderTypes As ArrayList        '2008.  Holds all Header Types

        ''' <summary>
        ''' Drops every collection reference and marks the list as having no participants.
        ''' TotalParticipants, AttendanceCount and Anonymous are left as they were, and the lists
        ''' are Nothing afterwards, so Init must run before anything is added again.
        ''' </summary>
        Public Sub Clear()

            HasParticipants = False
            If Not Participant Is Nothing Then
                Participant = Nothing
            End If
            DeviceIDList = Nothing
            HeaderIndex = Nothing
            HeaderNameHash = Nothing
            HeaderTypes = Nothing
        End Sub
        ''' <summary>
        ''' Creates fresh, empty collections and resets TotalParticipants to zero. The Participant
        ''' array, HasParticipants and AttendanceCount are untouched, so a reused value keeps its
        ''' old records unless Clear ran first.
        ''' </summary>
        Public Sub Init()
            TotalParticipants = 0
            HeaderIndex = New ArrayList
            DeviceIDList = New List(Of String)
            HeaderNameHash = New Hashtable
            HeaderTypes = New ArrayList
        End Sub

    End Structure
    Public Structure GroupDevices
        Dim Device() As String
        Dim Responders As Integer

        Dim iQuestionIndex As Integer  ' Used in specific reports like LiveTest and GradeReport
        ' to provide a link back to the original question list index

        ' Used in the LiveTest Report to do the Team Scoring
        Dim TeamInitialPoints As Double
    End Structure

    Public Structure GroupPartTots
        Dim TotCorrect As Integer
        Dim Total As Integer
    End Structure

    Public Structure QuestionLinkInfo
        Dim NumberOfAnswers As Integer      'Shouldn't this always be 100 or so???
        Dim QuestionText As String
        Dim QuestionNumber As Integer ' the question number is passed back when the user clicks on the linked question 
        Dim ZeroBased As Boolean
        Dim QuestionGUID As String
        Dim TotalResponses As Integer

        Dim AnswersText() As String ' Used to populate the Frequency Tables
        Dim AnswersCount() As Integer
        Dim LinkedTo() As String
        ''' <summary>
        ''' Resets the text, the counts and the ZeroBased flag and releases the answer arrays, so
        ''' SizeAnswersArray must run before AnswersText or AnswersCount is indexed again.
        ''' </summary>
        Public Sub Init()
            QuestionText = ""
            QuestionGUID = ""
            AnswersText = Nothing
            LinkedTo = Nothing
            ZeroBased = False
            AnswersCount = Nothing
            QuestionGUID = ""
            NumberOfAnswers = 0
            TotalResponses = 0
        End Sub
        ''' <summary>
        ''' ReDim takes an upper bound, so Elements = 4 gives five slots, 0 to 4. Preserve keeps
        ''' existing entries when growing, and both arrays are resized together so their indexes
        ''' stay matched.
        ''' </summary>
        Public Sub SizeAnswersArray(ByVal Elements As Integer)
            ReDim Preserve AnswersText(Elements)
            ReDim Preserve AnswersCount(Elements)
        End Sub
    End Structure


    Public Structure ComparativeLinkInfo

        Dim NewLinkStyle As Boolean

        Dim HasLinks As Boolean
        Dim GUIDList As List(Of String)

        Dim QuesLinkInfo As List(Of QuestionLinkInfo)

        ''' <summary>
        ''' Gives both lists new empty instances and clears both flags; a copy of this structure
        ''' taken before Init still refers to the old list objects.
        ''' </summary>
        Public Sub Init()
            NewLinkStyle = False
            GUIDList = New List(Of String)
            QuesLinkInfo = New List(Of QuestionLinkInfo)
            HasLinks = False
        End Sub

    End Structure

    Public Structure ReportInfo
        'First set
        Dim QuesCount As Integer '100
        Dim AttendanceCount As Integer '()
        Dim GradedQuesCnt As Integer 'G100
        Dim TotalCorrectResponses As Integer 'C100
        Dim HasResponses As Boolean '()
        'Second set of info after the first set for each participant
        Dim PartResps() As PartInfo
        Dim DeviceIDList As List(Of String)
        'Relating Questions to PartResponses
        Dim QCorrectList As List(Of List(Of String))

        ''' <summary>
        ''' Resets the counts and the flag and creates new lists, but leaves PartResps as it was, so
        ''' a caller reusing the value has to resize or clear that array separately.
        ''' </summary>
        Public Sub Init()
            DeviceIDList = New List(Of String)
            QCorrectList = New List(Of List(Of String))
            AttendanceCount = 0
            QuesCount = 0
            GradedQuesCnt = 0
            TotalCorrectResponses = 0
            HasResponses = False
        End Sub


    End Structure

#End Region
#Region "Constants"
    ''' <summary>
    ''' Changing any of these tokens alters the format of text joined with the old value, so text
    ''' built earlier would no longer split the same way.
    ''' </summary>
    Public Const DELIM1 As String = "|smicln|"
    Public Const DELIM2 As String = "|cma|"
    Public Const DELIM3 As String = "|slsh|"
    Public Const DELIM4 As String = "^/*|_DELIM4_|"
    ''' <summary>
    ''' Ten letters, so a zero-based position 0 to 9 maps to A through J by character index.
    ''' </summary>
    Public Const ANSWERLETTERS As String = "ABCDEFGHIJ"
#End Region

#Region "Module Variables"

    ''' <summary>
    ''' Created once when the module is first used and shared by every caller, since module fields
    ''' are effectively global.
    ''' </summary>
    Public m_oHeaderDefs As New Hashtable
    ''' <summary>
    ''' Resolved once when the module is first used. Backup2006Session builds both the live session
    ''' path and the backup path under this folder's Sessions subfolder.
    ''' </summary>
    Public m_sMyDocs As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Public gbShowTimes As Boolean

#End Region

#Region "Structures and the Delete/Recycle File Operations"

    ' Struct for SHFileOperation Win API
    Private Structure SHFILEOPSTRUCT
        ''' <summary>
        ''' Field order and types follow the shell structure that SHFileOperation reads, so they
        ''' must stay in this order. An hwnd left at zero means the operation has no owner window.
        ''' </summary>
        Public hwnd As Integer
        Public wFunc As Integer
        Public pFrom As String
        Public pTo As String
        Public fFlags As Short
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As Integer
        Public lpszProgressTitle As String
    End Structure

    ''' <summary>
    ''' Binds the ANSI entry point, so the path strings are marshalled as ANSI. ByRef passes the
    ''' structure's address, as the API expects.
    ''' </summary>
    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    ' constants for Win API
    Private Const FO_DELETE As Short = &H3
    ''' <summary>
    ''' Allowing undo is what sends a deleted file to the Recycle Bin instead of removing it
    ''' outright; with the no-confirmation flag, Recycle performs a silent recycle.
    ''' </summary>
    Private Const FOF_ALLOWUNDO As Short = &H40
    Private Const FOF_NOCONFIRMATION As Short = &H10

#End Region
#Region "173351"
    ''' <summary>
    ''' Set by Backup2006Session only after both the backup copy and the new zip have been written.
    ''' </summary>
    Public m_b2006BackupCreated As Boolean
#End Region
#Region "2008 Globals"
    ''' <summary>
    ''' Cleared at the start of each ConvertTPSessionTo2008Format call. It is set True both when the
    ''' file is converted and when it is found already in the 2008 layout.
    ''' </summary>
    Public m_b2008Session As Boolean
    Public m_bOnHold As Boolean
    ''' <summary>
    ''' Backup2006Session uses this to build session file paths and appends " 2008" after a
    ''' successful backup. ConvertTPSessionTo2008Format compares it with the localized
    ''' current-session text to decide whether a backup is made at all.
    ''' </summary>
    Public m_sSessionName As String
    Public m_iReportBundNum As Integer
#End Region
#Region "Report Totals"
    Public m_bCancelReport As Boolean
    Public m_TotPercentCorrect() As Double
    Public m_dAvgPerCorrect As Double = 0
#End Region
    Public bFromTestingPoint As Boolean = False
    Public bFromTPAnywhere As Boolean = False

    ' A temporary switch to prevent the answers to be filled in the dialog boxes for Edit Group, Edit Question, Edit ranking images
    Public m_DontFillEditAnswers As Boolean = False

    ' m_oOriginalCulture is populated in the Startup module
    Public m_oOriginalCulture As System.Globalization.CultureInfo
    ''' <summary>
    ''' Computed at module initialization from the roaming application-data folder plus a fixed
    ''' subfolder. ReturnSortedBundledReportList builds every bundle path as this folder plus
    ''' \Bundle\ plus an index.
    ''' </summary>
    Public USERAPPDATA As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
    ' Most of the from name info will go here too.

    ' Used to actually set the culture to the currently selected language
    Public Function SetCulture(Optional LanguageID As Integer = &H409) As Boolean
        ' We will not allow international characters as of the DPA2 release.  LCID = 1033
        ' Compare is used because two cultures could have the same LCID, but 
        ' different calendars (for example, Gregorian vs. Hijri).
        ' See these MSDN references:
        ' http://msdn.microsoft.com/library/default.asp?url=/library/
        '   en-us/vbl_r_ref/pdsfnCultureinfoclassLCIDtopic.asp
        ' http://msdn.microsoft.com/library/default.asp?url=
        '   /library/en-us/cpref/html/frlrfsystemtimingcultureinfoclasslcidtopic2.asp
        Try
            ' A new culture is set only when the LCIDs differ, and True tells the caller that a
            ' change happened. With the default &H409 (1033) on a thread already using that LCID,
            ' the call returns False and changes nothing.
            If Threading.Thread.CurrentThread.CurrentCulture.LCID <> New CultureInfo(LanguageID).LCID Then
                Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(LanguageID)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' An LCID the platform does not support makes the CultureInfo constructor throw, which
            ' lands here and reports no change.
            Return False
        End Try
    End Function

    ' Restores the culture to the system's current culture, or the culture stored in earlier.
    Public Function RestoreCulture() As Boolean
        ' Restore the culture to the one we had when we started.
        ' This routine compares the two cultures to see if 
        ' any change is necessary, and if so returns TRUE indicating
        ' that things have changed.

        Try
            ' If m_oOriginalCulture has not been stored, reading its LCID throws, and the Catch
            ' returns False with the thread culture left as it is.
            If Threading.Thread.CurrentThread.CurrentCulture.LCID <> m_oOriginalCulture.LCID Then
                Threading.Thread.CurrentThread.CurrentCulture = m_oOriginalCulture
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "New or Enhanced Functions"

    ' This returns all of the files in smart order
    Public Sub ReturnSortedBundledReportList(ByRef sArray() As String, ByVal Version As Integer)

        ' Adding code to make this look for 2008 files
        Dim sBackuparray(UBound(sArray)) As String
        ' The loop overwrites sArray entries, so existence checks are made against this untouched
        ' copy. Searching sArray itself would see names already rewritten for earlier indexes.
        Array.Copy(sArray, sBackuparray, sArray.Length)
        ' Each slot i is rewritten to the Bundle file numbered i, so the result is ordered by
        ' number whatever order the names arrived in. Matching is an exact, case-sensitive string
        ' comparison, so input names must be full paths built in exactly this form. Example
        ' (Version 12): {...\Bundle\1.doc, ...\Bundle\0.xlsx} becomes {...\Bundle\0.xlsx,
        ' ...\Bundle\1.doc}.
        For i As Integer = 0 To sArray.Length - 1
            If Version <= 11 Then
                ' For versions 11 and below, only .xls and .doc are considered. The .xls name wins
                ' if present; otherwise the .doc name is written, even when no such file was in
                ' the list.
                sArray(i) = USERAPPDATA & "\Bundle\" & CStr(i) & IIf(Array.IndexOf(sBackuparray, USERAPPDATA & "\Bundle\" & CStr(i) & ".xls") <> -1, ".xls", ".doc")
            Else
                ' For later versions the order of preference is .xls, .xlsx, .doc, then .docx.
                ' When none is found for index i, sArray(i) keeps its original value.
                If Array.IndexOf(sBackuparray, USERAPPDATA & "\Bundle\" & CStr(i) & ".xls") <> -1 Then
                    ' it is 2008 trying to find an xls
                    ' Find the 2008 file
                    sArray(i) = USERAPPDATA & "\Bundle\" & CStr(i) & ".xls"
                ElseIf Array.IndexOf(sBackuparray, USERAPPDATA & "\Bundle\" & CStr(i) & ".xlsx") <> -1 Then
                    sArray(i) = USERAPPDATA & "\Bundle\" & CStr(i) & ".xlsx"
                ElseIf Array.IndexOf(sBackuparray, USERAPPDATA & "\Bundle\" & CStr(i) & ".doc") <> -1 Then
                    ' Look for the old file type
                    sArray(i) = USERAPPDATA & "\Bundle\" & CStr(i) & ".doc"
                ElseIf Array.IndexOf(sBackuparray, USERAPPDATA & "\Bundle\" & CStr(i) & ".docx") <> -1 Then
                    ' Look for the newer file type
                    sArray(i) = USERAPPDATA & "\Bundle\" & CStr(i) & ".docx"
                End If
            End If

        Next


    End Sub

    ''' <summary>
    ''' Strips leading zeros and upper-cases the rest. Examples: "007" gives "7", "0a1" gives "A1",
    ''' and "" gives "".
    ''' </summary>
    Public Function LTrimZeros(ByVal CurString As String) As String
        ' Not using regular expressions for this one (pat is along the lines of "^0+") 
        ' since it only pulls off all zeros at 
        ' the beginning of the string.
        If IsNumeric(CurString) Then
            ' A numeric string made only of zeros, such as "000", is returned whole, so a zero
            ' value does not collapse to an empty string. Exponent forms skip this branch and go
            ' through the loop: "0e5" gives "E5".
            If CurString.IndexOf("e", StringComparison.OrdinalIgnoreCase) = -1 Then
                If Replace(CurString, "0", "") = "" Then
                    Return CurString.ToUpper
                End If
            End If
        End If
        For iPos As Integer = 0 To CurString.Length - 1
            If CurString.Substring(iPos, 1) <> "0" Then
                ' Exit this loop
                Return CurString.Substring(iPos).ToUpper
            End If
        Next
        ' Reached only for an empty string. Any non-zero character returns from the loop, and a
        ' string of zeros is numeric and is returned above.
        Return ""
    End Function


    ' Runs a Deletion process to recycle
    Public Function Recycle(ByRef sPath As String) As Integer
        Dim shellop As SHFILEOPSTRUCT

        ' First check if file exists
        If Not File.Exists(sPath) Then
            Language.TPMessageBox(Language.DISPLAYTEXT("RecNoPath") & " " & sPath & "." & ControlChars.NewLine & Language.DISPLAYTEXT("RecVerPath"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return -1
        Else
            With shellop
                .wFunc = FO_DELETE
                ' The shell expects pFrom as a list of names ended by two null characters.
                ' Marshalling adds one terminator and the appended vbNullChar supplies the second.
                ' pTo plays no part in a delete.
                .pFrom = sPath & vbNullChar
                .pTo = vbNullChar
                .fFlags = FOF_ALLOWUNDO Or FOF_NOCONFIRMATION
                .lpszProgressTitle = Language.DISPLAYTEXT("RecSnd") & " " & sPath & " " & Language.DISPLAYTEXT("RecBin")
            End With
            Try
                SHFileOperation(shellop)
            Catch ex As Exception
                ' An exception from the platform call is shown to the user, and the function still
                ' falls through to return 0.
                Language.TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        End If

        Return 0
    End Function

    ' Tries to actually physically Delete a file 
    Public Function DeleteFiles(ByVal Path As String) As Boolean
        Try
            Dim sFiles() As String = Directory.GetFiles(Path)
            For i As Integer = 0 To sFiles.Length - 1
                File.Delete(sFiles(i))
            Next
            Return True

        Catch
            Return False
        End Try

    End Function

    ' Wrapper function to unzip files
    Public Function UnZipFile(ByVal ZipPath As String, ByVal ExtractPath As String) As Boolean

        Try

            Dim zip As New Zip
            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE") ' Unlock code for ChilkatZip routine
            ' True means the archive was opened and extracted and no exception was thrown.
            If Not zip.OpenZip(ZipPath) Then Return False
            If Not zip.Extract(ExtractPath) Then ' Do it all
                ' The archive is closed on this failure path too, so it is released before
                ' returning.
                zip.CloseZip()
                Return False
            End If
            zip.CloseZip()
            zip = Nothing
            Return True
        Catch
            ' Error on unzip. Freak!
            Return False
        End Try
    End Function

    ' Keeps a copy of the old session and zips the converted one under a new name
    Public Function Backup2006Session(ByVal Directory As String) As Boolean
        ' Copies the live .tpz under Sessions to a backup name, deletes the original, zips every
        ' file directly in Directory into a name with " 2008" added, then renames the session in
        ' memory. A failed copy or zip exits early, leaving m_b2006BackupCreated False and
        ' m_sSessionName unchanged; after a failed copy the original file is still in place.
        Dim sBackupPath As String = m_sMyDocs & "\Sessions\Backup\" & m_sSessionName & ".tpz"
        Dim iCopy As Integer = 1
        ' The extension substring always begins with ".", so in practice " 2006" is inserted
        ' before the extension whenever the path does not already contain "2006". Example: session
        ' "Math" gives ...\Backup\Math 2006.tpz.
        If sBackupPath.Substring(sBackupPath.LastIndexOf(".")) <> "2006" AndAlso Not sBackupPath.Contains("2006") Then
            sBackupPath = sBackupPath.Insert(sBackupPath.LastIndexOf("."), " 2006")
        End If
        Dim sNewPath As String
        Dim sSessionPath As String = m_sMyDocs & "\Sessions\" & m_sSessionName & ".tpz"
        sNewPath = sBackupPath
        ' Adds a copy number until the name is free, always starting again from the base name:
        ' Math 2006.tpz, then Math 2006(1).tpz, Math 2006(2).tpz, and so on.
        While File.Exists(sNewPath)
            sNewPath = sBackupPath
            sNewPath = sNewPath.Insert(sNewPath.LastIndexOf("."), "(" & CStr(iCopy) & ")")
            iCopy += 1
        End While
        Try
            ' Overwrite is False, but the loop above has already chosen a name that did not exist.
            ' A failure here exits before the original session file is deleted.
            File.Copy(sSessionPath, sNewPath, False)
        Catch
            Exit Function
        End Try
        File.Delete(sSessionPath)
        Try
            Dim zip As New Zip
            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            zip.AppendFromDir = Directory
            ' False means files are taken from the top level of Directory only, without
            ' subfolders.
            zip.AppendFiles("*", False)
            ' Example: ...\Sessions\Math.tpz is written as ...\Sessions\Math 2008.tpz. The
            ' original was deleted above, so the 2008 zip takes its place in the Sessions folder.
            zip.FileName = sSessionPath.Insert(sSessionPath.LastIndexOf("."), " 2008")
            zip.WriteZipAndClose()
            zip = Nothing
        Catch
            Exit Function
        End Try
        ' Paths built afterwards from m_sSessionName point at the 2008 file.
        m_sSessionName &= " 2008"
        m_b2006BackupCreated = True
    End Function

    ' Tells if the folder still holds files of the old database format
    Public Function tpzNeedsConverted(ByVal Path As String) As Boolean
        ' Looks only at the top level of Path and compares the last three characters of each name
        ' case-insensitively. The first name ending in one of the old database or backup
        ' extensions returns True; an empty folder returns False.
        Dim sFiles() As String = Directory.GetFiles(Path)
        For i As Integer = 0 To sFiles.Length - 1
            If sFiles(i).Length > 2 Then
                Select Case LCase(Right(sFiles(i), 3))
                    Case "bak", "dcx", "dbc", "dbt", "dbf", "fpt", "cdx", "dct", "tbk"
                        Return True
                End Select
            End If
        Next
        Return False
    End Function

    ' Converts an old database session into TPSession.xml
    Public Function tpzConvert(ByVal Path As String) As Boolean
        Dim bLocationsSet As Boolean
        Dim bResult As Boolean
        Dim cmd As OleDbCommand
        Dim cmdSub As OleDbCommand
        Dim conn As OleDbConnection
        Dim connSub As OleDbConnection
        Dim reader As OleDbDataReader
        Dim subReader As OleDbDataReader
        Dim i, iCurrent, iTotal, iItems As Integer
        Dim xAttr As XmlAttribute
        Dim xFrag As XmlDocumentFragment
        Dim xItem, xParent, xChild As XmlElement
        Dim xDoc As XmlDocument
        Dim xSection, xSub As XmlElement
        ' Both connections open the same database container in Path. conn carries the outer table
        ' readers, while connSub runs the per-row answer and rank-item queries, because an OLE DB
        ' connection allows only one open data reader at a time.
        Dim sConn As String = "Provider=vfpoledb.1;Data Source=" & Path & "\TP.dbc;Password=MyPassWord;Collating Sequence=machine"
        conn = New OleDbConnection(sConn)
        connSub = New OleDbConnection(sConn)
        cmdSub = New OleDbCommand
        Dim sFiles() As String = Directory.GetFiles(Path)
        Dim sResponses() As String
        Dim sLocations(,) As String
        Dim sValues() As String
        Dim sSQL As String
        Dim sXLSPath As String
        Dim xWriter As XmlTextWriter
        Dim oData As DataObject
        Dim xlApp As Excel.Application
        Dim xlSheet As Excel.Worksheet
        Dim sClipText As String

        Try
            ' Any earlier TPSession.xml is removed first, so the next check passes and the
            ' document is always rebuilt from the database.
            If File.Exists(Path & "\TPSession.xml") Then
                File.Delete(Path & "\TPSession.xml")
            End If
            If Not File.Exists(Path & "\TPSession.xml") Then
                ' A count query runs first only to size the progress bar, which then advances by
                ' one per question. conn is closed again before the full select reopens it.
                sSQL = "SELECT count(*) as cnt FROM question"
                cmd = New OleDbCommand(sSQL, conn)
                Try
                    conn.Open()
                Catch ex As Exception
                    Language.TPMessageBox(CStr(Language.DISPLAYTEXT("ConvertTPZError")), CStr(Language.DISPLAYTEXT("tabReports")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    ' Leaves with the default False result without touching the old files.
                    Exit Function
                End Try
                reader = cmd.ExecuteReader()
                iTotal = 0
                iCurrent = 0
                If reader.Read() Then
                    iTotal = CInt(Val(reader("cnt")))
                End If
                conn.Close()
                m_frmMain.PBar.Maximum = iTotal
                m_frmMain.PBar.Value = 0
                m_frmMain.PBar.Visible = True
                sSQL = "SELECT * FROM question"
                cmd = New OleDbCommand(sSQL, conn)
                conn.Open()
                connSub.Open()
                cmdSub.Connection = connSub
                reader = cmd.ExecuteReader()
                ' With no question rows, the Else branch sets False and no session document is
                ' created.
                If reader.Read() Then
                    m_frmMain.PBar.Maximum = iTotal
                    ' CreateSessionDocument supplies the questions, ranking and userfeedback
                    ' containers that the SelectSingleNode lookups below append into.
                    CreateSessionDocument(xDoc)
                    Do
                        iCurrent += 1
                        m_frmMain.PBar.Value = iCurrent
                        ' Each question is built in a fragment and attached to the questions
                        ' element at the end of its row, when that element's count is incremented.
                        xFrag = xDoc.CreateDocumentFragment()
                        xItem = xDoc.CreateElement("question")
                        xItem.SetAttribute("slideid", Trim(CStr(reader("uniqueid"))))
                        xItem.SetAttribute("id", "")
                        xItem.SetAttribute("order", CStr(reader("order")))
                        xItem.SetAttribute("value", "")
                        ' A null slide type becomes "Q". The demo attribute is written only when a
                        ' type is present, and is True for "D".
                        xItem.SetAttribute("type", If(IsDBNull(reader("slidetype")), "Q", Trim(CStr(reader("slidetype")))))
                        If Not IsDBNull(reader("slidetype")) Then
                            xItem.SetAttribute("demo", CStr(IIf(reader("slidetype") = "D", "True", "False")))
                        End If
                        xSection = xDoc.CreateElement("topic")
                        xItem.AppendChild(xSection)
                        xSection.SetAttribute("id", "")
                        xSection.InnerText = ""
                        xSection = xDoc.CreateElement("ppt")
                        xItem.AppendChild(xSection)
                        xSection.SetAttribute("id", Trim(CStr(reader("presuniqueid"))))
                        xSection.InnerText = If(IsDBNull(reader("pptpresnam")), "", CXMLStr(CStr(reader("pptpresnam"))))
                        xSection = xDoc.CreateElement("text")
                        xItem.AppendChild(xSection)
                        xSection.InnerText = If(IsDBNull(reader("question")), "", CXMLStr(CStr(reader("question"))))
                        xSection = xDoc.CreateElement("alias")
                        xItem.AppendChild(xSection)
                        xSection.InnerText = If(IsDBNull(reader("title")), "", CXMLStr(CStr(reader("title"))))
                        xSection = xDoc.CreateElement("date")
                        xItem.AppendChild(xSection)
                        ' Date and time come from the row's datetime in the current culture's
                        ' short-date and long-time formats. A null falls back to the moment of
                        ' conversion.
                        xSection.InnerText = If(IsDBNull(reader("datetime")), Now.ToShortDateString(), Convert.ToDateTime(reader("datetime")).ToShortDateString())
                        xSection = xDoc.CreateElement("time")
                        xItem.AppendChild(xSection)
                        xSection.InnerText = If(IsDBNull(reader("datetime")), Now.ToLongTimeString(), Convert.ToDateTime(reader("datetime")).ToLongTimeString())
                        xSection = xDoc.CreateElement("answers")
                        xItem.AppendChild(xSection)
                        xSection.SetAttribute("count", CStr(reader("numanswers")))
                        sSQL = "SELECT * FROM answer WHERE answergrp = ?"
                        ' The previous question's subReader stays open when its select returned no
                        ' rows, so it is closed here before connSub runs another command.
                        If Not subReader Is Nothing AndAlso Not subReader.IsClosed Then
                            subReader.Close()
                        End If
                        cmdSub.CommandText = sSQL
                        cmdSub.Parameters.Clear()
                        ' OLE DB matches "?" markers by position, so the name given to this
                        ' parameter is only a label.
                        cmdSub.Parameters.AddWithValue("answergrp", reader("answergrp"))
                        subReader = cmdSub.ExecuteReader()
                        If subReader.Read() Then
                            Do
                                xChild = xDoc.CreateElement("answer")
                                xSection.AppendChild(xChild)
                                ' Each column read is wrapped, so a missing or unconvertible value
                                ' becomes an empty string instead of failing the whole conversion.
                                Try
                                    xChild.SetAttribute("value", CStr(IIf(IsDBNull(subReader("answervalu")), "", Trim(CStr(subReader("answervalu"))))))
                                Catch
                                    xChild.SetAttribute("value", "")
                                End Try
                                xSub = xDoc.CreateElement("text")
                                xChild.AppendChild(xSub)
                                Try
                                    xSub.InnerText = CStr(IIf(IsDBNull(subReader("answer")), "", CXMLStr(CStr(subReader("answer")))))
                                Catch
                                    xSub.InnerText = ""
                                End Try
                                xSub = xDoc.CreateElement("alias")
                                xChild.AppendChild(xSub)
                                Try
                                    xSub.InnerText = CStr(IIf(IsDBNull(subReader("chartlabel")), "", CXMLStr(CStr(subReader("chartlabel")))))
                                Catch
                                    xSub.InnerText = ""
                                End Try
                            Loop While subReader.Read()
                            subReader.Close()
                        End If
                        xSection = xDoc.CreateElement("responses")
                        xItem.AppendChild(xSection)
                        ' The responses column holds "/"-separated entries whose comma-separated
                        ' fields start with location, start and end. An entry such as "Auto,1,5"
                        ' gives location Auto, start 1 and end 5.
                        sResponses = Split(CStr(reader("responses")), "/")
                        ' Locations are captured only from the first question's responses. Later
                        ' questions are written out but do not change sLocations, which later
                        ' seeds the participant list.
                        If Not bLocationsSet Then
                            i = UBound(sResponses)
                            ReDim Preserve sLocations(i, 2)
                        End If
                        For i = 0 To UBound(sResponses)
                            xChild = xDoc.CreateElement("response")
                            xSection.AppendChild(xChild)
                            sValues = Split(sResponses(i), ",")
                            xChild.SetAttribute("location", sValues(0))
                            ' Entries with fewer than three fields keep only the location
                            ' attribute; the index error is swallowed.
                            Try
                                xChild.SetAttribute("start", sValues(1))
                                xChild.SetAttribute("end", sValues(2))
                            Catch
                            End Try
                            ' The whole raw entry is also kept as the element's text.
                            xChild.InnerText = CXMLStr(sResponses(i))
                            If Not bLocationsSet Then
                                sLocations(i, 0) = sValues(0)
                                If UBound(sValues) >= 2 Then
                                    sLocations(i, 1) = sValues(1)
                                    sLocations(i, 2) = sValues(2)
                                End If
                            End If
                        Next
                        bLocationsSet = True
                        xFrag.AppendChild(xItem)
                        xParent = CType(xDoc.DocumentElement.SelectSingleNode("questions"), XmlElement)
                        If Not xParent Is Nothing Then
                            xAttr = xParent.GetAttributeNode("count")
                            ' The count attribute starts at "0" in CreateSessionDocument and is
                            ' incremented here, so it tracks the number of question elements
                            ' appended.
                            xParent.SetAttribute("count", CStr(Val(xAttr.Value) + 1))
                            xParent.AppendChild(xFrag)
                        End If
                    Loop While reader.Read()
                    reader.Close()
                    ' With the question reader closed, cmd is reused on conn for the ranking
                    ' table. Each ranking row becomes a group element whose items count is the
                    ' number of rank items found, or 0 when there are none.
                    sSQL = "SELECT * FROM ranking"
                    cmd.CommandText = sSQL
                    reader = cmd.ExecuteReader()
                    If reader.Read() Then
                        Do
                            xFrag = xDoc.CreateDocumentFragment()
                            xItem = xDoc.CreateElement("group")
                            xItem.SetAttribute("id", CStr(reader("rankid")))
                            xItem.SetAttribute("scale", CStr(reader("maxscale")))
                            xSection = xDoc.CreateElement("xtitle")
                            xItem.AppendChild(xSection)
                            xSection.InnerText = CXMLStr(CStr(reader("xtitle")))
                            xSection = xDoc.CreateElement("ytitle")
                            xItem.AppendChild(xSection)
                            xSection.InnerText = CXMLStr(CStr(reader("ytitle")))
                            xSection = xDoc.CreateElement("ztitle")
                            xItem.AppendChild(xSection)
                            xSection.InnerText = If(IsDBNull(reader("ztitle")), "", CXMLStr(CStr(reader("ztitle"))))
                            xSection = xDoc.CreateElement("items")
                            xItem.AppendChild(xSection)
                            sSQL = "SELECT * FROM rankitems WHERE rankid = ?"
                            cmdSub.CommandText = sSQL
                            cmdSub.Parameters.Clear()
                            cmdSub.Parameters.AddWithValue("rankid", reader("rankid"))
                            subReader = cmdSub.ExecuteReader()
                            iItems = 0
                            If subReader.Read() Then
                                Do
                                    iItems += 1
                                    xChild = xDoc.CreateElement("item")
                                    xSection.AppendChild(xChild)
                                    xChild.SetAttribute("x", CStr(subReader("x")))
                                    xChild.SetAttribute("y", CStr(subReader("y")))
                                    xChild.SetAttribute("z", CStr(subReader("z")))
                                    xChild.InnerText = CXMLStr(CStr(subReader("itemtitle")))
                                Loop While subReader.Read()
                                subReader.Close()
                            End If
                            xSection.SetAttribute("count", iItems.ToString())
                            xFrag.AppendChild(xItem)
                            xParent = CType(xDoc.DocumentElement.SelectSingleNode("ranking"), XmlElement)
                            If Not xParent Is Nothing Then
                                xParent.AppendChild(xFrag)
                            End If
                        Loop While reader.Read()
                    End If
                    reader.Close()
                    ' Each partques row becomes a feedback element with empty location and time
                    ' attributes; only unitid and the input text carry over.
                    sSQL = "SELECT * FROM partques"
                    cmd.CommandText = sSQL
                    reader = cmd.ExecuteReader()
                    If reader.Read() Then
                        Do
                            xFrag = xDoc.CreateDocumentFragment()
                            xItem = xDoc.CreateElement("feedback")
                            xItem.SetAttribute("location", "")
                            xItem.SetAttribute("unitid", CStr(reader("unitid")))
                            xItem.SetAttribute("time", "")
                            xItem.InnerText = CStr(reader("input"))
                            xFrag.AppendChild(xItem)
                            xParent = CType(xDoc.DocumentElement.SelectSingleNode("userfeedback"), XmlElement)
                            If Not xParent Is Nothing Then
                                xParent.AppendChild(xFrag)
                            End If
                        Loop While reader.Read()
                    End If
                    bResult = True
                Else
                    bResult = False
                End If
                ' The progress bar is reset and hidden once the tables are read, before the
                ' participant list and the file work.
                m_frmMain.PBar.Value = 0
                m_frmMain.PBar.Visible = False
            End If
            conn.Close()
            connSub.Close()
            ' The old database files are removed only after the new session document is saved
            ' and both connections closed, so the files are no longer held open.
            For i = 0 To UBound(sFiles)
                ' This pass only looks for a spreadsheet among the names captured at the start;
                ' the database and tpg cases do nothing here. With several .xls files, the last
                ' one listed wins.
                If sFiles(i).Length > 2 Then
                    Select Case LCase(Right(sFiles(i), 3))
                        Case "bak", "dcx", "dbc", "dbt", "dbf", "fpt", "cdx", "dct", "tbk"
                        Case "xls"
                            sXLSPath = sFiles(i)
                        Case "tpg"
                    End Select
                End If
            Next
            If sXLSPath <> "" Then
                ' Excel is automated to read the participant sheet. The first sheet is
                ' unprotected, and columns A to T from row 2 down are copied through the clipboard
                ' as tab-separated text.
                xlApp = New Excel.Application
                xlApp.Workbooks._Open(sXLSPath)
                xlSheet = CType(xlApp.ActiveWorkbook.Sheets(1), Excel.Worksheet)
                xlSheet.Unprotect()
                ' Math.Max keeps the range at least A2:T2 when the sheet uses a single row; with
                ' 40 used rows the range is A2:T40.
                xlSheet.Columns.Range("A2:T" & CStr(Math.Max(2, xlSheet.UsedRange.Rows.Count))).Copy()
                oData = CType(Clipboard.GetDataObject(), DataObject)
                sClipText = CStr(oData.GetData("System.String", True))
                ' Text made only of tabs and line breaks means the sheet has no participant data,
                ' so the list is built from locations instead of from the sheet.
                If sClipText.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "") = "" Then
                    ' The clipboard is emptied and Excel's copy mode is cancelled before the
                    ' workbooks close, so the copied range is not left on the clipboard.
                    Clipboard.SetDataObject("")
                    xlApp.CutCopyMode = CType(0, Excel.XlCutCopyMode)
                    For i = 1 To xlApp.Workbooks.Count
                        xlApp.Workbooks(i).Close(False)
                    Next
                    xlApp.Quit()
                    ReleaseCOMObjects(xlSheet)
                    ReleaseCOMObjects(xlApp)
                    ' Without locations from any question, a single Auto location covering units 1
                    ' to 5 is used.
                    If sLocations Is Nothing Then
                        ReDim Preserve sLocations(0, 2)
                        sLocations(0, 0) = "Auto"
                        sLocations(0, 1) = "1"
                        sLocations(0, 2) = "5"
                    End If
                    CreateConvertPartList(sLocations, xDoc, False, "")
                Else
                    Clipboard.SetDataObject("")
                    xlApp.CutCopyMode = CType(0, Excel.XlCutCopyMode)
                    For i = 1 To xlApp.Workbooks.Count
                        xlApp.Workbooks(i).Close(False)
                    Next
                    xlApp.Quit()
                    ' With sheet data present, the list is built from that text and the locations
                    ' are not used.
                    CreateConvertPartList(Nothing, xDoc, True, sClipText)
                    ReleaseCOMObjects(xlSheet)
                    ReleaseCOMObjects(xlApp)
                End If
            Else
                ' The same Auto 1 to 5 fallback applies when the folder holds no spreadsheet.
                If sLocations Is Nothing Then
                    ReDim Preserve sLocations(0, 2)
                    sLocations(0, 0) = "Auto"
                    sLocations(0, 1) = "1"
                    sLocations(0, 2) = "5"
                End If
                CreateConvertPartList(sLocations, xDoc, False, "")
            End If
            If sXLSPath <> "" Then
                ' The spreadsheet is deleted before the session document is saved.
                File.Delete(sXLSPath)
            End If
            ' With a Nothing encoding, XmlTextWriter writes UTF-8 and leaves the encoding out of
            ' the declaration. Formatting None writes no indentation.
            xWriter = New XmlTextWriter(Path & "\TPSession.xml", Nothing)
            xWriter.Formatting = System.Xml.Formatting.None
            xDoc.Save(xWriter)
            xWriter.WriteEndDocument()
            xWriter.Close()
            xWriter = Nothing
            ' Deletion uses the file list taken when the function began, so files created since,
            ' such as the new TPSession.xml, are not touched.
            For i = 0 To UBound(sFiles)
                If sFiles(i).Length > 2 Then
                    Select Case LCase(Right(sFiles(i), 3))
                        Case "bak", "dcx", "dbc", "dbt", "dbf", "fpt", "cdx", "dct", "tbk"
                            File.Delete(sFiles(i))
                    End Select
                End If
            Next
        Catch ex As Exception
            ' On any failure both connections are closed, and a running Excel instance is quit
            ' with alerts off and released. The full exception text is shown, and the function
            ' returns whatever bResult held at that point.
            conn.Close()
            connSub.Close()
            If Not xlApp Is Nothing Then
                Try
                    xlApp.DisplayAlerts = False
                    xlApp.Quit()
                Catch
                End Try
                ReleaseCOMObjects(xlSheet)
                ReleaseCOMObjects(xlApp)
            End If
            Language.TPMessageBox(ex.ToString(), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
        conn = Nothing
        connSub = Nothing
        reader = Nothing
        subReader = Nothing
        cmd = Nothing
        cmdSub = Nothing
        xDoc = Nothing
        xParent = Nothing
        xItem = Nothing
        xSection = Nothing
        xSub = Nothing
        xChild = Nothing
        xFrag = Nothing
        xAttr = Nothing
        Return bResult
    End Function

    ''' <summary>
    ''' Rewrites TPSession.xml in CurrentReport into the 2008 layout. It stamps version attributes,
    ''' strips location and unit data, gives every participant an ID, and rebuilds each non-M
    ''' question's responses as one element per answering participant with computed points. A file
    ''' already marked xmlversion 2008 is left alone. After saving, the older session file is backed
    ''' up and rezipped unless the session name is the localized current-session label.
    ''' </summary>
    Public Sub ConvertTPSessionTo2008Format(ByVal CurrentReport As String)

        Dim bSpeed As Boolean
        Dim bChangeAnswerKeys As Boolean
        Dim bDeviceID As Boolean
        Dim dAttemptTimer As Double
        Dim dAllowedTime As Double
        Dim dPoints() As Double
        Dim dValue As Double
        Dim iCount As Integer
        Dim iPartIndex As Integer
        Dim iSeconds As Long
        Dim iStarted As Long
        Dim PList As New ArrayList
        Dim sGroups() As String
        Dim sValues() As String
        Dim sKeywords() As String
        Dim sInvertTypeCheck As String

        Dim sTimeValues() As String
        Dim xDoc As New Xml.XmlDocument
        Dim xParentNode As Xml.XmlElement
        Dim xQuestion As Xml.XmlElement
        Dim xSubNode As Xml.XmlElement
        Dim xNode As Xml.XmlElement
        Dim xPartNode As Xml.XmlElement
        Dim xList As New Generic.List(Of Xml.XmlElement) ' Used to track which Header items to deal with
        Dim xAnswerNodes As Xml.XmlElement

        'Keep track of what participants have been added for this question
        iPartIndex = 1
        m_b2008Session = False

        ' A missing or malformed file makes Load throw; nothing here handles it, so the exception
        ' reaches the caller with m_b2008Session False.
        xDoc.Load(CurrentReport & "\TPSession.xml")
        'Update header information with version info
        xParentNode = CType(xDoc.SelectSingleNode("session"), Xml.XmlElement)
        ' A file already converted sets the flag and returns without saving or backing up.
        If xParentNode.HasAttribute("xmlversion") Then
            If xParentNode.GetAttribute("xmlversion") = "2008" Then
                m_b2008Session = True
                xList = Nothing
                xDoc = Nothing
                xParentNode = Nothing
                Return
            End If
        End If
        ' tpversion records the running assembly's version.
        xParentNode.SetAttribute("tpversion", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        xParentNode.SetAttribute("xmlversion", "2008")
        m_b2008Session = True
        'Remove unitid and location attributes for userfeedback
        xParentNode = CType(xDoc.DocumentElement.SelectSingleNode("userfeedback"), Xml.XmlElement)
        If Not xParentNode Is Nothing Then

            ' Feedback entries keep their text but lose unitid and location.
            For Each xSubNode In xParentNode
                xSubNode.RemoveAttribute("unitid")
                xSubNode.RemoveAttribute("location")
            Next
        End If

        xParentNode = CType(xDoc.SelectSingleNode("session").SelectSingleNode("participantlist"), Xml.XmlElement)
        xParentNode.SetAttribute("plistversion", "2008")
        Dim iAnswerCount As Integer
        ' iAnswerCount starts at the participant count from before conversion and grows as
        ' participants are added; the per-question step that adds participants compares against it.
        iAnswerCount = CInt(xParentNode.SelectSingleNode("participants").Attributes("count").Value)

        'remove location and asign begining from list
        For Each xSubNode In xParentNode
            If xSubNode.Name = "headeritems" Then
                For Each xNode In xSubNode
                    ' Location and Device # are the two items CreateConvertPartList always writes
                    ' first. They are collected here and removed after the loop, because removing
                    ' children while enumerating them would disturb the enumeration.
                    If xNode.InnerText = "Location" OrElse xNode.InnerText = "Device #" Then
                        xList.Add(xNode)
                    End If
                    If xNode.InnerText = "Device ID" Then
                        bDeviceID = True
                    End If
                Next
                'remove old nodes that have the location attribute or Device # attribute
                Dim iTotalNodes As Integer = xSubNode.ChildNodes.Count
                For i As Integer = 0 To xList.Count - 1
                    xSubNode.RemoveChild(xList(i))
                Next
                'Add in new Device ID attribute
                If bDeviceID = False Then
                    iTotalNodes = iTotalNodes + 1
                    xAnswerNodes = xDoc.CreateElement("item")
                    xAnswerNodes.SetAttribute("type", "field")
                    xAnswerNodes.InnerText = "Device ID"
                    xSubNode.AppendChild(xAnswerNodes)
                    xAnswerNodes = Nothing
                End If
                ' The header count is recomputed. Example: 20 items with Location and Device #
                ' present and no Device ID gives 20 + 1 added - 2 removed = 19.
                xSubNode.SetAttribute("count", CStr(iTotalNodes - xList.Count))
            End If

            If xSubNode.Name = "participants" Then
                For Each xNode In xSubNode
                    ' location and unitid are the attributes CreateConvertPartList writes;
                    ' attendance is removed as well.
                    xNode.RemoveAttribute("location")
                    xNode.RemoveAttribute("unitid")
                    xNode.RemoveAttribute("attendance")
                    ' Without a Device ID header, every participant gets a fresh "ID<n>". With
                    ' one, an existing id is kept and recorded, and only blank ids are generated.
                    ' Example: a first participant with a blank id gets ID1, and iPartIndex
                    ' becomes 2.
                    If Not bDeviceID Then
                        ' The While skips numbers already taken: if ID3 is in PList, iPartIndex
                        ' moves from 3 to 4 before the new ID is added.
                        If PList.Contains("ID" & iPartIndex) Then
                            While PList.Contains("ID" & iPartIndex)
                                If PList.Contains("ID" & iPartIndex) Then
                                    iPartIndex += 1
                                End If
                            End While
                            PList.Add("ID" & iPartIndex)
                        Else
                            PList.Add("ID" & iPartIndex)
                        End If
                        xNode.SetAttribute("id", "ID" & iPartIndex)
                        iPartIndex += 1
                    Else
                        If xNode.GetAttribute("id") <> "" Then
                            PList.Add(xNode.GetAttribute("id"))
                        Else
                            If PList.Contains("ID" & iPartIndex) Then
                                While PList.Contains("ID" & iPartIndex)
                                    If PList.Contains("ID" & iPartIndex) Then
                                        iPartIndex += 1
                                    End If
                                End While
                                PList.Add("ID" & iPartIndex)
                            Else
                                PList.Add("ID" & iPartIndex)
                            End If
                            xNode.SetAttribute("id", "ID" & iPartIndex)
                            iPartIndex += 1
                        End If
                    End If
                Next
            End If
        Next

        xParentNode = CType(xDoc.SelectSingleNode("session").SelectSingleNode("questions"), Xml.XmlElement)
        For Each xQuestion In xParentNode
            Try
                ' The speed attribute is converted to Boolean. A missing attribute reads as an
                ' empty string, whose conversion throws and is treated as False.
                bSpeed = xQuestion.GetAttribute("speed")
            Catch
                bSpeed = False
            End Try
            sInvertTypeCheck = xQuestion.GetAttribute("type")
            ' Type M questions are skipped entirely and keep their responses as they were. Every
            ' other type has its responses consumed and rebuilt below.
            If sInvertTypeCheck <> "M" Then
                Select Case sInvertTypeCheck
                    Case "Q"
                        Dim iOffSet As Integer
                        If xQuestion.HasAttribute("zerobased") Then
                            bChangeAnswerKeys = CBool(xQuestion.GetAttribute("zerobased"))
                        Else
                            bChangeAnswerKeys = False
                        End If
                        xAnswerNodes = CType(xQuestion.SelectSingleNode("answers"), XmlElement)
                        ' dPoints gets count + 1 slots, so a 1-based answer list can index 1 to
                        ' count. Example: with four answers, not zero-based, answer 2 marked
                        ' CORRECT without a cvalue gives dPoints(2) = 100.
                        ReDim dPoints(CInt(Val(xAnswerNodes.GetAttribute("count"))))
                        ' A zerobased question stores the first answer's points at index 0,
                        ' otherwise at index 1, matching the digit a response holds for that
                        ' answer.
                        If bChangeAnswerKeys = True Then
                            iOffSet = 0
                        Else
                            iOffSet = 1
                        End If
                        For Each xNode In xAnswerNodes

                            ' CORRECT takes the question's cvalue (default 100), INCORRECT its
                            ' ivalue (default 0), and blank or NO VALUE gives 0. A numeric value
                            ' is used directly as the points, rounded to a whole number by CLng;
                            ' any other text leaves the slot at 0.
                            Select Case xNode.GetAttribute("value").ToUpper
                                Case "CORRECT"
                                    If bChangeAnswerKeys = False Then
                                        'If the answer list isn't zerobased and it is a has been changed to be zerobased answer list
                                        If iOffSet = 0 Then
                                            If xQuestion.HasAttribute("cvalue") Then
                                                If xQuestion.GetAttribute("cvalue") <> "" Then
                                                    dPoints(10) = CLng(xQuestion.GetAttribute("cvalue"))
                                                Else
                                                    dPoints(10) = 100
                                                End If
                                            Else
                                                dPoints(10) = 100
                                            End If
                                        Else
                                            If xQuestion.HasAttribute("cvalue") Then
                                                If xQuestion.GetAttribute("cvalue") <> "" Then
                                                    dPoints(iOffSet) = CLng(xQuestion.GetAttribute("cvalue"))
                                                Else
                                                    dPoints(iOffSet) = 100
                                                End If
                                            Else
                                                dPoints(iOffSet) = 100
                                            End If
                                        End If
                                    Else
                                        If xQuestion.HasAttribute("cvalue") Then
                                            If xQuestion.GetAttribute("cvalue") <> "" Then
                                                dPoints(iOffSet) = CLng(xQuestion.GetAttribute("cvalue"))
                                            Else
                                                dPoints(iOffSet) = 100
                                            End If
                                        Else
                                            dPoints(iOffSet) = 100
                                        End If
                                    End If
                                Case "INCORRECT"
                                    If bChangeAnswerKeys = False Then
                                        'If the answer list isn't zerobased and it is a has been changed to be zerobased answer list
                                        If iOffSet = 0 Then
                                            If xQuestion.HasAttribute("ivalue") Then
                                                If xQuestion.GetAttribute("ivalue") <> "" Then
                                                    dPoints(10) = CLng(xQuestion.GetAttribute("ivalue"))
                                                Else
                                                    dPoints(10) = 0
                                                End If
                                            Else
                                                dPoints(10) = 0
                                            End If
                                        Else
                                            If xQuestion.HasAttribute("ivalue") Then
                                                If xQuestion.GetAttribute("ivalue") <> "" Then
                                                    dPoints(iOffSet) = CLng(xQuestion.GetAttribute("ivalue"))
                                                Else
                                                    dPoints(iOffSet) = 0
                                                End If
                                            Else
                                                dPoints(iOffSet) = 0
                                            End If
                                        End If
                                    Else
                                        If xQuestion.HasAttribute("ivalue") Then
                                            If xQuestion.GetAttribute("ivalue") <> "" Then
                                                dPoints(iOffSet) = CLng(xQuestion.GetAttribute("ivalue"))
                                            Else
                                                dPoints(iOffSet) = 0
                                            End If
                                        Else
                                            dPoints(iOffSet) = 0
                                        End If
                                    End If

                                Case "", "NO VALUE"
                                    dPoints(iOffSet) = 0
                                Case Else
                                    If IsNumeric(xNode.GetAttribute("value")) Then
                                        If bChangeAnswerKeys = False Then
                                            'If the answer list isn't zerobased and it is a has been changed to be zerobased answer list
                                            If iOffSet = 0 Then
                                                dPoints(10) = CLng(xNode.GetAttribute("value"))
                                            Else
                                                dPoints(iOffSet) = CLng(xNode.GetAttribute("value"))
                                            End If
                                        Else
                                            dPoints(iOffSet) = CLng(xNode.GetAttribute("value"))
                                        End If
                                    End If
                            End Select
                            ' The slot advances for every answer element, including those whose
                            ' value was not recognised.
                            iOffSet += 1
                        Next
                    Case "F"
                        ' Fill-in questions use two slots: dPoints(0) for a keyword match and
                        ' dPoints(1) for a miss.
                        ReDim dPoints(1)
                        ' A numeric keywords value becomes the match points only when the question
                        ' also has a non-empty cvalue; otherwise a match scores 0.
                        If IsNumeric(xQuestion.SelectSingleNode("keywords").Attributes("value").Value) Then
                            If xQuestion.HasAttribute("cvalue") Then
                                If xQuestion.GetAttribute("cvalue") <> "" Then
                                    dPoints(0) = CLng(xQuestion.SelectSingleNode("keywords").Attributes("value").Value)
                                Else
                                    dPoints(0) = 0
                                End If
                            Else
                                dPoints(0) = 0
                            End If
                        Else
                            ' CORRECT uses cvalue and ivalue, with defaults of 100 and 0.
                            ' INCORRECT or blank scores 0 either way. Any other text scores 100
                            ' for a match and 0 for a miss.
                            Select Case xQuestion.SelectSingleNode("keywords").Attributes("value").Value.ToString
                                Case "CORRECT"
                                    If xQuestion.HasAttribute("cvalue") Then
                                        If xQuestion.GetAttribute("cvalue") <> "" Then
                                            dPoints(0) = CLng(xQuestion.GetAttribute("cvalue"))
                                        Else
                                            dPoints(0) = 100
                                        End If
                                    Else
                                        dPoints(0) = 100
                                    End If
                                    If xQuestion.HasAttribute("ivalue") Then
                                        If xQuestion.GetAttribute("ivalue") <> "" Then
                                            dPoints(1) = CLng(xQuestion.GetAttribute("ivalue"))
                                        Else
                                            dPoints(1) = 0
                                        End If
                                    Else
                                        dPoints(1) = 0
                                    End If
                                Case "INCORRECT", "", "NO VALUE"
                                    dPoints(0) = 0
                                    dPoints(1) = 0
                                Case Else
                                    dPoints(0) = 100
                                    dPoints(1) = 0
                            End Select
                        End If
                    Case "H"
                        ' H questions get one slot per answer, 0 to count - 1, filled in document
                        ' order with Val of each value, so non-numeric values count as 0.
                        ReDim dPoints(CInt(Val(xQuestion.SelectSingleNode("answers").Attributes("count").Value) - 1))
                        iCount = 0
                        For Each xNode In xQuestion.SelectSingleNode("answers")

                            dPoints(iCount) = Val(xNode.GetAttribute("value"))
                            iCount += 1
                        Next

                End Select

                'Determine points and responses for each participant
                xParentNode = CType(xQuestion.SelectSingleNode("responses"), Xml.XmlElement)

                Try
                    ' Start and end times default to 0 when missing or not whole numbers; only
                    ' speed scoring uses them.
                    iStarted = CLng(xQuestion.GetAttribute("starttime"))
                Catch ex As Exception
                    iStarted = 0
                End Try

                Try
                    iSeconds = CLng(xQuestion.GetAttribute("endtime"))
                Catch ex As Exception
                    iSeconds = 0
                End Try

                Dim sResponses As String = ""
                Dim sTimes As String = ""
                xNode = CType(xParentNode.FirstChild, Xml.XmlElement)

                ' Use childNodes.count ? No use xParentNode.HasChildNodes
                While xParentNode.HasChildNodes

                    ' Every child of responses is consumed. The fourth comma field of a response
                    ' element feeds sResponses, and that of a times element feeds sTimes. Each
                    ' child is removed, so the element is empty before the new per-participant
                    ' responses are appended.
                    sValues = Split(xNode.InnerText, ",")
                    If xNode.Name = "response" Then
                        sResponses += sValues(3)
                    End If
                    If xNode.Name = "times" Then
                        sTimes += sValues(3)
                    End If
                    xParentNode.RemoveChild(xNode)

                    xNode = CType(xParentNode.FirstChild, Xml.XmlElement)

                End While
                ' Split on ";" into one slot per participant in PList order. Example: "1;;-;3;"
                ' gives slot 0 "1", a blank slot 1, "-" in slot 2 and "3" in slot 3; the final
                ' empty slot is not scored below.
                sGroups = Split(sResponses, ";")
                sTimeValues = Split(sTimes, ";")
                'Add needed patipants
                For i As Integer = 1 To sGroups.Length - 1 - iAnswerCount
                    ' Runs once for each slot beyond the current participant count.
                    ' Four elements from Split and two participants give one new participant with
                    ' the next "ID<n>".
                    xSubNode = CType(xDoc.SelectSingleNode("session").SelectSingleNode("participantlist").SelectSingleNode("participants"), XmlElement)
                    ' The participants count attribute and iAnswerCount both grow with each added
                    ' participant, so later questions only add slots beyond those already present.
                    xSubNode.SetAttribute("count", CStr(CInt(xSubNode.GetAttribute("count")) + 1))
                    xPartNode = xDoc.CreateElement("participant")
                    xPartNode.SetAttribute("id", "ID" & iPartIndex)

                    xSubNode.AppendChild(xPartNode)
                    PList.Add("ID" & iPartIndex)
                    iPartIndex += 1
                    iAnswerCount += 1
                Next
                For i As Integer = 0 To UBound(sGroups) - 1
                    ' Blank and "-" slots produce no response element, so in the example "1;;-;3;"
                    ' only slots 0 and 3 are written.
                    If sGroups(i) <> "" Then
                        If sGroups(i) <> "-" Then
                            xSubNode = xDoc.CreateElement("response")
                            ' The id is taken from PList by slot position and passed through
                            ' LTrimZeros, which also upper-cases it, so "ID1" stays "ID1".
                            xSubNode.SetAttribute("id", LTrimZeros(CStr(PList(i))))
                            ' A slot with no matching time gets a time of 0.
                            If Not sTimeValues Is Nothing AndAlso i <= UBound(sTimeValues) Then
                                xSubNode.SetAttribute("time", sTimeValues(i))
                            Else
                                xSubNode.SetAttribute("time", "0")
                            End If
                            Select Case sInvertTypeCheck
                                Case "Q"
                                    ' A multi-digit answer sums the points of each digit, so "13"
                                    ' gives dPoints(1) + dPoints(3). A single digit gives its own
                                    ' slot, and a non-numeric answer scores 0.
                                    If IsNumeric(sGroups(i)) Then
                                        If sGroups(i).Length > 1 Then
                                            dValue = 0
                                            For ii As Integer = 1 To sGroups(i).Length
                                                dValue = dValue + dPoints(CInt(Mid(sGroups(i), ii, 1)))
                                            Next
                                        Else
                                            dValue = dPoints(CInt(sGroups(i)))
                                        End If
                                    Else
                                        dValue = 0
                                    End If
                                Case "H"
                                    ' Each character is compared with the keyword at the same
                                    ' position. With keywords "3;1;2", the answer "312" scores
                                    ' dPoints(0) + dPoints(1) + dPoints(2), while "321" scores
                                    ' only dPoints(0).
                                    sKeywords = Split((xQuestion.SelectSingleNode("keywords").InnerText), ";")
                                    If IsNumeric(sGroups(i)) Then
                                        dValue = 0
                                        For Y As Integer = 1 To sGroups(i).Length
                                            If Mid(sGroups(i), Y, 1) = sKeywords(Y - 1) Then
                                                dValue = dValue + dPoints(Y - 1)
                                            End If
                                        Next
                                    Else
                                        dValue = 0
                                    End If
                                Case "F"
                                    sKeywords = Split((xQuestion.SelectSingleNode("keywords").InnerText), ";")
                                    ' When ReportingMethods.CheckKeywords returns True the match
                                    ' points apply; otherwise the miss points apply.
                                    If ReportingMethods.CheckKeywords(sKeywords, sGroups(i)) Then
                                        dValue = dPoints(0)
                                    Else
                                        dValue = dPoints(1)
                                    End If
                                Case "E"
                                    dValue = 0
                            End Select
                            ' Speed scoring applies only to positive points answered at or after
                            ' the start time. The points become round(remaining / allowed ×
                            ' points), where remaining is the end time minus the answer's time.
                            ' Example: allowed 20, end 100, answer at 90 and 100 points give
                            ' round(10 / 20 × 100) = 50. Otherwise the points drop to 0.
                            If bSpeed = True Then
                                If iStarted <= CLng(sTimeValues(i)) And dValue > 0 Then
                                    dAttemptTimer = iSeconds - CLng(sTimeValues(i))
                                    If dAllowedTime > 0 And dAttemptTimer <= dAllowedTime Then
                                        dValue = Math.Round(dAttemptTimer / dAllowedTime * dValue)
                                    Else
                                        dValue = 0
                                    End If
                                End If
                            End If
                            ' The raw answer stays as the element text, and the computed points go
                            ' into an attribute.
                            xSubNode.InnerText = sGroups(i)
                            xSubNode.SetAttribute("points", CStr(dValue))
                            xParentNode.AppendChild(xSubNode)
                        End If
                    End If
                Next
            End If

        Next

        ' Saved in place, overwriting the pre-2008 file.
        xDoc.Save(CurrentReport & "\TPSession.xml")
        ' The backup and rezip are skipped when the session name equals the localized
        ' current-session label.
        If m_sSessionName <> Language.DISPLAYTEXT("CurSess").ToString Then
            Backup2006Session(CurrentReport)
        End If
        xDoc = Nothing
        xParentNode = Nothing
        xNode = Nothing
        xSubNode = Nothing
        xQuestion = Nothing
        xAnswerNodes = Nothing
        PList = Nothing
        xList = Nothing
    End Sub

    ' Builds the participant list of a converted session, from locations or from spreadsheet text
    Public Function CreateConvertPartList(ByVal Locations(,) As String, ByRef oDoc As XmlDocument, Optional ByVal Convert As Boolean = False, Optional ByRef XLSText As String = "") As Boolean
        Dim iCount As Integer
        Dim bResult As Boolean
        Dim i, iEnd, iStart, ii As Integer
        ' Everything is built in a fragment and attached to the document root only at the end. On
        ' an exception, oDoc gets no partial participant list, the error is shown, and the
        ' function returns False.
        Dim xFrag As XmlDocumentFragment = oDoc.CreateDocumentFragment()
        bResult = True
        Dim xHeader, xItem, xField, xList As XmlElement
        Dim sHeaders(), sFields(), sOrder(), sTags(), sLines(), sData() As String
        Try
            xList = oDoc.CreateElement("participantlist")
            xFrag.AppendChild(xList)
            xHeader = oDoc.CreateElement("headeritems")
            ' Location and Device # are always the first two header items. With Convert, the 18
            ' named fields follow, and the count becomes i + 2 = 20, since i ends at 18, one past
            ' the last index.
            xHeader.SetAttribute("count", CStr(2))
            xItem = oDoc.CreateElement("item")
            xItem.InnerText = "Location"
            xItem.SetAttribute("type", "field")
            xHeader.AppendChild(xItem)
            xItem = oDoc.CreateElement("item")
            xItem.InnerText = "Device #"
            xItem.SetAttribute("type", "field")
            xHeader.AppendChild(xItem)
            If Convert Then
                sHeaders = Split("First Name,Last Name,Device ID,Voting Weight,Address 1,Address 2,City,State/Province,Zip/Postal Code,Country,Phone,Mobile,Fax,Company,Title,Email,Department,Student ID", ",")
                For i = 0 To UBound(sHeaders)
                    xItem = oDoc.CreateElement("item")
                    xItem.InnerText = sHeaders(i)
                    xItem.SetAttribute("type", "field")
                    xHeader.AppendChild(xItem)
                Next
                xHeader.SetAttribute("count", CStr(i + 2))
            End If
            xList.AppendChild(xHeader)
            xHeader = oDoc.CreateElement("participants")
            If Not Convert Then
                ' Each location row (name, first unit, last unit) expands to one participant per
                ' unit number, with an empty id. Example: ("Auto", "1", "5") gives units 1 to 5
                ' and a count of 5; a last unit below the first adds none.
                For i = 0 To UBound(Locations)
                    iStart = CInt(Val(Locations(i, 1)))
                    iEnd = CInt(Val(Locations(i, 2)))
                    For ii = iStart To iEnd
                        xItem = oDoc.CreateElement("participant")
                        xItem.SetAttribute("location", Locations(i, 0))
                        xItem.SetAttribute("unitid", ii.ToString())
                        xItem.SetAttribute("id", "")
                        xHeader.AppendChild(xItem)
                        iCount += 1
                    Next
                Next
            Else
                ' sTags names the element for each sData slot, and sOrder maps spreadsheet column
                ' ii to that slot. Columns 0 and 1 hold unit ID and location and go straight into
                ' attributes.
                sTags = Split("location,unitid,firstname,lastname,id,team,weight,company,title,address1,address2,city,stateprovince,zippostalcode,country,phone1,mobile,fax,email", ",")
                sOrder = Split("1,0,3,2,4,5,6,9,10,11,12,13,8,7,15,16,17,18,14", ",")
                sLines = Split(XLSText, vbCrLf)
                For i = 0 To UBound(sLines)
                    If sLines(i).Replace(vbCrLf, "").Replace(vbTab, "") <> "" Then
                        iCount += 1
                        sFields = Split(sLines(i), vbTab)
                        ' A line needs at least two tab-separated fields, unit ID and location, to
                        ' become a participant.
                        If UBound(sFields) >= 1 Then
                            ReDim sData(18)
                            For ii = 2 To UBound(sFields)
                                If ii < 19 Then
                                    ' Example: column 2 maps through sOrder(2) = 3 to slot 3,
                                    ' "lastname", and column 3 maps to slot 2, "firstname".
                                    ' Columns from 19 on are ignored.
                                    sData(CInt(Val(sOrder(ii)))) = sFields(ii)
                                End If
                            Next
                            xItem = oDoc.CreateElement("participant")
                            xItem.SetAttribute("location", sFields(1))
                            xItem.SetAttribute("unitid", sFields(0))
                            xItem.SetAttribute("id", "")
                            xHeader.AppendChild(xItem)
                            For ii = 2 To 18
                                ' Slots that no column filled are Nothing, which VB compares equal
                                ' to "", so they add no element. Slot 4 becomes the id attribute,
                                ' and slot 5, "team", is dropped.
                                If sData(ii) <> "" Then
                                    Select Case ii
                                        Case 4
                                            xItem.SetAttribute("id", sData(ii))
                                        Case 5
                                        Case Else
                                            xField = oDoc.CreateElement(sTags(ii))
                                            xField.InnerText = sData(ii)
                                            xItem.AppendChild(xField)
                                    End Select
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            ' The count is the number of expanded units, or of non-blank lines when building from
            ' spreadsheet text.
            xHeader.SetAttribute("count", iCount.ToString())
            xList.AppendChild(xHeader)
            xFrag.AppendChild(xList)
            oDoc.DocumentElement.AppendChild(xFrag)
        Catch ex As Exception
            bResult = False
            Language.TPMessageBox(ex.ToString(), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
        xFrag = Nothing
        xList = Nothing
        xHeader = Nothing
        xItem = Nothing
        xField = Nothing
        Return bResult
    End Function

    ' Creates an empty session document
    Public Sub CreateSessionDocument(ByRef XMLDoc As XmlDocument)
        ' XMLDoc is ByRef and replaced outright, so any document the caller held is discarded.
        XMLDoc = New XmlDocument
        XMLDoc.PreserveWhitespace = False
        Dim xSession As XmlElement = XMLDoc.CreateElement("session")
        ' The session id is a new GUID with hyphens removed and upper-cased: 32 hexadecimal
        ' characters.
        xSession.SetAttribute("id", Guid.NewGuid().ToString().Replace("-", "").ToUpper())
        xSession.SetAttribute("name", "")
        xSession.SetAttribute("application", "TurningPoint")
        XMLDoc.AppendChild(xSession)
        Dim xQuestions As XmlElement = XMLDoc.CreateElement("questions")
        ' tpzConvert increments this count for each question it appends, and it looks up
        ' questions, ranking and userfeedback by these element names.
        xQuestions.SetAttribute("count", "0")
        xSession.AppendChild(xQuestions)
        xSession.AppendChild(XMLDoc.CreateElement("ranking"))
        xSession.AppendChild(XMLDoc.CreateElement("userfeedback"))
        xSession = Nothing
        xQuestions = Nothing
    End Sub

    ' Replaces vertical tabs and tabs with spaces and trims the text
    Public Function CXMLStr(ByVal CurString As String) As String
        ' Example: vbTab & "Yes" & vbVerticalTab becomes "Yes", and inner tabs become single
        ' spaces, so "a" & vbTab & "b" gives "a b".
        CurString = Trim(CurString.Replace(vbVerticalTab, " ").Replace(vbTab, " "))
        Return CurString
    End Function

    ''' <summary>
    ''' Releases the runtime-callable wrapper's reference to the COM object and clears the caller's
    ''' variable through ByRef. Errors, such as passing Nothing or a non-COM object, are swallowed,
    ''' so it can be called on objects that were never created.
    ''' </summary>
    Public Sub ReleaseCOMObjects(ByRef o As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Catch
        Finally
            o = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Drops the fractional part by cutting the text at ".", so 3.7 gives 3 and -2.5 gives -2,
    ''' truncating toward zero rather than rounding. This depends on CStr writing "." as the decimal
    ''' separator, as the culture SetCulture selects by default (LCID 1033) does.
    ''' </summary>
    Public Function ReturnWholeNumber(ByVal Number As Double) As Integer
        Dim sParts() As String = Split(CStr(Number), ".")
        Number = CInt(sParts(0))
        Return CInt(Number)
    End Function
#End Region
End Module
