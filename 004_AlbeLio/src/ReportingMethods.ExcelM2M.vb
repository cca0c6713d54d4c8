' Builds an Excel report of the M2M (type "M") questions in the session file TPSession.xml, which
' it loads from the given folder. It sets up a visible report sheet and a hidden TempData sheet,
' writes a title block, then draws one line chart for each non-empty m2mdata response, reading the
' chart values from a TempData column. A shared progress bar and cancel flag on the main form are
' updated and checked once per question. It ends by either saving to the bundle folder and
' quitting Excel, or leaving Excel visible. The load-failure, cancel and normal exits each release
' the COM objects, reset the cursor and restore the culture if SetCulture changed it.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Collections.Generic
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Array
Imports System.Reflection
Imports System.IO
Partial Public Module ReportingMethods

    ''' <summary>
    ''' Path is the folder that holds TPSession.xml. Bundled chooses between saving the workbook to
    ''' the bundle folder and handing the open workbook to the user.
    ''' </summary>
    Public Sub ExcelM2M(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim count As Integer
        Dim j As Integer
        Dim ChartM2M As ChartObject
        Dim iWholeSeconds As Integer
        Dim sTempData As String
        Dim xlApp As New Excel.Application
        Dim xlM2MSheet As Excel.Worksheet
        Dim xlTempSheet As Excel.Worksheet
        Dim xlM2MRange As Excel.Range
        Dim xlM2MSeries As Excel.Series
        ' SetCulture is given Excel's UI language ID, and its Boolean result is kept so that each
        ' exit path knows whether to call RestoreCulture.
        Dim bCultureChanged As Boolean = SetCulture(xlApp.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI))
        Dim strLetters As String
        Dim SheetCount As Integer
        Dim bM2M As Boolean = False
        Dim xmlSessionReport As New System.Xml.XmlDocument
        Dim xmlQuestionsElement As System.Xml.XmlElement
        Dim xmlQuestionNode As System.Xml.XmlElement
        Dim xmlResponseRecord As System.Xml.XmlElement
        Dim sReportName As String
        Dim sSheetName1 As String
        Dim sSheetName2 As String
        Dim sSheetName3 As String
        Dim iChartIndex As Integer
        Dim iNewM2Mvalue As Long
        Dim iNewM2Mincrement As Integer
        Dim tokArray() As String
        Dim tokPtCount As Integer
        Dim sToken As String
        strLetters = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' j counts the charts drawn so far, and chart j writes its values into TempData column j +
        ' 1.
        j = 0
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        'Check for Session file
        Try
            ' If the file is missing or malformed, the exception text is shown and Excel is quit
            ' before anything is built.
            xmlSessionReport.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            TPMessageBox(ex.ToString, "DraleZa", _
                                          MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                          MessageBoxDefaultButton.Button1)
            xlApp.Quit()
            ReleaseCOMObjects(xlApp)
            xlApp = Nothing
            GC.Collect()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            If bCultureChanged Then RestoreCulture()
            Exit Sub
        End Try
        ' If there is no questions element, bM2M stays False and only the no-data message is
        ' written further down.
        xmlQuestionsElement = xmlSessionReport.DocumentElement.SelectSingleNode("questions")
        'Check there is at least a single M2M question
        If xmlQuestionsElement IsNot Nothing Then
            For Each xmlQuestionNode In xmlQuestionsElement.ChildNodes
                If xmlQuestionNode.GetAttribute("type") = "M" Then
                    bM2M = True
                    Exit For
                End If
            Next
        End If
        xlApp.Workbooks.Add()
        sReportName = CheckReportNameLength(DISPLAYTEXT.Item("M2MName"))
        ' A new workbook can have just one sheet, so a second one is added after the last sheet to
        ' guarantee a sheet 2 for TempData.
        If xlApp.ActiveWorkbook.Sheets.Count < 2 Then
            xlTempSheet = xlApp.ActiveWorkbook.Sheets.Add(, xlApp.ActiveWorkbook.Worksheets(xlApp.ActiveWorkbook.Sheets.Count), , )
        End If
        ' Sheet 1 becomes the report sheet, sheet 2 becomes the hidden TempData sheet and sheet 3,
        ' if it exists, is hidden. Any sheets beyond the third are left as they are.
        For SheetCount = 1 To xlApp.ActiveWorkbook.Sheets.Count
            Select Case SheetCount
                Case 1   'Rename Worksheet
                    sSheetName1 = xlApp.ActiveWorkbook.Sheets(SheetCount).name
                    xlApp.ActiveWorkbook.Sheets(sSheetName1).Name = sReportName
                Case 2
                    sSheetName2 = xlApp.ActiveWorkbook.Sheets(SheetCount).name
                    xlApp.ActiveWorkbook.Sheets(sSheetName2).Name = "TempData"
                    Try   'Hide Sheet
                        xlApp.ActiveWorkbook.Sheets("TempData").Visible = False
                        xlTempSheet = xlApp.ActiveWorkbook.Sheets("TempData")
                    Catch ex As Exception
                        ' If hiding the sheet by its new name fails, it is hidden by index
                        ' instead.
                        xlApp.ActiveWorkbook.Sheets(2).Visible = False
                    End Try
                Case 3
                    sSheetName3 = xlApp.ActiveWorkbook.Sheets(SheetCount).name
                    xlApp.ActiveWorkbook.Sheets(sSheetName3).Visible = False
            End Select
        Next
        ' Val reads the leading number of a version string such as "16.0". From version 12 on, the
        ' compatibility checker is switched off so that saving in the older .xls format does not
        ' raise a prompt.
        If Val(xlApp.Version) > 11 Then
            xlApp.ActiveWorkbook.CheckCompatibility = False
        End If
        'Draw M2M worksheet
        xlM2MSheet = xlApp.ActiveWorkbook.Sheets(sReportName)
        SetExcelFontFormat(xlM2MSheet)
        'Create M2M Report Title
        xlM2MRange = xlM2MSheet.Range("A1:I1")
        With xlM2MRange
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT.Item("M2MTitle")
            .Font.Bold = True
        End With
        'Create M2M Session name 
        xlM2MRange = xlM2MSheet.Range("A3:I3")
        With xlM2MRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT.Item("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With
        'Create M2M Date text
        xlM2MRange = xlM2MSheet.Range("A4:I4")
        With xlM2MRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT.Item("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With
        If bM2M Then
            'Create M2M Charts 
            SheetCount = 6
            iChartIndex = 1
            iNewM2Mvalue = SheetCount - 1
            iNewM2Mincrement = CInt(SheetCount * 12.875)
            ' The bar's maximum comes from the count attribute, but iChartIndex moves once per
            ' chart drawn and not once per question. Any exception from setting the bar or from
            ' the cancel cleanup is swallowed by the empty Catch, and the loop goes on.
            count = CInt(Val(xmlQuestionsElement.GetAttribute("count")))
            m_frmMain.PBar.Maximum = count
            For Each xmlQuestionNode In xmlQuestionsElement.ChildNodes
                Try
                    m_frmMain.PBar.Value = iChartIndex
                    System.Windows.Forms.Application.DoEvents()
                    ' The flag is reset before exiting so that the next report does not start out
                    ' cancelled. The workbook is closed without saving.
                    If m_bCancelReport = True Then
                        m_bCancelReport = False
                        xlApp.ActiveWorkbook.Close(False)
                        xlApp.Quit()
                        m_frmMain.PBar.Value = 0
                        ReleaseCOMObjects(xlM2MRange)
                        ReleaseCOMObjects(xlM2MSheet)
                        ReleaseCOMObjects(xlApp)
                        ReleaseCOMObjects(ChartM2M)
                        xlApp = Nothing : xlM2MSheet = Nothing : xlM2MRange = Nothing : ChartM2M = Nothing : xlM2MSeries = Nothing
                        GC.Collect()
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        If bCultureChanged Then RestoreCulture()
                        Exit Sub
                    End If
                Catch
                End Try
                System.Windows.Forms.Application.DoEvents()
                sTempData = xmlQuestionNode.GetAttribute("type")
                If xmlQuestionNode.GetAttribute("type") = "M" Then
                    ' Only child elements of responses that are named m2mdata and have non-empty
                    ' text produce a chart. Other response nodes are skipped.
                    For Each xmlResponseRecord In xmlQuestionNode.SelectSingleNode("responses")
                        If xmlResponseRecord.Name = "m2mdata" Then
                            If xmlResponseRecord.InnerText <> "" Then
                                j += 1
                                ' Each chart is 600 by 300 points, placed 10 points from the left
                                ' at the row offset computed for it.
                                ChartM2M = xlM2MSheet.ChartObjects.Add(10, iNewM2Mincrement, 600, 300)
                                With ChartM2M
                                    .Chart.ChartType = XlChartType.xlLine
                                    .Chart.HasLegend = False
                                    ' Pointing the chart at A1 gives it a first series, whose
                                    ' values are replaced with the TempData range below.
                                    .Chart.SetSourceData(xlM2MSheet.Range("A1"))
                                    xlM2MSeries = .Chart.SeriesCollection(1)
                                    ' The first character is dropped, commas become periods, and
                                    ' tabs become the separator. Commas are converted before tabs
                                    ' so that decimal commas are not split as separators. For
                                    ' example, a tab followed by "1,5", a tab and "2" becomes
                                    ' "1.5,2", which splits into "1.5" and "2".
                                    sToken = xmlResponseRecord.InnerText.Substring(1)
                                    sToken = sToken.Replace(",", ".")
                                    sToken = Replace(sToken, Chr(9), Chr(44))
                                    tokArray = Split(sToken, Chr(44))
                                    sTempData = "={" & Trim(sToken) & "}"
                                    For tokPtCount = 0 To UBound(tokArray)
                                        With xlTempSheet
                                            ' Each chart writes its trace to its own TempData
                                            ' column, B for the first chart, C for the second, and
                                            ' so on.
                                            .Cells(tokPtCount + 1, j + 1).FormulaR1C1 = tokArray(tokPtCount)
                                        End With
                                    Next
                                    ' With two tokens and j = 1, the series values are TempData
                                    ' B1:B2.
                                    xlM2MSeries.Values = xlTempSheet.Range(xlTempSheet.Cells(1, j + 1), xlTempSheet.Cells(UBound(tokArray) + 1, j + 1))
                                    With .Chart.SeriesCollection(1).Border
                                        .ColorIndex = 57
                                        .Weight = Excel.XlBorderWeight.xlThick
                                        .LineStyle = Excel.XlLineStyle.xlContinuous
                                    End With
                                    With .Chart.SeriesCollection(1)
                                        ' The series has no markers.
                                        .MarkerBackgroundColorIndex = Excel.XlColorIndex.xlColorIndexNone
                                        .MarkerForegroundColorIndex = Excel.XlColorIndex.xlColorIndexNone
                                        .MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleNone
                                        .Smooth = False
                                        .MarkerSize = 3
                                        .Shadow = False
                                    End With
                                    With .Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).Border
                                        .Weight = Excel.XlBorderWeight.xlHairline
                                        .LineStyle = Excel.Constants.xlAutomatic
                                    End With
                                    With .Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                                        .MajorTickMark = Excel.XlTickMark.xlTickMarkOutside
                                        .MinorTickMark = Excel.XlTickMark.xlTickMarkNone
                                        .TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNone
                                    End With
                                    .Chart.HasTitle = True
                                    .Chart.ChartTitle.Characters.Text = xmlQuestionNode.SelectSingleNode("alias").InnerText.Replace(vbVerticalTab, " ").Replace(vbTab, "  ")
                                    .Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
                                    Dim x As String = ""
                                    ' The counter is treated as tenths of a second. For example,
                                    ' 1234 gives 123.4 s, which is Int(2.06) = 2 minutes and 123.4
                                    ' Mod 60 = 3.4 seconds. A missing counter gives Val("") = 0,
                                    ' and the axis title stays empty.
                                    Dim minutes As Integer = Int(Val(xmlResponseRecord.GetAttribute("counter")) / 10 / 60)
                                    Dim seconds As Double = (Val(xmlResponseRecord.GetAttribute("counter")) / 10) Mod 60
                                    iWholeSeconds = CInt(Int(seconds))
                                    ' CStr formats with the current culture, so the seconds text
                                    ' is cut at whichever decimal separator appears, "." or ",".
                                    If CStr(seconds).Contains(".") Then
                                        iWholeSeconds = CInt(CStr(seconds).Remove(seconds.ToString.IndexOf(".")))
                                    End If
                                    If CStr(seconds).Contains(",") Then
                                        iWholeSeconds = CInt(CStr(seconds).Remove(seconds.ToString.IndexOf(",")))
                                    End If
                                    ' Odd whole seconds are rounded down to even, so the 3 from
                                    ' the example becomes 2 and the axis reads 2 minutes and 2
                                    ' seconds in the display texts.
                                    If iWholeSeconds Mod 2 <> 0 Then iWholeSeconds = iWholeSeconds - 1
                                    ' The singular text is used only when the count is exactly 1.
                                    ' The "and" text is inserted only when both minutes and
                                    ' seconds are present.
                                    If minutes > 0 Then x = minutes & IIf(minutes = 1, " " & DISPLAYTEXT.Item("M2MMin"), " " & DISPLAYTEXT.Item("M2MMins"))
                                    If iWholeSeconds > 0 Then
                                        If x <> "" Then x += " " & DISPLAYTEXT.Item("M2MAnd") & " "
                                        x += iWholeSeconds & IIf(iWholeSeconds = 1, " " & DISPLAYTEXT.Item("M2MSec"), " " & DISPLAYTEXT.Item("M2MSecs"))
                                    End If
                                    .Chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = x
                                    .Chart.PlotArea.Border.LineStyle = Excel.XlLineStyle.xlLineStyleNone
                                    .Chart.PlotArea.Interior.ColorIndex = Excel.XlColorIndex.xlColorIndexNone
                                    ' Make sure there is enough space before the next chart
                                    If SheetCount - iNewM2Mvalue < 17 Then
                                        SheetCount = SheetCount + 28 - (SheetCount - iNewM2Mvalue)
                                    End If
                                    iNewM2Mincrement = CInt(SheetCount * 12.875)
                                    iNewM2Mvalue = SheetCount - 1
                                    SheetCount = SheetCount + 2
                                    iChartIndex = iChartIndex + 1
                                End With
                            End If
                        End If
                    Next
                End If
            Next
            ' SheetCount is reused as a 1-based index over the sheet's drawing objects, which
            ' gives each chart rounded corners and a shadow.
            For SheetCount = 1 To xlM2MSheet.DrawingObjects.Count
                With xlM2MSheet.DrawingObjects(SheetCount)
                    .RoundedCorners = True
                    .Shadow = True
                End With
            Next
        Else
            'Data
            xlM2MRange = xlM2MSheet.Range("A7:I7")
            With xlM2MRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT.Item("M2MNoData")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If
        Try
            ' A failure to set the page footer is ignored, so the report is still produced.
            xlM2MSheet.PageSetup.CenterFooter = CType(DISPLAYTEXT.Item("Page"), String)
        Catch ex As Exception
        End Try
        ' The workbook is tagged with a custom string property. Its name is the TurnRepType
        ' display text and its value is the M2MName display text.
        xlApp.ActiveWorkbook.CustomDocumentProperties.Add(DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, DISPLAYTEXT("M2MName"))
        xlApp.ActiveWindow.DisplayGridlines = False
        Try
            xlM2MSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        Catch
        End Try
        If Bundled Then
            ' Before version 12 the workbook is saved as .xls in the default format. From version
            ' 12 on, a workbook in compatibility mode is saved as .xls with the explicit xlExcel8
            ' format, and any other workbook is saved as .xlsx. The file is named after the bundle
            ' number.
            If Val(xlApp.Version) < 12 OrElse xlApp.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(xlApp.Version) < 12 Then
                    xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                Else
                    xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", XlFileFormat.xlExcel8)
                End If
            Else
                xlApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
            End If
            ' A bundled workbook is closed after saving and Excel is quit. Otherwise Excel is left
            ' visible and open for the user.
            xlApp.ActiveWorkbook.Close()
            xlApp.Quit()
        Else
            xlApp.Visible = True
        End If
        m_frmMain.PBar.Value = 0
        System.Windows.Forms.Application.DoEvents()
        ' ChartM2M is still Nothing here when no chart was drawn. The references are then set to
        ' Nothing and collected so that the Excel process can end.
        ReleaseCOMObjects(xlM2MRange)
        ReleaseCOMObjects(xlM2MSheet)
        ReleaseCOMObjects(xlApp)
        ReleaseCOMObjects(ChartM2M)
        xlApp = Nothing : xlM2MSheet = Nothing : xlM2MRange = Nothing : ChartM2M = Nothing : xlM2MSeries = Nothing
        GC.Collect()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If bCultureChanged Then RestoreCulture()
    End Sub


End Module
