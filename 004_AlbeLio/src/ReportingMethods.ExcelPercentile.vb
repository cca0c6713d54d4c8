' Builds an Excel percentile report from a saved session. It loads TPSession.xml from the given
' folder, fills participant and report data from it, and lists on the first worksheet, for each
' requested percentile, the participants whose score is above that percentile's threshold. Values
' is a semicolon-separated list of percentiles, and ShowPoints chooses total points over percent
' correct for both the thresholds and the listed scores. With Bundled set the workbook is saved to
' the bundle folder and Excel is closed; otherwise Excel is left open for the user. Both the
' normal end and the cancel exit release the COM objects and restore any culture switched at the
' start.
Imports System.Xml
Imports System.IO
Imports System.Drawing.Color
Imports System.Linq

Partial Public Module ReportingMethods

#Region "Percentile Report"

    ''' <summary>
    ''' Path is a folder, not a file: the session file name is appended to it. In bundled mode the
    ''' output file is named after m_iReportBundNum.
    ''' </summary>
    Public Sub ExcelPercentile(ByVal Path As String, ByVal Values As String, ByVal ShowPoints As Boolean, Optional ByVal Bundled As Boolean = False)

        'Initiate variables for MSXML classes
        Dim objExcel As New Microsoft.Office.Interop.Excel.ApplicationClass
        ' SetCulture receives Excel's UI language, and its result records whether the culture was
        ' switched, so RestoreCulture runs only in that case, on both the cancel exit and the
        ' normal exit.
        Dim bFormatChanged As Boolean = SetCulture(objExcel.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
        Dim xmlDoc As New XmlDocument
        Dim excelRange As Microsoft.Office.Interop.Excel.Range
        Dim excelSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim strSheet As String
        Dim i, j, h, z, mainRow, subRow As Integer
        Dim RI As ReportInfo
        Dim PartScore As Double
        Dim PercentileValue As Double
        ' Starts with one slot, which always serves as the next free slot while percentiles are
        ' parsed. The spare slot is trimmed off after parsing.
        Dim Percentiles As Double() = New Double(0) {}
        Dim PartList As ParticipantList

        Dim lstScores As New List(Of Double)
        Dim HideLastName As Boolean
        Dim HideFirstName As Boolean
        Dim bNorpt As Boolean
        ' Stays True until at least one participant is listed under at least one percentile. At
        ' the end it decides between showing a message and showing the result columns.
        Dim bNorptToAll As Boolean = True
        Dim strDyAdd As String
        Dim PercentileScore As Double
        Dim iSheet As Integer

        Try
            ' If the file cannot be loaded, xmlDoc is cleared, Excel is quit and no report is built.
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            xmlDoc = Nothing
            objExcel.Quit()
        End Try

        ' When loading failed, everything is skipped and control reaches ReleaseExcel directly.
        If Not xmlDoc Is Nothing Then

            ' The participant list is read from the session document only when it is still empty.
            If PartList.HasParticipants = False Then Call FillPartInfo(PartList, xmlDoc)
            Call FillReportInfo(RI, xmlDoc, True, PartList, frmMain.chkAnsLetters.CheckState, False)

            ' Both name columns are hidden at the end unless a listed participant has a non-empty
            ' name.
            HideLastName = True
            HideFirstName = True

            objExcel.Workbooks.Add()

            'Rename first three worksheets
            For iSheet = 1 To objExcel.ActiveWorkbook.Sheets.Count
                ' Only the first sheet holds the report. Sheets two and three are hidden, and any
                ' further sheets are left untouched.
                Select Case iSheet
                    Case 1
                        'Rename first sheet to Percentile
                        strSheet = objExcel.ActiveWorkbook.Sheets(iSheet).name
                        Dim PercentileName As String = CheckReportNameLength(DISPLAYTEXT("Percentiles"))
                        objExcel.ActiveWorkbook.Sheets(strSheet).Name = PercentileName
                        ' excelSheet is assigned only here, and every later write uses it.
                        excelSheet = objExcel.ActiveWorkbook.Sheets(PercentileName)
                    Case 2
                        'Hide second sheet
                        strSheet = objExcel.ActiveWorkbook.Sheets(iSheet).name
                        objExcel.ActiveWorkbook.Sheets(strSheet).Visible = False
                    Case 3
                        'Hide third sheet
                        strSheet = objExcel.ActiveWorkbook.Sheets(iSheet).name
                        objExcel.ActiveWorkbook.Sheets(strSheet).Visible = False
                End Select
            Next

            ' A version number above 11 has the CheckCompatibility property, which stops Excel
            ' from running its compatibility check when saving.
            If Val(objExcel.Version) > 11 Then objExcel.ActiveWorkbook.CheckCompatibility = False

            excelSheet.Cells.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            ' Text format ("@") keeps the IDs, names and scores written below as typed text
            ' instead of letting Excel convert them.
            excelSheet.Cells.NumberFormat = "@"
            Call SetExcelFontFormat(excelSheet)

            excelRange = excelSheet.Range("A:E", Type.Missing)
            excelRange.ColumnWidth = 15

            excelRange = excelSheet.Range("A1:E1") 'Apply to merged cell
            With excelRange
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("PercentileTitle")
                .Font.Bold = True
            End With

            excelRange = excelSheet.Range("A3:E3") 'Apply to merged cell
            With excelRange
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With

            excelRange = excelSheet.Range("A4:E4") 'Apply to merged cell
            With excelRange
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With

            ' Three outcomes: header row for results, a "no responses" message, or a "no gradeable
            ' questions" message. Only the first reaches the result rows.
            If RI.GradedQuesCnt > 0 AndAlso RI.HasResponses Then

                excelRange = excelSheet.Range("A6:A6", Type.Missing)
                With excelRange
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .Font.Bold = True
                    .FormulaR1C1 = DISPLAYTEXT("Device ID")
                End With

                excelRange = excelSheet.Range("B6:B6", Type.Missing)
                With excelRange
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .Font.Bold = True
                    .FormulaR1C1 = DISPLAYTEXT("Last Name")
                End With

                excelRange = excelSheet.Range("C6:C6", Type.Missing)
                With excelRange
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .Font.Bold = True
                    .FormulaR1C1 = DISPLAYTEXT("First Name")
                End With

                excelRange = excelSheet.Range("D6:D6", Type.Missing)
                With excelRange
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                    .Font.Bold = True
                    ' The column D heading matches the score kind that is written below it and
                    ' used for the thresholds.
                    If ShowPoints Then
                        .FormulaR1C1 = DISPLAYTEXT("TotPts")
                    Else
                        .FormulaR1C1 = DISPLAYTEXT("Tot%Cor")
                    End If
                End With

            ElseIf (Not RI.HasResponses) AndAlso RI.GradedQuesCnt > 0 Then
                'NO_RESPONSES_IN_PARTITION:  there are gradeable questions but no results; show merged cell
                excelRange = excelSheet.Range("A6:I6") 'Apply to merged cell
                With excelRange
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .Merge()
                    .FormulaR1C1 = DISPLAYTEXT("NoRespInPart")
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                End With

                excelSheet.Cells(1, 1).select()
                objExcel.ActiveWindow.DisplayGridlines = False

                'Save report as XLS if in Bundled mode to preserve layout
                If Bundled Then
                    ' Below version 12 the default save format is used with .xls. At 12 or later,
                    ' a workbook in compatibility mode is saved explicitly as Excel 8 .xls, and
                    ' any other workbook as .xlsx.
                    If Val(objExcel.Version) < 12 OrElse objExcel.ActiveWorkbook.Excel8CompatibilityMode = True Then
                        If Val(objExcel.Version) < 12 Then
                            objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls")
                        Else
                            objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls", Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8)
                        End If
                    Else
                        objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xlsx")
                    End If
                    objExcel.ActiveWorkbook.Close()
                    objExcel.Quit()
                Else
                    ' There is no jump here: because HasResponses is False, the results block
                    ' below is skipped and control still reaches ReleaseExcel.
                    objExcel.Visible = True
                End If

            Else 'NO_GRADED_QUESTIONS_IN_SESSION: participant results weren't taken; show merged cell
                excelRange = excelSheet.Range("A6:I6") 'Apply to merged cell
                With excelRange
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .Merge()
                    .Font.Bold = True
                    .Font.ColorIndex = 9
                    .FormulaR1C1 = DISPLAYTEXT("PercentileNoGradeable")
                End With

                excelSheet.Cells(1, 1).select()
                objExcel.ActiveWindow.DisplayGridlines = False

                'Save report as XLS if in Bundled mode to preserve layout
                If Bundled Then
                    If Val(objExcel.Version) < 12 OrElse objExcel.ActiveWorkbook.Excel8CompatibilityMode = True Then
                        If Val(objExcel.Version) < 12 Then
                            objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls")
                        Else
                            objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls", Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8)
                        End If
                    Else
                        objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xlsx")
                    End If
                    objExcel.ActiveWorkbook.Close()
                    objExcel.Quit()
                    ' Jumps past the results block, which needs graded questions.
                    GoTo ReleaseExcel
                Else
                    objExcel.Visible = True
                    GoTo ReleaseExcel
                End If
            End If

            ' Inside this block GradedQuesCnt is always above zero, because the
            ' no-graded-questions branch jumps past it. This makes the percent-correct division safe.
            If RI.HasResponses Then

                ' With no participants no rows are written. bNorptToAll stays True, and the
                ' message below is shown.
                If PartList.HasParticipants Then

                    'Resetting the percentile scores
                    m_frmMain.PBar.Value = 0

                    'Simplifying variables
                    subRow = 7

                    'Revise values to remove spaces
                    Values = Values.Replace(Chr(9), "").Replace(" ", "")

                    ' Example: " 90; 50;abc;100" becomes "90;50;abc;100" and splits into four
                    ' items, of which only 90 and 50 pass the check below.
                    Dim arrayPercentileValues() As String = Split(Values, ";")

                    'Since percentile scores are provided, we will need to convert the Values list into an array and sort from lowest to highest

                    For i = 0 To UBound(arrayPercentileValues)

                        ' Both bounds are exclusive, so 0 and 100 are dropped together with
                        ' non-numeric items. Duplicates are kept and produce repeated groups.
                        If IsNumeric(arrayPercentileValues(i)) AndAlso CDbl(arrayPercentileValues(i)) > 0 AndAlso CDbl(arrayPercentileValues(i)) < 100 Then
                            Percentiles(UBound(Percentiles)) = CDbl(arrayPercentileValues(i))
                            ReDim Preserve Percentiles(UBound(Percentiles) + 1)
                        End If

                    Next

                    ' With the example above, {90, 50, spare} becomes {90, 50}. If nothing was
                    ' accepted, the single spare slot is trimmed to an empty array, and the
                    ' percentile loop does not run.
                    ReDim Preserve Percentiles(UBound(Percentiles) - 1) 'Removes the last element in the array

                    Array.Sort(Of Double)(Percentiles) 'Sorts the values in the percentile array

                    'Clear old values
                    strDyAdd = "{"
                    ' Collects one rounded score per response, forming the population the
                    ' thresholds are computed from. Example: CTotal 7 of 8 graded questions gives
                    ' 87.5.
                    For h = 0 To RI.PartResps.Length - 1

                        If ShowPoints Then
                            lstScores.Add(Math.Round(RI.PartResps(h).PTotal, 2))
                        Else
                            lstScores.Add(Math.Round(RI.PartResps(h).CTotal / RI.GradedQuesCnt * 100, 2))
                        End If

                    Next

                    ' The bar advances once per participant for each percentile. A failure setting
                    ' the maximum is ignored so that the report still runs.
                    Try
                        'The part below is getting the total number of columns, they keep +1
                        m_frmMain.PBar.Maximum = (Percentiles.Length * (PartList.DeviceIDList.Count))
                        System.Windows.Forms.Application.DoEvents()
                    Catch exIgnore As Exception
                    End Try

                    For z = 0 To UBound(Percentiles)

                        Try
                            ' The cancel flag is checked once per percentile. It is reset, and the
                            ' workbook is closed unsaved with the same cleanup as ReleaseExcel
                            ' before leaving.
                            If m_bCancelReport = True Then
                                m_bCancelReport = False
                                objExcel.ActiveWorkbook.Close(False)
                                objExcel.Quit()
                                'Release Excel objects
                                m_frmMain.PBar.Value = 0
                                ReleaseCOMObjects(excelRange)
                                ReleaseCOMObjects(excelSheet)
                                ReleaseCOMObjects(objExcel)
                                excelRange = Nothing
                                excelSheet = Nothing
                                objExcel = Nothing

                                'Releasing the MSXML classes
                                xmlDoc = Nothing

                                System.GC.Collect()
                                System.Windows.Forms.Cursor.Current = Cursors.Default

                                If bFormatChanged Then RestoreCulture()

                                Exit Sub
                            End If
                        Catch : End Try

                        ' Percentiles was sorted ascending, so indexing from the end handles the
                        ' highest first. With {50, 90}: z=0 gives 90, z=1 gives 50.
                        PercentileValue = Percentiles(UBound(Percentiles) - z)

                        ' mainRow is kept for this percentile's heading, and participant rows
                        ' start one row below it.
                        mainRow = subRow
                        subRow += 1

                        PartScore = 0
                        bNorpt = False

                        excelRange = excelSheet.Range("I1:I1") 'Store percentile value
                        ' The threshold is derived from the full score list. Every participant is
                        ' then compared against it.
                        PercentileScore = ReturnPercentileValue(PercentileValue, lstScores)
                        excelRange.Clear()

                        For j = 0 To PartList.Participant.Length - 1

                            ' h is reused here as the participant's position in the report's
                            ' device list. Participants whose ID is not found are skipped but
                            ' still advance the bar.
                            h = RI.DeviceIDList.IndexOf(PartList.Participant(j).ID)

                            If h >= 0 Then

                                If ShowPoints Then
                                    PartScore = Math.Round(RI.PartResps(h).PTotal, 2)
                                Else
                                    ' Uses the same rounding and formula as lstScores, so scores
                                    ' and the threshold are compared on the same scale.
                                    PartScore = Math.Round(RI.PartResps(h).CTotal / RI.GradedQuesCnt * 100, 2)
                                End If

                                ' Only scores strictly above the threshold are listed, so a
                                ' participant exactly at it is left out.
                                If PartScore > PercentileScore Then
                                    bNorpt = True
                                    bNorptToAll = False
                                    If (PartList.Participant(j).LastName <> "") Then HideLastName = False
                                    If (PartList.Participant(j).FirstName <> "") Then HideFirstName = False

                                    excelRange = excelSheet.Range("A" & subRow & ":A" & subRow) 'Apply to merged cell
                                    With excelRange
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                        .FormulaR1C1 = PartList.Participant(j).ID
                                    End With

                                    excelRange = excelSheet.Range("B" & subRow & ":B" & subRow)  'Apply to merged cell
                                    With excelRange
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                        .FormulaR1C1 = PartList.Participant(j).LastName
                                    End With

                                    excelRange = excelSheet.Range("C" & subRow & ":C" & subRow)  'Apply to merged cell
                                    With excelRange
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                        .FormulaR1C1 = PartList.Participant(j).FirstName
                                    End With

                                    excelRange = excelSheet.Range("D" & subRow & ":D" & subRow)  'Apply to merged cell
                                    With excelRange
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                                        If ShowPoints Then
                                            .FormulaR1C1 = PartScore
                                        Else
                                            ' In percent mode the value is written as text with a
                                            ' trailing percent sign. In points mode the rounded
                                            ' number itself is written.
                                            .FormulaR1C1 = CStr(PartScore) & "%"
                                        End If
                                    End With
                                    subRow += 1
                                End If
                            End If

                            ' One step per participant per percentile, whether or not the
                            ' participant was listed.
                            m_frmMain.PBar.Increment(1)

                        Next

                        If bNorpt Then

                            excelRange = excelSheet.Range("A" & mainRow & ":D" & mainRow)  'Apply to merged cell
                            With excelRange
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                .Merge()
                                .Font.Bold = True
                                .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin, Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic, Type.Missing) 'Add border
                                .Interior.ColorIndex = 24
                                ' Whole numbers outside 11–13 take their suffix from the last
                                ' digit: 21 gives "21st" and 42 gives "42nd", while 12 and 62.5
                                ' get "th".
                                If PercentileValue = CInt(PercentileValue) AndAlso (PercentileValue < 11 OrElse PercentileValue > 13) Then
                                    Select Case Right(PercentileValue, 1)
                                        Case 1
                                            strDyAdd = "st"
                                        Case 2
                                            strDyAdd = "nd"
                                        Case 3
                                            strDyAdd = "rd"
                                        Case Else
                                            strDyAdd = "th"
                                    End Select
                                Else
                                    strDyAdd = "th"
                                End If
                                .FormulaR1C1 = CStr(PercentileValue) & strDyAdd & " " & DISPLAYTEXT("Percentile")

                            End With
                            ' Leaves one empty row between this group and the next heading.
                            subRow += 1
                        Else
                            ' No one was above this threshold, so the reserved heading row is
                            ' handed back to the next percentile.
                            subRow = mainRow
                        End If

                    Next

                End If


                ' No rows were written for any percentile. The column headers in row 6 are wiped
                ' and replaced by one merged message.
                If bNorptToAll Then
                    excelRange = excelSheet.Range("A6:I6")
                    With excelRange
                        .ClearContents()
                        .Font.ColorIndex = 9
                        .Merge()
                        .Font.Bold = True

                        ' Equal minimum and maximum mean every participant had the same score, so
                        ' no one can be above any threshold. An empty list falls to the general
                        ' "no results" message.
                        If lstScores.Count > 0 AndAlso lstScores.Min() = lstScores.Max() Then
                            .FormulaR1C1 = DISPLAYTEXT("PercentileSameScore")
                        Else
                            .FormulaR1C1 = DISPLAYTEXT("PercentileNoResults")
                        End If

                    End With
                Else
                    ' A name column is hidden only when no listed participant had a value for it.
                    If HideLastName Then excelSheet.Columns("B").Hidden = True
                    If HideFirstName Then excelSheet.Columns("C").Hidden = True
                End If

                excelSheet.Cells(1, 1).select()
                objExcel.ActiveWindow.DisplayGridlines = False

                'Releasing Excel objects
                If Bundled Then

                    ' Same save-format choice as in the message branches above.
                    If Val(objExcel.Version) < 12 OrElse objExcel.ActiveWorkbook.Excel8CompatibilityMode = True Then
                        If Val(objExcel.Version) < 12 Then
                            objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls")
                        Else
                            objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls", Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8)
                        End If
                    Else
                        objExcel.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xlsx")
                    End If
                    objExcel.ActiveWorkbook.Close()
                    objExcel.Quit()
                Else
                    objExcel.Visible = True
                End If

            End If

        End If

' Reached by the GoTo jumps, by falling through after the other branches, and after a failed load.
ReleaseExcel:
        'Release Excel objects
        m_frmMain.PBar.Value = 0
        ReleaseCOMObjects(excelRange)
        ReleaseCOMObjects(excelSheet)
        ReleaseCOMObjects(objExcel)
        excelRange = Nothing
        excelSheet = Nothing
        objExcel = Nothing

        'Releasing the MSXML classes
        xmlDoc = Nothing

        ' Forces a collection after the references are dropped, so the released COM wrappers are
        ' cleaned up now.
        System.GC.Collect()
        System.Windows.Forms.Cursor.Current = Cursors.Default

        If bFormatChanged Then RestoreCulture()

    End Sub

#End Region

End Module
