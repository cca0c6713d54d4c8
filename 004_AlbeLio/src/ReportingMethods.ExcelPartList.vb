' Builds an Excel workbook that lists the session's participants from TPSession.xml in the given
' folder, driving Excel through COM interop. The participant fields are joined into one
' tab-separated text block and pasted through the clipboard, so Excel splits them into columns
' under a header row. Empty columns are then hidden and the rest are auto-fitted. The progress
' bar, cancel flag and culture are shared with the main form, so each exit path resets the bar,
' releases the COM objects and restores the culture if SetCulture reported a change. With Bundled
' set, the workbook is saved to the bundle folder and closed; otherwise Excel is left open for the
' user.
Imports System.Globalization.CultureInfo
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.IO


Partial Public Module ReportingMethods

#Region " Reporting "
    Public Sub ExcelPartList(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim bChanged As Boolean

        Dim App As Excel.Application = New Excel.ApplicationClass
        ' The culture is aligned with Excel's UI language, and bChanged records whether
        ' RestoreCulture must run on the cancel exit and at the end.
        bChanged = SetCulture(App.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI))
        Dim xmlDoc As New XmlDocument
        Dim i, j, iSheetNo As Integer
        Dim iPcount, iPartNo As Integer
        Dim xmlService, xmlPart As XmlElement
        Dim Wsheet As Excel.Worksheet
        Dim xmlResult, xmlNew As XmlElement
        Dim plist As ParticipantList
        Dim sheetName As String
        m_frmMain.PBar.Value = 0
        Dim MyRange As Excel.Range
        Dim sheet As String
        Dim sheetVisible As String
        Dim HeadingSheet As String
        Dim colLetter As Integer
        Dim jIndex As String
        Dim iItem As Integer
        Dim strData As String
        Cursor.Current = Cursors.WaitCursor
        Try
            ' If the load fails, xmlDoc is set to Nothing and Excel quits, so the whole report
            ' block is skipped and only the cleanup at the end runs.
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            Language.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            xmlDoc = Nothing
            App.Quit()
        End Try
        If xmlDoc IsNot Nothing Then
            ' The participant list is filled from the document only when it holds no participants
            ' yet.
            If plist.HasParticipants = False Then
                FillPartInfo(plist, xmlDoc)
            End If
            App.Workbooks.Add()
            sheetName = CheckReportNameLength(DISPLAYTEXT("PListName"))
            ' The first default sheet is renamed to the report name and the second and third are
            ' hidden, so only the list sheet is visible.
            For iSheetNo = 1 To App.ActiveWorkbook.Sheets.Count
                If iSheetNo = 1 Then
                    sheet = App.ActiveWorkbook.Sheets(iSheetNo).name
                    App.ActiveWorkbook.Sheets(sheet).Name = sheetName
                    Continue For
                End If
                If iSheetNo = 2 Then
                    HeadingSheet = App.ActiveWorkbook.Sheets(iSheetNo).name
                    App.ActiveWorkbook.Sheets(HeadingSheet).Visible = False
                    Continue For
                End If
                If iSheetNo = 3 Then
                    sheetVisible = App.ActiveWorkbook.Sheets(iSheetNo).name
                    App.ActiveWorkbook.Sheets(sheetVisible).Visible = False
                End If
            Next
            ' Version strings above 11, such as "12.0", turn off the compatibility checker so a
            ' later save in an older format does not prompt.
            If Val(App.Version) > 11 Then
                App.ActiveWorkbook.CheckCompatibility = False
            End If
            Wsheet = App.ActiveWorkbook.Sheets(sheetName)
            Wsheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
            SetExcelFontFormat(Wsheet)
            ' The text format "@" keeps pasted values exactly as written, so Excel does not
            ' convert them to numbers or dates.
            Wsheet.Columns.NumberFormat = "@"
            MyRange = Wsheet.Range("A1:I1")
            With MyRange
                .HorizontalAlignment = Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("PListTitle")
                .Font.Bold = True
            End With
            MyRange = Wsheet.Range("A3:I3")
            With MyRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With
            MyRange = Wsheet.Range("A4:I4")
            With MyRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString() & " " & Now.ToShortTimeString()
                .Font.Bold = True
            End With
            ' The list is written only when participants exist and the session element has a
            ' participantlist child; otherwise the else branch writes a no-participants message.
            If plist.HasParticipants = True AndAlso xmlDoc.SelectSingleNode("session").SelectSingleNode("participantlist") IsNot Nothing Then
                iPartNo = plist.Participant.Length
                m_frmMain.PBar.Maximum = iPartNo
                iPcount = 0
                For j = 0 To UBound(plist.Participant)
                    iPcount += 1
                    Try
                        ' DoEvents lets the form process a cancel click, which sets
                        ' m_bCancelReport, before each participant is added.
                        m_frmMain.PBar.Value = iPcount
                        Application.DoEvents()
                        ' On cancel, the flag is reset for the next report and the workbook is
                        ' closed unsaved; then the same cleanup as the normal end runs before
                        ' leaving.
                        If m_bCancelReport Then
                            m_bCancelReport = False
                            App.ActiveWorkbook.Close(False)
                            App.Quit()
                            m_frmMain.PBar.Value = 0
                            ReleaseCOMObjects(MyRange)
                            ReleaseCOMObjects(Wsheet)
                            ReleaseCOMObjects(App)
                            xmlResult = Nothing : xmlNew = Nothing : xmlPart = Nothing : xmlService = Nothing : xmlDoc = Nothing : plist = Nothing
                            GC.Collect()
                            Cursor.Current = Cursors.Default
                            If bChanged Then
                                RestoreCulture()
                            End If
                            Exit Sub
                        End If
                    Catch
                    End Try
                    Application.DoEvents()

                    For i = 0 To plist.HeaderIndex.Count - 1
                        If plist.HeaderIndex(i) = DISPLAYTEXT("VoteWeight") Then
                            ' A vote weight whose numeric value is not above zero is written as
                            ' empty, so "0" or a blank becomes an empty cell.
                            strData = strData & IIf(Val(plist.Participant(j).Pfields(i)) > 0, plist.Participant(j).Pfields(i), "")
                        Else
                            strData = strData & plist.Participant(j).Pfields(i)
                        End If
                        ' Fields are tab-separated and each participant ends with a newline,
                        ' giving one pasted row per participant.
                        If i = plist.HeaderIndex.Count - 1 Then
                            strData &= vbNewLine
                        Else
                            strData &= vbTab
                        End If
                    Next

                Next

                For i = 0 To plist.HeaderIndex.Count - 1
                    If i = plist.HeaderIndex.Count - 1 Then
                        ' Tabs inside header names are removed so each name stays in one column
                        ' when the header is split on tabs.
                        jIndex = jIndex & plist.HeaderIndex(i).Replace(vbTab, "")
                    Else
                        jIndex = jIndex & plist.HeaderIndex(i).Replace(vbTab, "") & vbTab
                    End If
                Next

                If jIndex <> "" Then
                    ' The whole header line goes into A6 and TextToColumns splits it on tabs into
                    ' row 6.
                    Wsheet.Cells(6, 1).formular1c1 = jIndex
                    Wsheet.Cells(6, 1).TextToColumns(DataType:=Excel.XlTextParsingType.xlDelimited, _
                                    ConsecutiveDelimiter:=False, TAB:=True, Semicolon:=False)

                    ' The clipboard is cleared before and after, so the paste at A7 uses only this
                    ' text and leaves nothing behind; Excel splits the tab-separated rows into
                    ' columns.
                    Clipboard.SetDataObject("")
                    Clipboard.SetDataObject(strData)
                    Wsheet.Cells(7, 1).Select()
                    App.ActiveSheet.Paste()
                    Clipboard.SetDataObject("")

                End If

                For iItem = 1 To Wsheet.UsedRange.Columns.Count

                    ' Columns 1 to 26 map to a single letter, e.g. 3 gives "C". Above 26, (iItem -
                    ' 1) / 26 gives the first letter: for 28 it is about 1.04, and if
                    ' ReturnWholeNumber yields 1 the second letter is the 28 - 26 = 2nd, giving
                    ' "AB".
                    If iItem < 27 Then
                        strData = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", iItem, 1)
                    Else
                        colLetter = ReturnWholeNumber((iItem - 1) / 26)
                        strData = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", colLetter, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", iItem - 26 * colLetter, 1)
                    End If
                    ' The column's data rows, from row 7 to the last used row, are copied, and
                    ' their text is read back from the clipboard with line breaks removed to test
                    ' for any content.
                    Wsheet.Columns.Range(strData & CStr(7) & ":" & strData & CStr(Wsheet.UsedRange.Rows.Count)).Copy()
                    strData = Trim(Clipboard.GetDataObject.GetData("System.String", True))
                    strData = Replace(strData, vbNewLine, "")
                    ' A column with a header but no data is hidden; a column with data is
                    ' auto-fitted, with a minimum width of 10.
                    If strData = "" Then
                        If Wsheet.Cells(6, iItem).FormulaR1C1 <> "" Then
                            Wsheet.Columns(iItem).Hidden = True
                        End If

                    Else
                        Wsheet.Columns(iItem).AutoFit()
                        If Wsheet.Columns(iItem).Columnwidth < 10 Then
                            Wsheet.Columns(iItem).Columnwidth = 10
                        End If
                    End If

                    strData = ""
                    Clipboard.SetDataObject("")
                Next

                Wsheet.Rows(6).Font.Bold = True

                Wsheet.Cells(1, 1).Select()
                App.ActiveWindow.DisplayGridlines = False
                ' Page setup errors are ignored so the report is still produced if printer
                ' settings cannot be applied.
                Try
                    Wsheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                Catch
                End Try
                Try
                    Wsheet.PageSetup.CenterFooter = DISPLAYTEXT("Page")
                Catch ex As Exception
                End Try

                If Bundled Then
                    ' Excel versions below 12 save .xls in their default format. Newer versions in
                    ' compatibility mode save explicitly as Excel 8 .xls, and all others save
                    ' .xlsx. The file name is the bundle number.
                    If Val(App.Version) < 12 OrElse App.ActiveWorkbook.Excel8CompatibilityMode Then
                        If Val(App.Version) < 12 Then
                            App.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
                        Else
                            App.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
                        End If
                    Else
                        App.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
                    End If
                    App.ActiveWorkbook.Close()
                    App.Quit()
                Else
                    App.Visible = True
                End If
            Else
                ' This branch runs when there is no participant list: the message goes in A6 in
                ' colour index 9, and the first two columns are widened to 25.
                MyRange = Wsheet.Range("A6:I6")
                With MyRange
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("PListNoPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
                Wsheet.Columns(1).ColumnWidth = 25
                Wsheet.Columns(2).ColumnWidth = 25
                App.ActiveWindow.DisplayGridlines = False
                Try
                    Wsheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                Catch
                End Try
                Try
                    Wsheet.PageSetup.CenterFooter = DISPLAYTEXT("Page")
                Catch ex As Exception
                End Try

                If Bundled Then
                    If Val(App.Version) < 12 OrElse App.ActiveWorkbook.Excel8CompatibilityMode Then
                        If Val(App.Version) < 12 Then
                            App.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
                        Else
                            App.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
                        End If
                    Else
                        App.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
                    End If
                    App.ActiveWorkbook.Close()
                    App.Quit()
                Else
                    App.Visible = True
                End If
            End If
        End If
        m_frmMain.PBar.Value = 0

        ' This cleanup also runs after a failed load, so the COM references and the culture change
        ' are released on every path except cancel, which does its own cleanup.
        ReleaseCOMObjects(MyRange)
        ReleaseCOMObjects(Wsheet)
        ReleaseCOMObjects(App)

        xmlResult = Nothing : xmlNew = Nothing : xmlPart = Nothing : xmlService = Nothing : xmlDoc = Nothing : plist = Nothing
        GC.Collect()
        Cursor.Current = Cursors.Default
        If bChanged Then
            RestoreCulture()
        End If
    End Sub
#End Region
End Module
