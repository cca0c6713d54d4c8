' Builds an attendance report in a new Excel workbook from the TPSession.xml file in the given
' folder. The session XML is loaded, participant data is filled in when the list has none, and the
' first sheet is renamed and used while sheets two and three are hidden. For slide-server sessions
' with participants, each participant becomes one tab-separated text row, pasted through the
' clipboard under a header row and ending in a styled attendance mark column; otherwise a
' no-participants message is written. The workbook is then either saved into the bundle folder and
' closed, or shown to the user. Every exit path (cancel, error or normal end) resets the progress
' bar and cursor, releases the COM objects and restores the culture if SetCulture changed it.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports AlbeLio.TPReportsOther

Partial Public Module ReportingMethods

#Region "Batch Methods"
#Region "Excel Methods"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ExcelAttendance
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub ExcelAttendance(ByVal Path As String, Optional ByVal Bundled As Boolean = False)

        Dim Range As Excel.Range
        Dim TheXWkSht As Excel.Worksheet
        Dim ExlApp As New Excel.Application
        Dim pList As TPReportsOther.ParticipantList
        Dim isSlideSRVRSession As Boolean
        Dim bCultureChanged As Boolean
        ' The culture is switched to match Excel's UI language, and the returned flag is kept so
        ' that the cancel path, the error path and the normal end each call RestoreCulture only
        ' when a change was made.
        bCultureChanged = SetCulture(ExlApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
        'Counters
        Dim i As Integer
        Dim maxCount As Integer
        Dim count As Integer
        Dim curCol As Integer
        Dim hdr As Integer
        ' Counts the table columns that get header formatting. It starts at 1 for the Device ID
        ' column, gains one for each matching name heading and one for the attendance column.
        Dim att2Check As Integer = 1

        'XML Variable
        Dim xmlReport As Xml.XmlDocument
        Dim pNode As Xml.XmlElement
        Dim cNode As Xml.XmlElement
        Dim sNode As Xml.XmlElement
        Dim gNode As Xml.XmlElement

        ''Strings
        Dim s As String = ""
        Dim attXHeader As String

        ''Excel Variables
        Dim ws1 As String
        Dim ws2 As String
        Dim ws3 As String

        ' Any exception in the report body reaches the Catch at the end, which quits Excel, cleans
        ' up and rethrows to the caller.
        Try
        xmlReport = New Xml.XmlDocument
        m_frmMain.PBar.Value = 0
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ''Load TPSession File
        Try
            ' Path is joined with a leading backslash, so it is expected without a trailing
            ' separator.
            xmlReport.Load(Path + "\TPSession.xml")
        Catch ex As Exception
            ' A load failure is shown in a message box and the report is skipped.
            Language.TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            ' Setting the document to Nothing skips the whole report below. Excel is quit here
            ' because no workbook has been opened yet, and cleanup still runs at the end of the
            ' sub.
            xmlReport = Nothing
            CType(ExlApp, Excel._Application).Quit()
        End Try
        If (Not xmlReport Is Nothing) Then
            'session node could have a participantlist node in the case of a slideserver session 
            isSlideSRVRSession = Not (xmlReport.SelectSingleNode("session").SelectSingleNode("participantlist") Is Nothing)

            'Build pList with Participant information, must similar to export, displays
            If Not pList.HasParticipants Then
                ' Participant data is only filled when the list has no participants yet, so data
                ' already loaded is reused.
                FillPartInfo(pList, xmlReport)
            End If

            ''Add Workbook
            ExlApp.Workbooks.Add()
            ''Set Worksheet Info
            'Needed to do this because when bundled the sheet name is very unpredictable so
            'we just make sure the sheet is the one we want if the report name is supplied in English
            Dim defTitle As String = CheckReportNameLength(Language.DISPLAYTEXT("AttTitle"))

            With ExlApp
                For curCol = 1 To CType(.ActiveWorkbook, Excel._Workbook).Sheets.Count
                    Select Case curCol
                        Case 1
                            ws1 = CStr(CType(.ActiveWorkbook, Excel._Workbook).Sheets(curCol).name)
                            'Had to add default title if lookup return blank 
                            'which was an issue when a blank template was loaded and ran through the batch
                            CType(.ActiveWorkbook, Excel._Workbook).Sheets(ws1).Name = defTitle
                        Case 2
                            ws2 = CStr(CType(.ActiveWorkbook, Excel._Workbook).Sheets(curCol).name)
                            CType(.ActiveWorkbook, Excel._Workbook).Sheets(ws2).Visible = False
                        Case 3
                            ws3 = CStr(CType(.ActiveWorkbook, Excel._Workbook).Sheets(curCol).name)
                            CType(.ActiveWorkbook, Excel._Workbook).Sheets(ws3).Visible = False
                        Case Else

                    End Select
                Next
                'Prevent compatibility checker Excel 2007 and above 
                If (Val(.Version) > 11) Then
                    CType(.ActiveWorkbook, Excel._Workbook).CheckCompatibility = False
                End If

                ''Set worksheet that can be used repeatedly
                TheXWkSht = CType(.ActiveWorkbook, Excel._Workbook).Sheets(defTitle)
                ''Export Session report
                With TheXWkSht
                    .Cells.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    SetExcelFontFormat(TheXWkSht)
                    'Force devID to string

                    .Columns.NumberFormat = "@"

                    ''Add Title Information
                    Range = .Range("A1:E1", Type.Missing)
                    ' The visible title uses the full display text, while the sheet name uses the
                    ' value returned by CheckReportNameLength.
                    With Range
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("AttTitle")
                        .Font.Bold = True
                    End With
                    'Session Name needs moved up to title position since 
                    'we'll have more than just a 1 line table of results
                    Range = .Range("A3:E3", Type.Missing)
                    With Range
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                        .Font.Bold = True
                    End With
                    Range = .Range("A4:E4", Type.Missing)
                    With Range
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                        .Font.Bold = True
                    End With
                    '' HEADER PREP for table
                    If (isSlideSRVRSession AndAlso pList.HasParticipants AndAlso Not (pList.Participant) Is Nothing) Then
                        maxCount = pList.Participant.Length
                        m_frmMain.PBar.Maximum = maxCount
                        count = 0
                        If (isSlideSRVRSession) Then
                            For i = 0 To UBound(pList.Participant)
                                count += 1
                                'Progress Bar accounting Cancel
                                Try
                                    ' DoEvents lets the UI handle a cancel click, which sets
                                    ' m_bCancelReport. The flag is reset so the next report is not
                                    ' cancelled, the workbook is closed without saving, and
                                    ' cleanup matches the normal end before the early exit. Any
                                    ' exception in this block is swallowed and the loop goes on.
                                    m_frmMain.PBar.Value = count
                                    System.Windows.Forms.Application.DoEvents()

                                    If (m_bCancelReport) Then
                                        m_bCancelReport = False
                                        CType(ExlApp.ActiveWorkbook, Excel._Workbook).Close(False)
                                        CType(ExlApp, Excel._Application).Quit()
                                        m_frmMain.PBar.Value = 0
                                        ReleaseCOMObjects(Range)
                                        ReleaseCOMObjects(TheXWkSht)
                                        ReleaseCOMObjects(ExlApp)
                                        pNode = Nothing
                                        cNode = Nothing
                                        sNode = Nothing
                                        gNode = Nothing
                                        xmlReport = Nothing
                                        pList = Nothing
                                        GC.Collect()
                                        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                                        If (bCultureChanged) Then
                                            RestoreCulture()
                                        End If

                                        Exit Sub
                                    End If
                                Catch
                                End Try
                                System.Windows.Forms.Application.DoEvents()
                                s = s + pList.Participant(i).ID + vbTab

                                'Participant reconstruction from ParticipantList or should we reconfigure the ParticipantList when created
                                For hdr = 0 To pList.HeaderIndex.Count - 1
                                    'Skip ID & Device ID (Gotten already so we don't add them again.
                                    If (pList.HeaderIndex(hdr) = Language.DISPLAYTEXT("User ID")) OrElse (pList.HeaderIndex(hdr) = Language.DISPLAYTEXT("Last Name")) OrElse (pList.HeaderIndex(hdr) = Language.DISPLAYTEXT("First Name")) Then
                                        ' Only the User ID, Last Name and First Name fields are
                                        ' copied, in HeaderIndex order. For example, headers of
                                        ' User ID, Email, Last Name and First Name give "ID, user,
                                        ' last, first", with Email dropped.
                                        s = s + pList.Participant(i).Pfields(hdr) + vbTab
                                    End If
                                    ' The row is closed on the last header. Only attended
                                    ' participants get the mark character and an extra tab, so for
                                    ' unattended rows the attendance column stays empty.
                                    If hdr = pList.HeaderIndex.Count - 1 Then
                                        If pList.Participant(i).Attended Then
                                            s = s + Chr(&HFC) & vbTab
                                        End If
                                        s += vbCrLf
                                    End If
                                Next

                            Next

                            ' The header is built in the same order as the rows. With all three
                            ' name headings present it is Device ID, User ID, Last Name, First
                            ' Name and the attendance heading, which makes att2Check 1 + 3 + 1 =
                            ' 5.
                            attXHeader = Language.DISPLAYTEXT("Device ID") & vbTab
                            For curCol = 0 To pList.HeaderIndex.Count - 1
                                If (pList.HeaderIndex(curCol) = Language.DISPLAYTEXT("User ID")) OrElse (pList.HeaderIndex(curCol) = Language.DISPLAYTEXT("Last Name")) OrElse (pList.HeaderIndex(curCol) = Language.DISPLAYTEXT("First Name")) Then
                                    ' Tabs inside a heading are removed so the heading cannot
                                    ' split into extra columns when the text is divided.
                                    attXHeader = attXHeader & pList.HeaderIndex(curCol).Replace(vbTab, "") & vbTab
                                    att2Check += 1
                                End If
                            Next
                            attXHeader += Language.DISPLAYTEXT("AttColHead")
                            att2Check += 1

                            ' The whole tab-joined header goes into A6 and TextToColumns spreads
                            ' it across row 6. Excel also keeps the tab-delimiter setting, so the
                            ' tab-separated text pasted below splits into columns too.
                            .Cells(6, 1).formular1c1 = attXHeader
                            .Cells(6, 1).TextToColumns(DataType:=Excel.XlTextParsingType.xlDelimited, _
                                                    ConsecutiveDelimiter:=False, _
                                                     TAB:=True, _
                                                     Semicolon:=False)
                            ' The participant rows are pasted as text starting at A7, one line per
                            ' participant. This replaces whatever the user had on the clipboard
                            ' and leaves it empty afterwards.
                            Clipboard.SetDataObject("")
                            Clipboard.SetDataObject(s)
                            .Cells(7, 1).Select()
                            ExlApp.ActiveSheet.Paste()
                            Clipboard.SetDataObject("")
                        End If

                        For curCol = 1 To .UsedRange.Columns.Count()
                            If curCol < 27 Then
                                s = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", curCol, 1)
                            End If
                            .Columns.Range(s & CStr(7) & ":" & s & CStr(.UsedRange.Rows.Count())).Copy()
                            s = Trim(CStr(Clipboard.GetDataObject.GetData("System.String", True)))
                            s = Replace(s, vbCrLf, "")
                            s = ""
                            Clipboard.SetDataObject("")
                        Next

                        ''Add some formatting for report table
                        If isSlideSRVRSession Then
                            ' Row 6 headings for columns 1 to att2Check are made bold with a
                            ' double bottom border. Every column except the last gets a fixed
                            ' width of 12.
                            For curCol = 1 To att2Check
                                Range = CType(.Cells(6, curCol), Excel.Range)
                                With Range
                                    .Font.Bold = True
                                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
                                    ' Letter lookup covers columns A to Z. With att2Check = 5 and
                                    ' 10 participants, the attendance range becomes E7:E16.
                                    If (curCol = att2Check) Then 'Last Column autofit and reset the field width so that it is selected and ready for formatting
                                        TheXWkSht.Columns(curCol).AutoFit()
                                        s = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ", curCol, 1)
                                        Range = CType(TheXWkSht.Range(s & CStr(7) & ":" & s & CStr(6 + count)), Excel.Range)

                                    Else
                                        TheXWkSht.Columns(curCol).ColumnWidth = 12
                                    End If
                                End With
                            Next
                            With Range
                                .Font.Size = 12
                                .Font.Name = "Wingdings"
                                .Font.Bold = True
                                .Font.ColorIndex = 50

                            End With
                        End If

                        ' Selecting A1 leaves the sheet scrolled to the top when it is shown.
                        .Cells(1, 1).Select()

                        ' Hide the Gridlines
                        ExlApp.ActiveWindow.DisplayGridlines = False

                        ' Page setup errors are ignored, so a failure to set orientation or the
                        ' footer does not abort the report.
                        Try
                            TheXWkSht.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                        Catch
                        End Try

                        Try
                            TheXWkSht.PageSetup.CenterFooter = Language.DISPLAYTEXT("Page")
                        Catch ex As Exception

                        End Try

                        ' In bundled mode the file is named after m_iReportBundNum in the Bundle
                        ' folder under USERAPPDATA, then the workbook is closed and Excel is quit.
                        ' Otherwise Excel is made visible and left open for the user.
                        If (Bundled) Then
                            'Adjust for Excel 2010
                            If (Val(ExlApp.Version) < 12 OrElse CType(ExlApp.ActiveWorkbook, Excel._Workbook).Excel8CompatibilityMode) Then
                                ' Versions below 12 save .xls in the default format. Newer
                                ' versions in Excel 8 compatibility mode save .xls with the
                                ' explicit xlExcel8 format, and all others save .xlsx.
                                If (Val(ExlApp.Version) < 12) Then
                                    CType(ExlApp.ActiveWorkbook, Excel._Workbook).SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                                Else
                                    CType(ExlApp.ActiveWorkbook, Excel._Workbook).SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                                End If

                            Else
                                CType(ExlApp.ActiveWorkbook, Excel._Workbook).SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                            End If
                            CType(ExlApp.ActiveWorkbook, Excel._Workbook).Close()
                            CType(ExlApp, Excel._Application).Quit()
                        Else
                            ExlApp.Visible = True
                        End If
                    Else
                        ' A session with no usable participant list gets this single merged
                        ' message row instead of the table. Page setup and save handling follow
                        ' the same rules as the table branch.
                        Range = .Range("A6:E6", Type.Missing)
                        With Range
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            .Merge()
                            .FormulaR1C1 = Language.DISPLAYTEXT("PListNoPart")
                            .Font.Bold = True
                            .Font.ColorIndex = 9
                        End With
                        .Columns(1).ColumnWidth = 25
                        .Columns(2).ColumnWidth = 25

                        ' Hide the Gridlines
                        ExlApp.ActiveWindow.DisplayGridlines = False

                        Try
                            TheXWkSht.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                        Catch
                        End Try

                        Try
                            TheXWkSht.PageSetup.CenterFooter = Language.DISPLAYTEXT("Page")
                        Catch ex As Exception

                        End Try

                        If (Bundled) Then
                            'Adjust for Excel 2010
                            If (Val(ExlApp.Version) < 12 OrElse CType(ExlApp.ActiveWorkbook, Excel._Workbook).Excel8CompatibilityMode) Then
                                If (Val(ExlApp.Version) < 12) Then
                                    CType(ExlApp.ActiveWorkbook, Excel._Workbook).SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                                Else
                                    CType(ExlApp.ActiveWorkbook, Excel._Workbook).SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", Excel.XlFileFormat.xlExcel8, , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                                End If

                            Else
                                CType(ExlApp.ActiveWorkbook, Excel._Workbook).SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx", , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                            End If
                            CType(ExlApp.ActiveWorkbook, Excel._Workbook).Close()
                            CType(ExlApp, Excel._Application).Quit()
                        Else
                            ExlApp.Visible = True
                        End If
                    End If
                End With
            End With
        End If
        Catch
            Try
                ' Alerts are turned off so that quitting does not prompt to save the unsaved
                ' workbook. A failure to quit is ignored so that the remaining cleanup still runs.
                ExlApp.DisplayAlerts = False
                CType(ExlApp, Excel._Application).Quit()
            Catch
            End Try
            m_frmMain.PBar.Value = 0
            ReleaseCOMObjects(Range)
            ReleaseCOMObjects(TheXWkSht)
            ReleaseCOMObjects(ExlApp)
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            If (bCultureChanged) Then
                RestoreCulture()
            End If
            ' The original exception is rethrown after cleanup, so callers still see the failure.
            Throw
        End Try

        m_frmMain.PBar.Value = 0
        'Release COM Objects
        ReleaseCOMObjects(Range)
        ReleaseCOMObjects(TheXWkSht)
        ReleaseCOMObjects(ExlApp)
        pNode = Nothing
        cNode = Nothing
        sNode = Nothing
        gNode = Nothing
        xmlReport = Nothing
        pList = Nothing
        GC.Collect()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        If (bCultureChanged) Then
            RestoreCulture()
        End If
    End Sub
#End Region
#End Region

End Module
