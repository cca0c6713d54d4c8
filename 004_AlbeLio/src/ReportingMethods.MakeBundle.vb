' MakeBundle starts its own Excel instance, adds a new workbook and hides that workbook's second
' and third sheets. It then takes each .xls or .xlsx file in the user's Bundle folder, after
' sorting the list and dropping paths that no longer exist. For each one, it copies every visible
' sheet in front of the new workbook's first sheet, then closes and deletes the source file.
' Culture is switched for the Excel work and restored on the shared exit path, which also releases
' COM objects. CheckFileExistence rewrites the caller's array in place.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO.MemoryStream
Imports namespaceDraleZaPresentationsTools
Partial Public Module ReportingMethods

#Region "Bundle Reports"

    Public Function MakeBundle() As Boolean
        'record current culture setting and set culture to en-US
        Dim boolean_RestoreCulture As Boolean
        Dim xlApp As New Excel.ApplicationClass
        Dim xlSheet As Excel.Worksheet
        Dim iCount As Integer, I As Integer
        Dim sSavedFile As String
        Dim bFound As Boolean

        ' SetCulture receives the Excel UI language ID, and its Boolean result decides whether
        ' RestoreCulture runs at PROC_EXIT.
        boolean_RestoreCulture = SetCulture(xlApp.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI))

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        ' From here any runtime error shows a message and resumes at PROC_EXIT, so MakeBundle
        ' keeps its default return value of False.
        On Error GoTo PROC_ERR

        iCount = 1
        System.Windows.Forms.Application.DoEvents()

        'Add workbook in bundle
        xlApp.Workbooks.Add()
        Dim sBundle As String
        Dim saFiles() As String

        'hide worksheets that we don't need here
        Dim sFirst As String
        Dim sSecond As String
        Dim sThird As String


        Dim var As Object
        For I = 1 To xlApp.ActiveWorkbook.Sheets.Count
            Select Case I
                Case 1
                    sFirst = xlApp.ActiveWorkbook.Sheets().Item(I).name
                Case 2
                    sSecond = xlApp.ActiveWorkbook.Sheets(I).name
                    xlApp.ActiveWorkbook.Sheets(sSecond).Visible = False
                Case 3
                    sThird = xlApp.ActiveWorkbook.Sheets(I).name
                    xlApp.ActiveWorkbook.Sheets(sThird).Visible = False
            End Select
        Next I

        ' The count guards mean that with a single default sheet, sSecond and sThird stay unset
        ' and nothing is hidden.
        sFirst = xlApp.ActiveWorkbook.Sheets(1).name
        If xlApp.ActiveWorkbook.Sheets.Count > 1 Then sSecond = xlApp.ActiveWorkbook.Sheets(2).name
        If xlApp.ActiveWorkbook.Sheets.Count > 2 Then sThird = xlApp.ActiveWorkbook.Sheets(3).name
        If xlApp.ActiveWorkbook.Sheets.Count > 1 Then xlApp.ActiveWorkbook.Sheets(sSecond).Visible = False
        If xlApp.ActiveWorkbook.Sheets.Count > 2 Then xlApp.ActiveWorkbook.Sheets(sThird).Visible = False

        'Get available files and sort list of files
        If Not (System.IO.Directory.Exists(USERAPPDATA & "\bundle")) Then
            System.IO.Directory.CreateDirectory(USERAPPDATA & "\Bundle")
        End If
        ' GetFiles returns full paths, and the extension filter comes later, so every file in the
        ' folder is listed at this point.
        saFiles = System.IO.Directory.GetFiles(USERAPPDATA & "\Bundle\")
        ' Val reads the leading number of the version string, so "16.0" passes 16.
        ReturnSortedBundledReportList(saFiles, Val(xlApp.Version))

        ' Missing paths are removed here so that Open is not attempted on them.
        CheckFileExistence(saFiles)
        bFound = False
        Dim iSheetCount As Integer = 0
        Dim nTempFile As Integer
        If saFiles.Length > 0 Then
            For nTempFile = 0 To UBound(saFiles)
                bFound = False
                sBundle = saFiles(nTempFile)
                ' Both tests are needed because "xlsx" ends in "lsx"; for example, "r.XLSX" passes
                ' through LCase, but "r.xlsm" is skipped.
                If LCase(Right(saFiles(nTempFile), 3)) = "xls" OrElse LCase(Right(saFiles(nTempFile), 4)) = "xlsx" Then

                    sSavedFile = saFiles(nTempFile)

                    ' Only the bundle workbook is open in this fresh instance, so the opened file
                    ' is always Workbooks(2); closing it each pass keeps that index valid.
                    xlApp.Workbooks.Open(saFiles(nTempFile))

                    For J As Integer = 1 To xlApp.Workbooks(2).Sheets.Count
                        For iSheetCount = 1 To xlApp.Workbooks(1).Sheets.Count
                            If sFirst = xlApp.Workbooks(1).Sheets(iSheetCount).name Then
                                bFound = True
                            End If
                        Next iSheetCount
                        'First sheet in open workbook
                        If xlApp.Workbooks(2).Sheets(J).visible = True Then
                            If bFound = False Then
                                ' Each copy is inserted before the same anchor sheet, so sheets
                                ' keep their source order, and later files land after earlier
                                ' ones.
                                xlApp.Workbooks(2).Sheets(J).Copy(before:=xlApp.Workbooks(1).Sheets(sFirst))
                            Else
                                xlApp.Workbooks(2).Sheets(J).Copy(before:=xlApp.Workbooks(1).Sheets(sFirst))
                            End If
                        End If
                    Next J

                    If Val(xlApp.Version) > 11 Then
                        xlApp.Workbooks(2).Save()
                        xlApp.Workbooks(2).Close()
                        ' The file is deleted only when no "~$" owner file sits beside it; for
                        ' example, Bundle\r.xlsx is checked against Bundle\~$r.xlsx.
                        If Not System.IO.File.Exists(sSavedFile.Insert(sSavedFile.LastIndexOf("\") + 1, "~$")) Then System.IO.File.Delete(saFiles(nTempFile))
                    Else
                        ' For versions 11 and below, the source is closed without saving and
                        ' deleted unconditionally.
                        xlApp.Workbooks(2).Close()
                        System.IO.File.Delete(saFiles(nTempFile))
                    End If
                End If
                iCount = iCount + 1
            Next nTempFile
        End If

        If saFiles.Length > 0 Then
            ' The property name and value both come from DISPLAYTEXT and are stored as a string
            ' property.
            xlApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, OfficeConst.msoPropertyTypeString, DISPLAYTEXT("MkBundName"))
            ' Hiding the original first sheet leaves only the copied report sheets visible, and
            ' sheet 1 is then the first copied sheet.
            xlApp.ActiveWorkbook.Sheets(sFirst).Visible = False
            xlApp.ActiveWorkbook.Sheets(1).Select()
            xlApp.Visible = True
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
        System.Windows.Forms.Application.DoEvents()
        MakeBundle = True

PROC_EXIT:
        ' Both success and error paths reach this cleanup.
        ReleaseCOMObjects(xlApp)
        ReleaseCOMObjects(xlSheet)
        var = Nothing
        xlApp = Nothing
        xlSheet = Nothing

        'restore culture to what it was, if necessary
        If boolean_RestoreCulture Then RestoreCulture()
        Exit Function

PROC_ERR:
        MsgBox(Err.Number & " - " & Err.Description)
        Resume PROC_EXIT
    End Function

    '*****************************************************************************
    'CheckFileExistence()  - this function checks for existence of each bundle file
    '                        name stored in the array and only allows and array to
    '                        be built of existing files.
    '******************************************************************************
    Private Sub CheckFileExistence(ByRef saFiles() As String)

        ' Existing paths are collected first, then the caller's array is redimensioned to that
        ' count; when none exist, ReDim to -1 yields an empty array, so the caller's Length checks
        ' skip all work.
        Dim arFiles As New ArrayList

        'Check for existence of file
        For J As Integer = 0 To saFiles.Length - 1
            If System.IO.File.Exists(saFiles(J)) Then
                arFiles.Add(saFiles(J))
            End If
        Next J

        Dim nTempFile As Integer
        ReDim saFiles(arFiles.Count - 1)
        For nTempFile = 0 To arFiles.Count - 1
            saFiles(nTempFile) = CStr(arFiles(nTempFile))
        Next nTempFile

    End Sub


#End Region


End Module
