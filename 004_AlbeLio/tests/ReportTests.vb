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

    ''' <summary>Runs the report leaves and returns the first visible sheet of each workbook.</summary>
    Private Shared Function Sheets(ParamArray Leaves() As String) As IXLWorksheet()
        Dim result As New List(Of IXLWorksheet)
        Ui.WithMainForm(Sub(f)
                            For Each leaf In Leaves
                                result.Add(Ui.RunReport(f, leaf).Worksheets.First(Function(w) w.Visibility = XLWorksheetVisibility.Visible))
                            Next
                        End Sub)
        Return result.ToArray()
    End Function

    Private Shared Function C(ByVal ws As IXLWorksheet, ByVal Address As String) As String
        Return ws.Cell(Address).GetFormattedString()
    End Function

    <Fact>
    Public Sub ResultsByQuestionCountsEachAnswer()
        Dim ws = Sheets("nResQues")(0)
        Assert.Equal("Session Name: Quiz", C(ws, "A3"))
        Assert.Equal({"3", "25%", "1"}, {C(ws, "A17"), C(ws, "H17"), C(ws, "I17")})
        Assert.Equal({"4", "50%", "2"}, {C(ws, "A18"), C(ws, "H18"), C(ws, "I18")})
        Assert.Equal({"Keywords: blue", "2"}, {C(ws, "A34"), C(ws, "I34")})
        Assert.Equal("3", C(ws, "I36"))
    End Sub

    <Fact>
    Public Sub DemographicAndGraphComparisonSplitByTheDemographicAnswer()
        Dim s = Sheets("nDemoComp", "nGraphComp")
        ' 2 + 2: Male answered 3 and 4, Female 4 and 5.
        Assert.Equal({"Male", "1", "1", "0", "2"}, {C(s(0), "A13"), C(s(0), "B13"), C(s(0), "C13"), C(s(0), "D13"), C(s(0), "E13")})
        Assert.Equal({"Female", "0", "1", "1"}, {C(s(0), "A14"), C(s(0), "B14"), C(s(0), "C14"), C(s(0), "D14")})
        Assert.Equal({"50.00%", "50.00%", "0.00%"}, {C(s(1), "B33"), C(s(1), "C33"), C(s(1), "D33")})
    End Sub

    <Fact>
    Public Sub ScoreReportsRankParticipantsByCorrectAnswers()
        Dim s = Sheets("nScoreDist", "nStats", "nPercentilePerc", "nPercentilePts")
        ' Distribution: one participant with 3 of 3, three with 1 of 3.
        Assert.Equal({"3 out of  3", "1", "1 out of  3", "3", "4"}, {C(s(0), "B10"), C(s(0), "F10"), C(s(0), "B12"), C(s(0), "F12"), C(s(0), "F15")})
        ' Statistics: mean of 100, 33.33, 33.33, 33.33.
        Assert.Equal("50% ", C(s(1), "B7"))
        Assert.Equal({"10A001", "100%", "+50%"}, {C(s(1), "A12"), C(s(1), "E12"), C(s(1), "F12")})
        Assert.Equal({"10A002", "33.33%"}, {C(s(1), "A13"), C(s(1), "E13")})
        Assert.Equal({"99th Percentile", "10A001", "100%"}, {C(s(2), "A7"), C(s(2), "A8"), C(s(2), "D8")})
        Assert.Equal({"Total Points", "30", "10"}, {C(s(3), "D6"), C(s(3), "D8"), C(s(3), "D18")})
    End Sub

    <Fact>
    Public Sub ResultsByParticipantMarkEachResponse()
        Dim s = Sheets("nResPart", "nResPartADet", "nResPartRDet", "nResPartSDet", "nIndScor")
        Assert.Equal({"Ann Adams", "2 c", "100%"}, {C(s(0), "A6"), C(s(0), "H8"), C(s(0), "H13")})
        Assert.Equal({"Bob Brown", "2  i", "green i", "33.33%"}, {C(s(0), "A15"), C(s(0), "H19"), C(s(0), "H21"), C(s(0), "H22")})
        Assert.Equal({"2 c", "2)  4"}, {C(s(1), "H8"), C(s(1), "K8")})
        Assert.Equal({"Rome", "    [Paris]", "10"}, {C(s(2), "G21"), C(s(2), "A22"), C(s(2), "G26")})
        Assert.Equal({"Ann Adams", "100%", "30"}, {C(s(3), "A6"), C(s(3), "G7"), C(s(3), "G8")})
        Assert.Equal({"4", "50%", "100%", "50%"}, {C(s(4), "A11"), C(s(4), "C11"), C(s(4), "F11"), C(s(4), "H11")})
    End Sub

    <Fact>
    Public Sub ParticipantReportsListTheSession()
        Dim s = Sheets("nPListXL", "nAttend", "nRespDataExp")
        Assert.Equal({"10A004", "Davis", "Dee"}, {C(s(0), "A10"), C(s(0), "B10"), C(s(0), "C10")})
        Assert.Equal({"Attended", "10A003"}, {C(s(1), "D6"), C(s(1), "A9")})
        Assert.NotEqual("", C(s(1), "D9"))
        Assert.Equal({"2", "3", "-", "blue"}, {C(s(2), "B9"), C(s(2), "C9"), C(s(2), "D9"), C(s(2), "E9")})
    End Sub

    <Fact>
    Public Sub RankingAndIndexesReadTheirTables()
        Dim s = Sheets("nRankSum", "nIndexes")
        Assert.Equal({"Importance", "Price", "7", "Speed", "4"}, {C(s(0), "B8"), C(s(0), "A11"), C(s(0), "F11"), C(s(0), "A12"), C(s(0), "F12")})
        ' 2 + 2: the top 27% (Ann) and bottom 27% hold 4 responses, 2 of them correct.
        Assert.Equal({"2", "4", "0.5"}, {C(s(1), "H28"), C(s(1), "H30"), C(s(1), "H31")})
    End Sub

    <Fact>
    Public Sub ReportsWithoutTheirDataSayWhy()
        Dim s = Sheets("nM2MRes", "nCompLinks", "nOAllStds", "nIndStds", "nGrpStds", "nResGrp", "nPartQC")
        Assert.Equal("No Moment to Moment data found in selected session.", C(s(0), "A7"))
        Assert.Equal("No comparative links found in the session.", C(s(1), "A6"))
        Assert.Equal("No Standards found in selected session.", C(s(2), "A7"))
        Assert.Equal("No Standards found in selected session.", C(s(3), "A7"))
        Assert.Equal("No Standards or Groups found in selected session.", C(s(4), "A7"))
        Assert.Equal("No Groups found in selected session.", C(s(5), "A7"))
        Assert.Equal("No Questions/Comments found in selected session.", C(s(6), "A7"))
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

End Class
