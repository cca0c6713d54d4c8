Option Explicit On

Imports System.Xml
Imports System.Data
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Namespace TurningPoint
Public Class frmPartMerge

#Region "Member Variables"
    Private SESSIONSPATH As String
    Private m_bSessionExcluded As Boolean
    ''' <summary>
    ''' Temp area with one folder per column and one subfolder per session inside it. It is emptied
    ''' when the form loads and deleted when it closes.
    ''' </summary>
    Private PARTMERGEDATA As String = USERAPPDATA & "\Temp\Participant Merge"
    ''' <summary>
    ''' Letters used to turn a column count into an Excel column name.
    ''' </summary>
    Private COLUMNS As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private m_bCancelMerge As Boolean = False

    Private m_tvNode As TreeNode

    ''' <summary>
    ''' One entry per participant field name, with the sessions that use it. Entries stay at the
    ''' same index as their name in m_FieldsList.
    ''' </summary>
    Public Structure CommonFields
        Public Field As String
        Public SessionsList As ArrayList

        Public Sub Init()
            Field = ""
            SessionsList = New ArrayList
        End Sub
    End Structure

    Private Enum CmdVals
        Cancel
        Copy
        Move
    End Enum
    Private m_ColumnsList As ArrayList = New ArrayList
    ''' <summary>
    ''' Counts session placements across all columns. A field is offered in cboFields only when its
    ''' SessionsList has this many entries.
    ''' </summary>
    Private m_SessionCount As Integer = 0
    ''' <summary>
    ''' m_FieldsList and m_CommonFieldsList are always added to and removed from together, so one
    ''' index refers to the same field in both.
    ''' </summary>
    Private m_FieldsList As ArrayList = New ArrayList
    Private m_CommonFieldsList As List(Of CommonFields) = New List(Of CommonFields)
    ''' <summary>
    ''' Maps the header names found in session files to display text. Hashtable.Add throws on a
    ''' repeated key, so InitFieldHash must run only once.
    ''' </summary>
    Private m_oFieldsHash As Hashtable = New Hashtable
    ''' <summary>
    ''' False after any column or session edit. FormClosing then asks before discarding the work.
    ''' </summary>
    Private m_bSaved As Boolean = True

    Public Declare Function EndTask Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer

    Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, _
        ByVal lpWindowName As String) As IntPtr

    Public Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer

    Public Declare Function SetLastError Lib "kernel32.dll" (ByVal dwErrCode As Integer) As IntPtr
#End Region
#Region "Private Functions"
    'Extracts the selected session if it is a compressed file. It creates a temp folder
    'to store the uncompressed file. Returns true if the session is successfully extracted or is decompressed.
    Private Function ExtractSession(ByVal sCol As String, ByVal sSess As String) As Boolean
        'Create a temp folder to uncompress the file contents
        Dim sTempFolder As String = PARTMERGEDATA & "\" & sCol & "\" & sSess
        Dim oXmlDoc As XmlDocument = New XmlDocument
        Dim oXmlNode As XmlElement
        Dim oXmlNode2 As XmlElement
        Dim CommonFlds As CommonFields

        Try
            Directory.CreateDirectory(sTempFolder)
        Catch ex As Exception
            Return False
        End Try

        ' The current session is copied from its live file rather than unzipped. Its list text has
        ' ":" removed in the same way as in FillSessions, so the two match.
        If sSess = DISPLAYTEXT("CurSess").ToString.Replace(":", "") Then
            Try
                ' File.Copy without overwrite fails if the file is already there, and this method
                ' then returns False.
                File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", sTempFolder & "\TPSession.xml")
            Catch ex As Exception
                Return False
            End Try
            Try
                oXmlDoc.Load(sTempFolder & "\TPSession.xml")
            Catch ex As Exception
                Return False
            End Try
            'Check for participant list
            If oXmlDoc.SelectSingleNode("session").SelectSingleNode("participantlist") IsNot Nothing Then
                'Grab participant list used in session
                oXmlNode = CType(oXmlDoc.SelectSingleNode("session").SelectSingleNode("participantlist").SelectSingleNode("headeritems"), XmlElement)
                For Each oXmlNode2 In oXmlNode
                    ' Records each header field of the session's participant list against this
                    ' session.
                    AddSearchFieldToList(oXmlNode2.InnerText, sSess, CommonFlds)
                Next
                oXmlNode = Nothing
                oXmlNode2 = Nothing
                oXmlDoc = Nothing
                CommonFlds = Nothing
                Return True
            Else
                oXmlDoc = Nothing
                ' A session without a participant list has its folder removed and is flagged for
                ' one warning after AddSessionNodes finishes. The function then ends without a
                ' Return, so it returns False and the session is not added.
                Directory.Delete(sTempFolder, True)
                m_bSessionExcluded = True
            End If
        Else
            ' The session is read from SESSIONSPATH\name.tpz, so the list text must be the file
            ' name without its extension.
            If UnZipFile(SESSIONSPATH & "\" & sSess & ".tpz", sTempFolder, False) = True Then
                Try
                    oXmlDoc.Load(sTempFolder & "\TPSession.xml")
                Catch ex As Exception
                    Return False
                End Try
                'Check for participant list
                If oXmlDoc.SelectSingleNode("session").SelectSingleNode("participantlist") IsNot Nothing Then
                    'Grab participant list used in session
                    oXmlNode = CType(oXmlDoc.SelectSingleNode("session").SelectSingleNode("participantlist").SelectSingleNode("headeritems"), XmlElement)
                    If oXmlNode IsNot Nothing Then
                        For Each oXmlNode2 In oXmlNode
                            AddSearchFieldToList(oXmlNode2.InnerText, sSess, CommonFlds)
                        Next
                        oXmlNode = Nothing
                        oXmlNode2 = Nothing
                        oXmlDoc = Nothing
                        CommonFlds = Nothing
                        Return True
                    Else
                        'File doesn't contain participant list data
                        oXmlDoc = Nothing
                        Directory.Delete(sTempFolder, True)
                        m_bSessionExcluded = True
                    End If
                Else
                    'File doesn't contain participant list data
                    oXmlDoc = Nothing
                    Directory.Delete(sTempFolder, True)
                    m_bSessionExcluded = True
                End If
            Else
                Return False
            End If
        End If
    End Function
    'Returns the file names after copy for renamed files.
    'Otherwise an empty string is returned
    Private Function CopySession(ByVal SourcePath As String, ByVal SessionName As String) As String
        Dim bFound As Boolean
        Dim sTPDatPath As String = m_oSettings.GetPath(Settings.TurningPointPaths.Sessions)
        Dim sFileName As String

        ' A name already in the sessions folder gets the copy prefix added again until it is free.
        ' For example, "A.tpz" becomes "Copy of A.tpz", and then "Copy of Copy of A.tpz".
        If File.Exists(sTPDatPath & "\" & SessionName) = True Then
            bFound = True
            sFileName = DISPLAYTEXT("CpySessCpyOf") & " " & SessionName
            While File.Exists(sTPDatPath & "\" & sFileName) = True
                sFileName = DISPLAYTEXT("CpySessCpyOf") & " " & sFileName
            End While
            File.Copy(SourcePath, sTPDatPath & "\" & sFileName, True)
        Else
            File.Copy(SourcePath, sTPDatPath & "\" & SessionName, True)
        End If

        ' When nothing was renamed, sFileName was never assigned, so Nothing is returned. Callers
        ' test Is Nothing.
        Return sFileName
    End Function
    'Loads the user selected files into the Sessions list box.
    Private Sub LoadSession()
        Dim iCounter As Integer
        Dim iSel As Integer

        Dim OpenDialog As New OpenFileDialog

        m_bHold = True

        Cursor = Cursors.WaitCursor
        Application.DoEvents()

        OpenDialog.Title = DISPLAYTEXT("TTip-ToolBarButton11") 'COMMON CONTROLS STRING
        OpenDialog.DefaultExt = ".tpz"
        OpenDialog.Filter = DISPLAYTEXT("LoadTPSessTPSess") & " (*.tpz) |*.tpz"
        OpenDialog.FilterIndex = 0
        OpenDialog.InitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Sessions)

        If OpenDialog.ShowDialog = DialogResult.Cancel Then
            m_bHold = False
            Cursor = Cursors.Default
            Exit Sub
        End If

        Dim files() As String = OpenDialog.FileNames
        Dim FName As String
        Dim sDup As String
        Dim sFirst As String

        Try

        ' UBound of 0 means exactly one file was picked.
        If UBound(files) = 0 Then
            FName = OpenDialog.FileName
            FName = FName.Substring(FName.LastIndexOf("\") + 1)
            sDup = CopySession(files(0), FName)
            ' sDup holds the name to select after the refill: the renamed copy if there is one,
            ' otherwise the picked file. It can also be a full path, and
            ' GetFileNameWithoutExtension copes with both.
            If sDup Is Nothing Then sDup = FName
            sFirst = OpenDialog.FileName
        Else
            For iCounter = 0 To UBound(files)
                FName = files(iCounter)
                FName = FName.Substring(FName.LastIndexOf("\") + 1)

                'Only set the session that will be selected.
                If iCounter = UBound(files) Then
                    sDup = CopySession(files(iCounter), FName)
                    If sDup Is Nothing Then sDup = files(iCounter)
                Else
                    CopySession(files(iCounter), FName)
                End If

                If iCounter = 1 Then sFirst = files(iCounter)
            Next
        End If

        ' The list is refilled so the copied files appear before the selection below.
        FillSessions()

        For iCounter = 0 To lvSessions.Items.Count - 1
            If lvSessions.Items(iCounter).Text = Path.GetFileNameWithoutExtension(sDup) Then
                lvSessions.Items(iCounter).Selected = True
                iSel = iCounter
                Exit For
            Else
                lvSessions.Items(iCounter).Selected = False
            End If
        Next iCounter
        Catch ex As Exception
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Finally
            Cursor = Cursors.Default
            Application.DoEvents()
            m_bHold = False
        End Try

    End Sub
#Region "Merge Functions"
    ''' <summary>
    ''' Combines the participant lists of every extracted session under PARTMERGEDATA
    ''' (column\session\TPSession.xml) into one list. The first session found with participants
    ''' becomes the base.
    ''' </summary>
    Public Function CreateMasterPList() As TPSessionManagementOther.ParticipantList
        Dim PList As TPSessionManagementOther.ParticipantList
        Dim oXmlDoc As XmlDocument = New XmlDocument
        Dim tmpPList As TPSessionManagementOther.ParticipantList
        Dim intCount As Integer
        Dim intIndex As Integer

        If Directory.Exists(PARTMERGEDATA) = True Then
            For Each sDir As String In Directory.GetDirectories(PARTMERGEDATA)
                For Each sSessDir As String In Directory.GetDirectories(sDir)
                    Try
                        oXmlDoc.Load(sSessDir & "\" & "TPSession.xml")
                    Catch ex As Exception

                    End Try
                    If oXmlDoc Is Nothing = False Then
                        TPSessionManagementOther.FillPartInfo(tmpPList, oXmlDoc, True)
                        If PList.HasParticipants = True Then
                            If tmpPList.HasParticipants = True Then
                                'Copy the temporary list we just created to the user's master Participant 
                                For intCount = 0 To tmpPList.HeaderIndex.Count - 1
                                    ' Header names are added only once. The value stored for each
                                    ' name is its position in HeaderIndex.
                                    If PList.HeaderNameHash.Contains(tmpPList.HeaderIndex(intCount)) = False Then
                                        PList.HeaderNameHash.Add(tmpPList.HeaderIndex(intCount), PList.HeaderNameHash.Count)
                                        PList.HeaderIndex.Add(tmpPList.HeaderIndex(intCount))
                                        PList.HeaderTypes.Add(tmpPList.HeaderTypes(intCount))
                                    End If
                                Next intCount

                                For intCount = 0 To tmpPList.Participant.Length - 1
                                    ' Participants are matched on SearchFieldValue. Blank values
                                    ' are skipped, and a value already present is not added twice.
                                    If tmpPList.Participant(intCount).SearchFieldValue <> "" Then
                                        If PList.SearchFieldList.Contains(tmpPList.Participant(intCount).SearchFieldValue) = False Then
                                            ' Each new participant grows the Participant array by
                                            ' one, and its search value is added to
                                            ' SearchFieldList at the same time.
                                            ReDim Preserve PList.Participant(UBound(PList.Participant) + 1)
                                            PList.SearchFieldList.Add(tmpPList.Participant(intCount).SearchFieldValue)
                                            PList.TotalParticipants += 1
                                            PList.Participant(UBound(PList.Participant)) = tmpPList.Participant(intCount)
                                        Else
                                            intIndex = PList.Devices.IndexOf(tmpPList.Participant(intCount).ID)
                                            If intIndex >= 0 Then
                                                ' For a participant already present, only blank
                                                ' names are filled, so the first non-blank name seen
                                                ' is kept.
                                                If PList.Participant(intIndex).FirstName = "" Then
                                                    PList.Participant(intIndex).FirstName = tmpPList.Participant(intCount).FirstName
                                                End If
                                                If PList.Participant(intIndex).LastName = "" Then
                                                    PList.Participant(intIndex).LastName = tmpPList.Participant(intCount).LastName
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            PList = tmpPList
                        End If
                    End If


                Next sSessDir
            Next sDir
        End If


        Return PList
    End Function
    ''' <summary>
    ''' Errors are ignored here, so closing the form goes ahead even if a temp file is still in use.
    ''' </summary>
    Public Sub CleanupPartMergeSessions()
        If Directory.Exists(PARTMERGEDATA) = True Then
            Try
                Directory.Delete(PARTMERGEDATA, True)
            Catch

            End Try
        End If
    End Sub
#End Region
    Private Sub FillSessions()
        Dim s As String
        Dim lvItem As ListViewItem

        lvSessions.Clear()

        ' Sets SESSIONSPATH, which ExtractSession needs to find the .tpz files.
        m_sMyDocs = m_oSettings.PresentationSettings.TPSavePath

        If Directory.Exists(m_sMyDocs & "\TurningPoint") = False Then
            m_sMyDocs = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        m_sMyDocs &= "\TurningPoint"

        SESSIONSPATH = m_sMyDocs & "\Sessions"

        If Directory.Exists(SESSIONSPATH) = False Then
            Try
                Dim oDirectory As DirectoryInfo = Directory.CreateDirectory(SESSIONSPATH)
            Catch ex As Exception

            End Try
        End If

        ' The current session is listed first, in red, only when the application holds session
        ' data and its file exists.
        If m_oData.HasSessionData = True Then
            If File.Exists(USERAPPDATA & "\Current Session\TPSession.xml") = True Then
                lvItem = New ListViewItem(DISPLAYTEXT("CurSess").ToString.Replace(":", ""), 10)
                lvItem.Tag = "Current Session"
                lvItem.ForeColor = Color.Red
                lvItem.Selected = True
                lvSessions.Items.Add(lvItem)
            End If
        End If


        For Each s In Directory.GetFiles(SESSIONSPATH)
            If s.Contains(".") = True Then
                ' Only names ending exactly in ".tpz" are listed. The comparison is
                ' case-sensitive.
                If s.Substring(s.LastIndexOf(".")) = ".tpz" Then
                    Dim FileTitle As String
                    FileTitle = Path.GetFileName(s)
                    FileTitle = FileTitle.Remove(FileTitle.LastIndexOf("."))

                    lvItem = New ListViewItem(FileTitle, 10)

                    lvItem.Tag = "Session"
                    lvSessions.Items.Add(lvItem)
                End If
            End If
        Next

    End Sub
#End Region
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        RTLAlignForm(Me)
        ' Images 5 and 6 belong to the add and remove toolbar buttons, and they are mirrored for
        ' right-to-left layouts.
        If m_bRightToLeft Then 'FLIP THE TOOLBAR BUTTONS AT RUN TIME
            Me.ImageList2.Images(5) = FlipImage(Me.ImageList2.Images(5))
            Me.ImageList2.Images(6) = FlipImage(Me.ImageList2.Images(6))
        End If

        'Add any initialization after the InitializeComponent() call
        InitLanguage()
        ' Called once here, because a second call would add duplicate keys.
        InitFieldHash()

        ' The form is created only to run InitValues. It is never shown.
        Dim sInst As New frmSessionMgmt(0, "", False)
        sInst.InitValues()
        sInst = Nothing

        FillFormText()
        FillSessions()
    End Sub
    Private Sub frmPartMerge_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Answering No keeps the form open. Both other paths delete the temp area and clear the
        ' shared m_SearchField.
        If m_bSaved = False Then
            If TPMessageBox(DISPLAYTEXT("frmPartMergeCancelWarn"), "DraleZa", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            Else
                'Clean up any temp files that are created
                CleanupPartMergeSessions()
                m_SearchField = ""
            End If
        Else
            'Clean up any temp files that are created
            CleanupPartMergeSessions()
            m_SearchField = ""
        End If
    End Sub
#End Region

    Public Sub ExcelParticipantMerge(ByRef ColumnList As List(Of String))

        Dim cols As Integer
        Dim rows As Integer
        Dim intQuestCnt() As Integer
        Dim intQuestCorrectCnt() As Integer
        Dim intQuestPointTotal() As Integer

        Dim Col As Char
        Dim QCol As Char
        Dim oExcel As Excel.Application = New Excel.ApplicationClass

        Dim oRange As Excel.Range
        Dim oTreeNode, oTreeNode2 As TreeNode
        Dim oMasterPList As TPSessionManagementOther.ParticipantList
        Dim oReportInfo As ReportInfo
        Dim oSessionTotals As SessionTotals
        Dim oXmlDoc As XmlDocument = New XmlDocument
        Dim intIndex As Integer
        Dim tmpString As String
        Dim tmpString2 As String
        Dim sQCol As String
        Dim sCol As String
        Dim intCoeff As Integer
        Dim intQCoeff As Integer
        Dim oSheet As Excel.Worksheet
        Dim intCount As Integer
        Dim strData As String


        'Hide the excel window unti we are done using it.
        oExcel.Visible = False


        'Create the new workbook
        oExcel.Workbooks.Add()

        ' Excel rejects sheet names longer than 31 characters, so longer localized names are cut.
        If Len(DISPLAYTEXT("PartMergeReportTabName")) > 31 Then
            oExcel.ActiveWorkbook.Sheets(1).name = DISPLAYTEXT("PartMergeReportTabName").ToString.Substring(0, 31)
        Else
            oExcel.ActiveWorkbook.Sheets(1).name = DISPLAYTEXT("PartMergeReportTabName")
        End If
        'Assign the `proper sheet
        oSheet = CType(oExcel.ActiveWorkbook.Sheets(1), Microsoft.Office.Interop.Excel.Worksheet)

        'Format the cells to be plain text.
        oSheet.Cells.NumberFormat = "@"
        ' Cells are formatted as text beforehand so pasted values keep their form. This setting
        ' stops Excel flagging them as numbers stored as text.
        oExcel.ErrorCheckingOptions.NumberAsText = False

        ' Sheets 2 and 3 of the new workbook are hidden so only the report sheet shows.
        oExcel.ActiveWorkbook.Sheets(oExcel.ActiveWorkbook.Sheets(2).name).visible = False  'TPLCHARTDATA
        oExcel.ActiveWorkbook.Sheets(oExcel.ActiveWorkbook.Sheets(3).name).visible = False  'TPLTCHARTDATA

        oExcel.ActiveWorkbook.Sheets(1).select()

        'Format the active sheet to not show gridlines
        oExcel.ActiveWindow.DisplayGridlines = False

        oMasterPList = CreateMasterPList()

        If oMasterPList.HasParticipants = True Then
            ' The headers are built as tab-separated text. Pasted into Excel, each tab starts a
            ' new cell and each new line starts a new row. cols counts these cells.
            strData = DISPLAYTEXT("PartMergeMergeValue").ToString & ControlChars.Tab
            cols = 1
            'Find the order that the Participant column headers are in and place them
            'in the correct order.
            If oMasterPList.HeaderIndex.Contains(DISPLAYTEXT("lastname")) = True Then
                strData &= DISPLAYTEXT("lastname").ToString & ControlChars.Tab
                cols += 1
            End If
            If oMasterPList.HeaderIndex.Contains(DISPLAYTEXT("firstname")) = True Then
                strData &= DISPLAYTEXT("firstname").ToString & ControlChars.Tab
                cols += 1
            End If

            For intCount = 0 To ColumnList.Count - 1
                strData &= ColumnList(intCount) & ControlChars.Tab
                cols += 1
            Next intCount


            strData &= DISPLAYTEXT("Tot").ToString & ControlChars.NewLine
            cols += 1

            'Clear our clipboard
            Clipboard.SetDataObject("")
            'Paste our column data
            Clipboard.SetDataObject(strData)

            'Select the cell to paste told
            oSheet.Cells(5, 1).Select()

            'Paste the data
            oExcel.ActiveSheet.Paste()
            'Clean out our clipboard
            Clipboard.SetDataObject("")
            ' The paste goes through the system clipboard, so whatever the user had copied is
            ' replaced and then emptied.
            strData = ""


            'Convert the number to the proper column letters for Excel
            If cols <= 26 Then
                sCol = Mid(COLUMNS, cols, 1)
            Else
                intCoeff = cols Mod 26


                If cols >= 52 Then
                    sCol = Mid(COLUMNS, CInt(((cols - intCoeff) / 26) - 1), 1)
                Else
                    sCol = "A"
                End If
                If intCoeff > 0 Then
                    sCol &= Mid(COLUMNS, intCoeff, 1)
                Else
                    sCol &= "Z"
                End If
            End If

            'Apply data formatting
            oRange = oSheet.Range("A5:" & sCol & "5")
            With oRange
                .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous

                .Font.Bold = True
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Columns.ColumnWidth = 12
            End With

            ' Layout: title on row 1, creation time on row 3, headers on row 5, participants from
            ' row 6.
            rows = 6

            'Spool all the participant data
            For intCount = 0 To oMasterPList.TotalParticipants - 1
                ' A participant with a blank search value still takes a row, filled with dashes,
                ' so the rows below keep their positions.
                If oMasterPList.Participant(intCount).SearchFieldValue <> "" Then
                    'Spool in the rest of the participant data
                    strData = strData & oMasterPList.Participant(intCount).SearchFieldValue & ControlChars.Tab
                    strData = strData & oMasterPList.Participant(intCount).LastName & ControlChars.Tab
                    strData = strData & oMasterPList.Participant(intCount).FirstName & ControlChars.NewLine
                Else
                    strData = "-" & ControlChars.Tab & "-" & ControlChars.Tab & "-" & ControlChars.NewLine
                End If

                'Clean out our clipboard
                Clipboard.SetDataObject("")
                'Paste our column data
                Clipboard.SetDataObject(strData)

                'Select the cell to paste old
                oSheet.Cells(rows, 1).Select()

                'Paste the data
                oExcel.ActiveSheet.Paste()

                'Clean out our clipboard
                Clipboard.SetDataObject("")
                strData = ""

                rows += 1
            Next

            'Convert the number to the proper column letters for Excel
            If cols <= 26 Then
                sCol = Mid(COLUMNS, cols, 1)
            Else
                intCoeff = cols Mod 26


                If cols >= 52 Then
                    sCol = Mid(COLUMNS, CInt(((cols - intCoeff) / 26) - 1), 1)
                Else
                    sCol = "A"
                End If
                If intCoeff > 0 Then
                    sCol &= Mid(COLUMNS, intCoeff, 1)
                Else
                    sCol &= "Z"
                End If
            End If

            'Apply the border formatting
            'sCol sets to the se column as the last participant header
            oRange = oSheet.Range("A6:" & sCol & CStr(rows - 1))
            With oRange
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
                .HorizontalAlignment = Excel.Constants.xlRight
                'Draw a line underneath the participant data list
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            End With

            'Shift column back 1 because the first column is the merge column.
            cols = cols - ColumnList.Count

            ' After the shift, cols points at the first merge column. For example, with last and
            ' first name present and 3 columns, cols is 1+2+3+1 = 7, minus 3 gives 4, which is
            ' column D after the value, last-name and first-name columns. The bar takes one step
            ' per session, one per column and one at the end.
            pBar.Maximum = m_SessionCount + tvColumns.Nodes.Count + 1

            'Check to see if the user has hit the cancel button.
            Application.DoEvents()

            'LOOP THROUGH "MERGE COLUMNS"
            For Each oTreeNode In tvColumns.Nodes
                If m_bCancelMerge = True Then
                    CancelMerge(oExcel, oSheet, oRange, oXmlDoc)
                    Exit Sub
                End If
                If oTreeNode.Nodes.Count > 0 Then
                    ' Totals are reset once per column, so sessions in the same column are
                    ' combined into one result.
                    oSessionTotals.Init()
                    'Combine participant data from sessions within the same merge category
                    For Each oTreeNode2 In oTreeNode.Nodes
                        If m_bCancelMerge = True Then
                            CancelMerge(oExcel, oSheet, oRange, oXmlDoc)
                            Exit Sub
                        End If
                        Dim sSessPath As String = PARTMERGEDATA & "\" & oTreeNode.Text & "\" & oTreeNode2.Text
                        'Check the version of the session to ne sure it is compatible for use
                        If (GetXMLVersion(sSessPath & "\TPSession.xml") <> "2008") Then
                            Cursor.Current = Cursors.WaitCursor
                            ConvertTPSessionTo2008Format(sSessPath, oTreeNode2.Text, False)
                            Cursor.Current = Cursors.Default
                        End If
                        Try
                            oXmlDoc = New XmlDocument
                            oXmlDoc.Load(PARTMERGEDATA & "\" & oTreeNode.Text & "\" & oTreeNode2.Text & "\TPSession.xml")
                        Catch ex As Exception
                            ' A session whose file fails to load is left out of this column.
                            oXmlDoc = Nothing
                        End Try
                        'make sure that session has a participant list
                        If oXmlDoc IsNot Nothing Then
                            ' Only sessions that have a participant list contribute to the column.
                            If oXmlDoc.SelectSingleNode("session").SelectSingleNode("participantlist") IsNot Nothing Then
                                FillSessionInfo(oXmlDoc, oReportInfo, oSessionTotals)
                                GetColumnTotals(oSessionTotals, oReportInfo)
                            End If
                        End If
                        pBar.Value += 1
                    Next
                    'DOES SESSION CONTAIN QUEST DATA?  NOTE:  IF SESSION DOES NOT HAVE ANY
                    'QUESTS IN A GIVEN SESSION, IT WILL NOT HAVE AN ENTRY.
                    If m_bContainsQuestionData = True Then

                        ' Each column's results start at row 6, level with the first participant
                        ' row. The total arrays are resized with Preserve, so they keep their
                        ' running sums from earlier columns.
                        rows = 6

                        'DECOMPOSE THE SESSION ARRAYS INTO QUESTION TOTALS
                        'AND ADD THE VALUES TO THE TEMP VARIABLES:
                        ReDim Preserve intQuestPointTotal(oMasterPList.SearchFieldList.Count - 1)
                        ReDim Preserve intQuestCorrectCnt(oMasterPList.SearchFieldList.Count - 1)
                        ReDim Preserve intQuestCnt(oMasterPList.SearchFieldList.Count - 1)
                        For intCount = 0 To oMasterPList.SearchFieldList.Count - 1
                            'MATCH THE CATEGORY IN THE MASTER AGAINST THE OREPORTINFO
                            intIndex = oSessionTotals.SearchFieldList.IndexOf(oMasterPList.SearchFieldList(intCount))
                            'BRANCH TO EITHER PERCENT OR POINT MULTIPLIER
                            If optPerc.Checked = True Then
                                'See if the session contains quiz data
                                If intIndex >= 0 AndAlso oSessionTotals.TotalQuestions(intIndex) > 0 Then
                                    ' Each session's result is rounded to two places, for example
                                    ' 7 of 9 gives 77.78%. The raw counts are also summed for the
                                    ' total column, so 1 of 2 plus 9 of 10 totals 10 of 12 =
                                    ' 83.33%, not the 70% average of the two percentages.
                                    strData &= Math.Round(oSessionTotals.TotalCorrect(intIndex) / oSessionTotals.TotalQuestions(intIndex) * 100, 2) & "%" & ControlChars.NewLine
                                    'Change the way totals are calculated
                                    intQuestCorrectCnt(intCount) += oSessionTotals.TotalCorrect(intIndex)
                                    intQuestCnt(intCount) += oSessionTotals.TotalQuestions(intIndex)
                                Else    'No quiz data
                                    strData &= "-" & ControlChars.NewLine
                                End If
                            Else
                                'See if the session contains quiz data
                                If intIndex >= 0 AndAlso oSessionTotals.TotalQuestions(intIndex) > 0 Then

                                    ' In point mode, questions are still counted so that the total
                                    ' column can tell "no quiz data" apart from zero points.
                                    strData &= oSessionTotals.TotalPoints(intIndex) & ControlChars.NewLine
                                    intQuestPointTotal(intCount) += oSessionTotals.TotalPoints(intIndex)
                                    intQuestCnt(intCount) += oSessionTotals.TotalQuestions(intIndex)

                                Else    'No quiz data
                                    strData &= "-" & ControlChars.NewLine
                                End If
                            End If
                            rows += 1
                        Next intCount

                        oSheet.Cells(6, cols).select()

                        'PASTE ALL QUEST INFO INTO SPREADSHEET
                        Clipboard.SetDataObject(strData)
                        oSheet.Cells(6, cols).Select()
                        oExcel.ActiveSheet.Paste()
                        Clipboard.SetDataObject("")
                        strData = ""

                        ' cols moves on only when a column was written. A column without quiz data
                        ' leaves its place to the next one, and the total column follows the last
                        ' column written.
                        cols = cols + 1
                    End If
                End If
                pBar.Value += 1
            Next
        End If

        ' The total column goes at cols, just past the last merge column written. It has one line
        ' per master search value, starting at row 6.
        If m_bContainsQuestionData = True Then
            If optPerc.Checked = True Then  'Show percentages in place of points
                For intCount = 0 To oMasterPList.SearchFieldList.Count - 1
                    If intQuestCnt(intCount) > 0 Then
                        strData &= Math.Round(intQuestCorrectCnt(intCount) / intQuestCnt(intCount) * 100, 2) & "%" & ControlChars.NewLine
                    Else
                        strData &= "-" & ControlChars.NewLine
                    End If
                Next intCount
            Else
                For intCount = 0 To oMasterPList.SearchFieldList.Count - 1
                    If intQuestCnt(intCount) > 0 Then
                        strData &= intQuestPointTotal(intCount) & ControlChars.NewLine
                    Else
                        strData &= "-" & ControlChars.NewLine
                    End If
                Next intCount
            End If

            oSheet.Cells(6, cols).select()

            'PASTE ALL QUEST INFO INTO SPREADSHEET
            Clipboard.SetDataObject(strData)
            oSheet.Cells(6, cols).Select()
            oExcel.ActiveSheet.Paste()
            Clipboard.SetDataObject("")
        Else
            ' When there is no quiz data, the header and participant rows pasted earlier are
            ' removed and a single message replaces them.
            oSheet.UsedRange.Clear()
            'Create intro text for report when no quizzes exist.
            oRange = oSheet.Range("A5:I5")
            With oRange
                .Merge()
                .HorizontalAlignment = Excel.Constants.xlCenterAcrossSelection
                .Font.Bold = True
                .Font.ColorIndex = 9
                .FormulaR1C1 = DISPLAYTEXT("PartMergeReportNoData")
            End With
        End If

        'CREATE HEADERS
        oRange = oSheet.Range("A1:I1")
        With oRange
            .Merge()
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Font.Bold = True
            .FormulaR1C1 = DISPLAYTEXT("PartMergeReportTitle")
        End With

        'MOVE HEADER INFO DOWN A LINE SO THAT YOU CAN BOLD THE INFO
        oRange = oSheet.Range("A3:I3")
        With oRange
            .Merge()
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Font.Bold = True
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now()
        End With

        'UPDATE THE PROGRESS BAR
        pBar.Value += 1

        pBar.Value = 0
        Application.DoEvents()

        ' Excel is shown only when the report is complete, and the instance is left open for the
        ' user.
        oExcel.Visible = True

        ' The report counts as saved, so closing the form does not ask again.
        m_bSaved = True

        'Clean up the object references
        oSheet = Nothing
        oExcel = Nothing
        oRange = Nothing
        oXmlDoc = Nothing
        'Flag to prevent the application interupting the form calculations and resetting the current 
        m_bContainsQuestionData = False
    End Sub
    Private Sub CancelMerge(ByRef oExcel As Microsoft.Office.Interop.Excel.Application, ByRef oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByRef oRange As Microsoft.Office.Interop.Excel.Range, ByRef oDoc As XmlDocument)
        'Declare a variable which will store the HWND of excel for this 
        'instance. 
        'Hwnd is being used because there can be several instances of Excel 
        'running at one time. Using Hwnd ensures that we eventually close the 
        'correct instance. 
        Dim lngHwnd As IntPtr
        Dim sExcelVersion As String


        'Get the version of Excel 
        sExcelVersion = oExcel.Version

        ' When no Hwnd is read, the handle stays zero and EnsureProcessKilled finds the window by
        ' its caption. The caption is set to a new uppercase GUID just before that call, so only
        ' this instance matches.
        lngHwnd = IntPtr.Zero

        'Only from XP onwards 
        If Val(sExcelVersion) >= 10 Then
            ' Application.Hwnd is read only when the version number is 10 or higher.
            lngHwnd = New IntPtr(CType(oExcel.Parent, Microsoft.Office.Interop.Excel.Application).Hwnd)
        End If
        'We want our version of Excel to have a caption that we can search for 
        'in order to find its instance in Memory/Task Manager. 
        'A little string manipulation gets it so that each time we run this 
        'code, we will get a different caption. 
        oExcel.Caption = System.Guid.NewGuid.ToString.ToUpper

        'Ensure that our verison of Excel is closed 
        EnsureProcessKilled(lngHwnd, oExcel.Caption)

        pBar.Value = 0

        Application.DoEvents()

        'Clean up the object references
        oSheet = Nothing
        oExcel = Nothing
        oRange = Nothing
        oDoc = Nothing
        'Flag to prevent the application interupting the form calculations and resetting the current 
        m_bContainsQuestionData = False
        ' Cleared so the next merge is not cancelled at its first check.
        m_bCancelMerge = False
    End Sub
    Public Sub EnsureProcessKilled(ByVal MainWindowHandle As IntPtr, ByVal Caption As String)

        ' Clears the thread's last error before the window calls below.
        SetLastError(0)

        Dim intProcID As Integer
        Dim intWinThreadProcId As Integer
        Dim oProc As Process

        'If we haven't been given a window handle then try to find one. 
        'Telling the application to quit is not necessarily the same as it actually exiting 
        'as it may prompt to save documents. So the process may continue to exist 
        'after we have told it to close. 
        'If we have a window handle then we've got something running on 
        'screen which we can work with. 
        If MainWindowHandle.Equals(IntPtr.Zero) = True Then
            Dim sClassName As String
            ' A null class name makes FindWindow match on the window title alone.
            sClassName = vbNullString
            MainWindowHandle = FindWindow(sClassName, Caption)
        End If

        'If we have a window handle, let's see if it's still running 
        If MainWindowHandle.Equals(IntPtr.Zero) = True Then
            'if we still don't have a window handle, then we probably haven't 
            'got something running on screen, so no need to do anything 
            Exit Sub
        End If

        'Try to get the id of the process and to send that back 
        intWinThreadProcId = GetWindowThreadProcessId(MainWindowHandle, intProcID)

        'If we got a process id, then use it to get the Process object - this can 
        'then be used to kill the process. 
        If intProcID = 0 Then
            'If the window doesn't close gracefully then the following line will 
            'kill the Window. 
            'If we get an error trying to kill it - then we need to know that 
            Dim intResult As Integer = EndTask(MainWindowHandle)
            'we'd better have an exception trapping routing ready to receive 
            If intResult = 0 Then
                Throw New ApplicationException(DISPLAYTEXT("frmPartMerge-FailClose"))
            Else
                Exit Sub
                'intResult>0 - we successfully closed our exact copy of the window 
            End If
        End If

        oProc = System.Diagnostics.Process.GetProcessById(intProcID)
        ' CloseMainWindow only asks the process to close. HasExited is checked straight after a
        ' Refresh with no wait, so a process still running at that moment is killed, and any
        ' unsaved workbook in it is lost.
        oProc.CloseMainWindow()
        oProc.Refresh()
        If oProc.HasExited = True Then
            Exit Sub
        Else
            oProc.Kill()
        End If


    End Sub
#Region "Events"
    Private Sub PercentageOrPoints_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPts.CheckedChanged, optPerc.CheckedChanged
        Dim sTemp As String

        sTemp = sender.Name.ToString
        If sTemp = "OptPerc" Then
            If optPts.Checked = True Then
                optPts.Checked = False
            End If
        ElseIf sTemp = "OptPts" Then
            If optPerc.Checked = True Then
                optPerc.Checked = False
            End If
        End If
    End Sub
    Private Sub RadioButton_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPts.MouseHover, optPerc.MouseHover
        Dim sTemp As String

        sTemp = sender.Name.ToString
        ' Sets the tooltip text on hover.
        If sTemp = optPerc.Name Then
            ToolTip1.SetToolTip(CType(sender, Control), DISPLAYTEXT("frmPartMergeOptPercTTip"))
        ElseIf sTemp = optPts.Name Then
            ToolTip1.SetToolTip(CType(sender, Control), DISPLAYTEXT("frmPartMergeOptPtsTTip"))
        End If
    End Sub
    Private Sub frmPartMerge_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Removes any temp data left from an earlier run before starting again.
        If Directory.Exists(PARTMERGEDATA) = True Then
            Directory.Delete(PARTMERGEDATA, True)
        End If

        Directory.CreateDirectory(PARTMERGEDATA)

        txtColumn.Focus()
        ' Tooltips follow the button order that tbrAddRemove_ButtonClick relies on.
        tbrAddRemove.Buttons(0).ToolTipText = DISPLAYTEXT("btnAddTTip")
        tbrAddRemove.Buttons(1).ToolTipText = DISPLAYTEXT("btnRemoveTTip")
        tbrAddRemove.Buttons(2).ToolTipText = DISPLAYTEXT("TTip-ToolBarButton11")
        tbrAddRemove.Buttons(3).ToolTipText = DISPLAYTEXT("btnClearTTip")

    End Sub
    Private Sub cboFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFields.SelectedIndexChanged
        ' The chosen field is kept in m_SearchField. It is cleared when the form closes or the
        ' last session is removed.
        m_SearchField = CStr(cboFields.SelectedItem)
    End Sub
    Private Sub btnColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColumn.Click
        AddColumn()
    End Sub

    Private Sub AddColumn()
        Dim sInputString As String
        Dim oNode As TreeNode
        sInputString = Trim(txtColumn.Text)

        If sInputString <> "" Then
            ' Column names are unique regardless of case, because the list stores them uppercase.
            ' The tree node keeps the typed case, and its text also names the column's temp
            ' folder.
            If Not m_ColumnsList.Contains(sInputString.ToUpper) Then
                'Add the display string and the return value to our arraylist.
                m_ColumnsList.Add(sInputString.ToUpper)
                'OK - we've added the column in the variable name - now
                'we need to write a tree node
                oNode = New TreeNode(sInputString)
                ' The node is named after its text so Nodes.Item can find it by name.
                oNode.Name = sInputString
                tvColumns.Nodes.Add(oNode)
                'change the selected node to this one (provides a visual cue)
                tvColumns.SelectedNode = tvColumns.Nodes.Item(oNode.Name)
                m_bSaved = False
            Else
                TPMessageBox(DISPLAYTEXT("btnColumnAlready1") & sInputString & DISPLAYTEXT("btnColumnAlready2"), DISPLAYTEXT("btnColumnAlreadyTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
            'clear out the column name text box
            txtColumn.Clear()
        End If
        'put the cursor back in the text box to encourage typing-returning
        txtColumn.Focus()
    End Sub

    Private Sub lvSessions_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSessions.DoubleClick
        AddItem()
    End Sub


    Private Sub lvSessions_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvSessions.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub
    Private Sub tvColumns_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvColumns.DoubleClick
        RemoveItem()
    End Sub
    Private Sub tvColumns_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvColumns.ItemDrag
        ' Set the drag node and initiate the DragDrop 
        m_tvNode = CType(e.Item, TreeNode)
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub tvColumns_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvColumns.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", True) Then
            ' Indicate that the tree will allow dropping, but do not indicate where yet 
            e.Effect = DragDropEffects.Move
        ElseIf e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub tvColumns_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvColumns.DragOver
        Dim targetPoint As Point
        Dim destinationNode, targetNode As TreeNode
        Dim myTree As TreeView

        'get the target node and put that in our function
        myTree = CType(sender, TreeView)
        targetPoint = myTree.PointToClient(New Point(e.X, e.Y))

        destinationNode = tvColumns.GetNodeAt(targetPoint)
        targetNode = destinationNode


        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", True) Then

            ' See if the target node is currently selected, else make it selected 
            If destinationNode IsNot Nothing AndAlso destinationNode.Level > 0 Then
                destinationNode = destinationNode.Parent
            End If

            ' See if we are not hovering over the last hovered node 
            tvColumns.SelectedNode = destinationNode
            tvColumns.Focus()
            If tvColumns.SelectedNode IsNot destinationNode Then
                tvColumns.SelectedNode = destinationNode

            End If

        ElseIf e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
        Else
            Exit Sub
        End If

        ' Set the cursor icon to -allow any Drag and Drop 
        e.Effect = DragDropEffects.Move

    End Sub

    Private Sub tvColumns_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvColumns.DragDrop
        Dim targetNode As TreeNode
        ' The target is the node selected during DragOver, and it is Nothing when the pointer is
        ' over empty space.
        targetNode = tvColumns.SelectedNode
        'A node has been dragged from the Listview to the TreeView 
        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", True) Then

            'make sure that we are dropping on a column in the treeview (this is enforced by the dragover event)
            If Not targetNode Is Nothing Then
                AddSessionNodes(targetNode)
                targetNode.Expand()
            Else
                TPMessageBox(DISPLAYTEXT("btnAddNoColMsg"), DISPLAYTEXT("btnAddNoColTitle"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub


    Private Sub InitFieldHash()
        m_oFieldsHash.Add("Last Name", DISPLAYTEXT("FieldLName"))
        m_oFieldsHash.Add("First Name", DISPLAYTEXT("FieldFName"))
        m_oFieldsHash.Add("Device ID", DISPLAYTEXT("FieldDevID"))
        m_oFieldsHash.Add("Voting Weight", DISPLAYTEXT("FieldVote"))
        m_oFieldsHash.Add("Address 1", DISPLAYTEXT("FieldAdd1"))
        m_oFieldsHash.Add("Address 2", DISPLAYTEXT("FieldAdd2"))
        m_oFieldsHash.Add("City", DISPLAYTEXT("FieldCity"))
        m_oFieldsHash.Add("State/Province", DISPLAYTEXT("FieldState"))
        m_oFieldsHash.Add("Zip/Postal Code", DISPLAYTEXT("FieldPostal"))
        m_oFieldsHash.Add("Country", DISPLAYTEXT("FieldCountry"))
        m_oFieldsHash.Add("Phone", DISPLAYTEXT("FieldPhone"))
        m_oFieldsHash.Add("Mobile", DISPLAYTEXT("FieldMobile"))
        m_oFieldsHash.Add("Fax", DISPLAYTEXT("FieldFax"))
        m_oFieldsHash.Add("Company", DISPLAYTEXT("FieldCompany"))
        m_oFieldsHash.Add("Title", DISPLAYTEXT("FieldTitle"))
        m_oFieldsHash.Add("Email", DISPLAYTEXT("FieldEmail"))
        m_oFieldsHash.Add("Department", DISPLAYTEXT("FieldDept"))
        m_oFieldsHash.Add("Student ID", DISPLAYTEXT("FieldStudID"))
        m_oFieldsHash.Add("Initial Points", DISPLAYTEXT("FieldInitPts"))
        m_oFieldsHash.Add("User ID", DISPLAYTEXT("FieldUserData"))
    End Sub
    'Adds the supplied field to the common fields list and records
    'the session that uses it
    Private Sub AddSearchFieldToList(ByVal FieldName As String, ByVal SessionName As String, ByRef CommonFlds As CommonFields)
        Dim intIndex As Integer

        If m_oFieldsHash.ContainsKey(FieldName) Then FieldName = CType(m_oFieldsHash(FieldName), String)

        'See if there is anything in the fields list yet
        If m_FieldsList.Count > 0 Then

            'Check to see if the supplied list exists in our current list
            If m_FieldsList.Contains(FieldName) = True Then
                ' CommonFields is a structure, so reading it from m_CommonFieldsList gives a copy.
                ' Adding the session name still reaches the stored entry only because the copy
                ' shares the same SessionsList object.
                intIndex = m_FieldsList.IndexOf(FieldName)
                'The list was contained in our current list so add the session name to
                'the list of sessions for this list
                m_CommonFieldsList(intIndex).SessionsList.Add(SessionName)
            Else
                'The list is not contained in this list, so add it to our 
                'current list.
                'Initialize the structure
                m_FieldsList.Add(FieldName)
                ' Init gives each new entry its own ArrayList. CommonFlds is reused from call to
                ' call, and without a fresh list the new entry would share the previous entry's
                ' SessionsList.
                CommonFlds.Init()
                'Add the new list 
                CommonFlds.Field = FieldName
                'Add the session name
                CommonFlds.SessionsList.Add(SessionName)
                m_CommonFieldsList.Add(CommonFlds)
            End If
        Else
            'There aren't any column lists in our current list yet, so add
            'this one.
            m_FieldsList.Add(FieldName)
            ' Same as above: a fresh SessionsList is needed before the structure is copied into
            ' m_CommonFieldsList.
            CommonFlds.Init()
            'Add the new list 
            CommonFlds.Field = FieldName
            'Add the session name
            CommonFlds.SessionsList.Add(SessionName)
            m_CommonFieldsList.Add(CommonFlds)
        End If

    End Sub

    Private Sub RemoveSearchFieldFromList(ByVal sSessionName As String)
        Dim index As Integer

        ' Walks backwards so removing an entry does not shift entries not yet visited.
        For index = m_FieldsList.Count - 1 To 0 Step -1
            If m_CommonFieldsList.Item(index).SessionsList.Contains(sSessionName) = True Then
                ' When this session is the field's last user, the field leaves both lists and the
                ' combo box. Otherwise only one occurrence of the session name is removed.
                If m_CommonFieldsList.Item(index).SessionsList.Count = 1 Then
                    m_CommonFieldsList.Remove(m_CommonFieldsList.Item(index))
                    cboFields.Items.Remove(m_FieldsList.Item(index))
                    m_FieldsList.Remove(m_FieldsList.Item(index))
                Else
                    m_CommonFieldsList.Item(index).SessionsList.Remove(sSessionName)
                End If
            End If
        Next
    End Sub

    Private Sub UpdateFieldsComboBox()
        Dim index As Integer
        Dim tmpItem As CommonFields

        ' empty the combo box                          
        cboFields.Items.Clear()

        For index = 0 To m_FieldsList.Count - 1
            tmpItem = m_CommonFieldsList.Item(index)
            ' A field is offered only when every placed session uses it. For example, with 3
            ' sessions placed, a field found in 2 of them is left out.
            If tmpItem.SessionsList.Count = m_SessionCount Then
                If cboFields.Items.Contains(m_CommonFieldsList.Item(index).Field) = False Then
                    cboFields.Items.Add(m_CommonFieldsList.Item(index).Field)
                End If
            End If
        Next index

        ' Keeps the earlier choice when it is still offered. Otherwise it falls back to the device
        ' ID field.
        If cboFields.Items.IndexOf(m_SearchField) >= 0 Then
            index = cboFields.Items.IndexOf(m_SearchField)
            If index >= 0 Then cboFields.SelectedItem = cboFields.Items.Item(index)
        Else
            index = cboFields.Items.IndexOf(DISPLAYTEXT("DevID"))
            If index >= 0 Then cboFields.SelectedItem = cboFields.Items.Item(index)
        End If

        ' Merging needs at least one field common to every session.
        If cboFields.Items.Count < 1 Then
            btnMerge.Enabled = False
        Else
            btnMerge.Enabled = True
        End If

    End Sub

    Private Sub btnMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMerge.Click
        Dim tempColList As New List(Of String)
        Dim intIndex As Integer
        ' The button text doubles as state. While a merge runs it reads as cancel, and a click
        ' then only sets the cancel flag.
        If btnMerge.Text = DISPLAYTEXT("btnMerge") Then
            For intIndex = 0 To tvColumns.Nodes.Count - 1
                tempColList.Add(tvColumns.Nodes(intIndex).Text)
            Next
            ' Nothing is merged when there are no columns.
            If tempColList.Count > 0 Then
                btnMerge.Text = DISPLAYTEXT("btnCancel")
                ExcelParticipantMerge(tempColList)
                btnMerge.Text = DISPLAYTEXT("btnMerge")
            End If
        Else
            m_bCancelMerge = True
        End If
    End Sub
    Private Sub AddSessionNodes(ByRef TargetNode As TreeNode)
        Dim item As ListViewItem
        ' TargetNode is ByRef, so moving it up to the column also changes the caller's variable.
        ' AddItem then expands the column rather than the session.
        If TargetNode.Level > 0 Then
            TargetNode = TargetNode.Parent
        End If
        For Each item In lvSessions.SelectedItems
            ' A session can sit in more than one column. Each placement extracts its own copy,
            ' adds 1 to m_SessionCount and adds the session name to its fields again, so the
            ' counts still match when UpdateFieldsComboBox compares them.
            If TargetNode.Nodes.ContainsKey(item.Text) = False AndAlso ExtractSession(TargetNode.Text, item.Text) = True Then
                TargetNode.Nodes.Add(item.Text, item.Text, 10, 10)
                TargetNode.Nodes.Item(item.Text).Tag = item.Tag
                m_SessionCount = m_SessionCount + 1
            End If
        Next

        ' One warning covers every session left out in this batch.
        If m_bSessionExcluded = True Then
            TPMessageBox(DISPLAYTEXT("frmPartMergeNoPListMsg"), DISPLAYTEXT("frmPartMergeNoPListMsgTitle"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            m_bSessionExcluded = False
        End If
        UpdateFieldsComboBox()
    End Sub
    Private Sub MoveNodesInTree(ByRef NewHome As TreeNode)
        'Possible move or copy of a node from one column to another
        If m_tvNode.Level > 0 Then
            ' A session is moved only when the target column does not already hold one with the
            ' same name.
            If NewHome.Nodes.ContainsKey(m_tvNode.Text) = False Then
                NewHome.Nodes.Add(m_tvNode.Text, m_tvNode.Text, 10, 10)
                NewHome.Nodes.Item(m_tvNode.Text).Tag = m_tvNode.Tag
                m_tvNode.Parent.Nodes.Remove(m_tvNode)
                NewHome.Expand()
            End If
        Else
            ' A column dropped on another column takes that column's position.
            If m_tvNode.Index = NewHome.Index Then
                ' Same node dropped back on itself -- just do nothing 
            Else
                ' Relocate the node 
                tvColumns.Nodes.Remove(m_tvNode)
                tvColumns.Nodes.Insert(NewHome.Index, m_tvNode)
                m_tvNode.Expand()
            End If
        End If
        'Reset the temp nodes
        m_tvNode = Nothing
    End Sub
    Private Sub FillFormText()
        lblAdd.Text = DISPLAYTEXT("frmPartMergelblAdd")
        btnMerge.Text = DISPLAYTEXT("btnMerge")
        btnColumn.Text = DISPLAYTEXT("frmPartMergebtnColumn")
        Me.Text = "DraleZa - " & DISPLAYTEXT("frmPartMergeTitle")
        optPerc.Text = DISPLAYTEXT("frmPartMergeOptPerc")
        optPts.Text = DISPLAYTEXT("frmPartMergeOptPts")
        lblCommon.Text = DISPLAYTEXT("frmPartMergelblCommon")
        btnExit.Text = DISPLAYTEXT("frmPartMergebtnExit")
    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    Private Sub AddItem()
        Dim tmpNode As TreeNode

        tmpNode = tvColumns.SelectedNode

        If lvSessions.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("btnAddNoSessMsg"), DISPLAYTEXT("btnAddNoSessTitle"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        ElseIf tmpNode IsNot Nothing Then
            AddSessionNodes(tmpNode)
            m_bSaved = False
            tmpNode.Expand()
        Else
            TPMessageBox(DISPLAYTEXT("btnAddNoColMsg"), DISPLAYTEXT("btnAddNoColTitle"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
        tmpNode = Nothing
    End Sub
    Private Sub RemoveItem()
        Dim index As Integer
        Dim sColumn As String

        If tvColumns.Nodes.Count = 0 Then
            Exit Sub
        End If
        ' Uppercased to match the entries in m_ColumnsList.
        If tvColumns.SelectedNode IsNot Nothing Then sColumn = tvColumns.SelectedNode.Text.ToUpper
        If tvColumns.Nodes.Count > 0 AndAlso tvColumns.SelectedNode IsNot Nothing Then
            If tvColumns.SelectedNode.Parent Is Nothing AndAlso m_ColumnsList.Contains(sColumn) Then
                If tvColumns.SelectedNode.Nodes.Count > 0 Then
                    'There are currently sessions in this column so ask the user if they are sure
                    If TPMessageBox(DISPLAYTEXT("btnRemoveRemColMsg"), DISPLAYTEXT("btnRemoveRemColTitle"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        m_ColumnsList.Remove(sColumn)
                        If Directory.Exists(PARTMERGEDATA & "\" & tvColumns.SelectedNode.Text) = True Then
                            Directory.Delete(PARTMERGEDATA & "\" & tvColumns.SelectedNode.Text, True)
                        End If
                        For index = 0 To tvColumns.SelectedNode.Nodes.Count - 1
                            RemoveSearchFieldFromList(tvColumns.SelectedNode.Nodes(index).Name)
                        Next
                        Dim iRemovedCount As Integer = tvColumns.SelectedNode.Nodes.Count
                        tvColumns.SelectedNode.Remove()
                        ' When no columns remain, the count is reset outright rather than reduced.
                        If tvColumns.Nodes.Count > 0 Then
                            m_SessionCount = m_SessionCount - iRemovedCount
                        Else
                            m_SessionCount = 0
                        End If
                    Else
                        Exit Sub
                    End If
                Else
                    m_ColumnsList.Remove(sColumn)
                    If Directory.Exists(PARTMERGEDATA & "\" & tvColumns.SelectedNode.Text) = True Then
                        Directory.Delete(PARTMERGEDATA & "\" & tvColumns.SelectedNode.Text, True)
                    End If
                    tvColumns.SelectedNode.Remove()
                End If
            Else
                'The node selected is a session that needs to be removed from
                'the tree.
                If Directory.Exists(PARTMERGEDATA & "\" & tvColumns.SelectedNode.Parent.Text & "\" & tvColumns.SelectedNode.Text) = True Then
                    Directory.Delete(PARTMERGEDATA & "\" & tvColumns.SelectedNode.Parent.Text & "\" & tvColumns.SelectedNode.Text, True)
                End If
                'Remove the session from the merge list
                RemoveSearchFieldFromList(tvColumns.SelectedNode.Name)
                tvColumns.SelectedNode.Remove()
                m_SessionCount = m_SessionCount - 1
            End If
        End If
        ' With no sessions left, the remembered search field is dropped.
        If m_SessionCount < 1 Then
            m_SearchField = ""
        End If
        'Keep track of unsaved changes
        m_bSaved = False
        'Update the drop down field list
        UpdateFieldsComboBox()
    End Sub
    Private Sub DeleteItem()
        If tvColumns.Nodes.Count > 0 Then
            If TPMessageBox(DISPLAYTEXT("btnClearMsg"), DISPLAYTEXT("btnClearTitle"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                m_ColumnsList.Clear()
                CleanupPartMergeSessions()
                tvColumns.Nodes.Clear()
                m_CommonFieldsList.Clear()
                m_FieldsList.Clear()
                m_SessionCount = 0
                cboFields.Items.Clear()
            End If
        End If
    End Sub

    Private Sub tbrAddRemove_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrAddRemove.ButtonClick
        ' Button indexes follow the designer order: add, remove, load, clear.
        Select Case tbrAddRemove.Buttons.IndexOf(e.Button)
            Case 0
                AddItem()
            Case 1
                RemoveItem()
            Case 2
                LoadSession()
            Case 3
                DeleteItem()
        End Select
    End Sub
    Private Sub txtColumn_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColumn.KeyUp
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
            AddColumn()
        End If
    End Sub
#End Region

End Class
End Namespace
