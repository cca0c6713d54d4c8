Namespace TurningPoint.TPSessionLibrary

#Region "TPResult"

    Public Class TPResult
        Public Name As String			' for multi-choice and fill-the-blank this is the # of the answer that was given.
        Public Count As Integer = 0

        Sub New(ByVal sName As String)
            ' for multi-choice and fill-the-blank this is the # of the answer that was given.
            MyBase.New()
            Name = sName
            Count = 0
        End Sub
    End Class

    ''' <summary>
    ''' Represents a collection of statistics on a slide
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TPResults
        ''' <summary>
        ''' Represents an empty result.  Use this to compare with results when the user asked for a result
        ''' that doesn't exist.
        ''' </summary>
        ''' <remarks>DO NOT modify the values of this field under any circumstances</remarks>
        Public Shared EmptyResult As New TPResult("")

        Public Title As String
        Public Denominator As Integer

        ''' <summary>
        ''' The same results are held twice: keyed by name for lookup, and in insertion order for
        ''' indexed access and the array getters.
        ''' </summary>
        Friend oResults As New SortedList(Of String, TPResult)
        Friend oUnSortedResults As New List(Of TPResult)

        ''' <summary>
        ''' Returns a list of all the answers that were used on this slide
        ''' </summary>
        ''' <returns>A string array of answers</returns>
        ''' <remarks></remarks>
        Function GetAnswers() As String()
            ' Built from the insertion-ordered list, so each name lines up by index with
            ' GetCounts. With no results the array is empty.
            Dim Answers(oUnSortedResults.Count - 1) As String
            For i As Integer = 0 To oUnSortedResults.Count - 1
                Answers(i) = oUnSortedResults(i).Name
            Next
            Return Answers
        End Function

        ''' <summary>
        ''' Returns a list of all the answer's counts
        ''' </summary>
        ''' <returns>An array of the responses the specific answers got</returns>
        ''' <remarks></remarks>
        Function GetCounts() As Double()
            ' Counts are in the same order as GetAnswers, so index i of both arrays refers to the
            ' same result.
            Dim Counts(oUnSortedResults.Count - 1) As Double
            For i As Integer = 0 To oUnSortedResults.Count - 1
                Counts(i) = oUnSortedResults(i).Count
            Next
            Return Counts
        End Function

        ''' <summary>
        ''' Returns a result by its answer number. Use this is you want the data as the user
        ''' may define it
        ''' </summary>
        ''' <param name="Index">the result number, starting at 0</param>
        ''' <value>The result# specified</value>
        ''' <returns>The result at position Index, raises an exception if the index is out of bounds</returns>
        ''' <remarks></remarks>
        Default ReadOnly Property GetResult(ByVal Index As Integer) As TPResult
            Get
                ' Indexes the insertion-ordered list, not the name-sorted one.
                Return oUnSortedResults(Index)
            End Get
        End Property

        ReadOnly Property UnsortedResults() As List(Of TPResult)
            Get
                Return oUnSortedResults
            End Get
        End Property

        ReadOnly Property Results() As SortedList(Of String, TPResult)
            Get
                Return oResults
            End Get
        End Property

        ''' <summary>
        ''' Returns a result collection by its slide answer.  Use this when you are dealing with
        ''' names, match names or answers as they are printed on the slides.
        ''' </summary>
        ''' <param name="sAnswer">The answer to search for</param>
        ''' <value>A TPResult object</value>
        ''' <returns>The result collection specified, or the EmptyResult object if the answer is
        ''' not present.  This is not an error condition</returns>
        ''' <remarks></remarks>
        ReadOnly Property Results(ByVal sAnswer As String) As TPResult
            Get
                If oResults.ContainsKey(sAnswer) Then Return oResults.Item(sAnswer)
                Return EmptyResult
            End Get
        End Property


    End Class

#End Region

End Namespace
