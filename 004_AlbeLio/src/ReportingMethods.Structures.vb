' Helper routines and data shapes for building reports. One reverses a string in place, one
' computes an interpolated percentile from a list of scores, one cuts a name to 31 characters, and
' one sets a uniform font and row height on an Excel worksheet. The methods share no state and can
' be called in any order. The structures group question, point, cross-tab, ranking and
' response-time data, and the enum holds numeric Office constants.
Partial Public Module ReportingMethods

#Region "Structures"

    ''' <summary>
    ''' Builds a reversed copy one character at a time and writes it back through ByRef, so "abc"
    ''' becomes "cba" in the caller's variable; an empty string stays empty.
    ''' </summary>
    Private Sub ReverseResponseString(ByRef Responses As String)
        Dim RevString As String = ""
        For i As Integer = Responses.Length - 1 To 0 Step -1
            RevString += Responses.Chars(i)
        Next i

        Responses = RevString
    End Sub

    ''' <summary>
    ''' Sorts the caller's list in place and uses rank P/100*(n+1). For P=50 and 4 scores the rank
    ''' is 2.5, giving half the gap between the second and third sorted scores added to the smaller
    ''' of the two.
    ''' </summary>
    Public Function ReturnPercentileValue(ByVal P As Double, ByRef ScoresList As List(Of Double)) As Double
        ScoresList.Sort()
        Dim dResult, dFraction, dWhole As Double
        Dim iCount As Integer = ScoresList.Count
        Dim dRank As Double = P / 100 * (iCount + 1)
        Dim sSeparator As String = Nothing

        ' The fractional part is found through the rank's text in the current culture, whose
        ' decimal separator may be "." or ","; a whole-number rank has no separator, so dFraction
        ' stays 0.
        If CStr(dRank).Contains(".") Then
            sSeparator = "."
        ElseIf CStr(dRank).Contains(",") Then
            sSeparator = ","
        End If

        If sSeparator IsNot Nothing AndAlso CStr(dRank).Contains(sSeparator) Then
            ' Takes the text from the separator on, so a rank of 2.5 gives ".5", which converts to
            ' 0.5.
            dFraction = CDbl(CStr(dRank).Substring(CStr(dRank).LastIndexOf(sSeparator)))
        End If

        If dFraction > 0 Then
            dWhole = dRank - dFraction
            ' A whole part at or beyond the count clamps to the largest score; P=90 with 4 scores
            ' gives rank 4.5, whole 4, so ScoresList(3).
            If dWhole >= iCount AndAlso iCount > 0 Then
                dResult = ScoresList(iCount - 1)
            ElseIf dWhole >= 2 Then
                ' Zero-based indices whole-1 and whole are the 1-based positions whole and
                ' whole+1; rank 2.5 over [10,20,30,40] gives 0.5*10+20 = 25.
                dResult = dFraction * Math.Abs(ScoresList(CInt(dWhole)) - ScoresList(CInt(dWhole - 1))) + Math.Min(ScoresList(CInt(dWhole - 1)), ScoresList(CInt(dWhole)))
            ElseIf dWhole = 1 Then
                ' Rank between 1 and 2 interpolates between the first two scores.
                dResult = dFraction * Math.Abs(ScoresList(1) - ScoresList(0)) + ScoresList(0)
            Else
                dResult = 0
            End If
        ElseIf dRank >= 1 Then
            ' A whole-number rank is a 1-based position, capped at the count; P=50 with 3 scores
            ' gives rank 2, so ScoresList(1).
            dResult = ScoresList(CInt(Math.Min(dRank, iCount) - 1))
        Else
            ' Ranks below 1 give 0.
            dResult = 0
        End If

        Return Math.Round(dResult, 2)
    End Function

    Private Function CheckReportNameLength(ByVal sRepName As String) As String
        ' Keeps only the first 31 characters; shorter names come back unchanged.
        If sRepName.Length > 31 Then
            sRepName = sRepName.Substring(0, 31)
        End If
        Return sRepName
    End Function

    Private Sub SetExcelFontFormat(ByRef oSheet As Microsoft.Office.Interop.Excel.Worksheet)
        oSheet.Cells.Font.Size = 10
        oSheet.Cells.Font.Name = "Arial Unicode MS"
        ' Setting RowHeight through Columns applies the 12.75 height to every row of the sheet.
        oSheet.Columns.RowHeight = 12.75
    End Sub

    Public Structure RowsUsed
        Public QRowsUsed As Integer
        Public CorAnsRowsUsed As Integer

        ''' <summary>
        ''' Resets both counters so the value can be reused.
        ''' </summary>
        Public Sub Init()
            QRowsUsed = 0
            CorAnsRowsUsed = 0
        End Sub
    End Structure

    Public Structure QuestionInfo
        Public QText As String
        Public QNumber As Integer
        Public AllCorrectAns As String
        Public Answers() As String
        Public AnswerVals() As String

        Public Sub Init()
            QText = ""
            QNumber = 0
            AllCorrectAns = ""
            ' Init leaves both arrays unset, so callers must allocate them before indexing.
            Answers = Nothing
            AnswerVals = Nothing
        End Sub
    End Structure

    Public Structure QuesPointInfo
        Public CPoints As Boolean
        Public IPoints As Boolean
        Public CVal As Integer
        Public IVal As Integer

        Public Sub Init()
            CPoints = False
            IPoints = False
            CVal = 0
            IVal = 0
        End Sub
    End Structure

    Public Structure CrossInfo
        Public Responses(,) As Long
        Public DemoTotals() As Long
        Public DemoAnsCount As Long
        Public QuesAnsCount As Long
    End Structure

    ''' <summary>
    ''' Numeric values of Excel, Word and Office constants under their usual names; xlDelimited,
    ''' xlContinuous and wdAlignPageNumberCenter all equal 1, so choose by name, not by value.
    ''' </summary>
    Public Enum OfficeConst As Integer
        xlBottom = -4107
        xlleft = -4131
        xlcenter = -4108
        xlRight = -4152
        xlDown = -4121
        xlDelimited = 1
        xlLandscape = 2
        xlContinuous = 1
        xlEdgeLeft = 7
        xlEdgeRight = 10
        xlEdgeTop = 8
        xlEdgeBottom = 9
        wdPageNumberStyleArabic = 0
        wdSeparatorHyphen = 0
        wdAlignPageNumberCenter = 1
        msoPropertyTypeString = 4
        xlInsideHorizontal = 12
        xlInsideVertical = 11
    End Enum

    Public Structure RankItemInfo
        Public Title As String
        Public AxisInfo() As Double
    End Structure

    Public Structure RankingInfo
        Public RankID As String
        Public AxisTitles() As String
        Public AxisScale As Double
        Public RankItemsCount As Long
        Public RankItems() As RankItemInfo
        Public Used As Boolean
    End Structure


    Public Structure ResponseTimes
        Public Times() As String
    End Structure

#End Region


End Module
