' Builds tab-separated tables that comparison slides keep in their tags, ready for a chart to be
' drawn from. Each fill routine reads two slide GUIDs from the target slide's tags. It finds the
' matching questions either in the m_oDataSlicing collection for real responses, or among the
' presentation's slides by their SlideGUID tag for NewData placeholder content. It then writes a
' header row of answer texts and one row per compared item. Real demographic values come from
' BuildSlicingChartStrings after m_oDataSlicing's SelectedQuestion, SelectedGroup and
' SelectedAnswer are assigned, so those must be set before each call; placeholder values come from
' MakeFakeData or MakeFakeData2008.
Imports Excel = Microsoft.Office.Interop.Excel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Module ControlModule
#Region "Module Variables"
#End Region

#Region "Demographic Comparison Slides"
#Region " Demographic Compare - PowerPoint"
    ''' <summary>
    ''' Crosses a main question, named by the DCSlideGUID tag, with a demographic question, named by
    ''' DCDemoGUID, and stores the result in the DCTitle, DCCountString and DCPercentString tags.
    ''' The header row holds the main question's answers after an empty first cell. Each later row
    ''' starts with one demographic answer and holds the counts or percents for that slice.
    ''' </summary>
    Friend Sub FillDemoCompareSlide(ByRef CurSlide As PowerPoint.Slide, Optional ByVal NewData As Boolean = False)

        ' Set from the main question's Priority flag, or from its slide's PriorityRanking tag for
        ' NewData; only BuildSlicingChartStrings receives it.
        Dim CorrectAnswerExists As Boolean = False
        Dim Index As Integer
        Dim iDemoQuestionIndex As Integer = -1
        Dim iMainQuestionIndex As Integer = -1
        Dim strDemoSlideID As String
        strDemoSlideID = _
            CurSlide.Tags("DCDemoGUID")
        Dim Answers As String()
        Dim strQuestionSlideID As String

        Dim strDemoString As String
        Dim strDemoPercentString As String
        strDemoString = vbNullString
        strDemoPercentString = vbNullString


        strQuestionSlideID = _
            CurSlide.Tags("DCSlideGUID")

        Dim strCurAnswerString As String
        Dim strAnswerString() As String

        If NewData = False Then

            ' Scans from the last question down, and the -1 checks keep only the first hit, so
            ' when a GUID occurs more than once the highest-indexed question wins.
            For Index = m_oDataSlicing.Count - 1 To 0 Step -1

                If iDemoQuestionIndex = -1 And m_oDataSlicing.Questions(Index).SlideGUID = _
                    strDemoSlideID Then iDemoQuestionIndex = Index
                If iMainQuestionIndex = -1 And _
                    m_oDataSlicing.Questions(Index).SlideGUID = _
                    strQuestionSlideID Then iMainQuestionIndex = Index
            Next
        Else

            ' The first slide, the lowest index, with a matching SlideGUID tag wins. Slide indexes
            ' start at 1, so any found slide passes the > -1 test below. From here on these
            ' indexes address slides, not questions.
            For Index = 1 To PPApp.ActivePresentation.Slides.Count
                strCurAnswerString = PPApp.ActivePresentation.Slides(Index).Tags("SlideGUID")
                If iDemoQuestionIndex = -1 And _
                    strCurAnswerString = strDemoSlideID Then iDemoQuestionIndex = Index
                If iMainQuestionIndex = -1 And _
                    strCurAnswerString = strQuestionSlideID Then iMainQuestionIndex = Index

            Next
        End If

        ' Both questions must be found; otherwise none of the DC tags are written.
        If iDemoQuestionIndex > -1 And iMainQuestionIndex > -1 Then

            If Not NewData Then

                CurSlide.Tags.Add("DCTitle", m_oDataSlicing.Questions(iMainQuestionIndex).Question)
                ' The demographic question becomes SelectedQuestion, so each SelectedAnswer set in
                ' the row loop below picks one demographic answer to slice the main question's
                ' responses by.
                m_oDataSlicing.SelectedQuestion = iDemoQuestionIndex
                m_oDataSlicing.SelectedGroup = vbNullString

                Answers = m_oDataSlicing.Questions(iMainQuestionIndex).Answers
                strAnswerString = m_oDataSlicing.Questions(iDemoQuestionIndex).Answers
                If m_oDataSlicing.Questions(iMainQuestionIndex).Priority = True Then _
                    CorrectAnswerExists = True
            Else

                CurSlide.Tags.Add("DCTitle", _
                    PPApp.ActivePresentation.Slides(iMainQuestionIndex).Shapes("TPQuestion").TextFrame.TextRange.Text)

                ' Val turns a version string such as "12.0" into 12. The answer box's text is
                ' split into one element per paragraph, one per answer.
                If Val(PPApp.Version) > 11 Then    'PPT 2007 or higher
                    Answers = Split(PPApp.ActivePresentation.Slides(iMainQuestionIndex).Shapes("TPAnswers").TextFrame.TextRange.Text, vbCr)
                    strAnswerString = Split(PPApp.ActivePresentation.Slides(iDemoQuestionIndex).Shapes("TPAnswers").TextFrame.TextRange.Text, vbCr)
                Else        'PPT 2003 version
                    Answers = Split(PPApp.ActivePresentation.Slides(iMainQuestionIndex).Shapes("TPAnswers").TextFrame.TextRange.Text, vbCrLf)
                    strAnswerString = Split(PPApp.ActivePresentation.Slides(iDemoQuestionIndex).Shapes("TPAnswers").TextFrame.TextRange.Text, vbCrLf)
                End If

                If Not PPApp.ActivePresentation.Slides(iMainQuestionIndex) Is Nothing Then
                    If (PPApp.ActivePresentation.Slides(iMainQuestionIndex).Tags("PriorityRanking")) = "True" Then _
                        CorrectAnswerExists = True
                End If
            End If

            ' The header is built from the last answer to the first, each behind a tab, so the
            ' first cell stays empty above the row labels. Tabs inside answer text are removed
            ' because the tab is the column separator. Answers A, B, C give a row of tab, C, tab,
            ' B, tab, A.
            For Index = UBound(Answers) To 0 Step -1
                Answers(Index) = Replace(Answers(Index), vbTab, vbNullString)
                strDemoString = strDemoString & vbTab & Answers(Index)
                strDemoPercentString = strDemoPercentString & vbTab & Answers(Index)
            Next Index

            strDemoString = strDemoString & vbCrLf
            strDemoPercentString = strDemoPercentString & vbCrLf


            ' One row per demographic answer, whose index also serves as SelectedAnswer for that
            ' row's slice.
            For Index = 0 To UBound(strAnswerString)
                strAnswerString(Index) = Replace(strAnswerString(Index), vbTab, vbNullString)
                Dim strChartArray As String()

                If Not NewData Then

                    m_oDataSlicing.SelectedAnswer = Index

                    ' Only elements 1 and 3 are used, for the count and percent rows. MakeFakeData
                    ' fills those two with its reversed series, in step with the header built in
                    ' reverse.
                    strChartArray = BuildSlicingChartStrings(Nothing, _
                        UBound(Answers) + 1, _
                        m_oDataSlicing.Questions(iMainQuestionIndex).Responses, _
                        m_oDataSlicing.Questions(iMainQuestionIndex).ZeroBased, _
                        CorrectAnswerExists)
                Else

                    ' One fake value per main answer, one per header column.
                    strChartArray = MakeFakeData(UBound(Answers) + 1)

                End If
                ' In the fake case, a demographic answer Male with three main answers gives Male,
                ' then 33 three times, each tab-separated, ending in a line break.
                strDemoString = strDemoString & strAnswerString(Index) & vbTab & strChartArray(1) & vbCrLf
                strDemoPercentString = strDemoPercentString & strAnswerString(Index) & vbTab & strChartArray(3) & vbCrLf
            Next Index


            CurSlide.Tags.Add("DCCountString", strDemoString)
            CurSlide.Tags.Add("DCPercentString", strDemoPercentString)
        End If
    End Sub

    ''' <summary>
    ''' Used to Create an even assortment of Fake Data to
    ''' fill slides that don't have data.
    ''' </summary>
    ''' <param name="AnswerCount">Specifies how many answer options are in the Array</param>
    ''' <returns>an array of Strings</returns>
    ''' <remarks></remarks>
    Public Function MakeFakeData(ByVal AnswerCount As Integer) As String()
        ' Every value is an equal share of this base, and percents are the share divided by it.
        Dim intBaseValue As Integer = 100


        ' Declared with upper bound AnswerCount, so it has AnswerCount + 1 slots; slot 0 is never
        ' used because both loops run from 1.
        Dim intDataArray(AnswerCount) As Integer
        Dim strDataArray() As String
        Dim strCountString As String
        Dim strCountReverse As String
        Dim strPercentString As String
        Dim strPercentReverse As String
        Dim iIndex As Integer
        ' CInt rounds to the nearest whole number, with ties to even: 3 answers give 33 each, 6
        ' give 17, and 8 give 12 because 12.5 rounds down.
        For iIndex = 1 To UBound(intDataArray)
            intDataArray(iIndex) = CInt(intBaseValue / CDbl(AnswerCount))
        Next

        ' Every value is preceded by a tab, cut off later by Substring(1). The reverse strings
        ' read the array from its end; with equal values they match the forward ones. A count of
        ' 33 becomes the percent 0.33.
        For iIndex = 1 To AnswerCount
            strCountString = strCountString & vbTab & CStr(intDataArray(iIndex))
            strCountReverse = strCountReverse & vbTab & CStr(intDataArray(AnswerCount - iIndex + 1))
            strPercentString = strPercentString & vbTab & CStr(intDataArray(iIndex) / intBaseValue)
            strPercentReverse = strPercentReverse & vbTab & CStr(intDataArray(AnswerCount - iIndex + 1) / intBaseValue)
        Next

        ' Result layout: 0 forward counts, 1 reversed counts, 2 forward percents, 3 reversed
        ' percents. AnswerCount must be at least 1, or the strings are still Nothing when
        ' Substring is called.
        ReDim strDataArray(3)
        strDataArray(0) = strCountString.Substring(1)
        strDataArray(1) = strCountReverse.Substring(1)
        strDataArray(2) = strPercentString.Substring(1)
        strDataArray(3) = strPercentReverse.Substring(1)

        Return strDataArray


    End Function
#End Region
#Region "Demographic Compare - Excel"
    ''' <summary>
    ''' Writes the same DC tags as FillDemoCompareSlide, but with the table turned. The header holds
    ''' the demographic answers in their own order, and each row is one main-question answer, from
    ''' the last to the first. It then sizes the source range of the Excel chart in the TPChart
    ''' shape to match. False is always passed for the priority flag here.
    ''' </summary>
    Friend Sub FillDemoCompareSlide2008(ByRef CurSlide As PowerPoint.Slide, Optional ByVal NewData As Boolean = False)

        Dim strDemoSlideID As String

        Dim iIndex As Integer
        Dim iDemoQuestionIndex As Integer = -1
        Dim iMainQuestionIndex As Integer = -1

        strDemoSlideID = _
            CurSlide.Tags("DCDemoGUID")
        Dim DemoIndex As Integer
        Dim Demos As String()


        Dim strQuestionSlideID As String

        Dim strDemoString As String
        Dim strDemoPercentString As String
        strDemoString = vbNullString
        strDemoPercentString = vbNullString


        strQuestionSlideID = _
            CurSlide.Tags("DCSlideGUID")

        Dim strCurAnswerString As String
        Dim strAnswerString() As String

        If NewData = False Then

            ' Same lookup as FillDemoCompareSlide: the highest question index wins here, and the
            ' lowest slide index wins in the NewData branch.
            For iIndex = m_oDataSlicing.Count - 1 To 0 Step -1

                If iDemoQuestionIndex = -1 And m_oDataSlicing.Questions(iIndex).SlideGUID = _
                    strDemoSlideID Then iDemoQuestionIndex = iIndex
                If iMainQuestionIndex = -1 And _
                    m_oDataSlicing.Questions(iIndex).SlideGUID = _
                    strQuestionSlideID Then iMainQuestionIndex = iIndex
            Next
        Else
            For iIndex = 1 To PPApp.ActivePresentation.Slides.Count
                strCurAnswerString = PPApp.ActivePresentation.Slides(iIndex).Tags("SlideGUID")
                If iDemoQuestionIndex = -1 And strCurAnswerString = strDemoSlideID Then iDemoQuestionIndex = iIndex
                If iMainQuestionIndex = -1 And strCurAnswerString = strQuestionSlideID Then iMainQuestionIndex = iIndex

            Next
        End If

        If iDemoQuestionIndex > -1 And iMainQuestionIndex > -1 Then
            If Not NewData Then
                CurSlide.Tags.Add("DCTitle", m_oDataSlicing.Questions(iMainQuestionIndex).Question)
                m_oDataSlicing.SelectedQuestion = iDemoQuestionIndex
                m_oDataSlicing.SelectedGroup = vbNullString
                Demos = m_oDataSlicing.Questions(iMainQuestionIndex).Answers
                strAnswerString = m_oDataSlicing.Questions(iDemoQuestionIndex).Answers
            Else
                CurSlide.Tags.Add("DCTitle", PPApp.ActivePresentation.Slides(iMainQuestionIndex).Shapes("TPQuestion").TextFrame.TextRange.Text)
                ' Splits on vbCr alone, without the PowerPoint version check used by the other
                ' fill routines.
                Demos = Split(PPApp.ActivePresentation.Slides(iMainQuestionIndex).Shapes("TPAnswers").TextFrame.TextRange.Text, vbCr)
                strAnswerString = Split(PPApp.ActivePresentation.Slides(iDemoQuestionIndex).Shapes("TPAnswers").TextFrame.TextRange.Text, vbCr)
            End If

            ' Header row: an empty first cell, then the demographic answers from left to right,
            ' one chart column each.
            For iIndex = 0 To UBound(strAnswerString)
                strDemoString = strDemoString & vbTab & strAnswerString(iIndex)
                strDemoPercentString = strDemoPercentString & vbTab & strAnswerString(iIndex)
            Next

            strDemoString = strDemoString & vbCrLf
            strDemoPercentString = strDemoPercentString & vbCrLf

            ' Rows run from the last main answer to the first, each labelled with that answer's
            ' text.
            For iIndex = UBound(Demos) To 0 Step -1
                Dim strChartArray As String()

                If Not NewData Then
                    ' Each column is a demographic answer: the row takes this main-question
                    ' answer's value from the slicing by each demographic answer in turn.
                    strChartArray = New String() {"", "", "", ""}
                    ' BuildSlicingChartStrings runs once per demographic answer for every row.
                    ' With 4 main answers and 3 demographic answers it runs 12 times, and each
                    ' call keeps only the iIndex-th tab-separated value of elements 0 and 2. A tab
                    ' goes before every cell but the first, because the row label and its tab are
                    ' added below.
                    For DemoIndex = 0 To UBound(strAnswerString)
                        m_oDataSlicing.SelectedAnswer = DemoIndex
                        Dim strSliced As String() = BuildSlicingChartStrings(Nothing, _
                            UBound(Demos) + 1, _
                            m_oDataSlicing.Questions(iMainQuestionIndex).Responses, _
                            m_oDataSlicing.Questions(iMainQuestionIndex).ZeroBased, _
                            False)
                        strChartArray(1) &= IIf(DemoIndex > 0, vbTab, "") & Split(strSliced(0), vbTab)(iIndex)
                        strChartArray(3) &= IIf(DemoIndex > 0, vbTab, "") & Split(strSliced(2), vbTab)(iIndex)
                    Next
                Else
                    ' Fake values are sized by the demographic answer count, one per header
                    ' column, and elements 1 and 3 are taken as in the real branch.
                    strChartArray = MakeFakeData2008(UBound(strAnswerString) + 1)
                End If
                strDemoString = strDemoString & Demos(iIndex) & vbTab & strChartArray(1) & vbCrLf
                strDemoPercentString = strDemoPercentString & Demos(iIndex) & vbTab & strChartArray(3) & vbCrLf
            Next

            CurSlide.Tags.Add("DCCountString", strDemoString)
            CurSlide.Tags.Add("DCPercentString", strDemoPercentString)

            Dim m_clData As Excel.Workbook
            ' The chart's data lives in the workbook behind the TPChart shape's OLE object; the
            ' range below is taken from that workbook's first worksheet.
            m_clData = DirectCast(CurSlide.Shapes("TPChart").OLEFormat.Object, Excel.Workbook)
            Dim m_wsData As Excel.Worksheet
            m_wsData = CType(m_clData.Worksheets(1), Excel.Worksheet)

            ' The range covers the label column plus one column per demographic answer, and the
            ' header row plus one row per main answer. For example, 3 demographic answers and 4
            ' main answers give $A$1:$D$5. Counts outside 1 to 10 match no Case and leave the
            ' address incomplete.
            Dim strRange As String = "=Sheet1!$A$1:"
            Select Case strAnswerString.Length
                Case 1
                    strRange = strRange & "$B"
                Case 2
                    strRange = strRange & "$C"
                Case 3
                    strRange = strRange & "$D"
                Case 4
                    strRange = strRange & "$E"
                Case 5
                    strRange = strRange & "$F"
                Case 6
                    strRange = strRange & "$G"
                    'Chart 2008 doesn't allow more than 10 comparisons for Demographic type slides
                Case 7
                    strRange = strRange & "$H"
                Case 8
                    strRange = strRange & "$I"
                Case 9
                    strRange = strRange & "$J"
                Case 10
                    strRange = strRange & "$K"
            End Select

            Select Case Demos.Length
                Case 1
                    strRange = strRange & "$2"
                Case 2
                    strRange = strRange & "$3"
                Case 3
                    strRange = strRange & "$4"
                Case 4
                    strRange = strRange & "$5"
                Case 5
                    strRange = strRange & "$6"
                Case 6
                    strRange = strRange & "$7"
                Case 7
                    strRange = strRange & "$8"
                Case 8
                    strRange = strRange & "$9"
                Case 9
                    strRange = strRange & "$10"
                Case 10
                    strRange = strRange & "$11"
            End Select

            ' The "=Sheet1!" prefix is stripped because Range is already called on the worksheet.
            ' Any exception, including one from an incomplete address, is swallowed, and the
            ' method goes on to release the COM objects.
            Try
                m_clData.ActiveChart.SetSourceData(m_wsData.Range(Replace(strRange, "=Sheet1!", vbNullString)))
            Catch ex As Exception
            End Try

            ' The worksheet is released before the workbook it was taken from.
            ReleaseCOMObjects(m_wsData)
            ReleaseCOMObjects(m_clData)
        End If
    End Sub
    ''' <summary>
    ''' Returns the same four strings as MakeFakeData, each value an equal share of 100: a DemoCount
    ''' of 4 gives 25 and 0.25. Here the &amp; operator converts the numbers to text, where
    ''' MakeFakeData uses CStr.
    ''' </summary>
    Public Function MakeFakeData2008(ByVal DemoCount As Integer) As String()
        Dim intBaseValue As Integer = 100

        Dim intDataArray(DemoCount) As Integer
        Dim strDataArray() As String
        Dim strCountString As String
        Dim strCountReverse As String
        Dim strPercentString As String
        Dim strPercentReverse As String

        Dim iIndex As Integer
        ' Slot 0 of the DemoCount + 1 array is unused. A DemoCount of 0 skips both loops and
        ' leaves the strings Nothing for Substring.
        For iIndex = 1 To UBound(intDataArray)
            intDataArray(iIndex) = CInt(intBaseValue / CDbl(DemoCount))

        Next
        For iIndex = 1 To DemoCount
            strCountString = strCountString & vbTab & intDataArray(iIndex)
            strCountReverse = strCountReverse & vbTab & intDataArray(DemoCount - iIndex + 1)
            strPercentString = strPercentString & vbTab & intDataArray(iIndex) / intBaseValue
            strPercentReverse = strPercentReverse & vbTab & intDataArray(DemoCount - iIndex + 1) / intBaseValue
        Next

        ReDim strDataArray(3)
        strDataArray(0) = strCountString.Substring(1)
        strDataArray(1) = strCountReverse.Substring(1)
        strDataArray(2) = strPercentString.Substring(1)
        strDataArray(3) = strPercentReverse.Substring(1)


        Return strDataArray
    End Function
#End Region
#End Region
#Region "Comparative Link Slides"
    ''' <summary>
    ''' Sets two question slides' response charts side by side under the answer texts of the first.
    ''' The slides are named by the CompSlideGUID and CompLinkToGUID tags, and the tables are stored
    ''' in CLTitle, CompCountString and CompPercentString. Real values are not sliced here; they are
    ''' copied from the ChartStringStd and ChartStringStdPer tags of each question's slide.
    ''' </summary>
    Friend Sub FillComparativeLinkSlide(ByRef CurSlide As PowerPoint.Slide, Optional ByVal NewData As Boolean = False)
        Dim Index As Integer
        Dim iIndex1 As Integer = -1
        Dim iIndex2 As Integer = -1
        Dim strSlideID1 As String
        Dim strSlideID2 As String
        Dim Answers As String()
        strSlideID1 = _
            CurSlide.Tags("CompSlideGUID")
        strSlideID2 = _
            CurSlide.Tags("CompLinkToGUID")
        Dim Index2 As Integer

        Dim strAnswerString As String

        Dim strChartArray() As String
        Dim strPercentChartArray() As String
        Dim DupSlides As Hashtable
        Dim strArray As String()


        Dim strCurAnswerString As String

        If NewData = False Then

            ' Same lookup as the demographic fills. In the NewData branch the indexes found are
            ' slide indexes, used with Slides() below.
            For Index = m_oDataSlicing.Count - 1 To 0 Step -1

                If iIndex1 = -1 And m_oDataSlicing.Questions(Index).SlideGUID = _
                    strSlideID1 Then iIndex1 = Index
                If iIndex2 = -1 And _
                    m_oDataSlicing.Questions(Index).SlideGUID = _
                    strSlideID2 Then iIndex2 = Index
            Next
        Else
            For Index = 1 To PPApp.ActivePresentation.Slides.Count
                strCurAnswerString = PPApp.ActivePresentation.Slides(Index).Tags("SlideGUID")
                If iIndex1 = -1 And _
                    strCurAnswerString = strSlideID1 Then iIndex1 = Index
                If iIndex2 = -1 And _
                    strCurAnswerString = strSlideID2 Then iIndex2 = Index
            Next

        End If
        If iIndex1 > -1 And iIndex2 > -1 Then
            If Not NewData Then
                CurSlide.Tags.Add("CLTitle", m_oDataSlicing.Questions(iIndex1).Question)
                m_oDataSlicing.SelectedQuestion = iIndex1
                m_oDataSlicing.SelectedGroup = vbNullString
                Answers = m_oDataSlicing.Questions(iIndex1).Answers
            Else
                CurSlide.Tags.Add("CLTitle", PPApp.ActivePresentation.Slides(iIndex1).Shapes("TPQuestion").TextFrame.TextRange.Text)
                If Val(PPApp.Version) > 11 Then    'PPT 2007 or higher
                    Answers = Split(PPApp.ActivePresentation.Slides(iIndex1).Shapes("TPAnswers").TextFrame.TextRange.Text, vbCr)
                Else            'PPT 2003 version
                    Answers = Split(PPApp.ActivePresentation.Slides(iIndex1).Shapes("TPAnswers").TextFrame.TextRange.Text, vbCrLf)
                End If
            End If


            ' The header row keeps the answers in their own order, each behind a tab, with its own
            ' tabs removed. strAnswerString starts as Nothing, which & treats as an empty string.
            For Index = 0 To UBound(Answers)
                Answers(Index) = Replace(Answers(Index), vbTab, vbNullString)
                strAnswerString = strAnswerString & vbTab & Answers(Index)
            Next Index


            If Not NewData Then
                ' Index here holds UBound(Answers) + 1, the value the For loop above left behind.
                m_oDataSlicing.SelectedAnswer = Index
                ReDim strChartArray(1)
                ReDim strPercentChartArray(1)


                ' Maps each question slide's SlideGUID to the SlideIndex of the first slide
                ' carrying it. The ContainsKey check is needed because Hashtable.Add throws on a
                ' duplicate key.
                DupSlides = New Hashtable

                'Find duplicate slides from same question, but only add one to our return hashtable.
                For Index = 1 To PPApp.ActivePresentation.Slides.Count

                    If PPApp.ActivePresentation.Slides(Index).Tags("SlideGUID") <> "" Then
                        If PPApp.ActivePresentation.Slides(Index).Tags("SlideType") = "Q" Then
                            If Not DupSlides.ContainsKey( _
                                PPApp.ActivePresentation.Slides(Index).Tags("SlideGUID")) Then

                                DupSlides.Add(PPApp.ActivePresentation.Slides(Index) _
                                    .Tags("SlideGUID"), PPApp.ActivePresentation.Slides(Index).SlideIndex)
                            End If
                        End If
                    End If
                Next


                strArray = New String(1) {}

                strArray(0) = strSlideID1
                strArray(1) = strSlideID2

                ' Slot 0 gets the strings of the CompSlideGUID slide, and slot 1 those of the
                ' CompLinkToGUID slide. A GUID with no entry, or whose slide's ResponsesGathered
                ' tag is not "True", leaves its slot Nothing, so that row has a label but no
                ' values.
                For Index = 0 To UBound(strArray)
                    If DupSlides.ContainsKey(strArray(Index)) Then
                        Index2 = CInt(DupSlides(strArray(Index)))

                        If Not PPApp.ActivePresentation.Slides(Index2).Tags("ResponsesGathered") = "" Then
                            If PPApp.ActivePresentation.Slides(Index2).Tags("ResponsesGathered") = "True" Then
                                strChartArray(Index) = PPApp.ActivePresentation.Slides(Index2).Tags("ChartStringStd")
                                strPercentChartArray(Index) = PPApp.ActivePresentation.Slides(Index2).Tags("ChartStringStdPer")
                            End If
                        End If
                    End If
                Next

                ' The row labelled by Compare-FirstSlide takes slot 1, the CompLinkToGUID slide,
                ' and the Compare-SecondSlide row takes slot 0. strCurAnswerString now holds the
                ' count table, and strAnswerString is reused for the percent table.
                strCurAnswerString = _
                    strAnswerString & vbCrLf & _
                    DISPLAYTEXT("Compare-FirstSlide") & vbTab & strChartArray(1) & vbCrLf & _
                    DISPLAYTEXT("Compare-SecondSlide") & vbTab & strChartArray(0)

                strAnswerString = _
                    strAnswerString & vbCrLf & _
                    DISPLAYTEXT("Compare-FirstSlide") & vbTab & strPercentChartArray(1) & vbCrLf & _
                    DISPLAYTEXT("Compare-SecondSlide") & vbTab & strPercentChartArray(0)
            Else
                ' Both rows share one forward fake series, element 0 for counts and element 2 for
                ' percents, in the header's answer order. With 4 answers each count row reads 25
                ' four times, and each percent row reads 0.25 four times.
                strChartArray = MakeFakeData(UBound(Answers) + 1)

                strCurAnswerString = _
                    strAnswerString & vbCrLf & _
                    DISPLAYTEXT("Compare-FirstSlide") & vbTab & strChartArray(0) & vbCrLf & _
                    DISPLAYTEXT("Compare-SecondSlide") & vbTab & strChartArray(0)

                strAnswerString = _
                    strAnswerString & vbCrLf & _
                    DISPLAYTEXT("Compare-FirstSlide") & vbTab & strChartArray(2) & vbCrLf & _
                    DISPLAYTEXT("Compare-SecondSlide") & vbTab & strChartArray(2)
            End If
            ' Both tags are written only after both GUIDs were found.
            CurSlide.Tags.Add("CompCountString", strCurAnswerString)
            CurSlide.Tags.Add("CompPercentString", strAnswerString)

        End If
    End Sub
#End Region
End Module
End Namespace
