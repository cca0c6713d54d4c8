' Builds an Excel workbook of scoring statistics for one session, read from TPSession.xml in the
' given folder. It writes a title block, then the mean, median and mode of percent correct, then
' one table row per participant comparing that participant's percent with the mean and the median.
' Data flows from the XML through FillPartInfo and FillReportInfo into ParticipantList and
' ReportInfo, then ReturnStatistic, then a tab-delimited string that is pasted through the
' clipboard. The work also uses the module-level progress bar, the m_bCancelReport flag,
' m_sSessionName and m_iReportBundNum. Excel is started first so the culture can follow its UI
' language.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Module ReportingMethods

#Region "Excel Reports"

    ''' <summary>
    ''' Path is the session folder holding TPSession.xml. When Bundled is True the workbook is saved
    ''' into the bundle folder and Excel is closed; otherwise Excel is made visible with the report
    ''' open.
    ''' </summary>
    Public Sub ExcelScoringStatistics(ByVal Path As String, _
    Optional ByVal Bundled As Boolean = False)
        ' Local constant matching Excel's landscape page orientation, used by the page setup step
        ' near the end.
        Const xlLandscape As Integer = 2
        ' ReportInfo and Part are filled from the XML further down; ReportInfo.PartResps is
        ' indexed in step with Part.Participant.
        Dim ReportInfo As TPReportsOther.ReportInfo
        Dim xlApp As Excel.Application
        Dim xlSheet As Excel.Worksheet
        Dim xlRange As Excel.Range
        Dim xlElem As XmlElement
        Dim xlChoicesElem As XmlElement
        Dim lnElem As XmlElement
        Dim rxElem As XmlElement
        Dim Part As TPReportsOther.ParticipantList
        Dim bCultureChanged As Boolean
        Dim sPasteData As String
        Dim sPartColRange As String
        Dim sPartTextColRange As String
        Dim sHeadColRange As String
        Dim dMean As Double
        Dim dMedian As Double
        Dim dPartPercent As Double
        Dim nSCount As Integer
        Dim nHeadCount As Integer
        Dim nSheet As Integer
        Dim nPartIndex As Integer
        Dim xmlDoc As XmlDocument

        ' Excel has to be running before SetCulture, because the culture is taken from Excel's UI
        ' language.
        xlApp = New Excel.Application
        ' bCultureChanged records whether SetCulture changed the culture. Both exit paths call
        ' RestoreCulture only in that case.
        bCultureChanged = SetCulture(xlApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
        ' On a load failure xmlDoc becomes Nothing, the whole report block is skipped and only the
        ' shared cleanup at the end runs.
        xmlDoc = New XmlDocument

        ' The wait cursor stays until one of the two cleanup blocks sets it back to the default.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' A load failure is shown to the user, Excel is quit and no report is made.
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            ' The full exception text is shown so the user can see why the session file could not
            ' be read.
            Language.TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            xmlDoc = Nothing
            xlApp.Quit()
        End Try

        If Not xmlDoc Is Nothing Then
            Try
                ' Failures here are swallowed, so a missing "questions" node leaves xlElem as
                ' Nothing and the count read is skipped.
                xlElem = xmlDoc.DocumentElement.SelectSingleNode("questions")
            Catch

            End Try
            If Not xlElem Is Nothing Then
                Try
                    ' With Option Strict Off the attribute string is converted implicitly; if the
                    ' conversion throws, the error is ignored and nSCount stays 0.
                    nSCount = xlElem.GetAttribute("count")
                Catch Ex As Exception
                End Try
            End If

            ' The number of sheets in a new workbook comes from Excel's own settings, so the loop
            ' below works on whatever count exists.
            xlApp.Workbooks.Add()
            Dim name As String

            ' The same name is used to rename the first sheet and later to fetch it back, so both
            ' places must agree.
            name = CheckReportNameLength(Language.DISPLAYTEXT("Stats"))

            Dim i As Integer
            'There is always three sheets
            For i = 1 To xlApp.ActiveWorkbook.Sheets.Count
                ' Sheet 1 becomes the report sheet and sheets 2 and 3 are hidden. Any sheets
                ' beyond the third are left alone, and with fewer sheets the missing cases simply
                ' never run.
                Select Case i
                    Case 1
                        Dim MsgName As String
                        MsgName = xlApp.ActiveWorkbook.Sheets(i).name
                        xlApp.ActiveWorkbook.Sheets(MsgName).Name = name
                    Case 2
                        Dim NpName As String
                        NpName = xlApp.ActiveWorkbook.Sheets(i).name
                        xlApp.ActiveWorkbook.Sheets(NpName).Visible = False
                    Case 3
                        Dim SuName As String
                        SuName = xlApp.ActiveWorkbook.Sheets(i).name
                        xlApp.ActiveWorkbook.Sheets(SuName).Visible = False
                End Select
            Next

            ' Val reads the leading number of the version string, so "12.0" gives 12. From that
            ' point on, the compatibility checker is turned off so saving does not stop to ask the
            ' user.
            If Val(xlApp.Version) > 11 Then
                xlApp.ActiveWorkbook.CheckCompatibility = False
            End If

            xlSheet = xlApp.ActiveWorkbook.Sheets(name)

            'Set cell format
            xlSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
            ' Font formatting is applied to the whole sheet before any content is written.
            SetExcelFontFormat(xlSheet)

            'Insert Report Title, Session Name, and Date Created info
            xlRange = xlSheet.Range("A1:H1")
            ' Rows 1, 3 and 4 are each merged across A:H and hold the title, the session name and
            ' the creation time.
            With xlRange
                .HorizontalAlignment = Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("StatsTitle")
                .Font.Bold = True
            End With

            xlRange = xlSheet.Range("A3:H3")
            With xlRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With

            xlRange = xlSheet.Range("A4:H4")
            With xlRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & _
                                Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With

            ' Participant data is loaded from the XML only when Part does not already hold
            ' participants. The check just below decides which of the three branches is written.
            If Part.HasParticipants = False Then
                FillPartInfo(Part, xmlDoc)
            End If

            If Part.HasParticipants = True Then
                ' The progress bar is shared with the main form and is reset at the start and at
                ' every exit.
                m_frmMain.PBar.Value = 0

                'Fill the report information object
                Call FillReportInfo(ReportInfo, xmlDoc, True, Part, frmMain.chkAnsLetters.CheckState, False)
                ' Each of the three failure cases (no responses, no graded questions, no
                ' participant list) writes one message into A6:I6 instead of the table.
                If ReportInfo.HasResponses = True Then
                    ' A graded question count above zero is also what keeps the per-participant
                    ' percent below from dividing by zero.
                    If ReportInfo.GradedQuesCnt > 0 Then
                        'Insert mean
                        xlRange = xlSheet.Range("A7:A7")
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            ' dMean is kept for the per-participant comparisons in the loop below,
                            ' not only for this cell.
                            dMean = ReturnStatistic(ReportInfo, "Mean")
                            .FormulaR1C1 = Language.DISPLAYTEXT("StatsMean") & " " & Language.DISPLAYTEXT("SelfAssCor") & " %" & ":"
                            .Font.Bold = True
                        End With

                        'Insert mean number
                        xlRange = xlSheet.Range("B7:B7")
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            dMean = ReturnStatistic(ReportInfo, "Mean")
                            ' The number is turned into text using the current culture, which
                            ' SetCulture may have changed, so 72.5 becomes "72.5% " with that
                            ' culture's decimal separator.
                            .FormulaR1C1 = dMean & "% "
                            .Font.Bold = True
                        End With

                        'Insert median
                        xlRange = xlSheet.Range("A8:A8")
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            .FormulaR1C1 = Language.DISPLAYTEXT("StatsMedian") & " " & Language.DISPLAYTEXT("SelfAssCor") & " %" & ":"
                            .Font.Bold = True
                        End With

                        'Insert median number
                        xlRange = xlSheet.Range("B8:B8")
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            dMedian = ReturnStatistic(ReportInfo, "Median")
                            .FormulaR1C1 = dMedian & "% "
                            .Font.Bold = True
                        End With

                        'Insert mode
                        xlRange = xlSheet.Range("A9:A9")
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            .FormulaR1C1 = Language.DISPLAYTEXT("StatsMode") & " " & Language.DISPLAYTEXT("SelfAssCor") & " %" & ":"
                            .Font.Bold = True
                        End With

                        'Insert Mode
                        xlRange = xlSheet.Range("B9:B9")
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            ' The mode is written straight into the cell and is not used in any
                            ' comparison.
                            .FormulaR1C1 = ReturnStatistic(ReportInfo, "Mode") & "%"
                            .Font.Bold = True
                        End With

                        'Set the max for the counter
                        m_frmMain.PBar.Maximum = Part.Participant.Length

                        'This will keep track of the alignment an column needing to be center aligned
                        nHeadCount = 2

                        'This will keep track of the data range that needs to be pasted into excel
                        sPasteData = Language.DISPLAYTEXT("Device ID") & vbTab & Language.DISPLAYTEXT("User ID") & vbTab

                        ' Last Name and First Name columns appear only when the participant list
                        ' has those headers. nHeadCount counts the text columns: 2 fixed ones plus
                        ' 0 to 2 name columns.
                        If Part.HeaderIndex.Contains(Language.DISPLAYTEXT("Last Name")) Then
                            sPasteData = sPasteData + (Language.DISPLAYTEXT("Last Name") & vbTab)
                            nHeadCount = nHeadCount + 1
                        End If


                        If Part.HeaderIndex.Contains(Language.DISPLAYTEXT("First Name")) Then
                            sPasteData = sPasteData + (Language.DISPLAYTEXT("First Name") & vbTab)
                            nHeadCount = nHeadCount + 1
                        End If

                        ' The three numeric columns always follow the text columns, and the header
                        ' line ends with a line break so Excel pastes each participant on a new
                        ' row.
                        sPasteData = sPasteData + (Language.DISPLAYTEXT("Tot%Cor") & vbTab & _
                                Language.DISPLAYTEXT("StatsVsMean") & vbTab & _
                                Language.DISPLAYTEXT("StatsVsMedian") & vbCrLf)

                        ' Column letters come from nHeadCount. With no name columns (2): last
                        ' column "E", last text column "B", first numeric column "C". With both
                        ' name columns (4): "G", "D" and "E". The table always has nHeadCount + 3
                        ' columns.
                        sHeadColRange = Mid("DEFG", nHeadCount, 1)
                        sPartColRange = Mid("ABCD", nHeadCount, 1)
                        sPartTextColRange = Mid("ABCDE", nHeadCount + 1, 1)

                        'Start pasting in data from the 12th row
                        nSheet = 12

                        ' Participant index nPartIndex also selects
                        ' ReportInfo.PartResps(nPartIndex), so both arrays must list participants
                        ' in the same order.
                        For nPartIndex = 0 To UBound(Part.Participant)
                            'This updates the progress bar
                            m_frmMain.PBar.Value = nPartIndex

                            'This lets windows know that we need time to do some processing
                            System.Windows.Forms.Application.DoEvents()

                            'If the user decides to cancel the report stop all processing
                            If m_bCancelReport = True Then
                                ' The flag is cleared so the next report does not stop at once.
                                ' The workbook is closed without saving, and the same cleanup as
                                ' the normal exit runs before returning.
                                m_bCancelReport = False
                                xlApp.ActiveWorkbook.Close(False)
                                'Quit the Excel application 
                                xlApp.Quit()
                                m_frmMain.PBar.Value = 0

                                'Clean things up
                                ReleaseCOMObjects(xlRange)
                                ReleaseCOMObjects(xlSheet)
                                ReleaseCOMObjects(xlApp)
                                xlRange = Nothing
                                xlSheet = Nothing
                                xlApp = Nothing
                                xlElem = Nothing
                                xlChoicesElem = Nothing
                                rxElem = Nothing
                                lnElem = Nothing
                                xmlDoc = Nothing
                                GC.Collect()
                                Cursor.Current = Cursors.Default
                                If bCultureChanged = True Then RestoreCulture()
                                Exit Sub
                            End If

                            'Start pasting in data from the 12th row
                            xlRange = xlSheet.Range("A" & nSheet & ":" & sHeadColRange & nSheet)
                            With xlRange
                                ' Row 12 is even, so the first, third, fifth participant rows and
                                ' so on get colour index 24. Text format keeps the pasted IDs and
                                ' signed percentages as typed instead of letting Excel convert
                                ' them.
                                If nSheet Mod 2 = 0 Then .Interior.ColorIndex = 24
                                .NumberFormat = "@"
                            End With

                            ' Empty fields become "-" so every row has the same number of
                            ' tab-separated cells as the header.
                            If Not Part.Participant(nPartIndex).ID = "" Then
                                sPasteData = sPasteData & Part.Participant(nPartIndex).ID & vbTab
                            Else
                                sPasteData = sPasteData & "-" + vbTab
                            End If

                            If Not Part.Participant(nPartIndex).UserData = "" Then
                                sPasteData = sPasteData & Part.Participant(nPartIndex).UserData & vbTab
                            Else
                                sPasteData = sPasteData & "-" + vbTab
                            End If

                            ' This uses the same header test as the header line, so the name cells
                            ' line up under their headings.
                            If Part.HeaderIndex.Contains(Language.DISPLAYTEXT("Last Name")) = True Then
                                If Not Part.Participant(nPartIndex).LastName = "" Then
                                    sPasteData = sPasteData & Part.Participant(nPartIndex).LastName & vbTab
                                Else
                                    sPasteData = sPasteData & "-" + vbTab
                                End If
                            End If

                            If Part.HeaderIndex.Contains(Language.DISPLAYTEXT("First Name")) = True Then
                                If Not Part.Participant(nPartIndex).FirstName = "" Then
                                    sPasteData = sPasteData & Part.Participant(nPartIndex).FirstName & vbTab
                                Else
                                    sPasteData = sPasteData & "-" + vbTab
                                End If
                            End If

                            ' Percent correct is CTotal over graded questions, rounded to 2
                            ' places: 7 of 8 gives 87.5, and 2 of 3 gives 66.67.
                            dPartPercent = Math.Round((CDbl(ReportInfo.PartResps(nPartIndex).CTotal) / CDbl(ReportInfo.GradedQuesCnt)) * 100, 2)
                            sPasteData = sPasteData & dPartPercent & "%" + vbTab

                            ' The sign is written explicitly. A difference of zero gives "0%", a
                            ' negative value already carries "-" from ToString, and a positive one
                            ' gets "+". For example, 87.5 against a mean of 72.5 gives "+15%".
                            If dPartPercent - dMean = 0 Then
                                sPasteData = sPasteData & "0" & "%" & vbTab
                            Else
                                If (dPartPercent - dMean).ToString.Contains("-") Then
                                    sPasteData = sPasteData & (dPartPercent - dMean) & "%" + vbTab
                                Else
                                    sPasteData = sPasteData & "+" & (dPartPercent - dMean) & "%" + vbTab
                                End If
                            End If


                            ' Same comparison against the median. This is the last cell, so it
                            ' ends the row with a line break.
                            If dPartPercent - dMedian = 0 Then
                                sPasteData = sPasteData & "0" & "%" & vbCrLf
                            Else
                                If (dPartPercent - dMedian).ToString.Contains("-") Then
                                    sPasteData = sPasteData & (dPartPercent - dMedian) & "%" + vbCrLf
                                Else
                                    sPasteData = sPasteData & "+" & (dPartPercent - dMedian) & "%" + vbCrLf
                                End If
                            End If

                            ' After the loop nSheet is one past the last data row, which is why
                            ' the ranges below use nSheet - 1.
                            nSheet = nSheet + 1
                        Next

                        'Add pasted data to spreadsheet
                        Clipboard.SetDataObject("")
                        ' The user's clipboard contents are replaced here and cleared after the
                        ' paste.
                        Clipboard.SetDataObject(sPasteData)
                        ' Pasting at A11 puts the header line in row 11 and participants from row
                        ' 12 on, matching the rows formatted in the loop.
                        xlSheet.Cells(11, 1).numberformat = "@"
                        xlSheet.Cells(11, 1).select()
                        xlSheet.Rows(11, Type.Missing).Entirerow.font.bold = True
                        xlSheet.Rows(11, Type.Missing).HorizontalAlignment = Excel.Constants.xlCenter
                        xlApp.ActiveSheet.paste()
                        Clipboard.SetDataObject("")

                        'Outline the data
                        xlRange = xlSheet.Range("A12:" & sHeadColRange & nSheet - 1)
                        ' The border covers data rows only, not the header. With 30 participants
                        ' nSheet ends at 42 and the range is A12:E41 when there are no name
                        ' columns.
                        With xlRange
                            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
                            .Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin
                            .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                        End With

                        'This sets the horizontal alignment for the participant text columns
                        xlRange = xlSheet.Range("A12:" & sPartColRange & nSheet - 1)
                        ' Text columns run from A to the last text column and are left-aligned.
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                        End With

                        'This aligns all numbers to the right
                        xlRange = xlSheet.Range(sPartTextColRange & "12:" & sHeadColRange & nSheet - 1)
                        ' Numeric columns run from the first numeric column to the last column and
                        ' are right-aligned.
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlRight
                        End With

                        'Set the width of the report columns
                        xlRange = xlSheet.Range("A1:" & sHeadColRange & "1")
                        ' Width 20 is set for every table column by using a one-row range across
                        ' them.
                        With xlRange
                            .ColumnWidth = 20
                        End With

                    Else
                        'Error Message: No gradeable questions to fill out the report
                        xlRange = xlSheet.Range("A6:I6")
                        ' The message is written in bold with font colour index 9.
                        With xlRange
                            .HorizontalAlignment = Excel.Constants.xlLeft
                            .Merge()
                            .FormulaR1C1 = Language.DISPLAYTEXT("PercentileNoGradeable")
                            .Font.Bold = True
                            .Font.ColorIndex = 9
                        End With
                    End If
                Else
                    'Error Message: Not enough participant responses to fill out the report
                    xlRange = xlSheet.Range("A6:I6")
                    With xlRange
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .Merge()
                        .FormulaR1C1 = Language.DISPLAYTEXT("NoRespInPart")
                        .Font.Bold = True
                        .Font.ColorIndex = 9
                    End With
                End If
            Else
                'Error Message: Not a participant list in the session
                xlRange = xlSheet.Range("A6:I6")
                With xlRange
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = Language.DISPLAYTEXT("PResNoPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With
            End If

            ' This applies to the active window, which shows the report sheet renamed above.
            xlApp.ActiveWindow.DisplayGridlines = False
            ' Any failure while setting page orientation or the footer is ignored, and the report
            ' still completes.
            Try
                xlSheet.PageSetup.Orientation = xlLandscape
            Catch
            End Try

            Try
                xlSheet.PageSetup.CenterFooter = Language.DISPLAYTEXT("Page")
            Catch ex As Exception
            End Try

            ' Before Excel 12, or when the workbook is in compatibility mode, the file is saved as
            ' .xls, with the format stated explicitly for Excel 12 and later. Otherwise it is
            ' saved as .xlsx. The file name is the bundle number under USERAPPDATA\Bundle.
            If Bundled = True Then
                If Val(xlApp.Version) < 12 OrElse _
                   xlApp.ActiveWorkbook.Excel8CompatibilityMode = True Then
                    If Val(xlApp.Version) < 12 Then
                        xlApp.ActiveWorkbook.SaveAs(FileName:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                    Else
                        xlApp.ActiveWorkbook.SaveAs(FileName:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", FileFormat:=Excel.XlFileFormat.xlExcel8)
                    End If
                Else
                    xlApp.ActiveWorkbook.SaveAs(FileName:=USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
                End If
                xlApp.ActiveWorkbook.Close()
                xlApp.Quit()
            Else
                ' In the unbundled case Excel stays running for the user, and only this code's
                ' references to it are released below.
                xlApp.Visible = True
            End If
        End If
        ' Shared cleanup for the normal path and the load-failure path; the cancel path inside the
        ' loop repeats it.
        m_frmMain.PBar.Value = 0

        'Clean things up
        ReleaseCOMObjects(xlRange)
        ReleaseCOMObjects(xlSheet)
        ReleaseCOMObjects(xlApp)
        xlRange = Nothing
        xlSheet = Nothing
        xlApp = Nothing
        xlElem = Nothing
        xlChoicesElem = Nothing
        rxElem = Nothing
        lnElem = Nothing
        xmlDoc = Nothing
        ' References are set to Nothing before collecting, so the COM wrappers can be freed and
        ' Excel can exit once it is no longer in use.
        GC.Collect()
        Cursor.Current = Cursors.Default
        If bCultureChanged = True Then RestoreCulture()
    End Sub

#End Region

End Module
