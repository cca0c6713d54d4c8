Imports AlbeLio
Imports ClosedXML.Excel

''' <summary>
''' Each report of the tree, run through frmMain.ReportSelection as the Reports tab does, on the test
''' session (Ann answers all three graded questions right, Bob, Cid and Dee one each).
''' </summary>
Public Class ReportTests

    Public Sub New()
        Ui.Prepare()
    End Sub

    ''' <summary>Runs the report leaves and returns each saved workbook.</summary>
    Private Shared Function Books(ParamArray Leaves() As String) As XLWorkbook()
        Dim result As New List(Of XLWorkbook)
        Ui.WithMainForm(Sub(f)
                            For Each leaf In Leaves
                                result.Add(Ui.RunReport(f, leaf))
                            Next
                        End Sub)
        Return result.ToArray()
    End Function

    ''' <summary>Runs the report leaves and returns the first visible sheet of each workbook.</summary>
    Private Shared Function Sheets(ParamArray Leaves() As String) As IXLWorksheet()
        Return Books(Leaves).Select(Function(wb) wb.Worksheets.First(Function(w) w.Visibility = XLWorksheetVisibility.Visible)).ToArray()
    End Function

    Private Shared Function C(ByVal ws As IXLWorksheet, ByVal Address As String) As String
        Return ws.Cell(Address).GetFormattedString()
    End Function

    <Fact>
    Public Sub ResultsByQuestionCountsEachAnswer()
        Dim b = Books("nResQues", "nResQuesChart")
        Dim ws = b(0).Worksheet("Results by Question")
        Assert.Equal("Session Name: Quiz", C(ws, "A3"))
        Assert.Equal({"3", "25%", "1"}, {C(ws, "A17"), C(ws, "H17"), C(ws, "I17")})
        Assert.Equal({"4", "50%", "2"}, {C(ws, "A18"), C(ws, "H18"), C(ws, "I18")})
        Assert.Equal({"Keywords: blue", "2"}, {C(ws, "A34"), C(ws, "I34")})
        Assert.Equal("3", C(ws, "I36"))
        ' With chart: the percentages are numbers, and each bar is labelled from them.
        Dim g = b(1).Worksheet("Graphical Results by Question")
        Assert.Equal({"Paris", "2", "66.67%"}, {C(g, "A45"), C(g, "F45"), C(g, "G45")})
        Assert.Equal(0.6667, g.Cell("G45").GetDouble())
        Dim labels = b(1).Worksheet("_charts").Column(17).CellsUsed().Select(Function(x) x.GetString()).ToList()
        Assert.Equal({"DataLabels", "50%" & vbTab & "50%", "25%" & vbTab & "50%" & vbTab & "25%", "66.7%" & vbTab & "33.3%", "66.7%" & vbTab & "33.3%"}, labels)
    End Sub

    <Fact>
    Public Sub DemographicAndGraphComparisonSplitByTheDemographicAnswer()
        Dim s = Sheets("nDemoComp", "nGraphComp")
        ' 2 + 2: Male answered 3 and 4, Female 4 and 5; the Red group (Ann, Cid) 3 and 4.
        Assert.Equal({"Red", "1", "1", "0", "2"}, {C(s(0), "A15"), C(s(0), "B15"), C(s(0), "C15"), C(s(0), "D15"), C(s(0), "E15")})
        Assert.Equal({"Male", "1", "1", "0", "2"}, {C(s(0), "A17"), C(s(0), "B17"), C(s(0), "C17"), C(s(0), "D17"), C(s(0), "E17")})
        Assert.Equal({"Female", "0", "1", "1"}, {C(s(0), "A18"), C(s(0), "B18"), C(s(0), "C18"), C(s(0), "D18")})
        Assert.Equal({"Male", "50.00%", "50.00%", "0.00%"}, {C(s(1), "A37"), C(s(1), "B37"), C(s(1), "C37"), C(s(1), "D37")})
    End Sub

    <Fact>
    Public Sub ScoreReportsRankParticipantsByCorrectAnswers()
        Dim s = Sheets("nScoreDist", "nStats", "nPercentilePerc", "nPercentilePts")
        ' Distribution: one participant with 3 of 3, three with 1 of 3.
        Assert.Equal({"3 out of  3", "1", "1 out of  3", "3", "4"}, {C(s(0), "B10"), C(s(0), "F10"), C(s(0), "B12"), C(s(0), "F12"), C(s(0), "F15")})
        ' Statistics: mean of 100, 33.33, 33.33, 33.33.
        Assert.Equal("50%", C(s(1), "B7"))
        Assert.Equal({"10A001", "100%", "+50%"}, {C(s(1), "A12"), C(s(1), "E12"), C(s(1), "F12")})
        Assert.Equal({"10A002", "33.33%"}, {C(s(1), "A13"), C(s(1), "E13")})
        ' Percentiles 25;50;75;99 at rank P/100*(n+1): the 99th lies at the top score, which no one exceeds;
        ' the 25th of the points (10, 10, 10, 30) is 10, so only the 30 is listed under it.
        Assert.Equal({"75th Percentile", "10A001", "100%"}, {C(s(2), "A7"), C(s(2), "A8"), C(s(2), "D8")})
        Assert.Equal({"Total Points", "30", ""}, {C(s(3), "D6"), C(s(3), "D8"), C(s(3), "D18")})
    End Sub

    <Fact>
    Public Sub ResultsByParticipantMarkEachResponse()
        Dim s = Sheets("nResPart", "nResPartADet", "nResPartRDet", "nResPartSDet", "nIndScor")
        Assert.Equal({"Ann Adams", "2 c", "100%"}, {C(s(0), "A6"), C(s(0), "H8"), C(s(0), "H14")})
        Assert.Equal({"Bob Brown", "2  i", "green i", "33.33%"}, {C(s(0), "A16"), C(s(0), "H20"), C(s(0), "H22"), C(s(0), "H24")})
        Assert.Equal({"2 c", "2)  4"}, {C(s(1), "H8"), C(s(1), "K8")})
        Assert.Equal({"Rome", "    [Paris]", "10"}, {C(s(2), "G22"), C(s(2), "A23"), C(s(2), "G28")})
        Assert.Equal({"Ann Adams", "100%", "30"}, {C(s(3), "A6"), C(s(3), "G7"), C(s(3), "G8")})
        Assert.Equal({"5", "50%", "100%", "50%"}, {C(s(4), "A11"), C(s(4), "C11"), C(s(4), "F11"), C(s(4), "H11")})
    End Sub

    <Fact>
    Public Sub ParticipantResultsListResponsesAndTotals()
        Dim s = Sheets("nPartRes", "nPartResC-I", "nPartResRatio", "nPartResPts")
        ' Columns: ID, names, the groups Red and Blue, then questions 1 to 5 (F to J) and the total (K).
        Assert.Equal({"10A004", "True", "2", "3", "-", "blue", ""}, {C(s(0), "A10"), C(s(0), "E10"), C(s(0), "F10"), C(s(0), "G10"), C(s(0), "H10"), C(s(0), "I10"), C(s(0), "K10")})
        Assert.Equal({"2 c", "2  i", "green i", "33.33%", "100%"}, {C(s(1), "G8"), C(s(1), "H8"), C(s(1), "I8"), C(s(1), "K8"), C(s(1), "K7")})
        Assert.Equal({"Total", "3 / 3", "1 / 3"}, {C(s(2), "K6"), C(s(2), "K7"), C(s(2), "K9")})
        Assert.Equal({"Total Points", "30", "10"}, {C(s(3), "K6"), C(s(3), "K7"), C(s(3), "K10")})
    End Sub

    <Fact>
    Public Sub ParticipantReportsListTheSession()
        Dim s = Sheets("nPListXL", "nAttend", "nRespDataExp", "nPartQC")
        Assert.Equal({"10A004", "Davis", "Dee", "Blue", "True"}, {C(s(0), "A10"), C(s(0), "B10"), C(s(0), "C10"), C(s(0), "E6"), C(s(0), "E10")})
        Assert.Equal({"Attended", "10A003"}, {C(s(1), "D6"), C(s(1), "A9")})
        Assert.NotEqual("", C(s(1), "D9"))
        Assert.Equal({"2", "3", "-", "blue"}, {C(s(2), "B9"), C(s(2), "C9"), C(s(2), "D9"), C(s(2), "E9")})
        Assert.Equal({"Bob Brown Says  (35): ", "Please repeat the question"}, {C(s(3), "A9"), C(s(3), "E9")})
    End Sub

    <Fact>
    Public Sub RankingAndIndexesReadTheirTables()
        Dim s = Sheets("nRankSum", "nIndexes")
        Assert.Equal({"Importance", "Price", "7", "Speed", "4"}, {C(s(0), "B8"), C(s(0), "A11"), C(s(0), "F11"), C(s(0), "A12"), C(s(0), "F12")})
        ' 2 + 2: the top 27% (Ann) and bottom 27% hold 4 responses, 2 of them correct.
        Assert.Equal({"2", "4", "0.5"}, {C(s(1), "H28"), C(s(1), "H30"), C(s(1), "H31")})
    End Sub

    <Fact>
    Public Sub GroupReportsScoreEachGroup()
        ' Red: Ann and Cid; Blue: Bob and Dee (Dee did not answer question 3).
        Dim s = Sheets("nResGrp", "nGrpStds", "nTeamPts")
        Assert.Equal({"Red = 50%", "Blue = 50%", "Red = 100%", "Blue = 0%"}, {C(s(0), "B22"), C(s(0), "B23"), C(s(0), "B32"), C(s(0), "B33")})
        Assert.Equal({"Math", "Red = 50%", "Geography", "Red = 100%", "Blue = 0%"}, {C(s(1), "A6"), C(s(1), "B8"), C(s(1), "A10"), C(s(1), "B12"), C(s(1), "B13")})
        ' Team points: the mean points of the members per question, summed.
        Assert.Equal({"Red = 20", "Blue = 10"}, {C(s(2), "B7"), C(s(2), "B8")})
        Assert.Equal({"Red", "2", "0", "Blue", "0", "2"}, {C(s(2), "B12"), C(s(2), "C12"), C(s(2), "D12"), C(s(2), "B13"), C(s(2), "C13"), C(s(2), "D13")})
        Assert.Equal({"Red", "1", "1", "0", "5"}, {C(s(2), "B17"), C(s(2), "C17"), C(s(2), "D17"), C(s(2), "E17"), C(s(2), "F17")})
        Assert.Equal({"2", "10", "0", "0"}, {C(s(2), "C22"), C(s(2), "E22"), C(s(2), "D22"), C(s(2), "E23")})
    End Sub

    <Fact>
    Public Sub StandardsReportsScoreEachStandard()
        ' Math is question 2, Geography question 3.
        Dim s = Sheets("nOAllStds", "nIndStds")
        Assert.Equal({"Math = 50%", "4", "50%", "2"}, {C(s(0), "A6"), C(s(0), "B12"), C(s(0), "H12"), C(s(0), "I12")})
        Assert.Equal({"Geography = 66.67%", "Paris", "2"}, {C(s(0), "A17"), C(s(0), "B22"), C(s(0), "I22")})
        Assert.Equal({" Bob Brown", "Math = 100%", "Geography = 0%"}, {C(s(1), "A19"), C(s(1), "B21"), C(s(1), "B27")})
        Assert.Equal({" Dee Davis", "Math = 0%", "Geography = 0%"}, {C(s(1), "A45"), C(s(1), "B47"), C(s(1), "B53")})
    End Sub

    <Fact>
    Public Sub MomentToMomentAndComparativeLinksChartTheirData()
        Dim b = Books("nM2MRes", "nCompLinks")
        ' The moment-to-moment trace 1.5, 2, 3 over 123.4 seconds.
        Dim temp = b(0).Worksheet("TempData")
        Assert.Equal({1.5, 2.0, 3.0}, {temp.Cell("B1").GetDouble(), temp.Cell("B2").GetDouble(), temp.Cell("B3").GetDouble()})
        Dim chart = b(0).Worksheet("_charts")
        Assert.Equal({"Clarity", "2 minutes and 2 seconds", "1.5" & vbTab & "2" & vbTab & "3"}, {chart.Cell("H2").GetString(), chart.Cell("K2").GetString(), chart.Cell("P2").GetString()})
        ' Capital of France linked to 2 + 2: the first slide's shares beside its own.
        Dim ws = b(1).Worksheet("Comparative Links")
        Assert.Equal({"Paris", "25%", "67%", "Rome", "50%", "33%"}, {C(ws, "A8"), C(ws, "F8"), C(ws, "G8"), C(ws, "A9"), C(ws, "F9"), C(ws, "G9")})
    End Sub

    <Fact>
    Public Sub TwoReportsAreBundledIntoOneWorkbook()
        Dim shown As String = Path.Combine(Ui.Root, "shown")
        Ui.WithMainForm(Sub(f)
                            Dim dir As String = Ui.CurrentReport()
                            For Each old In Directory.GetFiles(Path.Combine(Ui.AppData, "Bundle"))
                                File.Delete(old)
                            Next
                            TPReportsOther.m_iReportBundNum = 0
                            f.ReportSelection("nPListXL", dir, True)
                            TPReportsOther.m_iReportBundNum = 1
                            f.ReportSelection("nAttend", dir, True)
                            ReportingMethods.MakeBundle()
                        End Sub)
        Dim book As String = Directory.GetFiles(shown, "*.xlsx").OrderBy(Function(p) File.GetLastWriteTimeUtc(p)).Last()
        Using wb As New XLWorkbook(book)
            Dim visible = wb.Worksheets.Where(Function(w) w.Visibility = XLWorksheetVisibility.Visible).Select(Function(w) w.Name).ToList()
            Assert.Equal(2, visible.Count)
            Assert.Equal("10A004", wb.Worksheet(visible(0)).Cell("A10").GetFormattedString())
        End Using
    End Sub

    <Fact>
    Public Sub BundlingKeepsEverySheetOfAReport()
        ' A report that ran on over two sheets, then a one-sheet report.
        Dim bundle As String = Path.Combine(Ui.AppData, "Bundle")
        Directory.CreateDirectory(bundle)
        For Each old In Directory.GetFiles(bundle)
            File.Delete(old)
        Next
        Using wb As New XLWorkbook()
            wb.AddWorksheet("Part One").Cell("A1").SetValue("first")
            wb.AddWorksheet("Part Two").Cell("A1").SetValue("second")
            wb.SaveAs(Path.Combine(bundle, "0.xlsx"))
        End Using
        Using wb As New XLWorkbook()
            wb.AddWorksheet("Other").Cell("A1").SetValue("third")
            wb.SaveAs(Path.Combine(bundle, "1.xlsx"))
        End Using
        Dim made As Boolean
        Ui.WithMainForm(Sub(f) made = ReportingMethods.MakeBundle())
        Assert.True(made)
        Dim book As String = Directory.GetFiles(Path.Combine(Ui.Root, "shown"), "*.xlsx").OrderBy(Function(p) File.GetLastWriteTimeUtc(p)).Last()
        Using wb As New XLWorkbook(book)
            Dim texts = wb.Worksheets.Where(Function(w) w.Visibility = XLWorksheetVisibility.Visible).Select(Function(w) w.Cell("A1").GetString()).OrderBy(Function(t) t).ToList()
            Assert.Equal({"first", "second", "third"}, texts)
        End Using
    End Sub

    <Fact>
    Public Sub AFillInQuestionWithoutKeywordsAfterOneWithKeywordsIsListed()
        ' A sixth question: fill-in, graded, with no keywords element, after the keyword question 4.
        Dim extra As String = "<question slideid=""S6"" id=""6"" order=""6"" value=""1"" type=""F"" demo=""False"" anonymous=""False"" zerobased=""False"" numericresponse=""False"" cvalue=""10"" ivalue=""0"">" &
            "<text>Favourite drink?</text><alias>Drink</alias><answers count=""0""></answers>" &
            "<responses starttime=""0"" endtime=""100""><response id=""10A001"" time=""50"" points=""0"">tea</response></responses></question>"
        Dim xml As String = TestSession.SessionXml.Replace("<questions count=""5"">", "<questions count=""6"">").Replace("  </questions>", extra & "  </questions>")
        Using wb As New XLWorkbook(Bundled("nResPart", xml).Single())
            Dim ws = wb.Worksheet("Results by Participant")
            ' Ann's answer is listed as typed.
            Assert.Equal({"6) Favourite drink?", "tea"}, {C(ws, "A14"), C(ws, "H14")})
        End Using
    End Sub

    <Fact>
    Public Sub ResultsByParticipantKeepsTheFirstAnswerWhenTheLastQuestionHasNoResponses()
        ' A sixth question that nobody answered ends the session.
        Dim xml As String = TestSession.SessionXml.Replace("<questions count=""5"">", "<questions count=""6"">").Replace("  </questions>",
            "    <question slideid=""S6"" id=""6"" order=""6"" value=""1"" type=""Q"" demo=""False"" anonymous=""False"" zerobased=""False"" cvalue=""10"" ivalue=""0"">" &
            "<text>Any questions?</text><alias>More</alias><answers count=""2""><answer value=""""><text>Yes</text><alias></alias></answer><answer value=""""><text>No</text><alias></alias></answer></answers>" &
            "<responses starttime=""0"" endtime=""100""></responses></question>" & vbLf & "  </questions>")
        Dim ws = New XLWorkbook(Bundled("nResPart", xml).Single()).Worksheet("Results by Participant")
        Assert.Equal({"1) Gender?", "1", "2 c"}, {C(ws, "A7"), C(ws, "H7"), C(ws, "H8")})
        Assert.Equal({"1) Gender?", "2"}, {C(ws, "A17"), C(ws, "H17")})
    End Sub

    <Fact>
    Public Sub AnswerDetailShowsANumericQuestionWithoutKeywords()
        ' Question 4 asks for a number and has no keywords.
        Dim xml As String = TestSession.SessionXml.Replace("numericresponse=""False""", "numericresponse=""True""").Replace("<keywords value=""1"">blue</keywords>", "").Replace(">blue</response>", ">7</response>").Replace(">green</response>", ">8</response>")
        Dim ws = New XLWorkbook(Bundled("nResPartADet", xml).Single()).Worksheets.First(Function(w) w.Visibility = XLWorksheetVisibility.Visible)
        Assert.Equal({"4) Color of the sky?", "7", "No keywords were set."}, {C(ws, "A10"), C(ws, "H10"), C(ws, "J10")})
    End Sub

    <Fact>
    Public Sub QuestionReportsShowANumericQuestionWithoutKeywords()
        ' Question 4 asks for a number and has no keywords: its three responses are all counted as accepted.
        Dim xml As String = TestSession.SessionXml.Replace("numericresponse=""False""", "numericresponse=""True""").Replace("<keywords value=""1"">blue</keywords>", "").Replace(">blue</response>", ">7</response>").Replace(">green</response>", ">8</response>")
        For Each t In {({"nResQues", "A31", "I34"}), ({"nResQuesChart", "A60", "F63"}), ({"nIndexes", "A49", "I52"})}
            Using wb As New XLWorkbook(Bundled(t(0), xml).Single())
                Dim ws = wb.Worksheets.First(Function(w) w.Visibility = XLWorksheetVisibility.Visible)
                Assert.Equal({"4.)  Color of the sky? (numeric response)", "3"}, {C(ws, t(1)), C(ws, t(2))})
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ResponseDetailShowsAKeywordOfTwoWords()
        Dim xml As String = TestSession.SessionXml.Replace(">blue</keywords>", ">light blue</keywords>")
        Dim ws = New XLWorkbook(Bundled("nResPartRDet", xml).Single()).Worksheets.First(Function(w) w.Visibility = XLWorksheetVisibility.Visible)
        Assert.Equal({"4) Color of the sky?", "green ", "    [light blue]"}, {C(ws, "A25"), C(ws, "G25"), C(ws, "A26")})
    End Sub

    <Fact>
    Public Sub ParticipantCommentStartingWithAnEqualsSignIsShownAsWritten()
        Dim xml As String = TestSession.SessionXml.Replace(">Please repeat the question<", ">=) thanks<")
        Dim ws = New XLWorkbook(Bundled("nPartQC", xml).Single()).Worksheets.First(Function(w) w.Visibility = XLWorksheetVisibility.Visible)
        Assert.Equal({"Bob Brown Says  (35): ", "=) thanks"}, {C(ws, "A9"), C(ws, "E9")})
    End Sub

    ''' <summary>Runs one report leaf on a changed copy of the test session and opens the workbook it saved.</summary>
    Private Shared Function BookOn(ByVal Leaf As String, ByVal Change As Action(Of Xml.XmlDocument)) As XLWorkbook
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(TestSession.SessionXml)
        Change(doc)
        Dim questions = CType(doc.SelectSingleNode("session/questions"), Xml.XmlElement)
        questions.SetAttribute("count", CStr(questions.ChildNodes.Count))
        Return New XLWorkbook(Bundled(Leaf, doc.OuterXml).Single())
    End Function

    ''' <summary>Runs one report leaf, bundled, on the given session file text; returns the files saved in the bundle folder.</summary>
    Private Shared Function Bundled(ByVal Leaf As String, ByVal SessionXml As String) As String()
        Dim bundle As String = Path.Combine(Ui.AppData, "Bundle")
        Ui.WithMainForm(Sub(f)
                            Dim dir As String = Ui.CurrentReport()
                            File.WriteAllText(Path.Combine(dir, "TPSession.xml"), SessionXml)
                            Directory.CreateDirectory(bundle)
                            For Each old As String In Directory.GetFiles(bundle)
                                File.Delete(old)
                            Next
                            Ui.Messages.Clear()
                            TPReportsOther.m_iReportBundNum = 0
                            f.ReportSelection(Leaf, dir, True)
                        End Sub)
        Return Directory.GetFiles(bundle)
    End Function

    ''' <summary>Adds a question (its XML with single quotes) at the end of the session.</summary>
    Private Shared Sub AddQuestion(ByVal doc As Xml.XmlDocument, ByVal QuestionXml As String)
        Dim frag = doc.CreateDocumentFragment()
        frag.InnerXml = QuestionXml
        doc.SelectSingleNode("session/questions").AppendChild(frag)
    End Sub

    <Fact>
    Public Sub MomentToMomentChartsMoreThanTwentyFiveTraces()
        ' 27 moment-to-moment traces: the 26th and 27th go to TempData columns AA and AB.
        Dim wb = BookOn("nM2MRes", Sub(doc)
                                      Dim m2m = doc.SelectSingleNode("//question[@type='M']")
                                      For n = 2 To 27
                                          Dim copy = m2m.CloneNode(True)
                                          copy.SelectSingleNode("responses/m2mdata").InnerText = vbTab & n
                                          m2m.ParentNode.AppendChild(copy)
                                      Next
                                  End Sub)
        Dim temp = wb.Worksheet("TempData")
        Assert.Equal({1.5, 26.0, 27.0}, {temp.Cell("B1").GetDouble(), temp.Cell("AA1").GetDouble(), temp.Cell("AB1").GetDouble()})
    End Sub

    <Fact>
    Public Sub TeamScoringPutsTheTenthChoiceInTheTenthTeamOnly()
        ' A one-based team question with ten teams first, after an anonymous one: Ann picks the tenth (key 0), Bob the first.
        Dim wb = BookOn("nTeamPts", Sub(doc)
                                       Dim answers = String.Join("", Enumerable.Range(1, 10).Select(Function(n) "<answer value=''><text>T" & n & "</text><alias></alias></answer>"))
                                       Dim frag = doc.CreateDocumentFragment()
                                       frag.InnerXml = "<question slideid='S0' id='0' order='0' value='1' type='Q' team='True' demo='False' anonymous='False' zerobased='False' cvalue='0' ivalue='0'><text>Team?</text><alias>Team</alias><answers count='10'>" & answers & "</answers><responses starttime='0' endtime='100'><response id='10A001' time='5' points='0'>0</response><response id='10A002' time='6' points='0'>1</response></responses></question>"
                                       Dim questions = doc.SelectSingleNode("session/questions")
                                       questions.PrependChild(frag)
                                       frag.InnerXml = "<question slideid='SA' id='A' order='0' value='1' type='Q' demo='False' anonymous='True' zerobased='False' cvalue='0' ivalue='0'><text>Mood?</text><alias>Mood</alias><answers count='2'><answer value=''><text>Good</text><alias></alias></answer><answer value=''><text>Bad</text><alias></alias></answer></answers><responses starttime='0' endtime='100'><response id='10A001' time='1' points='0'>1</response></responses></question>"
                                       questions.PrependChild(frag)
                                   End Sub)
        Dim ws = wb.Worksheet("Team Scoring")
        ' Each team's points are its members' mean: T1 is Bob alone, T10 Ann alone.
        Assert.Equal({"T1 = 10", "T10 = 30"}, {C(ws, "B9"), C(ws, "B10")})
        Assert.Equal({"T1", "1", "0", "T10", "0", "1"}, {C(ws, "B16"), C(ws, "C16"), C(ws, "L16"), C(ws, "B17"), C(ws, "C17"), C(ws, "L17")})
    End Sub

    <Fact>
    Public Sub ResultsByGroupScoresTheNinthChoice()
        ' Nine one-based choices, the ninth correct: Ann and Cid (Red) pick it, Bob (Blue) picks 1, Dee 9.
        Dim wb = BookOn("nResGrp", Sub(doc)
                                      Dim answers = String.Join("", Enumerable.Range(1, 9).Select(Function(n) "<answer value='" & If(n = 9, "1", "0") & "'><text>" & n & "</text><alias></alias></answer>"))
                                      AddQuestion(doc, "<question slideid='S6' id='6' order='6' value='1' type='Q' demo='False' anonymous='False' zerobased='False' cvalue='10' ivalue='0'><text>Nine?</text><alias>Nine</alias><answers count='9'>" & answers & "</answers><responses starttime='0' endtime='100'><response id='10A001' time='50' points='10'>9</response><response id='10A002' time='51' points='0'>1</response><response id='10A003' time='52' points='10'>9</response><response id='10A004' time='53' points='10'>9</response></responses></question>")
                                  End Sub)
        Dim ws = wb.Worksheet("Results by Group")
        Assert.Equal({"6.)  Nine? (multiple choice)", "Red = 100%", "Blue = 50%"}, {C(ws, "A48"), C(ws, "B60"), C(ws, "B61")})
    End Sub

    <Fact>
    Public Sub IndividualStandardsScoreMatchingAndEssayStandards()
        ' A matching question under Logic (Ann matches both, Bob neither) and an essay under Writing.
        Dim wb = BookOn("nIndStds", Sub(doc)
                                       AddQuestion(doc, "<question slideid='S6' id='6' order='6' value='1' type='H' demo='False' anonymous='False' zerobased='False' cvalue='10' ivalue='0'><keywords value='1'>2;1</keywords><text>Match</text><alias>Match</alias><answers count='2'><answer value='0'><text>A</text><alias></alias></answer><answer value='0'><text>B</text><alias></alias></answer></answers><responses starttime='0' endtime='100'><response id='10A001' time='50' points='10'>21</response><response id='10A002' time='51' points='0'>12</response></responses><standards count='1'><standard>Logic</standard></standards></question>")
                                       AddQuestion(doc, "<question slideid='S7' id='7' order='7' value='1' type='E' demo='False' anonymous='False' zerobased='False' cvalue='0' ivalue='0'><text>Write</text><alias>Write</alias><answers count='0'></answers><responses starttime='0' endtime='100'><response id='10A001' time='60' points='0'>text</response></responses><standards count='1'><standard>Writing</standard></standards></question>")
                                       Dim stds = CType(doc.SelectSingleNode("session/standards"), Xml.XmlElement)
                                       For Each s In {"Logic", "Writing"}
                                           stds.AppendChild(doc.CreateElement("standard")).InnerText = s
                                       Next
                                       stds.SetAttribute("count", "4")
                                   End Sub)
        Dim ws = wb.Worksheet("Individual Standards")
        Assert.Equal({" Ann Adams", "Logic = 100%", "Writing = 0%"}, {C(ws, "A6"), C(ws, "B19"), C(ws, "B24")})
        Assert.Equal({" Bob Brown", "Logic = 0%", "Writing = 0%"}, {C(ws, "A27"), C(ws, "B40"), C(ws, "B45")})
    End Sub

    <Fact>
    Public Sub GroupStandardsCountAZeroKeyAsWrong()
        ' Dee answers 0 (no such choice) on the Math question instead of 3.
        Dim wb = BookOn("nGrpStds", Sub(doc) doc.SelectSingleNode("//question[@id='2']/responses/response[@id='10A004']").InnerText = "0")
        Dim ws = wb.Worksheet("Group Standards")
        Assert.Equal({"Math", "Red = 50%", "Blue = 50%"}, {C(ws, "A6"), C(ws, "B8"), C(ws, "B9")})
    End Sub

    <Fact>
    Public Sub PercentilesTellWhenAllScoresAreEqual()
        ' Everyone answers the three graded questions wrong.
        Dim wb = BookOn("nPercentilePerc", Sub(doc)
                                              For Each q In {"2|1", "3|2", "4|green"}
                                                  Dim responses = doc.SelectSingleNode("//question[@id='" & q.Split("|"c)(0) & "']/responses")
                                                  responses.RemoveAll()
                                                  For Each id In {"10A001", "10A002", "10A003", "10A004"}
                                                      Dim r = CType(responses.AppendChild(doc.CreateElement("response")), Xml.XmlElement)
                                                      r.SetAttribute("id", id)
                                                      r.SetAttribute("time", "20")
                                                      r.SetAttribute("points", "0")
                                                      r.InnerText = q.Split("|"c)(1)
                                                  Next
                                              Next
                                          End Sub)
        Assert.StartsWith("All participants have achieved equal scoring results.", C(wb.Worksheet("Percentiles"), "A6"))
    End Sub

    <Theory>
    <InlineData("nResQues")>
    <InlineData("nResPart")>
    <InlineData("nM2MRes")>
    <InlineData("nOAllStds")>
    <InlineData("nIndStds")>
    <InlineData("nStats")>
    <InlineData("nCompLinks")>
    <InlineData("nPartQC")>
    Public Sub AReportOnASessionFileThatFailsToLoadShowsOneMessageAndSavesNothing(ByVal Leaf As String)
        ' TPSession.xml is cut off in the middle.
        Dim saved As String() = Bundled(Leaf, TestSession.SessionXml.Substring(0, 200))
        Assert.Single(Ui.Messages)
        Assert.Empty(saved)
    End Sub

End Class
