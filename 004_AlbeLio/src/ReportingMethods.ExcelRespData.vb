Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Partial Public Module ReportingMethods

#Region "Excel reports"

    Public Sub ExcelRespData(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        '**************************************************************
        'Purpose:   Exports individual participant responses to Excel
        '
        'Inputs:    Path - path of the TurningPoint XML session file
        '           Bundled - if bundling reports into an Excel workbook
        '
        'Outputs:   None
        '**************************************************************
        Dim rInfo As ReportInfo
        Dim oRespDataRange As Microsoft.Office.Interop.Excel.Range
        Dim pList As ParticipantList
        Dim xApp As New Microsoft.Office.Interop.Excel.Application
        ' The culture now matches Excel's UI language. Both exit paths must call RestoreCulture
        ' when this is True.
        Dim bCultureChanged As Boolean = SetCulture(xApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))  'set lang to the same as the Excel lang version
        Dim xDoc As New Xml.XmlDocument
        Dim xSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim sSheetName As String
        Dim l As Integer
        Dim i As Integer
        Dim iLine As Integer
        Dim ex As Exception

        Cursor.Current = Cursors.WaitCursor

        Try    'load the XML document
            xDoc.Load(Path & "\TPSession.xml")
        Catch ex
            Language.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            xApp.Quit()
            ReleaseCOMObjects(xApp)
            Cursor.Current = Cursors.Default
            If bCultureChanged Then RestoreCulture()
            Exit Sub
        End Try

        xApp.Workbooks.Add() 'no code lines work in XP without this

        Dim ResponseData As String = CheckReportNameLength(Language.DISPLAYTEXT("RespDataName"))

        'delete excess sheets
        For i = 1 To xApp.ActiveWorkbook.Sheets.Count
            ' Only the first three sheets are renamed or hidden. Any further default sheets stay
            ' visible.
            Select Case i
                Case 1 'select response data sheet and rename
                    sSheetName = xApp.ActiveWorkbook.Sheets(i).name
                    xApp.ActiveWorkbook.Sheets(sSheetName).Name = ResponseData
                Case 2 'select and hide participant sheet
                    sSheetName = xApp.ActiveWorkbook.Sheets(i).name
                    xApp.ActiveWorkbook.Sheets(sSheetName).Visible = False
                Case 3 'select data and type sheet and hide
                    sSheetName = xApp.ActiveWorkbook.Sheets(i).name
                    xApp.ActiveWorkbook.Sheets(sSheetName).Visible = False
            End Select
        Next 'i

        ' CheckCompatibility exists only from version 12 on.
        If Val(xApp.Version) > 11 Then
            xApp.ActiveWorkbook.CheckCompatibility = False
        End If

        ' The lookup uses the new name, so it must follow the rename loop.
        xSheet = xApp.ActiveWorkbook.Sheets(ResponseData)

        With xSheet
            ' Text format keeps answers exactly as typed, so Excel does not convert them to
            ' numbers or dates.
            .Cells.NumberFormat = "@" 'Make all cells Text
            .Cells.HorizontalAlignment = Excel.Constants.xlLeft
            SetExcelFontFormat(xSheet)
        End With

        ' Rows 1, 3 and 4 hold the title, session name and date, which are written later. Row 6
        ' also takes the no-data message.
        iLine = 6 'set first data insertion target row

        If Not pList.HasParticipants Then
            FillPartInfo(pList, xDoc)
        End If
        FillReportInfo(rInfo, xDoc, False, pList, frmMain.chkAnsLetters.CheckState, False)

        If rInfo.HasResponses Then 'continue if there are responses in the session
            If rInfo.PartResps.Length > 0 Then  'this check is probably redundant in this function
                m_frmMain.PBar.Maximum = rInfo.PartResps.Length
            Else
                m_frmMain.PBar.Maximum = 100
            End If

            For l = 0 To UBound(rInfo.PartResps) 'iterate through the participants' responses
                Try
                    ' Maximum equals the participant count, so l stays in range. Any failure only
                    ' costs the progress display.
                    m_frmMain.PBar.Value = l
                Catch
                End Try     'if # participants > 100; ok to just lose progress bar 09/02/2005
                ' DoEvents lets the cancel button set m_bCancelReport during the loop.
                System.Windows.Forms.Application.DoEvents()
                ' This cleanup mirrors the normal exit. Skipping the COM release would leave a
                ' hidden Excel process running. oRespDataRange is still Nothing at this point.
                If m_bCancelReport Then 'if user wants to cancel, do so now
                    m_bCancelReport = False
                    xApp.ActiveWorkbook.Close(False)
                    xApp.Quit()
                    m_frmMain.PBar.Value = 0
                    ReleaseCOMObjects(oRespDataRange)
                    ReleaseCOMObjects(xSheet)
                    ReleaseCOMObjects(xApp)
                    oRespDataRange = Nothing
                    xSheet = Nothing
                    xApp = Nothing
                    xDoc = Nothing
                    GC.Collect()
                    Cursor.Current = Cursors.Default
                    If bCultureChanged Then RestoreCulture()
                    Exit Sub
                End If

                ' The delimiter token becomes a tab first, so TextToColumns below splits on it.
                ' The remaining escape tokens turn back into punctuation that must stay inside one
                ' cell.
                rInfo.PartResps(l).Responses = Replace(rInfo.PartResps(l).Responses, "^/*|_DELIM4_|", Chr(9))
                rInfo.PartResps(l).Responses = Replace(rInfo.PartResps(l).Responses, "¤", ";")
                rInfo.PartResps(l).Responses = Replace(rInfo.PartResps(l).Responses, "§", ",")
                rInfo.PartResps(l).Responses = Replace(rInfo.PartResps(l).Responses, "¬", "/")
                rInfo.PartResps(l).Responses = Replace(rInfo.PartResps(l).Responses, "|smicln|", ";")
                rInfo.PartResps(l).Responses = Replace(rInfo.PartResps(l).Responses, "|cma|", ",")
                rInfo.PartResps(l).Responses = Replace(rInfo.PartResps(l).Responses, "|slsh|", "/")
                ' Device ID sits before the first tab, so it lands in column A and each answer
                ' goes into the following columns. CRLFs are stripped so the whole row stays in
                ' one cell before the split.
                xSheet.Cells(iLine, 1).formular1c1 = " (" & Language.DISPLAYTEXT("Device ID") & ": " & rInfo.PartResps(l).DeviceID & ") " & vbTab & Replace(rInfo.PartResps(l).Responses, vbCrLf, "")

                '09/06/2010 - add bold formatting to participant info line
                xSheet.Cells(iLine, 1).Font.Bold = True

                If Not rInfo.PartResps(l).Attended Then 'if not attended, set the row's font colour
                    ' Grey-index font marks participants who did not attend.
                    xSheet.Rows(iLine).font.colorindex = 48
                End If

                ' Tab is the only delimiter: Semicolon is False so restored semicolons stay in the
                ' cell. ConsecutiveDelimiter is False so an empty answer still takes its own
                ' column.
                xSheet.Cells(iLine, 1).TextToColumns(DataType:=XlTextParsingType.xlDelimited, ConsecutiveDelimiter:=False, TAB:=True, Semicolon:=False)
                iLine += 1
            Next 'l
        End If

        Try
            xSheet.UsedRange.FormulaR1C1 = xSheet.UsedRange.FormulaR1C1
        Catch
        End Try

        xSheet.Columns.AutoFit()
        xSheet.UsedRange.HorizontalAlignment = Excel.Constants.xlCenter

        ' Column A holds the participant line and stays left-aligned, while the answers are
        ' centred.
        xSheet.Columns(1).HorizontalAlignment = Excel.Constants.xlLeft

        ' Insert Title
        oRespDataRange = xSheet.Range("A1:I1")
        With oRespDataRange
            .HorizontalAlignment = Excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = Language.DISPLAYTEXT("RespDataTitle")
            .Font.Bold = True
        End With

        ' Insert Session Name
        oRespDataRange = xSheet.Range("A3:I3")
        With oRespDataRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = Language.DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With

        ' Insert Date Created
        oRespDataRange = xSheet.Range("A4:I4")
        With oRespDataRange
            .HorizontalAlignment = Excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = Language.DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True
        End With

        If Not rInfo.HasResponses Then
            '  Insert No Data if there are no data
            oRespDataRange = xSheet.Range("A6:I6")
            With oRespDataRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT("RespDataNoData")
                .Font.ColorIndex = 9    'set color to dark red
                .Font.Bold = True
            End With
        End If
        ' set page footer
        Try
            xSheet.PageSetup.CenterFooter = Language.DISPLAYTEXT("Page")
        Catch ex
        End Try

        ' Try and set the page orientation to Landscape
        Try
            xSheet.PageSetup.Orientation = XlPageOrientation.xlLandscape
        Catch
        End Try

        ' save the report type information in a hidden field
        xApp.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT("TurnRepType"), False, MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT("RespDataName"))

        If Bundled Then 'if bundlizing, save the report in TP Users\Bundle folder and get out of Excel
            ' Versions before 12 can only write .xls. A 12+ workbook in compatibility mode is
            ' saved explicitly as Excel 8.
            If Val(xApp.Version) < 12 OrElse xApp.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(xApp.Version) < 12 Then
                    ' Bundle files are named by m_iReportBundNum, so a repeated number targets the
                    ' same file.
                    xApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls", , , , , , XlSaveAsAccessMode.xlNoChange)
                Else
                    xApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xls", FileFormat:=XlFileFormat.xlExcel8, AccessMode:=XlSaveAsAccessMode.xlNoChange)
                End If
            Else
                xApp.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & CStr(m_iReportBundNum) & ".xlsx", AccessMode:=XlSaveAsAccessMode.xlNoChange)
            End If
            xApp.ActiveWorkbook.Close()
            xApp.Quit()
        Else 'show Excel and let user save the report
            xApp.Visible = True
        End If
        m_frmMain.PBar.Value = 0
        ReleaseCOMObjects(oRespDataRange)
        ReleaseCOMObjects(xSheet)
        ReleaseCOMObjects(xApp)

        oRespDataRange = Nothing
        xSheet = Nothing
        xApp = Nothing
        xDoc = Nothing

        GC.Collect()
        Cursor.Current = Cursors.Default
        If bCultureChanged Then RestoreCulture()
    End Sub

    ''' <summary>
    ''' This reverses UTF-16 code units, e.g. "abc" gives "cba". A surrogate pair would come out in
    ''' reversed order.
    ''' </summary>
    Public Function ReverseString(ByVal targetString As String) As String
        Dim reversedString() As Char
        reversedString = targetString.ToCharArray
        Array.Reverse(reversedString)
        Return New String(reversedString)
    End Function

#End Region 'EXCEL REPORTS

End Module
