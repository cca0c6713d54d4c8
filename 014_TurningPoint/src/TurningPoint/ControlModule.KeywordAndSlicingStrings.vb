' Fills a live slide's results and keyword tables from the latest device responses, and builds
' tab-separated count strings for sliced charts. FillResultsKeywordsStrings tallies each distinct
' normalised response and sorts the tallies. It writes the top rows into a results table laid out
' in two column pairs, optionally pushes them to the web pad host, and summarises keyword or
' numeric-range matches in the keywords table. TrimTextLength is the helper both tables use to
' shorten cell text with an ellipsis so it fits the cell width. BuildSlicingChartStrings reads the
' slide's stored responses and keeps only those from participants who chose the selected answer on
' another question or who belong to the selected group. It returns, and tags onto the slide, the
' per-answer counts and fractions in forward and reverse order.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Threading.Thread
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Text.RegularExpressions

Namespace TurningPoint
Partial Module ControlModule



    ''' <summary>
    ''' Reads its tables and tags from m_oCurrentShowSlide and its keywords, range and numeric flag
    ''' from m_oCurShowSlideInfo, then tallies the last response of each device.
    ''' </summary>
    Private Sub FillResultsKeywordsStrings(ByRef CurSlide As PowerPoint.Slide, Optional ByVal IsNumericResponse As Boolean = False)
        Dim rTable As PowerPoint.Table
        Dim kTable As PowerPoint.Table

        Dim iExactMatches As Integer
        Dim x As Integer
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer
        Dim iInRange As Integer
        Dim iShownTotal As Integer
        Dim Results(,) As String
        Dim arrExplicitMatch As List(Of FIBResponse) = New List(Of FIBResponse)()
        iShownTotal = 0
        ' Keyed by the normalised response text, each value a FIBResponse holding that text and
        ' its count, so answers differing only in case, outer spaces or line breaks share one
        ' entry.
        Dim hashFrequency As Hashtable = New Hashtable()


        ' The results and keywords tables are found by their shape tags; if several shapes carry
        ' the same tag the last one in shape order wins, and a table left Nothing skips its
        ' section below.
        For i = 1 To m_oCurrentShowSlide.Shapes.Count
            If m_oCurrentShowSlide.Shapes(i).HasTable = MsoTriState.msoTrue Then
                If m_oCurrentShowSlide.Shapes(i).Tags("IsResults") = "True" Then
                    rTable = m_oCurrentShowSlide.Shapes(i).Table
                ElseIf m_oCurrentShowSlide.Shapes(i).Tags("IsKeywords") = "True" Then
                    kTable = m_oCurrentShowSlide.Shapes(i).Table
                End If
            End If
        Next

        Dim curResponseText As String
        For i = 0 To m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
            ' Uppercasing and trimming make 'yes ' and 'YES' one entry and let the keyword
            ' comparison below use uppercased keywords.
            curResponseText = Trim(m_oResponseDevices.DeviceData.DeviceInfoList(i).LastResponse).ToUpper
            ' Line breaks become spaces so multi-line answers group together and display on one
            ' line.
            curResponseText = Replace(curResponseText, vbCrLf, " ")
            ' Empty answers are neither counted nor tallied.
            If curResponseText IsNot Nothing AndAlso curResponseText.Length > 0 Then
                If (m_oCurShowSlideInfo.NumericResponse) Then
                    ' Range and exact-match counts consider only answers that parse as numbers;
                    ' the range is inclusive, so with RangeMin 5 and RangeMax 10 the answers 5,
                    ' 7.5 and 10 count and 10.1 does not.
                    If m_oCurShowSlideInfo.RangeMin <> "" Then
                        If IsNumeric(curResponseText) AndAlso CDbl(curResponseText) >= CDbl(m_oCurShowSlideInfo.RangeMin) AndAlso CDbl(curResponseText) <= CDbl(m_oCurShowSlideInfo.RangeMax) Then
                            iInRange = iInRange + 1
                        End If
                    End If

                    If m_oCurShowSlideInfo.Keywords <> "" Then
                        ' Comparing as Double makes '7', '7.0' and '07' all match a correct value
                        ' of 7, even though they stay separate rows in the frequency table.
                        If IsNumeric(curResponseText) AndAlso CDbl(curResponseText) = CDbl(m_oCurShowSlideInfo.Keywords) Then
                            iExactMatches = iExactMatches + 1
                        End If
                    End If

                End If
                If hashFrequency.ContainsKey(curResponseText) Then
                    CType(hashFrequency(curResponseText), FIBResponse).IncrementFrequency()
                Else
                    hashFrequency.Add(curResponseText, New FIBResponse(curResponseText))

                End If

            End If
        Next

        ' With no tallied answers this declares an array with upper bound -1, an empty array, so
        ' the results-table section is skipped and Results stays Nothing.
        Dim FIBRArray(hashFrequency.Count - 1) As Object
        Try
            hashFrequency.Values.CopyTo(FIBRArray, 0)
            ' Row order comes from FIBComparer, so it decides which answers are shown and which
            ' fall into Other; any failure while copying or sorting is swallowed and the array is
            ' used as it stands.
            System.Array.Sort(FIBRArray, New FIBComparer)

        Catch ex As Exception

        End Try




        If Not rTable Is Nothing And FIBRArray.Length > 0 Then

            Dim displayNum As Integer
            ' A per-slide tag overrides the presentation-wide setting for how many rows to show.
            If m_oCurrentShowSlide.Tags("FIBNumResults") <> "" Then
                displayNum = Val(m_oCurrentShowSlide.Tags("FIBNumResults"))
            Else
                displayNum = m_oSettings.PresentationSettings.FIBNumResults
            End If


            Dim bOther As Boolean
            ' Likewise the slide tag, converted from its string form to Boolean, overrides the
            ' global choice of an Other row.
            If m_oCurrentShowSlide.Tags("fibincludeother") <> "" Then
                bOther = m_oCurrentShowSlide.Tags("fibincludeother")
            Else
                bOther = m_oSettings.PresentationSettings.FIBIncludeOther
            End If

            ' When every distinct answer fits, all are shown with their counts and no Other row is
            ' added even if it is enabled.
            If FIBRArray.Length <= displayNum Then
                ReDim Results(FIBRArray.Length - 1, 1)
                For i = 0 To FIBRArray.Length - 1
                    Results(i, 0) = CType(FIBRArray(i), FIBResponse).Response
                    Results(i, 1) = CType(FIBRArray(i), FIBResponse).Frequency
                Next
            Else

                ' Otherwise only displayNum rows are kept; with Other enabled the last one becomes
                ' the remainder, so 25 distinct answers and displayNum 10 give nine named rows
                ' plus Other.
                ReDim Results(displayNum - 1, 1)
                For i = 0 To displayNum - 1
                    If (i = displayNum - 1) And bOther Then
                        Results(i, 0) = DISPLAYTEXT("Slides-Other").ToString.ToUpper
                        ' Other is all responses minus those counted in the rows above it. For
                        ' example, 50 responses with the nine shown rows summing to 42 gives Other
                        ' = 8. iShownTotal is only added to in the Else branch, so the Other row is
                        ' never subtracted from itself.
                        Results(i, 1) = m_oResponseDevices.DeviceData.ResponseCount - iShownTotal
                    Else
                        Results(i, 0) = CType(FIBRArray(i), FIBResponse).Response
                        Results(i, 1) = CType(FIBRArray(i), FIBResponse).Frequency
                        iShownTotal = iShownTotal + CType(FIBRArray(i), FIBResponse).Frequency
                    End If
                Next
            End If

            ' The table holds up to ten result pairs in two blocks: items 1-5 go to rows 1-5 in
            ' columns 1 and 2, items 6-10 to rows 1-5 in columns 3 and 4; item 7 lands in row 2,
            ' column 3, with its count in column 4.
            For i = 1 To UBound(Results) + 1
                If i < 6 Then
                    m = i
                    x = 1
                Else
                    m = i - 5
                    x = 3
                End If

                ' Each answer is flattened to one line and shortened to the cell's width in the
                ' cell's current font before writing.
                rTable.Cell(m, x).Shape.TextFrame.TextRange.Text = TrimTextLength(rTable.Cell(m, x).Shape.Width, Results(i - 1, 0).Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " "), rTable.Cell(m, x).Shape.TextFrame.TextRange.Font.Name, rTable.Cell(m, x).Shape.TextFrame.TextRange.Font.Size)

                rTable.Cell(m, x + 1).Shape.TextFrame.TextRange.Text = Results(i - 1, 1)
            Next


            ' After the fill loop i is one past the last item, so this blanks the unused slots up
            ' to ten; with seven items, slots 8-10 (rows 3-5 of columns 3 and 4) lose any stale
            ' text.
            For j = i To 10
                If j < 6 Then
                    m = j
                    x = 1
                Else
                    m = j - 5
                    x = 3
                End If

                rTable.Cell(m, x).Shape.TextFrame.TextRange.Text = ""
                rTable.Cell(m, x + 1).Shape.TextFrame.TextRange.Text = ""
            Next


        End If

        'Only if the slide is not marked review only
        If m_oCurrentShowSlide.Tags("ReviewOnly") = "" OrElse Not CBool(m_oCurrentShowSlide.Tags("ReviewOnly")) Then


            'If the user wants to display the results, display them
            If CBool(m_oCurrentShowSlide.Tags("FIBDisplayResults")) Then

                If Results IsNot Nothing Then

                    ' Splits Results into parallel label and count arrays for the web pad host;
                    ' the total sent is the sum of the displayed counts, Other row included.
                    Dim oVals(UBound(Results)) As String
                    Dim oRVals(UBound(Results)) As Double
                    Dim nTotFIB As Double = 0
                    For i = 0 To oVals.Length - 1

                        oVals(i) = Results(i, 0)
                        oRVals(i) = CDbl(Results(i, 1))
                        nTotFIB += oRVals(i)

                    Next

                    If m_oResponseDevices.m_oWebPadHost IsNot Nothing Then
                        m_oResponseDevices.m_oWebPadHost.Answers = oVals
                        m_oResponseDevices.m_oWebPadHost.ShowResults(m_oResponseDevices.m_oWebPadHost.Question, oRVals, CInt(nTotFIB))

                    End If

                End If

            End If

        End If

        'Next, if we have a keywords table, fill it here
        If Not kTable Is Nothing Then
            '----------------------------------------------------------------------------------
            ' the condition below will cause keywords and numeric response items to show up
            ' in the keyword/response table
            '----------------------------------------------------------------------------------
            If m_oCurShowSlideInfo.Keywords <> "" OrElse m_oCurShowSlideInfo.NumericResponse Then
                Dim sKeyWords() As String
                Dim colKeyWords() As String
                Dim oKeyArray As List(Of String)
                Dim nAllKeys As Integer = 0
                Dim sTemp As String

                oKeyArray = New List(Of String)


                ' Keywords are semicolon-separated and each is trimmed and uppercased to match the
                ' normalised answers, which must equal a keyword as a whole; an answer that merely
                ' contains a keyword does not count.
                sKeyWords = Split(m_oCurShowSlideInfo.Keywords, ";")
                For j = 0 To sKeyWords.Length - 1
                    oKeyArray.Add(Trim(sKeyWords(j).ToUpper))
                Next
                m = 0 ' Used to create end result for how many responses were deemed as correct.

                ' For a numeric slide with a correct value, the match count is the
                ' numeric-equality count from the tally loop rather than a text comparison.
                If m_oCurShowSlideInfo.Keywords <> "" AndAlso m_oCurShowSlideInfo.NumericResponse Then

                    m = iExactMatches ' if we last determined the response was a numeric one match
                    ' then just take the number of those found
                Else

                    ' Otherwise the count is the sum of frequencies of each tallied answer equal
                    ' to a keyword; keywords 'RED;BLUE' with answers RED x3, BLUE x2 and GREEN x4
                    ' give 5.
                    For Each oKey As Object In hashFrequency.Keys


                        If oKeyArray.Contains(oKey.ToString) Then
                            m = m + CType(hashFrequency(oKey), FIBResponse).Frequency
                        End If
                    Next
                End If


                ' N/A appears only when there is nothing to match against; a zero with keywords
                ' set is shown as 0.
                If m = 0 AndAlso m_oCurShowSlideInfo.Keywords = "" Then
                    sTemp = DISPLAYTEXT("NA")
                Else
                    sTemp = m
                End If

                'If numeric response, echo the appropriate text, else send the keyword text
                kTable.Cell(1, 1).Shape.TextFrame.TextRange.Text = TrimTextLength(kTable.Cell(1, 1).Shape.Width, IIf(m_oCurShowSlideInfo.NumericResponse, DISPLAYTEXT("NRMatchAccVal"), DISPLAYTEXT("Slides-MatchingKeywords")) & ": " & sTemp, kTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Name, kTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size)

                'add the keywords to the right of the keyword/response header
                If m_oCurShowSlideInfo.Keywords = "" Then
                    sTemp = DISPLAYTEXT("NA")
                Else
                    ' The keyword list is shown uppercased as entered, separators included, in row
                    ' 2.
                    sTemp = m_oCurShowSlideInfo.Keywords.ToUpper
                End If

                'If numeric response, echo the appropriate text, else send the keyword text
                kTable.Cell(2, 1).Shape.TextFrame.TextRange.Text = TrimTextLength(kTable.Cell(2, 1).Shape.Width, IIf(m_oCurShowSlideInfo.NumericResponse, DISPLAYTEXT("NRCorrectAnswer"), DISPLAYTEXT("Keywords")) & ": " & sTemp, kTable.Cell(2, 1).Shape.TextFrame.TextRange.Font.Name, kTable.Cell(2, 1).Shape.TextFrame.TextRange.Font.Size)

                'if we are expecting a number response, we have to compose differently than a keywords response
                If m_oCurShowSlideInfo.NumericResponse Then
                    'fill in the totals row
                    kTable.Cell(1, 1).Shape.TextFrame.TextRange.Text += ", " & DISPLAYTEXT("NRWithinRange") & ": "

                    ' Numeric slides append the within-range count to row 1 and the inclusive
                    ' range as {min, max} to row 2, or N/A in both rows when no range is set.
                    If m_oCurShowSlideInfo.RangeMin <> "" Then
                        kTable.Cell(1, 1).Shape.TextFrame.TextRange.Text &= iInRange
                        kTable.Cell(2, 1).Shape.TextFrame.TextRange.Text += ", " & DISPLAYTEXT("NRAcceptableRange") & ": {" & String.Format("{0}, {1}", m_oCurShowSlideInfo.RangeMin, m_oCurShowSlideInfo.RangeMax) & "}"
                    Else
                        kTable.Cell(1, 1).Shape.TextFrame.TextRange.Text += DISPLAYTEXT("NA")
                        kTable.Cell(2, 1).Shape.TextFrame.TextRange.Text += ", " & DISPLAYTEXT("NRAcceptableRange") & ": " & DISPLAYTEXT("NA")
                    End If

                End If
            Else
                'If there are no keywords, just say None
                kTable.Cell(1, 1).Shape.TextFrame.TextRange.Text = DISPLAYTEXT("Slides-MatchingKeywords") & ": 0"

                ' Reached when the slide has neither keywords nor a numeric response, so the table
                ' shows a zero match count and N/A.
                kTable.Cell(2, 1).Shape.TextFrame.TextRange.Text = DISPLAYTEXT("Keywords") & ": " & DISPLAYTEXT("NA")
            End If
        End If

        'Clean up
        rTable = Nothing
        kTable = Nothing

    End Sub


    '' test the length of answer options and trim if too big
    Function TrimTextLength(ByVal Size As Single, ByVal Text As String, ByVal FontName As String, ByVal FontSize As Integer) As String
        ' Returns Text trimmed, or cut and ended with '...' when its measured width exceeds Size
        ' by more than 30 percent; Size 100 allows up to 130 measured pixels.
        Dim newText As String
        Dim sz As System.Drawing.Size
        Dim oFont As System.Drawing.Font
        newText = Trim(Text)
        ' The GDI font is built from the cell's own font name and size so the measurement uses it;
        ' it is disposed before returning.
        oFont = New System.Drawing.Font(FontName, FontSize)

        ' Any exception, such as Chars being read at index -1, is swallowed and newText is
        ' returned as it stands, possibly shortened without the ellipsis.
        Try
            Dim nSize As Integer
            nSize = newText.Length

            sz = System.Windows.Forms.TextRenderer.MeasureText(newText, oFont)

            If sz.Width > Size * 1.3 Then

                ' Each pass drops at least one character and re-measures with the ellipsis
                ' attached, so the final text plus '...' fits the allowance.
                Do While sz.Width > Size * 1.3
                    nSize = nSize - 1
                    ' Moves the cut left while the character at the cut is a space; for 'AB CD',
                    ' after 'AB ' the next cut would land on the space, so the next candidate
                    ' becomes 'A' instead of 'AB'.
                    Do While newText.Chars(nSize) = " "
                        nSize -= 1
                    Loop
                    newText = newText.Substring(0, nSize)
                    sz = System.Windows.Forms.TextRenderer.MeasureText(newText & "...", oFont)

                Loop

                ' A kept text can still end in a space, such as 'AB ', so it is trimmed before the
                ' ellipsis is added.
                If newText.Chars(newText.Length - 1) = " " Then
                    newText = Trim(newText)
                End If
                newText = newText & "..."


            End If
        Catch ex As Exception

        End Try

        oFont.Dispose()

        Return newText


    End Function

    ''' <summary>
    ''' Counts, per answer choice of this slide, the responses from the sliced subset and returns
    ''' four tab-separated strings: counts in answer order, counts reversed, fractions of TotalCount
    ''' in answer order, and fractions reversed.
    ''' </summary>
    Public Function BuildSlicingChartStrings(ByRef CurSlide As PowerPoint.Slide, ByVal AnswerCount As Integer, Optional ByVal Responses As String = "", Optional ByVal ZeroBased As Boolean = False, Optional ByVal bIsPriorityRanking As Boolean = False) As String()
        Dim SliceStringRev As String
        Dim SliceStringRevPer As String
        Dim SliceStringStd As String
        Dim SliceStringStdPer As String
        Dim Pad As String
        ' Indexed by answer digit from 0 to AnswerCount; slot 0 holds digit 0, which is copied to
        ' slot 10 later for one-based slides.
        Dim Sliced(AnswerCount) As Integer
        Dim SlicingInfo() As String
        Dim NewResponse As String
        Dim SlicedResponse As String
        Dim Responses2() As String
        Dim Responses3() As String
        Dim ResponseWeights() As String
        Dim TotalCount As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n As Integer
        Dim IsPriorityRanking As Boolean


        '1  2  3  4  5  6  7  8  9  10   <- Scaling
        '10 9  8  7  6  5  4  3  2  1

        '1  1  1  1  1  1  1  1  1  1
        '2  2  2  2  2  2  2  2  2  1
        '3  3  3  3  3  3  3  3  2  2
        '4  4  4  4  4  4  4  3  3  3
        '5  5  5  5  5  5  4  4  4  4
        '6  6  6  6  6  5  5  5  5  5
        '7  7  7  7  6  6  6  6  6  6
        '8  8  8  7  7  7  7  7  7  7
        '9  9  8  8  8  8  8  8  8  8
        '10 9  9  9  9  9  9  9  9  9

        '332
        '       1  2  3  4  5
        '       2  2  2  2  1
        '       3  3  3  2  2

        TotalCount = 0
        IsPriorityRanking = False

        Dim ResponseText As String
        If CurSlide IsNot Nothing Then
            ' A slide supplies its stored responses from its tag; without a slide the Responses
            ' argument is used.
            ResponseText = CurSlide.Tags("Responses")
        Else
            ResponseText = Responses
        End If
        If CurSlide IsNot Nothing AndAlso CurSlide.Tags("PriorityRanking") = "True" Then
            'Priority Ranking slides will have a Tag that says True
            IsPriorityRanking = True
        ElseIf bIsPriorityRanking Then
            'Priority Ranking data slices will have passed in this parameter
            IsPriorityRanking = True
        End If

        ' Weights come from the slide's comma-separated ResponseWeight tag when present, otherwise
        ' from the ten PRResponse settings; weight index 0 applies to the last character of a
        ' ranked response.
        If Not CurSlide Is Nothing AndAlso CurSlide.Tags("ResponseWeight") <> "" Then    'Use Response weight if Spinner
            'If it isn't that, then take the weight from the slide Tags
            ResponseWeights = Split(CurSlide.Tags("ResponseWeight"), ",")
        Else
            'If you can't find it in anything else, just do the traditional method for getting the response weight
            'from the .ini file
            ReDim ResponseWeights(9)
            ResponseWeights(0) = CStr(m_oSettings.PresentationSettings.PRResponse1)
            ResponseWeights(1) = CStr(m_oSettings.PresentationSettings.PRResponse2)
            ResponseWeights(2) = CStr(m_oSettings.PresentationSettings.PRResponse3)
            ResponseWeights(3) = CStr(m_oSettings.PresentationSettings.PRResponse4)
            ResponseWeights(4) = CStr(m_oSettings.PresentationSettings.PRResponse5)
            ResponseWeights(5) = CStr(m_oSettings.PresentationSettings.PRResponse6)
            ResponseWeights(6) = CStr(m_oSettings.PresentationSettings.PRResponse7)
            ResponseWeights(7) = CStr(m_oSettings.PresentationSettings.PRResponse8)
            ResponseWeights(8) = CStr(m_oSettings.PresentationSettings.PRResponse9)
            ResponseWeights(9) = CStr(m_oSettings.PresentationSettings.PRResponse10)
        End If

        ' An empty SelectedGroup means slicing by another question: a participant counts only if
        ' their answer to the selected question contains the selected answer.
        If m_oDataSlicing.SelectedGroup = "" Then
            Dim AnswerText As String
            AnswerText = m_oDataSlicing.Questions(m_oDataSlicing.SelectedQuestion).Responses
            ' Both response strings need more than one character, so a lone character or ';'
            ' leaves every count at zero.
            If ResponseText.Length > 1 And AnswerText.Length > 1 Then
                If Not CurSlide Is Nothing Then
                    CurSlide.Tags.Add("SlicedItem", m_oDataSlicing.Questions(m_oDataSlicing.SelectedQuestion).Answers(m_oDataSlicing.SelectedAnswer))
                End If
                'We are slicing consolidated results, compare all results to currently selected answer
                If ResponseText.Substring(ResponseText.Length - 1) = ";" Then
                    ' A trailing separator is removed so Split does not yield an extra empty
                    ' participant slot.
                    ResponseText = ResponseText.Remove(ResponseText.Length - 1, 1)
                End If
                If AnswerText.Substring(AnswerText.Length - 1) = ";" Then
                    AnswerText = AnswerText.Remove(AnswerText.Length - 1, 1)
                End If
                Responses2 = Split(ResponseText, ";")
                Responses3 = Split(AnswerText, ";")
                ' Participants are paired by position; resizing aligns this slide's list to the
                ' other question's length, adding Nothing entries or dropping extras.
                ReDim Preserve Responses2(Responses3.Length - 1)
                For i = 0 To Responses3.Length - 1
                    If IsNumeric(Responses3(i)) And IsNumeric(Responses2(i)) Then
                        ' Each digit of the other question's answer is checked against each digit
                        ' of this one; other answer '13' with selected choice 1 and this answer
                        ' '24' adds 1 to Sliced(2) and Sliced(4) and 2 to TotalCount.
                        For k = 0 To Responses3(i).Length - 1
                            For j = 0 To Responses2(i).Length - 1
                                '322
                                '1   322
                                '2   122
                                '3   111
                                '4   001
                                n = Val(Responses3(i).Substring(k, 1))
                                Dim bAdd As Boolean
                                bAdd = False
                                ' Zero-based questions compare the digit with SelectedAnswer
                                ' directly; otherwise digit 0 means choice 10 and SelectedAnswer
                                ' is an index, so choice 3 matches SelectedAnswer 2.
                                If m_oDataSlicing.Questions(m_oDataSlicing.SelectedQuestion).ZeroBased Then
                                    If n = m_oDataSlicing.SelectedAnswer Then
                                        bAdd = True
                                        TotalCount = TotalCount + 1

                                        Sliced(Val(Responses2(i).Substring(j, 1))) += 1
                                    End If
                                Else
                                    If n = 0 Then
                                        n = 10
                                    End If
                                    If n = m_oDataSlicing.SelectedAnswer + 1 Then
                                        bAdd = True
                                        TotalCount = TotalCount + 1

                                        Sliced(Val(Responses2(i).Substring(j, 1))) += 1
                                    End If
                                End If
                                ' Priority ranking adds weight minus one on top of the single
                                ' count already added, so each match gives its full weight; with
                                ' ResponseWeight '1,2,3' and response '321', digit 3 at j=0 uses
                                ' ResponseWeights(2)=3 and adds 3 to Sliced(3) and TotalCount.
                                If bAdd And IsPriorityRanking Then
                                    '1 1
                                    '2 1
                                    Sliced(Val(Responses2(i).Substring(j, 1))) += Val(ResponseWeights(Responses2(i).Length - j - 1)) - 1
                                    TotalCount = TotalCount + Val(ResponseWeights(Responses2(i).Length - j - 1)) - 1

                                End If
                            Next
                        Next
                    End If
                Next
            End If
        ElseIf m_oData.m_oGroupInfo.Contains(m_oDataSlicing.SelectedGroup) Then
            If Not CurSlide Is Nothing Then
                ' The group name is recorded as the sliced item, as the answer text is in the
                ' question branch.
                CurSlide.Tags.Add("SlicedItem", m_oDataSlicing.SelectedGroup)
            End If

            'We are slicing related to a group other than the one the use logged on as
            i = Array.IndexOf(m_oData.m_oGroupInfo.GroupIndex, m_oDataSlicing.SelectedGroup)
            ' The group's position is kept on m_oDataSlicing and used to pick its member list
            ' below.
            m_oDataSlicing.GroupIndex = i
            Responses2 = Split(ResponseText, ";")
            For j = 0 To Responses2.Length - 1
                ' Responses are paired with devices by position; one counts only if its device is
                ' in the group and the response is numeric, and positions past the device list are
                ' ignored.
                If j < m_oResponseDevices.DeviceData.DeviceIDs.Count AndAlso m_oData.m_oGroupInfo.Groups(i).Contains(m_oResponseDevices.DeviceData.DeviceIDs(j)) AndAlso IsNumeric(Responses2(j)) Then
                    ' Each digit is one chosen answer, counted and, for priority ranking, weighted
                    ' as in the question branch.
                    For k = 0 To Responses2(j).Length - 1
                        TotalCount = TotalCount + 1
                        Sliced(Val(Responses2(j).Substring(k, 1))) += 1
                        If IsPriorityRanking Then
                            '1 1
                            '2 1
                            Sliced(Val(Responses2(j).Substring(k, 1))) += Val(ResponseWeights(Responses2(j).Length - k - 1)) - 1
                            TotalCount = TotalCount + Val(ResponseWeights(Responses2(j).Length - k - 1)) - 1
                        End If
                    Next
                End If
            Next

        End If
        ' Zero-based output is on when either the argument or the slide's tag asks for it; if the
        ' selected group was not found above, every count and fraction comes out as 0.
        Dim bZeroBased As Boolean
        bZeroBased = ZeroBased
        If Not CurSlide Is Nothing AndAlso CurSlide.Tags("ZeroBased") = "True" Then
            bZeroBased = True
        End If
        ' Zero-based output reads slots 0 to AnswerCount-1; the reversed strings read them from
        ' the top down, so AnswerCount 4 gives slots 3, 2, 1, 0.
        If bZeroBased Then
            For i = 0 To AnswerCount - 1
                SliceStringStd = SliceStringStd & vbTab & Sliced(i)
                SliceStringRev = SliceStringRev & vbTab & Sliced(AnswerCount - i - 1)
                ' Fractions are raw ratios, not percentages: 3 of a TotalCount of 12 is written
                ' 0.25; with nothing counted each is '0' to avoid dividing by zero.
                If TotalCount > 0 Then
                    SliceStringStdPer = SliceStringStdPer & vbTab & (Sliced(i) / TotalCount)
                    SliceStringRevPer = SliceStringRevPer & vbTab & (Sliced(AnswerCount - i - 1) / TotalCount)
                Else
                    SliceStringStdPer = SliceStringStdPer + vbTab + "0"
                    SliceStringRevPer = SliceStringRevPer + vbTab + "0"
                End If
            Next
        Else
            ' For one-based slides digit 0 stands for choice 10, so its count is copied into slot
            ' 10 when the array reaches it, meaning AnswerCount is 10 or more.
            If UBound(Sliced) > 9 Then
                Sliced(10) = Sliced(0)
            End If
            For i = 1 To AnswerCount
                SliceStringStd = SliceStringStd & vbTab & Sliced(i)
                SliceStringRev = SliceStringRev & vbTab & Sliced(AnswerCount - i + 1)
                If TotalCount > 0 Then
                    SliceStringStdPer = SliceStringStdPer & vbTab & (Sliced(i) / TotalCount)
                    SliceStringRevPer = SliceStringRevPer & vbTab & (Sliced(AnswerCount - i + 1) / TotalCount)
                Else
                    SliceStringStdPer = SliceStringStdPer + vbTab + "0"
                    SliceStringRevPer = SliceStringRevPer + vbTab + "0"
                End If
            Next
        End If

        If Not CurSlide Is Nothing Then
            CurSlide.Tags.Add("Sliced", "True")
            ' Each string begins with a tab from the concatenation loop, and Substring(1) drops
            ' it.
            CurSlide.Tags.Add("SliceStringStd", SliceStringStd.Substring(1))
            CurSlide.Tags.Add("SliceStringRev", SliceStringRev.Substring(1))
            CurSlide.Tags.Add("SliceStringStdPer", SliceStringStdPer.Substring(1))
            CurSlide.Tags.Add("SliceStringRevPer", SliceStringRevPer.Substring(1))
        End If
        ' Return order is counts, reversed counts, fractions, reversed fractions, matching the
        ' tags written above.
        ReDim SlicingInfo(3)

        SlicingInfo(0) = SliceStringStd.Substring(1)
        SlicingInfo(1) = SliceStringRev.Substring(1)
        SlicingInfo(2) = SliceStringStdPer.Substring(1)
        SlicingInfo(3) = SliceStringRevPer.Substring(1)

        Return SlicingInfo


    End Function

End Module
End Namespace
