' Builds an Excel worksheet that lists every participant question and comment recorded in a
' session's TPSession.xml file. The session XML is loaded first, and the participant list is
' filled from it if empty, so that device IDs can later be shown as first and last names. Title,
' session name and creation time go at the top, followed by one row block per feedback entry.
' Bundled reports are saved under the bundle folder and Excel is quit. Otherwise the workbook is
' left open in a visible Excel.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Xml

Imports excel = Microsoft.Office.Interop.Excel
Imports System.IO


Partial Public Module ReportingMethods

    'ExcelPartQC(String_path, Optional Boolean_bundle = False)
    'PURPOSE: Generates participant questions and comments for a batch data set.
    'RESULT: Peforms all needed file operations internally. If individual, file is saved and shown. If bundled, file is saved and NOT shown.
    'RETURN: None
    '
    Public Sub ExcelPartQC(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        Dim bCultureSet As Boolean
        Dim i, iQandAcount, iCountH As Integer
        Dim xmldoc As System.Xml.XmlDocument
        Dim app As New excel.Application
        Dim xfeed, xnode As System.Xml.XmlElement
        Dim tr As excel.Range
        Dim hd As System.Xml.XmlElement
        Dim ws As excel.Worksheet
        Dim hdFeed As System.Xml.XmlElement
        Dim ptParticipantList As TPReportsOther.ParticipantList


        ' The thread culture follows Excel's UI language; bCultureSet records whether it changed,
        ' so every exit path, including the load failure below, calls RestoreCulture only in that
        ' case.
        bCultureSet = SetCulture(app.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
        xmldoc = New System.Xml.XmlDocument

        'Change the mouse cursor to let the user know we're working
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Load the XML doc
        Try
            ' On a load failure the sub shows the exception, quits and releases Excel, and resets
            ' the cursor and culture before returning, since nothing has been written yet.
            xmldoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            app.Quit()
            ReleaseCOMObjects(app)
            app = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If bCultureSet Then RestoreCulture()
            Exit Sub
        End Try

        'Populate scoring information (for first name and last name)
        With ptParticipantList
            ' The participant list is filled only when it has no participants, so an already
            ' filled list is reused as is.
            If Not .HasParticipants Then
                FillPartInfo(ptParticipantList, xmldoc)
            End If
        End With


        app.Workbooks.Add()
        Dim shName As String = CheckReportNameLength(DISPLAYTEXT("PartQCName"))
        'Get rid of extra worksheets
        For i = 1 To app.ActiveWorkbook.Sheets.Count
            Select Case i
                Case 1
                    Dim s1 As String = app.ActiveWorkbook.Sheets(i).name
                    app.ActiveWorkbook.Sheets(s1).Name = shName
                Case 2
                    Dim s2 As String = app.ActiveWorkbook.Sheets(i).name
                    app.ActiveWorkbook.Sheets(s2).Visible = False
                Case 3
                    Dim s3 As String = app.ActiveWorkbook.Sheets(i).name
                    app.ActiveWorkbook.Sheets(s3).Visible = False
            End Select
        Next

        ' Val of a version such as "12.0" gives 12, so the compatibility check is turned off only
        ' for version 12 and later.
        If Val(app.Version) > 11 Then app.ActiveWorkbook.CheckCompatibility = False

        'Switch to the Bundle Worksheet
        ws = app.ActiveWorkbook.Sheets.Item(shName)
        SetExcelFontFormat(ws)
        ' Row cursor for the report body: the column headers go on row 6, and each entry then
        ' advances it by 3.
        iQandAcount = 6

        'Report Title Region
        tr = ws.Range("A1:I1")
        With tr
            .HorizontalAlignment = excel.Constants.xlCenter
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("PartQCTitle")
            .Font.Bold = True
        End With
        'Session Name
        tr = ws.Range("A3:I3")
        With tr
            .HorizontalAlignment = excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("SessName") & ": " & m_sSessionName
            .Font.Bold = True
        End With

        'Created Date 
        tr = ws.Range("A4:I4")
        With tr
            .HorizontalAlignment = excel.Constants.xlLeft
            .Merge()
            .FormulaR1C1 = DISPLAYTEXT("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
            .Font.Bold = True

        End With

        ' Get all children of selected node
        hd = CType(xmldoc.DocumentElement.SelectSingleNode("userfeedback"), System.Xml.XmlElement)
        ' Entries are written only when a userfeedback element exists and has child nodes.
        ' Otherwise a single not-found line goes on row 7.
        If hd IsNot Nothing AndAlso hd.ChildNodes.Count > 0 Then
            tr = ws.Range("A" & iQandAcount & ":C" & iQandAcount)
            With tr
                .HorizontalAlignment = excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("ColumnHeader1") & " "
                .Font.Bold = True
                .Font.Underline = excel.XlUnderlineStyle.xlUnderlineStyleSingle
            End With
            'Question and Comment 
            tr = ws.Range("E" & iQandAcount & ":G" & iQandAcount)
            With tr
                .Merge()
                .HorizontalAlignment = excel.Constants.xlLeft
                .FormulaR1C1 = DISPLAYTEXT("PartQCQuesCom")
                .Font.Bold = True
                .Font.Underline = excel.XlUnderlineStyle.xlUnderlineStyleSingle
            End With
            ' The first entry therefore starts on row 9.
            iQandAcount = iQandAcount + 3
            ' Get all children of selected node
            hdFeed = CType(xmldoc.DocumentElement.SelectSingleNode("userfeedback"), System.Xml.XmlElement)

            If hdFeed IsNot Nothing Then
                'Loop thru nodes
                For Each xfeed In hdFeed
                    Dim sQATime As String = xfeed.GetAttribute("time")
                    Dim sQAPartName As String
                    With ws.Range("A" & iQandAcount & ":C" & iQandAcount)
                        .Merge()

                        ' The id with leading zeros trimmed picks the label. "P" means presenter,
                        ' an empty result gets the gray label, and anything else is treated as a
                        ' device ID.
                        sQAPartName = LTrimZeros(xfeed.GetAttribute("id"))
                        Select Case sQAPartName
                            Case "P"
                                .FormulaR1C1 = DISPLAYTEXT("PartQCPres") & " (" & sQATime & "): "
                                .HorizontalAlignment = OfficeConst.xlleft
                            Case ""
                                .FormulaR1C1 = DISPLAYTEXT("PartQCTurn") & " (" & sQATime & "): "
                                .HorizontalAlignment = OfficeConst.xlleft
                                .Font.Color = RGB(128, 128, 128)
                            Case Else

                                Dim strFirstName As String = ""
                                Dim strLastname As String = ""

                                ' The position in DeviceIDList is used directly as the index into
                                ' Participant, so both are taken to be in the same order. With -1
                                ' the raw device ID is kept.
                                iCountH = ptParticipantList.DeviceIDList.IndexOf(sQAPartName)
                                If iCountH <> -1 Then


                                    ' A name part is taken only if the localized header exists in
                                    ' HeaderNameHash and the participant's field is neither
                                    ' Nothing nor empty.
                                    If ptParticipantList.HeaderNameHash.Contains(DISPLAYTEXT("First Name")) Then
                                        If ptParticipantList.Participant(iCountH).Pfields(ptParticipantList.HeaderNameHash(DISPLAYTEXT("First Name"))) IsNot Nothing Then
                                            If ptParticipantList.Participant(iCountH).Pfields(ptParticipantList.HeaderNameHash(DISPLAYTEXT("First Name"))) <> "" Then
                                                strFirstName = ptParticipantList.Participant(iCountH).Pfields(ptParticipantList.HeaderNameHash(DISPLAYTEXT("First Name")))
                                            End If
                                        End If
                                    End If

                                    If ptParticipantList.HeaderNameHash.Contains(DISPLAYTEXT("Last Name")) Then
                                        If ptParticipantList.Participant(iCountH).Pfields(ptParticipantList.HeaderNameHash(DISPLAYTEXT("Last Name"))) IsNot Nothing Then
                                            If ptParticipantList.Participant(iCountH).Pfields(ptParticipantList.HeaderNameHash(DISPLAYTEXT("Last Name"))) <> "" Then
                                                strLastname = ptParticipantList.Participant(iCountH).Pfields(ptParticipantList.HeaderNameHash(DISPLAYTEXT("Last Name")))
                                            End If
                                        End If
                                    End If
                                    ' The device ID is replaced only when at least one name part
                                    ' is non-blank. For example, first "Ann" and last "" give "Ann
                                    ' " with a trailing space.
                                    If Trim(strFirstName & strLastname) <> "" Then
                                        sQAPartName = strFirstName & " " & strLastname
                                    End If
                                End If

                                ' For example, name "Ann Lee" and time "10:05" yield "Ann Lee
                                ' <PartQCSez text>  (10:05): " in blue.
                                .FormulaR1C1 = sQAPartName & " " & DISPLAYTEXT("PartQCSez") & "  (" & sQATime & "): "
                                .HorizontalAlignment = OfficeConst.xlleft
                                .Font.Color = RGB(0, 0, 255)

                        End Select
                    End With

                    ' The text occupies E:K over two rows. An entry at row 9 fills E9:K10, and the
                    ' next starts at row 12, leaving one empty row between entries. Only an empty
                    ' id is gray, so presenter text is blue as well.
                    With ws.Range("E" & iQandAcount & ":K" & iQandAcount + 1)
                        Select Case sQAPartName
                            Case ""
                                .Font.Color = RGB(128, 128, 128)
                            Case Else
                                .Font.Color = RGB(0, 0, 255)
                        End Select
                        .HorizontalAlignment = OfficeConst.xlleft
                        .Merge()
                        ' Vertical tabs are dropped and tabs become two spaces before the text is
                        ' written to the cell as literal text.
                        .FormulaR1C1 = "'" & xfeed.InnerText.Replace(vbVerticalTab, "").Replace(vbTab, "  ")
                        ' Wrapped text starts at the top of the merged block.
                        .VerticalAlignment = excel.Constants.xlTop
                        .WrapText = True
                    End With
                    iQandAcount = iQandAcount + 3
                Next
            End If
        Else
            'There were no questions or comments
            tr = ws.Range("A7:I7")
            With tr
                .HorizontalAlignment = excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = DISPLAYTEXT("PartQCNotFound")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If

        'Centers "Page" at the bottom of the page.
        'Eurofix -88 error (excel build).
        Try
            ' A failure to set the footer is swallowed so the report still completes.
            ws.PageSetup.CenterFooter = DISPLAYTEXT("Page")
        Catch ex As Exception
        End Try

        'Sets the printing orientation to landscape.
        Try
            ws.PageSetup.Orientation = excel.XlPageOrientation.xlLandscape
        Catch
            'Nothing we can do here.
        End Try
        ws.PageSetup.PrintComments = 16

        Dim xlDocProps As Object = app.ActiveWorkbook.CustomDocumentProperties
        ' Tags the workbook with a custom string property naming the report type. The False
        ' argument keeps it unlinked from workbook content.
        Call xlDocProps.Add(DISPLAYTEXT("TurnRepType"), False, OfficeConst.msoPropertyTypeString, DISPLAYTEXT("PartQCPartQuesCom"))

        app.ActiveWindow.DisplayGridlines = False


        If Bundled Then

            ' Bundled output is saved as .xls when Excel is older than 12 or the workbook is in
            ' compatibility mode, and as .xlsx otherwise. The file name is the current bundle
            ' number.
            If Val(app.Version) < 12 OrElse app.ActiveWorkbook.Excel8CompatibilityMode Then


                If Val(app.Version) < 12 Then
                    app.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls")
                Else
                    ' Version 12 and later need the Excel 8 format passed explicitly to write a
                    ' .xls file.
                    app.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xls", excel.XlFileFormat.xlExcel8)
                End If

            Else
                app.ActiveWorkbook.SaveAs(USERAPPDATA & "\Bundle\" & m_iReportBundNum & ".xlsx")
            End If


            ' A bundled workbook is closed after saving and never shown, and Excel is quit.
            app.ActiveWorkbook.Close()
            ' Quitting here, together with the releases below, keeps a bundled run from leaving a
            ' hidden Excel behind.
            app.Quit()
        Else
            ' An individual report is shown and left running, so the workbook stays with the user
            ' and is not saved here.
            app.Visible = True
        End If
        ' Resets the main form's progress bar whichever branch ran.
        m_frmMain.PBar.Value = 0
        ' COM references to the range, sheet and application are handed to ReleaseCOMObjects and
        ' then cleared, and GC.Collect runs so no managed wrapper keeps Excel referenced.
        ReleaseCOMObjects(tr)
        ReleaseCOMObjects(ws)
        ReleaseCOMObjects(app)
        tr = Nothing
        ws = Nothing
        app = Nothing
        hd = Nothing
        hdFeed = Nothing
        xfeed = Nothing
        xnode = Nothing
        xmldoc = Nothing
        GC.Collect()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Undoes the culture change made at the start, matching the early-exit path.
        If bCultureSet Then RestoreCulture()
    End Sub

End Module
