' Builds a comparative-links workbook in a new Excel instance from the TPSession.xml file in the
' given folder. It writes a header block, then for each question entry that has links it writes
' the answer texts in columns A–E, percentage columns from F onward and a 3D chart, which is bar
' style or cylinder style depending on NewLinkStyle. The main form's progress bar tracks the
' entries, and m_bCancelReport is polled so the user can stop the run. The workbook is then either
' saved into the bundle folder and closed, or left open and shown. On each exit (load failure,
' cancel, thrown error, normal end) the cursor is reset, the culture is restored if it was
' swapped, and the COM references are released, except that the load-failure exit releases only
' the application object.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Resources
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml

Partial Public Module ReportingMethods

#Region "Reporting Functions"

    ''' <summary>
    ''' Path is the folder that holds TPSession.xml. Bundled True saves the report under
    ''' USERAPPDATA\Bundle using m_iReportBundNum as the file name and quits Excel; False leaves the
    ''' instance visible for the user.
    ''' </summary>
    Public Sub ExcelCompLinks(ByVal Path As String, Optional ByVal Bundled As Boolean = False)
        ' The instance is created first because SetCulture on the next line reads this instance's
        ' UI language.
        Dim xlApp As New Excel.ApplicationClass
        ' SetCulture is given the Excel UI language and reports whether it changed the culture.
        ' Every exit path calls RestoreCulture only when this is True, so any new early exit must
        ' do the same.
        Dim bCultureSwapped As Boolean = SetCulture(xlApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
        ' row is the worksheet row cursor for the whole report. maxLength is reused as the write
        ' cursor for answer and percentage cells and later as the first data row for the chart
        ' ranges. startRow first holds the number of extra title rows and then the label row above
        ' the answers. counts holds the current question's answer count, which sets the row
        ' spacing.
        Dim row As Integer
        Dim column As Integer
        Dim prevRow As Integer
        Dim startRow As Integer
        Dim colLetters As String
        Dim prevCount As Integer
        Dim counter As Integer
        Dim maxLength As Integer
        Dim counts As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ansIndex As Integer
        Dim linkIndex As Integer
        Dim xlWorkSheet As Excel.Worksheet
        Dim myRange As Excel.Range
        Dim xlChart As Excel.ChartObject
        Dim xlSeries As Excel.Series
        Dim answers As String
        Dim answerText As String
        Dim dataRange As String
        Dim questionTitle As String
        Dim letter As String
        Dim doc As New XmlDocument
        Dim root As XmlElement
        Dim questions As XmlElement
        Dim question As QuestionLinkInfo
        Dim ReportName As String
        Dim repName As String
        Dim titleRowIndex As Integer
        Dim numQuestions As Integer
        Dim chart As Excel.Chart
        Dim LinkInfo As ComparativeLinkInfo
        Dim CompLinks As Boolean
        Dim parts As ParticipantList
        ' Link index 0 to 3 maps to the percentage columns F, G, H and I, so an entry may have at
        ' most three links; with more, Chars and Substring below throw and the outer Catch
        ' rethrows.
        colLetters = "FGHI"
        CompLinks = False
        ' Every exit path puts the cursor back to Default.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Any error between here and the save step goes to the outer Catch, which closes Excel,
        ' restores the cursor and the culture, and rethrows.
        Try
        Try
            ' A load failure is only shown to the user and is not rethrown; Excel is closed and
            ' the report ends.
            doc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            ' The full exception text is shown, and the method returns without rethrowing, so the
            ' caller gets no sign that the report failed.
            Language.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            xlApp.Quit()
            ReleaseCOMObjects(xlApp)
            xlApp = Nothing
            Cursor.Current = System.Windows.Forms.Cursors.Default
            If bCultureSwapped Then RestoreCulture()
            Exit Sub
        End Try

        'Set up the title formats and other general formats
        xlApp.Workbooks.Add()
        ' The sheet is later looked up by this same name, so the rename below and the lookup must
        ' use this one value.
        ReportName = CheckReportNameLength(Language.DISPLAYTEXT.Item("CompLinksName"))

        'Delete everything other than the worksheet we are using in this workbook
        For row = 1 To xlApp.ActiveWorkbook.Sheets.Count
            ' row is borrowed here as a sheet index. Sheet 1 gets the report name, and sheets 2
            ' and 3 are hidden rather than removed; any sheet after the third is left as it is.
            Select Case row
                Case 1
                    'change the worksheet name to Comparative Links
                    repName = xlApp.ActiveWorkbook.Sheets(row).name
                    xlApp.ActiveWorkbook.Sheets(repName).Name = ReportName
                Case 2
                    repName = xlApp.ActiveWorkbook.Sheets(row).name
                    xlApp.ActiveWorkbook.Sheets(repName).Visible = False
                Case 3
                    repName = xlApp.ActiveWorkbook.Sheets(row).name
                    xlApp.ActiveWorkbook.Sheets(repName).Visible = False
            End Select
        Next

        ' Val reads the leading number of the version string, so "12.0" gives 12. The
        ' compatibility flag is set only above 11.
        If Val(xlApp.Version) > 11 Then
            xlApp.ActiveWorkbook.CheckCompatibility = False
        End If

        ' The worksheet-wide left alignment and font are applied before the header, and the header
        ' ranges then override the alignment.
        xlWorkSheet = xlApp.ActiveWorkbook.Sheets(ReportName)
        xlWorkSheet.Cells.HorizontalAlignment = Excel.Constants.xlLeft
        SetExcelFontFormat(xlWorkSheet)

        With xlWorkSheet
            ' The header uses rows 1, 3 and 4, each merged across A to I, and leaves rows 2 and 5
            ' blank.
            myRange = .Range("A1:I1")
            With myRange
                .HorizontalAlignment = Excel.Constants.xlCenter
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT.Item("CompLinksTitle")
                .Font.Bold = True
            End With

            'Merge Cells for the Session Name
            'Session Name title and value
            myRange = .Range("A3:I3")
            With myRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT.Item("SessName") & ": " & m_sSessionName
                .Font.Bold = True
            End With

            'Merge Cells for the created date
            myRange = .Range("A4:I4")
            With myRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT.Item("Created") & ": " & Now.ToShortDateString & " " & Now.ToShortTimeString
                .Font.Bold = True
            End With

        End With

        ' Row 6 is also where the no-links message goes when nothing is written.
        row = 6 'set the starting point after the header and information cells

        ' parts is filled from the same document only when it reports no participants yet, and it
        ' is then passed to FillComparativeLinkInfo.
        If Not parts.HasParticipants Then FillPartInfo(parts, doc)

        If Not doc.DocumentElement.SelectSingleNode("comparativelinks") Is Nothing Then
            CompLinks = True
        End If

        ' When there is no questions node, the whole link section is skipped, and the HasLinks
        ' check further down decides whether the no-info message is written.
        questions = doc.DocumentElement.SelectSingleNode("questions")

        LinkInfo.Init()

        'loop thru the questions and add the links and numbers
        If Not questions Is Nothing Then
            ' i counts every QuesLinkInfo entry, with or without links, and drives the progress
            ' bar value.
            i = 1
            numQuestions = Val(questions.GetAttribute("count"))
            ' Maximum starts at the question count, and the next check raises it when there are
            ' more link entries than questions.
            m_frmMain.PBar.Maximum = numQuestions
            ' The sheet is filled only when this returns True and reports links; otherwise only
            ' the header and, if HasLinks is False, the message are written.
            If FillComparativeLinkInfo(LinkInfo, doc, parts) Then
                'Check if the question has links.  If so, flip it.
                If LinkInfo.HasLinks Then
                    ' Raising Maximum keeps i within range for every entry, because i reaches at
                    ' most QuesLinkInfo.Count.
                    If LinkInfo.QuesLinkInfo.Count > m_frmMain.PBar.Maximum Then m_frmMain.PBar.Maximum = LinkInfo.QuesLinkInfo.Count
                    ' Each entry gets a block only when LinkedTo is set. Entries without links
                    ' still advance i but write nothing.
                    For counter = 0 To LinkInfo.QuesLinkInfo.Count - 1
                        dataRange = "F"

                        ' Any exception in this block is swallowed and the loop goes on. Maximum
                        ' was raised above to cover every entry.
                        Try
                            ' Errors from the progress bar or the cancel path are caught by the
                            ' empty Catch below, so the loop goes on with the next entry.
                            m_frmMain.PBar.Value = i
                            ' DoEvents lets the form handle the user's cancel before the flag is
                            ' read.
                            Application.DoEvents()
                            If m_bCancelReport Then
                                ' The flag is cleared so that the next report does not start out
                                ' cancelled.
                                m_bCancelReport = False
                                ' The workbook is closed without saving, so a cancelled report
                                ' leaves no file behind.
                                xlApp.ActiveWorkbook.Close(False)
                                xlApp.Quit()
                                m_frmMain.PBar.Value = 0

                                'clean up objects environment
                                ReleaseCOMObjects(xlSeries)
                                ReleaseCOMObjects(xlChart)
                                ReleaseCOMObjects(myRange)
                                ReleaseCOMObjects(xlWorkSheet)
                                ReleaseCOMObjects(xlApp)
                                xlSeries = Nothing : xlChart = Nothing : myRange = Nothing : xlWorkSheet = Nothing : xlApp = Nothing
                                doc = Nothing : questions = Nothing : root = Nothing
                                ' The collection runs after the COM references are released and
                                ' set to Nothing, so any leftover runtime wrappers can be
                                ' collected.
                                GC.Collect()
                                Cursor.Current = System.Windows.Forms.Cursors.Default
                                If bCultureSwapped Then RestoreCulture()
                                Exit Sub
                            End If
                        Catch
                        End Try

                        Application.DoEvents()
                        question = LinkInfo.QuesLinkInfo.Item(counter)
                        questionTitle = question.QuestionNumber & ".)  " & question.QuestionText
                        ' prevRow is set here but never read again. counts starts at 0 and is
                        ' raised below to this entry's NumberOfAnswers.
                        If Not question.LinkedTo Is Nothing Then
                            prevRow = row - 1
                            counts = 0

                            ' A title longer than 35 characters gets one extra row per 35
                            ' characters, rounded to the nearest whole number when assigned. For
                            ' example, 80 characters gives 80/35 = 2.29, so 2, and the title is
                            ' merged over rows row to row+2, with row moved down by 2.
                            If VB.Len(questionTitle) > 35 Then
                                startRow = VB.Len(questionTitle) / 35
                                myRange = xlWorkSheet.Range("A" & CStr(row) & ":" & "E" & CStr(row + startRow))
                                row = row + startRow
                            Else
                                myRange = xlWorkSheet.Range("A" & CStr(row) & ":" & "E" & CStr(row))
                            End If

                            With myRange
                                .HorizontalAlignment = Excel.Constants.xlLeft
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .WrapText = True
                                .MergeCells = False
                                ' MergeCells is cleared first so that Merge always acts on a range
                                ' with no earlier merge in it.
                                .Merge()
                                .Font.Bold = True
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble

                                'Question Number and label
                                .FormulaR1C1 = LinkInfo.QuesLinkInfo(counter).QuestionNumber & ".)  " & question.QuestionText
                            End With

                            'Set Response Label
                            With xlWorkSheet.Range("F" & CStr(row) & ":" & colLetters.Substring(LinkInfo.QuesLinkInfo.Item(counter).LinkedTo.Length, 1) & CStr(row))
                                ' The label range runs from F to the column at index
                                ' LinkedTo.Length in "FGHI", one column per slide. For example,
                                ' with one link, Length 1 gives G, so F:G is merged.
                                .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .Merge()
                                .FormulaR1C1 = Language.DISPLAYTEXT.Item("Resps")
                                .Font.Bold = True
                            End With

                            ' startRow now points at the row between the title and the first
                            ' answer. The new-style labels go there, and the new-style chart
                            ' source range starts there.
                            startRow = row + 1

                            ' The answer rows start two rows below the title row, leaving that
                            ' label row in between.
                            row = row + 2
                            maxLength = row
                            dataRange = dataRange & row
                            answers = "A" & CType(row, String)

                            ' A ZeroBased entry starts at index 0; otherwise element 0 is skipped,
                            ' so N texts give N-1 rows.
                            For ansIndex = IIf(LinkInfo.QuesLinkInfo.Item(counter).ZeroBased, 0, 1) To LinkInfo.QuesLinkInfo.Item(counter).AnswersText.Length - 1
                                'add the answer text
                                answerText = LinkInfo.QuesLinkInfo.Item(counter).AnswersText(ansIndex)

                                ' Long answers are cut to 45 characters plus "...". For example, a
                                ' 60-character answer becomes 48 characters.
                                If Len(answerText) > 45 Then
                                    answerText = answerText.Substring(0, 45) & "..."
                                End If
                                myRange = xlWorkSheet.Range("A" & CType(maxLength, String) & ":" & "E" & CType(maxLength, String))
                                With myRange
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .MergeCells = False
                                    .WrapText = True
                                    .Merge()
                                    ' The text format is set before the value, so answer text is
                                    ' kept as entered and not turned into numbers or dates.
                                    .Cells.NumberFormat = "@"
                                    .FormulaR1C1 = answerText
                                End With
                                maxLength = maxLength + 1
                            Next
                            answers = answers & ":E" & CType(maxLength, String)

                            'Set up the second set of labels that identify which percentages are which
                            If LinkInfo.NewLinkStyle Then
                                'First Slide
                                With xlWorkSheet.Range("F" & CType(row - 1, String) & ":" & "F" & CType(row - 1, String))
                                    ' These labels sit in the label row (row-1, which equals
                                    ' startRow). Font colour index 2 is white in the default
                                    ' palette, so they are hidden on the sheet but still fall
                                    ' inside the chart source range.
                                    .Font.ColorIndex = 2
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .MergeCells = False
                                    .WrapText = True
                                    .FormulaR1C1 = Language.DISPLAYTEXT.Item("FirstSlide")
                                End With

                                With xlWorkSheet.Range("G" & CType(row - 1, String) & ":" & "G" & CType(row - 1, String))
                                    .Font.ColorIndex = 2
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .VerticalAlignment = Excel.Constants.xlBottom
                                    .MergeCells = False
                                    .WrapText = True
                                    .FormulaR1C1 = Language.DISPLAYTEXT.Item("SecondSlide")
                                End With

                                'Autofit the percentage result cells
                                xlWorkSheet.Columns(7).autofit()
                                ' Columns 7 and 8 are G and H, the second and third percentage
                                ' columns.
                                xlWorkSheet.Columns(8).autofit()

                                ' The loop runs LinkedTo.Length+1 times: index 0 writes F and each
                                ' later index writes the next letter. letter keeps the last column
                                ' used, which the chart ranges below rely on.
                                For linkIndex = 0 To LinkInfo.QuesLinkInfo.Item(counter).LinkedTo.Length
                                    maxLength = row
                                    letter = CType(colLetters.Chars(linkIndex), String)
                                    'add the answer text

                                    If linkIndex = 0 Then
                                        'first set
                                        column = LinkInfo.GUIDList.IndexOf(LinkInfo.QuesLinkInfo.Item(counter).LinkedTo(linkIndex))
                                        ' counts is reset for each question and holds this
                                        ' question's answer count, and row spacing below uses it.
                                        If LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers > counts Then counts = LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers
                                        ' The linked question is found by its GUID. When it is not
                                        ' in GUIDList, IndexOf gives -1 and column F stays empty
                                        ' for this entry.
                                        If column >= 0 Then
                                            'first (blue slide)
                                            If LinkInfo.QuesLinkInfo.Item(counter).AnswersCount.Length < LinkInfo.QuesLinkInfo.Item(column).AnswersCount.Length Then
                                                ' prevCount is the shorter of the two AnswersCount
                                                ' arrays, so F never gets more rows than both
                                                ' questions have.
                                                prevCount = LinkInfo.QuesLinkInfo.Item(counter).AnswersCount.Length
                                            Else
                                                prevCount = LinkInfo.QuesLinkInfo.Item(column).AnswersCount.Length
                                            End If
                                            For j = IIf(LinkInfo.QuesLinkInfo.Item(column).ZeroBased, 0, 1) To prevCount - 1
                                                With xlWorkSheet.Range(letter & CType(maxLength, String) & ":" & letter & CType(maxLength, String))
                                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                                    .VerticalAlignment = Excel.Constants.xlBottom
                                                    .MergeCells = False
                                                    .WrapText = True
                                                    .Merge()

                                                    ' Each cell shows the rounded share of responses as
                                                    ' text. For example, 7 of 20 gives 35, so "35%".
                                                    ' Math.Round rounds halves to even, so 1 of 8 (12.5)
                                                    ' shows "12%".
                                                    .FormulaR1C1 = Math.Round(LinkInfo.QuesLinkInfo.Item(column).AnswersCount(j) * 100 / LinkInfo.QuesLinkInfo.Item(column).TotalResponses, 0) & "%"
                                                End With
                                                maxLength = maxLength + 1
                                            Next
                                        End If
                                    Else
                                        ' In the new style, every column after F shows this
                                        ' entry's own percentages, starting at index 0 or 1
                                        ' depending on ZeroBased.
                                        If LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers > counts Then counts = LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers
                                        'second or more (green slide(s))
                                        For j = IIf(LinkInfo.QuesLinkInfo.Item(counter).ZeroBased, 0, 1) To UBound(LinkInfo.QuesLinkInfo.Item(counter).AnswersCount, 1)
                                            With xlWorkSheet.Range(letter & CType(maxLength, String) & ":" & letter & CType(maxLength, String))
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()

                                                .FormulaR1C1 = Math.Round(LinkInfo.QuesLinkInfo.Item(counter).AnswersCount(j) * 100 / LinkInfo.QuesLinkInfo.Item(counter).TotalResponses, 0) & "%"
                                            End With
                                            maxLength = maxLength + 1
                                        Next
                                    End If
                                Next
                            Else
                                'old link style
                                For linkIndex = 0 To LinkInfo.QuesLinkInfo.Item(counter).LinkedTo.Length
                                    ' In the old style, F holds this entry's own percentages in
                                    ' bold, and each later column k holds the question linked at
                                    ' LinkedTo(k-1).
                                    maxLength = row
                                    letter = CType(colLetters.Chars(linkIndex), String)
                                    'add the answer text

                                    If linkIndex = 0 Then
                                        'old first question
                                        If LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers > counts Then counts = LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers
                                        For j = IIf(LinkInfo.QuesLinkInfo.Item(counter).ZeroBased, 0, 1) To UBound(LinkInfo.QuesLinkInfo.Item(counter).AnswersCount, 1)
                                            With xlWorkSheet.Range(letter & CType(maxLength, String) & ":" & letter & CType(maxLength, String))
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()
                                                .Font.Bold = True

                                                .FormulaR1C1 = Math.Round(LinkInfo.QuesLinkInfo.Item(counter).AnswersCount(j) * 100 / LinkInfo.QuesLinkInfo.Item(counter).TotalResponses, 0) & "%"
                                            End With
                                            maxLength = maxLength + 1
                                        Next
                                    Else
                                        'second or more
                                        'first look to find the index of the linked question.  Necessary to accomodate flipping.
                                        column = LinkInfo.GUIDList.IndexOf(LinkInfo.QuesLinkInfo.Item(counter).LinkedTo(linkIndex - 1))
                                        ' As in the new style, a link whose GUID is not found
                                        ' leaves its column empty.
                                        If LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers > counts Then counts = LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers
                                        If column >= 0 Then
                                        For j = IIf(LinkInfo.QuesLinkInfo.Item(column).ZeroBased, 0, 1) To UBound(LinkInfo.QuesLinkInfo.Item(column).AnswersCount, 1)
                                            With xlWorkSheet.Range(letter & CType(maxLength, String) & ":" & letter & CType(maxLength, String))
                                                .HorizontalAlignment = Excel.Constants.xlLeft
                                                .VerticalAlignment = Excel.Constants.xlBottom
                                                .MergeCells = False
                                                .WrapText = True
                                                .Merge()

                                                .FormulaR1C1 = Math.Round(LinkInfo.QuesLinkInfo.Item(column).AnswersCount(j) * 100 / LinkInfo.QuesLinkInfo.Item(column).TotalResponses, 0) & "%"
                                            End With
                                            maxLength = maxLength + 1
                                        Next
                                        End If
                                    End If
                                Next
                            End If

                            'setup the cell values for the graph
                            'the set of answers is imporant for labeling.
                            maxLength = row
                            ' counts, not the number of rows just written, sets the block height.
                            ' After this, maxLength is the first data row and row-1 is the last.
                            row = row + counts
                            dataRange = dataRange & ":" & letter & CType(row - 1, String)
                            'each row = 12.75 points
                            ' Add chart.
                            titleRowIndex = CInt(row * 12.75)
                            ' The chart's top is placed at the point where row starts, assuming
                            ' rows of 12.75 points. For example, row 30 gives 382.5, which CInt
                            ' rounds to even, so 382. The chart is 425 by 230 points at left
                            ' offset 2.
                            xlChart = xlWorkSheet.ChartObjects.Add(2, titleRowIndex, 425, 230)

                            If LinkInfo.NewLinkStyle Then
                                chart = xlChart.Chart 'work on the series
                                ' In the new style the chart is a clustered 3D bar chart, with one
                                ' series per percentage column, data labels and a bottom legend.
                                chart.ChartType = Excel.XlChartType.xl3DBarClustered
                                'Set some 3D properties.
                                With xlChart.Chart
                                    .Elevation = 15
                                    .Perspective = 30
                                    .Rotation = 20
                                    .RightAngleAxes = True
                                    .HeightPercent = 100
                                    .AutoScaling = True
                                End With

                                For linkIndex = 0 To LinkInfo.QuesLinkInfo.Item(counter).LinkedTo.Length
                                    letter = CType(colLetters.Chars(linkIndex), String)

                                    'add the answer text
                                    xlSeries = chart.SeriesCollection.NewSeries
                                    ' Both branches give the series a single-space name, so the
                                    ' series show no visible name of their own.
                                    If linkIndex = 0 Then
                                        xlSeries.Name = " "
                                    Else
                                        xlSeries.Name = " "
                                    End If

                                    myRange = xlWorkSheet.Range(letter & CType(maxLength, String) & ":" & letter & CType(row - 1, String))
                                    xlSeries.Values = myRange
                                    xlSeries.HasDataLabels = True
                                Next

                                'set the overall chart properties
                                chart.SetSourceData(xlWorkSheet.Range("A" & CType(startRow, String) & ":" & letter & CType(startRow + LinkInfo.QuesLinkInfo.Item(counter).NumberOfAnswers, String)), 2)
                                ' SetSourceData has just pointed the chart at the block from
                                ' column A in the label row to the last percentage column, with 2
                                ' meaning series by columns. That block covers startRow to
                                ' startRow+NumberOfAnswers.
                                chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNone
                                chart.HasAxis(Excel.XlAxisType.xlCategory, Missing.Value) = True
                                chart.HasAxis(Excel.XlAxisType.xlSeries, Missing.Value) = False
                                chart.HasAxis(Excel.XlAxisType.xlValue, Missing.Value) = False
                                chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).CategoryType = Excel.XlCategoryType.xlAutomaticScale
                                ' Reversing the category order puts the first answer at the top of
                                ' the bar chart, matching the row order on the sheet.
                                chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).ReversePlotOrder = True
                                chart.ChartArea.Border.Color = 0.0
                                chart.ChartArea.Border.ColorIndex = Excel.Constants.xlNone
                                chart.ChartArea.Border.Weight = Excel.XlBorderWeight.xlThin
                                chart.ChartArea.Border.LineStyle = Excel.Constants.xlNone

                                With chart.Axes(Missing.Value, Excel.XlAxisGroup.xlPrimary).Item(Excel.XlAxisType.xlCategory)
                                    .HasMajorGridlines = False
                                    .HasMinorGridlines = False
                                End With
                                With chart.Axes(Missing.Value, Excel.XlAxisGroup.xlPrimary).Item(Excel.XlAxisType.xlValue)
                                    .HasMajorGridlines = False
                                    .HasMinorGridlines = False
                                End With
                                chart.WallsAndGridlines2D = False
                                chart.HasLegend = True
                                chart.HasDataTable = False

                                chart.Legend.Position = Excel.XlLegendPosition.xlLegendPositionBottom
                                chart.ChartArea.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 2)
                                chart.ChartArea.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                                chart.ChartArea.Fill.ForeColor.SchemeColor = 15
                                chart.ChartArea.Fill.BackColor.SchemeColor = 33

                                chart.PlotArea.Border.LineStyle = Excel.XlLineStyle.xlNone
                                chart.PlotArea.Interior.ColorIndex = Excel.XlLineStyle.xlNone
                            Else
                                ' The old style replaces the chart with a new one at the same spot
                                ' and size before setting a cylinder column type.
                                xlChart.Delete()
                                xlChart = xlWorkSheet.ChartObjects.Add(2, titleRowIndex, 425, 230)

                                chart = xlChart.Chart 'work on the series
                                chart.ChartType = Excel.XlChartType.xlCylinderColClustered
                                'Set some 3D properties.
                                With xlChart.Chart
                                    .Elevation = 15
                                    .Perspective = 30
                                    .Rotation = 20
                                    .RightAngleAxes = True
                                    .HeightPercent = 100
                                    .AutoScaling = True
                                End With

                                For linkIndex = 0 To LinkInfo.QuesLinkInfo.Item(counter).LinkedTo.Length
                                    letter = CType(colLetters.Chars(linkIndex), String)

                                    'add the answer text
                                    xlSeries = chart.SeriesCollection.NewSeries
                                    If linkIndex = 0 Then
                                        xlSeries.Name = " "
                                    Else
                                        xlSeries.Name = " "
                                    End If

                                    myRange = xlWorkSheet.Range(letter & CType(maxLength, String) & ":" & letter & CType(row - 1, String))
                                    xlSeries.Values = myRange
                                    xlSeries.HasDataLabels = False
                                Next

                                ' The answer texts in A to E become the categories of the first
                                ' series, and the data table below shows them in place of a
                                ' category axis and legend.
                                chart.SeriesCollection(1).XValues = xlWorkSheet.Range("A" & CType(maxLength, String) & ":" & "E" & CType(row - 1, String))
                                chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).TickLabelPosition = Excel.XlTickLabelPosition.xlTickLabelPositionNone
                                chart.HasAxis(Excel.XlAxisType.xlCategory, Missing.Value) = False
                                chart.HasAxis(Excel.XlAxisType.xlSeries, Missing.Value) = False
                                chart.HasAxis(Excel.XlAxisType.xlValue, Missing.Value) = False
                                chart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).CategoryType = Excel.XlCategoryType.xlAutomaticScale
                                With chart.Axes(Missing.Value, Excel.XlAxisGroup.xlPrimary).Item(Excel.XlAxisType.xlCategory)
                                    .HasMajorGridlines = False
                                    .HasMinorGridlines = False
                                End With
                                With chart.Axes(Missing.Value, Excel.XlAxisGroup.xlPrimary).Item(Excel.XlAxisType.xlValue)
                                    .HasMajorGridlines = False
                                    .HasMinorGridlines = False
                                End With
                                chart.WallsAndGridlines2D = False
                                chart.HasLegend = False
                                ' The data table shows the values, since this style turns off the
                                ' data labels and all axes.
                                chart.HasDataTable = True
                                chart.DataTable.AutoScaleFont = True
                                chart.DataTable.Font.Size = 8

                                chart.ChartArea.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 2)
                                chart.ChartArea.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                                chart.ChartArea.Fill.ForeColor.SchemeColor = 15
                                chart.ChartArea.Fill.BackColor.SchemeColor = 33

                                chart.PlotArea.Border.LineStyle = Excel.XlLineStyle.xlNone
                                chart.PlotArea.Interior.ColorIndex = Excel.XlLineStyle.xlNone
                            End If

                            'row is hard coded (fudge factor) so that there will always be a common amount of space between charts/tables
                            row = row + 21
                        End If
                        ' row has just moved 21 rows further. 21 × 12.75 = 267.75 points, against
                        ' a 230-point chart, which leaves a gap of about 37 points before the next
                        ' block. i advances for every entry, linked or not, keeping the progress
                        ' bar in step.
                        i = i + 1
                    Next
                End If
            End If
        End If

        ' row is borrowed again as an index over the drawing objects, so every chart gets rounded
        ' corners and a shadow.
        For row = 1 To xlWorkSheet.DrawingObjects.Count
            xlWorkSheet.DrawingObjects(row).RoundedCorners = True
            xlWorkSheet.DrawingObjects(row).Shadow = True
        Next

        ' The message overwrites row 6, where the first block would have started, so it appears
        ' only when there are no links.
        If Not LinkInfo.HasLinks Then
            myRange = xlWorkSheet.Range("A6:I6")
            With myRange
                .HorizontalAlignment = Excel.Constants.xlLeft
                .Merge()
                .FormulaR1C1 = Language.DISPLAYTEXT.Item("NoCompLinkInfo")
                .Font.Bold = True
                .Font.ColorIndex = 9
            End With
        End If

        Try
            xlWorkSheet.PageSetup.CenterFooter = Language.DISPLAYTEXT.Item("Page")
        Catch
            'some versions of MS Office do not allow a centered footer with the page number
        End Try

        'update the custom properties
        xlApp.ActiveWorkbook.CustomDocumentProperties.Add(Language.DISPLAYTEXT.Item("TurnRepType"), False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, Language.DISPLAYTEXT.Item("ResQuesChartName"))

        xlApp.ActiveWindow.DisplayGridlines = False
        Try
            xlWorkSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        Catch 'some versions of MS Office do not allow this feature
        End Try

        If Bundled Then
            ' Versions below 12, and later versions in compatibility mode, save as .xls.
            ' Compatibility mode passes the xlExcel8 format explicitly, and every other case saves
            ' as .xlsx. When Bundled is False, the instance is left visible and stays open after
            ' its references are released.
            If Val(xlApp.Version) < 12 OrElse xlApp.ActiveWorkbook.Excel8CompatibilityMode Then
                If Val(xlApp.Version) < 12 Then
                    xlApp.ActiveWorkbook.SaveAs(FileName:=USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls")
                Else 'for Excel 2007 macro enabled workbooks
                    xlApp.ActiveWorkbook.SaveAs(FileName:=USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xls", FileFormat:=Excel.XlFileFormat.xlExcel8)
                End If
            Else 'for Excel 2007 workbooks
                xlApp.ActiveWorkbook.SaveAs(FileName:=USERAPPDATA & "\Bundle\" & CType(m_iReportBundNum, String) & ".xlsx")
            End If

            'Close the Excel File
            xlApp.ActiveWorkbook.Close()
            xlApp.Quit()
        Else
            'Make it visible
            xlApp.Visible = True
        End If
        Catch
            ' The hidden Excel instance is shut down and the cursor and culture are put back
            ' before the error is passed on.
            Try
                ' Alerts are turned off so that Quit does not prompt about the unsaved workbook.
                ' The inner Catch lets the cleanup go on even when Quit fails.
                xlApp.DisplayAlerts = False
                xlApp.Quit()
            Catch
            End Try
            ReleaseCOMObjects(xlSeries)
            ReleaseCOMObjects(xlChart)
            ReleaseCOMObjects(myRange)
            ReleaseCOMObjects(xlWorkSheet)
            ReleaseCOMObjects(xlApp)
            xlSeries = Nothing : xlChart = Nothing : myRange = Nothing : xlWorkSheet = Nothing : xlApp = Nothing
            Cursor.Current = System.Windows.Forms.Cursors.Default
            If bCultureSwapped Then RestoreCulture()
            ' The bare Throw passes the original exception and stack trace on to the caller.
            Throw
        End Try

        ' The bar is reset only on the normal path; the cancel path resets it itself.
        m_frmMain.PBar.Value = 0

        'clean up objects environment
        ReleaseCOMObjects(xlSeries)
        ReleaseCOMObjects(xlChart)
        ReleaseCOMObjects(myRange)
        ReleaseCOMObjects(xlWorkSheet)
        ReleaseCOMObjects(xlApp)
        xlSeries = Nothing : xlChart = Nothing : myRange = Nothing : xlWorkSheet = Nothing : xlApp = Nothing
        doc = Nothing : questions = Nothing : root = Nothing
        ' The collection runs after every reference is released and set to Nothing. When the
        ' workbook was left visible, this frees only this method's references, and Excel keeps
        ' running.
        GC.Collect()
        Cursor.Current = System.Windows.Forms.Cursors.Default
        If bCultureSwapped Then RestoreCulture()
    End Sub

#End Region

End Module
